' A Button subclass that never takes keyboard focus and, when FunctionKey is not empty, paints
' that text in bold black on a white box in its top-left corner, over the normal button drawing.
' The font and brushes are created once per instance and released when the control is disposed.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class UnFocusButton
    Inherits Button

    Private _FunctionKey As String = String.Empty

    Public Property FunctionKey() As String
        Get
            Return _FunctionKey
        End Get
        Set(ByVal value As String)
            _FunctionKey = value
        End Set
    End Property

    Private Pub_Enter As Boolean = True     'Shift+Enter
    Private funcFont As New Font("ＭＳ ゴシック", 9, FontStyle.Bold)
    Private funcBrushback As New SolidBrush(Color.White)
    Private funcBrush As New SolidBrush(Color.Black)
    Private funcPoint As New Point(4, 4)

    Public Sub New()
        MyBase.New()

        Me.TabStop = False

        ' Together with TabStop = False, this keeps Tab navigation and mouse clicks from moving
        ' focus onto the button.
        Me.SetStyle(ControlStyles.Selectable, False)
    End Sub

    Private Sub UnFocusButton_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        If FunctionKey <> String.Empty Then
            Dim rcSize As SizeF = e.Graphics.MeasureString(FunctionKey, funcFont)
            ' The box starts at (2,2) and is 2 pixels larger than the text, so text drawn at (4,4)
            ' fills it to the edge; for example, text measuring 30x12 gets a box reaching (34,16).
            e.Graphics.FillRectangle(funcBrushback, New Rectangle(2, 2, CInt(rcSize.Width + 2), CInt(rcSize.Height + 2)))
            e.Graphics.DrawString(FunctionKey, funcFont, funcBrush, funcPoint)
        End If

    End Sub

    <Description("Shift+Enterキーでコントロールの遷移を行うかを指定します。")> Public Property ShiftEnterNext() As Boolean
        Get
            Return Pub_Enter
        End Get

        Set(ByVal Value As Boolean)
            Pub_Enter = Value
        End Set
    End Property

    ''' <summary>
    ''' This frees the per-instance GDI objects used by the Paint handler.
    ''' </summary>
    Private Sub UnFocusButton_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        funcFont.Dispose()
        funcBrushback.Dispose()
        funcBrush.Dispose()
    End Sub

End Class
