' Draws the FunctionKey text as a small label on a white background in the button's top-left
' corner, and lets Shift+Enter move focus backwards when ShiftEnterNext is on. The font and
' brushes are created once per button and reused on every paint, and the Disposed handler releases
' them.
Option Strict On

Imports System.ComponentModel
''' <summary>
''' カスタムコントロール(フォーカスを持てるボタンコントロール)
''' </summary>
Public Class FocusButton
    Inherits Button

#Region "定数定義"

#End Region

#Region "フィールド定義"

    ''' <summary>
    ''' Text shown in the corner label; the empty default means the button paints no label.
    ''' </summary>
    Private _FunctionKey As String = ""
    Private Pub_Enter As Boolean = True             ''Enterキーで遷移するかを示す
    Private funcFont As New Font("ＭＳ ゴシック", 9, FontStyle.Bold)
    Private funcBrushback As New SolidBrush(Color.White)
    Private funcBrush As New SolidBrush(Color.Black)
    Private funcPoint As New Point(4, 4)
#End Region

#Region " プロパティ "


    Public Property FunctionKey() As String
        Get
            Return _FunctionKey
        End Get
        Set(ByVal value As String)
            _FunctionKey = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' 機能キー表示
    ''' </summary>
    ''' <remarks>機能キーの内容をラベルっぽく表示します。</remarks>
    Private Sub FocusButton_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' VB string equality treats Nothing as equal to String.Empty, so a FunctionKey of Nothing
        ' also skips the label.
        If FunctionKey = String.Empty Then Return
        Dim sz As SizeF = e.Graphics.MeasureString(FunctionKey, funcFont)
        ' The backdrop starts 2 pixels above and left of the text origin at (4,4), so its right
        ' and bottom edges meet the text's edges. For text measuring 20×12 the rectangle is
        ' (2,2,22,14), covering x 2 to 24 while the text spans 4 to 24.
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
    ''' キー押下によるコントロール遷移処理
    ''' </summary>
    Private Sub FocusButton_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown
        If e.KeyCode = Keys.Enter AndAlso e.Shift AndAlso Pub_Enter Then
            ' With forward False, the previous tab-stop control is selected, searching nested
            ' containers and wrapping from the first control back to the last.
            Me.FindForm().SelectNextControl(Me, False, True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' 開放処理
    ''' </summary>
    Private Sub FocusButton_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' These three objects are owned by this instance alone, so they are disposed together when
        ' the button goes away.
        funcFont.Dispose()
        funcBrushback.Dispose()
        funcBrush.Dispose()
    End Sub

End Class
