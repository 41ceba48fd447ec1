' Stand-in for the loader of the encrypted outside modules (DocumentScanForm.DS.vvv, LC.vvv).
' Those modules are outside code that this repository doesn't hold, so this class creates the
' stand-in module that the namespace and class arguments name from this assembly; the resource
' name, key and IV are left unused. Properties and methods are reached by name.
Public Class OutsideDllClass

    Public Class OutsideDellInstanceData
        Public Property Instance As Object
    End Class

    Public Shared Function GetOutsideDllInstance(resourceName As String, key() As Byte, iv() As Byte,
                                                 nameSpaceName As String, className As String) As OutsideDellInstanceData
        Dim moduleType = GetType(OutsideDllClass).Assembly.GetType(nameSpaceName & "." & className, True)
        Return New OutsideDellInstanceData With {.Instance = Activator.CreateInstance(moduleType)}
    End Function

    Public Shared Sub SetProperty(data As OutsideDellInstanceData, name As String, value As Object)
        CallByName(data.Instance, name, CallType.Let, value)
    End Sub

    Public Shared Function GetProperty(data As OutsideDellInstanceData, name As String) As Object
        Return CallByName(data.Instance, name, CallType.Get)
    End Function

    Public Shared Function DoMethod(data As OutsideDellInstanceData, name As String, ParamArray args() As Object) As Object
        Return CallByName(data.Instance, name, CallType.Method, args)
    End Function
End Class
