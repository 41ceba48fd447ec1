Imports System.ComponentModel

''' <summary>
''' コンボボックスの拡張クラス(フォーカス時の色、Enterでの遷移)
''' </summary>
Public Class FocusComboBox
    Inherits ComboBox

#Region "フィールド"
    ''' <summary>
    ''' Background used only while the control has focus; FoucusColor reads and writes it.
    ''' </summary>
    Private Pub_Color As Color = Color.LightGreen
    Private Pub_Enter As Boolean = True
    ''' <summary>
    ''' Holds the background from before focus so that OnLeave can put it back; OnEnter fills it, so
    ''' it means nothing until the control has been entered once.
    ''' </summary>
    Private Pub_BackColor As Color
#End Region

#Region "外部設定プロパティ"
    <Description("フォーカス取得時のバックグラウンドの色を指定します。")>
    Public Property FoucusColor() As Color
        Get
            Return Pub_Color
        End Get
        Set(Value As Color)
            Pub_Color = Value
        End Set
    End Property

    <Description("Enterキーでコントロールの遷移を行うかを指定します。")>
    Public Property EnterNext As Boolean
        Get
            Return Pub_Enter
        End Get
        Set(Value As Boolean)
            Pub_Enter = Value
        End Set
    End Property
#End Region

#Region "Control上書き"
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        ' Shift+Enterは前のコントロールへ戻る
        Dim sft As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift
        ' Enter is marked handled even when EnterNext is off, so the default processing never acts
        ' on the key.
        If e.KeyChar = ChrW(Keys.Enter) Then
            If Pub_Enter Then
                ' With Shift held, Not sft makes the move go backward; the last two arguments let
                ' it go into nested containers and wrap from the last control to the first.
                FindForm().SelectNextControl(Me, Not sft, True, True, True)
            End If
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnEnter(e As EventArgs)
        ' The old color must be saved before it is overwritten, or OnLeave would restore the focus
        ' color.
        Pub_BackColor = BackColor
        BackColor = Pub_Color
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        BackColor = Pub_BackColor
        MyBase.OnLeave(e)
    End Sub
#End Region
End Class
