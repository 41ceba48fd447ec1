Imports System.ComponentModel
Imports System.Text.RegularExpressions

''' <summary>
''' テキストボックスの拡張クラス(フォーカス時の色、Enterでの遷移、数値入力)
''' </summary>
Public Class FocusTextBox
    Inherits TextBox

#Region "フィールド"
    Private Pub_Color As Color = Color.LightGreen
    Private Pub_Enter As Boolean = True
    ''' <summary>
    ''' Text as it was when the box was entered; Escape writes it back.
    ''' </summary>
    Private Pub_Backup As String = ""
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

    ''' <summary>
    ''' Turns on both the key filter in OnKeyPress and the reformatting in OnLeave.
    ''' </summary>
    <Description("数値だけを入力できるようにするかを指定します。")>
    Public Property Numeric As Boolean

    <Description("マイナスの数値を入力できるかを指定します。")>
    Public Property MinusFormat As Boolean

    <Description("整数部の桁数を指定します。")>
    Public Property IntegerDigit As Integer = 10

    <Description("小数部の桁数を指定します。")>
    Public Property DecimalDigit As Integer

    <Description("フォーカスがないときに3桁ごとのカンマを付けるかを指定します。")>
    Public Property CommaFormat As Boolean

    <Description("現在の入力文字列を取得または設定します。")>
    Public Property PresentValue As String
        Get
            Return Text
        End Get
        Set(Value As String)
            Text = Value
        End Set
    End Property

    ''' <summary>
    ''' 数値としての値(空文字は0)
    ''' </summary>
    <Description("入力値を数値で取得または設定します。空欄は0です。")>
    Public Property Value As Decimal
        Get
            Dim d As Decimal
            ' Commas are stripped before parsing, so "1,280" gives 1280; empty or unparsable text
            ' leaves d at 0, which is returned.
            Decimal.TryParse(Text.Replace(",", ""), d)
            Return d
        End Get
        Set(Value As Decimal)
            ' Commas are added only while the box lacks focus, so text being edited stays free of
            ' commas, as OnEnter leaves it.
            Text = FormatValue(Value, CommaFormat AndAlso Not ContainsFocus)
        End Set
    End Property
#End Region

#Region "Control上書き"
    Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
        ' Shift+Enterは前のコントロールへ戻る
        Dim sft As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift

        ' Restores the text saved in OnEnter, commas included, and swallows the key.
        If e.KeyChar = ChrW(Keys.Escape) Then
            'エスケープ入力が発生した場合、変更前の値を再度設定
            Text = Pub_Backup
            e.Handled = True
        ElseIf e.KeyChar = ChrW(Keys.Enter) Then
            If Pub_Enter Then
                FindForm().SelectNextControl(Me, Not sft, True, True, True)
            End If
            e.Handled = True
        ElseIf Numeric AndAlso Not Char.IsControl(e.KeyChar) Then
            '入力後の文字列が桁数の範囲に収まる数値でなければ受け付けない
            Dim after = Text.Remove(SelectionStart, SelectionLength).Insert(SelectionStart, e.KeyChar).Replace(",", "")
            ' The check runs on the text as it would be with the key placed at the caret over any
            ' selection; control keys such as Backspace skip it. With IntegerDigit 4, no minus and
            ' DecimalDigit 0 the pattern is ^\d{0,4}$, so "1280" plus "0" gives five digits and is
            ' refused; with MinusFormat and DecimalDigit 1 it is ^-?\d{0,4}(\.\d{0,1})?$, so
            ' "12.50" is refused.
            Dim pattern = String.Format("^{0}\d{{0,{1}}}{2}$", If(MinusFormat, "-?", ""), IntegerDigit,
                                        If(DecimalDigit > 0, "(\.\d{0," & DecimalDigit & "})?", ""))
            e.Handled = Not Regex.IsMatch(after, pattern)
        End If

        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnEnter(e As EventArgs)
        ' The backup is taken before the commas are removed below, so Escape brings back the
        ' formatted text.
        Pub_Backup = Text
        Pub_BackColor = BackColor
        BackColor = Pub_Color
        '編集中はカンマを外す
        If Numeric AndAlso CommaFormat Then
            Text = Text.Replace(",", "")
        End If
        MyBase.OnEnter(e)
    End Sub

    Protected Overrides Sub OnLeave(e As EventArgs)
        BackColor = Pub_BackColor
        ' An empty box stays empty instead of becoming 0; other text is parsed through Value and
        ' rewritten, e.g. "1280" with CommaFormat and DecimalDigit 2 becomes "1,280.00".
        If Numeric AndAlso Text <> String.Empty Then
            Text = FormatValue(Value, CommaFormat)
        End If
        MyBase.OnLeave(e)
    End Sub
#End Region

    Private Function FormatValue(v As Decimal, withComma As Boolean) As String
        ' "#,0" groups thousands and keeps at least one digit, so 0 shows as "0"; DecimalDigit
        ' zeros are added after the point, and the value is rounded to that many places.
        Dim fmt = If(withComma, "#,0", "0")
        If DecimalDigit > 0 Then
            fmt &= "." & New String("0"c, DecimalDigit)
        End If
        Return v.ToString(fmt)
    End Function
End Class
