''' <summary>
''' Joins year, month and day fields into a nullable date: the getter formats them as year/month/day
''' and returns Nothing unless IsDate accepts that text, and the setter clears all three or fills
''' them. The KeyPress handlers use the caret position and current value to reject digits that would
''' form an impossible month or day, and the day handler also checks the month (second digit 1 after
''' 3 is refused for April, giving no 31). Minus and period are always refused. On Validating, a
''' non-empty field with a year below 999 or a rejected date shows an error and cancels, with its
''' own message for February 29; a valid date clears it.
''' </summary>
Public Class DateInputControl
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

    End Sub
    Public Property DateValue As Date?
        Get
            Dim d As String = String.Format("{0}/{1}/{2}", Me.txtYear.Value, Me.txtMonth.Value, Me.txtDay.Value)
            If IsDate(d) Then
                Return CDate(d)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Date?)
            If value Is Nothing Then
                txtYear.Text = String.Empty
                txtMonth.Text = String.Empty
                txtDay.Text = String.Empty
            Else
                txtYear.Value = Year(value)
                txtMonth.Value = Month(value)
                txtDay.Value = DateAndTime.Day(value)
            End If
        End Set
    End Property

    Private Sub txtMonth_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtMonth.KeyPress

        If Char.IsDigit(e.KeyChar) Then
            If txtMonth.SelectionStart = 1 Then
                If txtMonth.Value > 1 Then
                    e.Handled = True
                    Return
                End If


                If txtMonth.Value = 1 AndAlso e.KeyChar <> "0" AndAlso e.KeyChar <> "1" AndAlso e.KeyChar <> "2" Then
                    e.Handled = True
                    Return
                End If

            ElseIf txtMonth.SelectionStart = 0 Then
                If 0 < txtMonth.Value AndAlso txtMonth.Value < 3 AndAlso e.KeyChar <> "1" Then
                    e.Handled = True
                    Return
                End If

                If txtMonth.Value > 2 Then
                    e.Handled = True
                    Return
                End If
            End If


        ElseIf e.KeyChar = "-" OrElse e.KeyChar = "." Then
            e.Handled = True

        End If
    End Sub

    Private Sub txtDay_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDay.KeyPress
        If Char.IsDigit(e.KeyChar) Then
            If txtDay.SelectionStart = 1 Then
                If txtDay.Value > 3 Then
                    e.Handled = True
                    Return
                End If
                If txtDay.Value = 3 AndAlso e.KeyChar <> "0" AndAlso e.KeyChar <> "1" Then
                    e.Handled = True
                    Return
                End If
                '月末の桁数チェック
                Select Case txtMonth.Value
                    Case 2
                        If txtDay.Value = 3 Then
                            e.Handled = True
                            Return
                        End If
                    ' 30-day months end at 30.
                    Case 4, 6, 9, 11
                        If txtDay.Value = 3 AndAlso e.KeyChar <> "0" Then
                            e.Handled = True
                            Return
                        End If
                End Select


            ElseIf txtDay.SelectionStart = 0 Then
                If txtDay.Value > 1 AndAlso e.KeyChar <> "1" AndAlso e.KeyChar <> "2" Then
                    e.Handled = True
                    Return
                End If

                If txtDay.Value = 1 AndAlso e.KeyChar <> "1" AndAlso e.KeyChar <> "2" AndAlso e.KeyChar <> "3" Then
                    e.Handled = True
                    Return
                End If
                If txtDay.Value = 1 AndAlso e.KeyChar = "3" Then
                    Select Case txtMonth.Value
                        Case 1, 3, 5, 7, 8, 10, 12
                        Case Else
                            e.Handled = True
                            Return
                    End Select

                End If
            End If

        ElseIf e.KeyChar = "-" OrElse e.KeyChar = "." Then
            e.Handled = True

        End If
    End Sub

    Private Sub DateInputControl_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        If txtYear.Text <> String.Empty OrElse txtMonth.Text <> String.Empty OrElse txtDay.Text <> String.Empty Then
            If txtYear.Value < 999 Then
                '西暦３ケタ未満
                Me.ErrorProvider1.SetIconAlignment(Me, ErrorIconAlignment.TopLeft)
                Me.ErrorProvider1.SetError(Me, "正しい日付を入力してください。")
                e.Cancel = True
                Return
            End If
            If Not DateValue.HasValue Then
                'うるう年チェック
                If txtMonth.Value = 2 AndAlso txtDay.Value = 29 Then
                    '２月２９日
                    Me.ErrorProvider1.SetIconAlignment(Me, ErrorIconAlignment.TopLeft)
                    Me.ErrorProvider1.SetError(Me, "入力年はうるう年ではありません。")
                    e.Cancel = True
                    Exit Sub
                End If

                Me.ErrorProvider1.SetIconAlignment(Me, ErrorIconAlignment.TopLeft)
                Me.ErrorProvider1.SetError(Me, "正しい日付を入力してください。")
                e.Cancel = True
                Exit Sub
            Else
                Me.ErrorProvider1.Clear()
            End If
        End If
    End Sub
End Class
