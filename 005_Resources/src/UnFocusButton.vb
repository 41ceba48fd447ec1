' Draws the FunctionKey text as a white-backed label in the top-left corner, like FocusButton, but
' is a button that never takes focus. Clicking it leaves focus on the current control, because the
' constructor removes it from tab order and from selection. The font and brushes are per instance
' and are released when the control is disposed.
Imports System.ComponentModel
''' <summary>
''' カスタムコントロール(フォーカスを持てないボタンコントロール)
''' </summary>
Public Class UnFocusButton
    Inherits Button
    Private _FunctionKey As String = ""
    Private Pub_Enter As Boolean = True             ''Enterキーで遷移するかを示す
    Private funcFont As New Font("ＭＳ ゴシック", 9, FontStyle.Bold)
    Private funcBrushback As New SolidBrush(Color.White)
    Private funcBrush As New SolidBrush(Color.Black)
    Private funcPoint As New Point(4, 4)

    Public Property FunctionKey() As String
        Get
            Return _FunctionKey
        End Get
        Set(ByVal value As String)
            _FunctionKey = value
        End Set
    End Property

    ''' <summary>
    ''' Both settings are needed: TabStop False only keeps Tab from stopping here, while clearing
    ''' Selectable also stops a click or Select call from moving focus onto the button.
    ''' </summary>
    Public Sub New()

        ''フォーカスを与えられない設定
        Me.TabStop = False
        Me.SetStyle(ControlStyles.Selectable, False)


    End Sub


    ''' <summary>
    ''' 機能キー表示
    ''' </summary>
    ''' <remarks>機能キーの内容をラベルっぽく表示します。</remarks>
    Private Sub UnFocusButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If FunctionKey = String.Empty Then Return
        Dim sz As SizeF = e.Graphics.MeasureString(FunctionKey, funcFont)
        ' The backdrop begins 2 pixels up and left of the text drawn at (4,4), so a 20×12 text
        ' gives the rectangle (2,2,22,14).
        e.Graphics.FillRectangle(funcBrushback, New Rectangle(2, 2, CInt(sz.Width + 2), CInt(sz.Height + 2)))
        e.Graphics.DrawString(FunctionKey, funcFont, funcBrush, funcPoint)
    End Sub


    ''' <summary>
    ''' Shift+Enterキーでコントロールの遷移を行うか否かのプロパティ （標準ではtrueを返す）
    ''' </summary>
    <Description("Shift+Enterキーでコントロールの遷移を行うかを指定します。")> _
    Public Property ShiftEnterNext() As Boolean
        Get
            Return Pub_Enter
        End Get
        Set(ByVal value As Boolean)
            Pub_Enter = value
        End Set
    End Property

    ''' <summary>
    ''' 開放処理
    ''' </summary>
    Private Sub UnFocusButton_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' These are the instance's own font and brushes, created with the control, so they are
        ' freed here when it is disposed.
        funcFont.Dispose()
        funcBrushback.Dispose()
        funcBrush.Dispose()
    End Sub

End Class
