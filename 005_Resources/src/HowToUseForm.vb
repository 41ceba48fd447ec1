''' <summary>
''' 初回起動時の使い方説明(OKで続行、それ以外は終了)
''' </summary>
Public Class HowToUseForm
End Class
