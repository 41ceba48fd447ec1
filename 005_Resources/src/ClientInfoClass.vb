''' <summary>
''' One client record of four strings, which Json.NET stores under their property names.
''' </summary>
Public Class ClientInfoClass
    '事業所名称
    Public Property Name As String
    '事業所フリガナ
    Public Property Furigana As String
    '事業所電話番号
    Public Property Tel As String
    '事業所登録番号
    Public Property RegistNumber As String
End Class
