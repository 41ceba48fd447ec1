' A DateTimePicker that paints a chosen background color while it has focus, moves focus on Enter
' (backwards with Shift), and on Escape restores the value it had when focus arrived. It can also
' show a blank field. To do that it swaps CustomFormat for a single space and keeps the previous
' format in _Custom. OnValueChanged and OnEnter put that saved format back. OnEnter records the
' entry value for both Escape and BeforeValue, so both reflect the most recent focus entry.
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' 日付コントロールの拡張クラス
''' </summary>
Public Class FocusDateTimePicker
    Inherits DateTimePicker

#Region "フィールド"
    Private Pub_Color As Color = Color.LightGreen
    Private Pub_Enter As Boolean = True
    Private Pub_Backup As Date
    Private BeforeValues As Date
#End Region

#Region "外部設定プロパティ"
    ''' <summary>
    ''' フォーカス取得時背景色
    ''' </summary>
    ''' <value>色設定値</value>
    ''' <returns>色設定値</returns>
    <Description("フォーカス取得時のバックグラウンドの色を指定します。")>
    Public Property FoucusColor() As Color
        Get
            Return Pub_Color
        End Get
        Set(Value As Color)
            Pub_Color = Value
        End Set
    End Property

    ''' <summary>
    ''' Enter押下時コントロール遷移
    ''' </summary>
    ''' <value>遷移を行うか</value>
    ''' <returns>遷移を行うか</returns>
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
    ''' 変更前の値を取得します。
    ''' </summary>
    ''' <returns>変更前の値</returns>
    <Description("変更する前の値を返却します。読み取り専用です。")>
    Public ReadOnly Property BeforeValue() As String
        Get
            ' The stored Date is implicitly converted to a String, using the current culture's
            ' date format.
            Return BeforeValues
        End Get
    End Property
#End Region

#Region "既存プロパティ上書き"
    ''' <summary>
    ''' チェックしているコントロール返却
    ''' </summary>
    ''' <value>なにもしない</value>
    ''' <returns>なにも返却しない</returns>
    <Description("RadioButtonの場合に、同一階層に配置されている他のコントロールでチェックされているコントロールを返却します。" &
                 "※RadioButton以外では互換性のためのプロパティとなり返却値は常にNothingになります。")>
    Public ReadOnly Property CheckObject As Object
        Get
            Return Nothing
        End Get
    End Property
#End Region

#Region "パブリックメソッド"
    ''' <summary>
    ''' Nothing設定用
    ''' </summary>
    Public Sub SetNothingValue()
        ' A single space as the format shows an empty field, but Value keeps its date. The
        ' format it replaces is kept to be shown again.
        If CustomFormat <> " " Then _Custom = CustomFormat
        CustomFormat = " "
        Invalidate()
    End Sub
#End Region

#Region "Control上書き"
    ''' <summary>
    ''' OnKeyPress制御
    ''' </summary>
    ''' <param name="e">KeyPress時イベント引数</param>
    Protected Overrides Sub OnKeyPress(e As System.Windows.Forms.KeyPressEventArgs)
        ' When Shift is held, SelectNextControl gets forward = False, so Shift+Enter moves to the
        ' previous control.
        Dim sft As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift

        ' Pub_Backup holds the value captured in OnEnter, so Escape undoes every change made since
        ' focus arrived.
        If e.KeyChar = ChrW(Keys.Escape) Then
            'エスケープ入力が発生した場合、変更前の値を再度設定
            Value = Pub_Backup
            e.Handled = True
        ElseIf e.KeyChar = ChrW(Keys.Enter) Then
            'Enterキー入力接続の指定確認
            If Pub_Enter = True Then
                'エンターキー入力にて次フォーカスへ遷移する
                FindForm().SelectNextControl(Me, Not sft, True, True, True)
            End If
            e.Handled = True
        End If

        ' This check is a separate If, so the KanjiMode character is suppressed whatever the
        ' earlier branches did.
        If e.KeyChar = ChrW(Keys.KanjiMode) Then
            '不要なキーイベントが認識されないようにする処理
            e.Handled = True
        End If

        ' The base handler still runs after the key is marked as handled, so KeyPress subscribers
        ' see Handled set to True.
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' 値が変更された場合に実行する処理
    ''' </summary>
    ''' <param name="eventargs">イベントの引数</param>
    Protected Overrides Sub OnValueChanged(eventargs As System.EventArgs)
        ' A value change while the field is blank brings the saved format back, so the new date
        ' becomes visible at once.
        If Format = DateTimePickerFormat.Custom AndAlso CustomFormat = " " Then
            CustomFormat = _Custom
            Invalidate()
        End If

        MyBase.OnValueChanged(eventargs)
    End Sub

    ''' <summary>
    ''' コントロール挿入完了時処理
    ''' </summary>
    ''' <param name="e">イベント引数</param>
    Protected Overrides Sub OnEnter(e As System.EventArgs)
        ' On entry a blank field gets its format back so the user edits a visible date. The
        ' repaint runs either way so the focus color is drawn.
        If Format = DateTimePickerFormat.Custom AndAlso CustomFormat = " " Then
            CustomFormat = _Custom
        End If
        Invalidate()

        '変更前の文字列を保持する
        Pub_Backup = Value
        BeforeValues = Value
        MyBase.OnEnter(e)
    End Sub

    ''' <summary>
    ''' OnLostFocus制御
    ''' </summary>
    ''' <param name="e">LostFocus時イベント引数</param>
    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        ' Repainting after focus leaves drops the focus color, because WndProc only fills it while
        ' Focused is true.
        Invalidate()
        MyBase.OnLostFocus(e)
    End Sub

    ''' <summary>
    ''' Wndプロシージャー制御
    ''' </summary>
    ''' <param name="m">メッセージ情報</param>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' For this message, WParam carries the device context to paint on. Returning without
        ' calling the base skips the default erase, so the fill stays visible.
        If m.Msg = WM_ERASEBKGND AndAlso Focused Then
            'フォーカス取得時の無条件再描画
            Using g As Graphics = Graphics.FromHdc(m.WParam)
                Using br As New SolidBrush(Pub_Color)
                    g.FillRectangle(br, ClientRectangle)
                    Return
                End Using
            End Using
        End If
        MyBase.WndProc(m)
    End Sub
#End Region

#Region "定数"
    Private WM_PASTE As Integer = &H302
    ''' <summary>
    ''' 20 decimal is 0x14, the Win32 WM_ERASEBKGND message.
    ''' </summary>
    Private Const WM_ERASEBKGND As Integer = 20
    Private _Custom As String = "yyyy年MM月dd日"
#End Region

#Region "コンストラクタ"
    Public Sub New()
        ' Field initializers run before this line, so the date pattern set in _Custom's
        ' declaration is replaced by whatever CustomFormat holds at construction.
        _Custom = CustomFormat
        Format = DateTimePickerFormat.Custom
    End Sub
#End Region
End Class
