''' <summary>
''' オーナーフォームの上に表示するメッセージボックス
''' </summary>
Public Class MessageBoxEx
    Public Shared Function Show(owner As IWin32Window, text As String, caption As String,
                                buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
        ' Passing owner makes the box modal to that window and keeps it on top.
        Return MessageBox.Show(owner, text, caption, buttons, icon)
    End Function
End Class
