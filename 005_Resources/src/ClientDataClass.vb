''' <summary>
''' Root object for the JSON file; the constructor starts the client list empty.
''' </summary>
Public Class ClientDataClass
    Public Sub New()
        ClientData = New List(Of ClientInfoClass)
    End Sub

    Public Property ClientData As List(Of ClientInfoClass)

End Class
