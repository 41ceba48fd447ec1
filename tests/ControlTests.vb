Imports System.ComponentModel

Public Class ControlTests
    ''' <summary>
    ''' Fills the three boxes and runs validation; the result pairs e.Cancel with the error text set
    ''' on the control itself.
    ''' </summary>
    Private Function Validate(control As DateInputControl, year As String, month As String, day As String) As (Cancel As Boolean, Message As String)
        control.txtYear.Text = year
        control.txtMonth.Text = month
        control.txtDay.Text = day
        Dim e As New CancelEventArgs
        CallPrivate(control, "OnValidating", e)
        Return (e.Cancel, control.ErrorProvider1.GetError(control))
    End Function

    <Fact>
    Public Sub DateInputRefusesDatesThatDoNotExist()
        Using control As New DateInputControl
            ' 2023 is not a leap year, so 29 Feb gets the leap-year message; 30 Feb and a
            ' two-digit year get the general one.
            Assert.Equal((True, "入力年はうるう年ではありません。"), Validate(control, "2023", "2", "29"))
            Assert.Equal((True, "正しい日付を入力してください。"), Validate(control, "2024", "2", "30"))
            Assert.Equal((True, "正しい日付を入力してください。"), Validate(control, "24", "2", "1"))
            ' A real date passes and DateValue holds it; all three blank also passes, leaving
            ' DateValue as Nothing.
            Assert.Equal((False, ""), Validate(control, "2024", "2", "29"))
            Assert.Equal(#2/29/2024#, control.DateValue.Value)
            Assert.Equal((False, ""), Validate(control, "", "", ""))
            Assert.Null(control.DateValue)
        End Using
    End Sub

    ''' <summary>
    ''' The caret is placed at the end so the key is appended; True means the key was accepted, i.e.
    ''' not handled.
    ''' </summary>
    Private Function Typed(box As FocusTextBox, text As String, key As Char) As Boolean
        box.Text = text
        box.SelectionStart = text.Length
        Dim e As New KeyPressEventArgs(key)
        CallPrivate(box, "OnKeyPress", e)
        Return Not e.Handled
    End Function

    <Fact>
    Public Sub FocusTextBoxValueAndNumericInput()
        Using box As New FocusTextBox With {.Numeric = True, .CommaFormat = True, .IntegerDigit = 4}
            ' An empty box reads as 0.
            Assert.Equal(0D, box.Value)
            ' The box has no focus, so the setter adds the comma.
            box.Value = 1280D
            Assert.Equal("1,280", box.Text)
            Assert.Equal(1280D, box.Value)
            ' With IntegerDigit 4, a fourth digit passes and a fifth is refused; letters, a minus
            ' and a point are refused while MinusFormat is off and DecimalDigit is 0.
            Assert.True(Typed(box, "128", "0"c))
            Assert.False(Typed(box, "1280", "0"c))
            Assert.False(Typed(box, "12", "a"c))
            Assert.False(Typed(box, "", "-"c))
            Assert.False(Typed(box, "12", "."c))
            ' After allowing minus and one decimal place, "-" and "12." pass but a second decimal
            ' digit is refused.
            box.MinusFormat = True
            box.DecimalDigit = 1
            Assert.True(Typed(box, "", "-"c))
            Assert.True(Typed(box, "12", "."c))
            Assert.False(Typed(box, "12.5", "0"c))
        End Using
        ' The date boxes refuse what no month or day can hold.
        Using control As New DateInputControl
            ' Month "31" is refused and "12" accepted; with month 2, day "30" is refused.
            Assert.False(Typed(control.txtMonth, "3", "1"c))
            Assert.True(Typed(control.txtMonth, "1", "2"c))
            control.txtMonth.Text = "2"
            Assert.False(Typed(control.txtDay, "3", "0"c))
        End Using
    End Sub

    <Fact>
    Public Sub DatePickerKeepsTheDesignedFormatAndShowsItAgainAfterABlank()
        Using picker As New FocusDateTimePicker
            ' The designed format must survive OnEnter, turn into " " for a blank value, and come
            ' back once the value changes.
            picker.CustomFormat = "yyyy/MM/dd"
            CallPrivate(picker, "OnEnter", EventArgs.Empty)
            Assert.Equal("yyyy/MM/dd", picker.CustomFormat)
            picker.SetNothingValue()
            Assert.Equal(" ", picker.CustomFormat)
            CallPrivate(picker, "OnValueChanged", EventArgs.Empty)
            Assert.Equal("yyyy/MM/dd", picker.CustomFormat)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomPictureBoxZoomsWithTheWheelAndDrags()
        ' The form is placed at the screen origin and shown, so the cursor position below maps to
        ' the box's centre.
        Using form As New Form With {.ClientSize = New Size(400, 300), .StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
            Dim box As New ZoomPictuerBox With {.Size = New Size(400, 300)}
            form.Controls.Add(box)
            form.Show()
            box.Image = New Bitmap(800, 600)
            ' An 800x600 image is fitted into the 400x300 box, filling the whole client area.
            Dim fitted = CType(GetPrivate(box, "drawRectangle"), Rectangle)
            Assert.Equal(New Rectangle(0, 0, 400, 300), fitted)
            Cursor.Position = form.PointToScreen(New Point(200, 150))
            Application.DoEvents()
            ' Two wheel notches at the centre grow 400x300 to 480x360; the zoom keeps the centre
            ' fixed, so the origin moves by half the growth, (480-400)/2 = 40 and (360-300)/2 =
            ' 30, to (-40,-30).
            CallPrivate(form, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 200, 150, 120))
            CallPrivate(form, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 200, 150, 120))
            Dim zoomed = CType(GetPrivate(box, "drawRectangle"), Rectangle)
            Assert.Equal(New Size(480, 360), zoomed.Size)
            Assert.Equal(New Point(-40, -30), zoomed.Location)
            ' A drag from (100,100) to (120,110) shifts the image by (20,10), so (-40,-30) becomes
            ' (-20,-20).
            CallPrivate(box, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
            CallPrivate(box, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 120, 110, 0))
            CallPrivate(box, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 120, 110, 0))
            Assert.Equal(New Point(-20, -20), CType(GetPrivate(box, "drawRectangle"), Rectangle).Location)
        End Using
    End Sub
End Class
