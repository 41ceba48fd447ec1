Imports System.Reflection

''' <summary>
''' Runs the scan program's own ScanForm with this process's three arguments, as the program runs
''' it, then carries out the steps that SCAN_DRIVER_STEPS lists (comma-separated) on the UI thread:
''' enter and space (the keys: スナップショット or 切り出し保存, and やり直し), uncheck N (untick
''' box N, or all), stopstart (停止 / 開始), resolutions A;B;.. (the selected camera's list, as if
''' CameraInfo.dat had listed them, then reselected), picture PATH (PATH's picture in front of the camera
''' stand-in), resize W×H (the window), checks (prints the check boxes' places), wait. Before each step and at the end it prints the
''' status line and the state of the controls; message boxes are answered Yes and printed. Then it closes the form,
''' which prints the chosen camera and resolution. With SCAN_DRIVER_STEPS=echo it stands in for the
''' scan program that the menu starts: it writes its arguments to ScanDriverArgs.txt and prints
''' the camera and resolution that SCAN_DRIVER_CHOICE names (camera|resolution).
''' </summary>
Module ScanDriver
    Private form As Form
    Private steps As New Queue(Of String)

    Sub Main(args As String())
        Dim script = Environment.GetEnvironmentVariable("SCAN_DRIVER_STEPS")
        If script = "echo" Then
            IO.File.WriteAllLines("ScanDriverArgs.txt", args)
            For Each value In Environment.GetEnvironmentVariable("SCAN_DRIVER_CHOICE").Split("|"c)
                Console.WriteLine(value)
            Next
            Return
        End If
        For Each s In script.Split(","c)
            steps.Enqueue(s)
        Next
        Run()
    End Sub

    Private Sub Run()
        form = New DocumentScanForm.ScanForm
        Dim timer As New Timer With {.Interval = 700}
        AddHandler timer.Tick, AddressOf Tick
        timer.Start()
        Application.Run(form)
    End Sub

    Private Function Member(name As String) As Object
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim field = form.GetType().GetField(name, flags)
        If field IsNot Nothing Then Return field.GetValue(form)
        Return form.GetType().GetProperty(name, flags).GetValue(form)
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each open As Form In Application.OpenForms
            If open.GetType().Name = "MessageBoxForm" Then
                Console.WriteLine("MESSAGE " & CStr(open.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(open)).Replace(vbCrLf, " "))
                open.DialogResult = DialogResult.Yes
                Return
            End If
        Next
        Dim status = CType(Member("ToolStripStatusLabel1"), ToolStripStatusLabel).Text
        Dim start = CType(Member("btnStart"), Button)
        Dim camera = CType(Member("cmbCameraList"), ComboBox)
        Dim resolution = CType(Member("cmbResolutionList"), ComboBox)
        Console.WriteLine($"STATE {status}|{start.Text}|{start.Enabled}|{camera.Enabled}|{camera.SelectedItem}|{resolution.SelectedItem}|{CType(Member("checks"), List(Of CheckBox)).Count}")
        If steps.Count = 0 Then
            CType(sender, Timer).Stop()
            form.Close()
            Return
        End If
        Dim parts = steps.Dequeue().Split(" "c)
        Select Case parts(0)
            Case "enter", "space"
                Dim keyDown = form.GetType().GetMethod("ScanForm_KeyDown", BindingFlags.Instance Or BindingFlags.NonPublic)
                keyDown.Invoke(form, {form, New KeyEventArgs(If(parts(0) = "enter", Keys.Enter, Keys.Space))})
            Case "uncheck"
                Dim checks = CType(Member("checks"), List(Of CheckBox))
                For i = 0 To checks.Count - 1
                    If parts(1) = "all" OrElse parts(1) = i.ToString() Then checks(i).Checked = False
                Next
            Case "stopstart"
                start.PerformClick()
            Case "resolutions"
                CType(Member("cameraList"), Dictionary(Of String, List(Of String)))(CStr(camera.SelectedItem)) = parts(1).Split(";"c).ToList()
                form.GetType().GetMethod("cmbCameraList_SelectedIndexChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {camera, EventArgs.Empty})
                Console.WriteLine("RESOLUTIONS " & String.Join(";", resolution.Items.Cast(Of String)()))
            Case "picture"
                IO.File.Copy(parts(1), Environment.GetEnvironmentVariable("STUB_CAMERA_JPEG"), True)
            Case "resize"
                Dim size = parts(1).Split("×"c)
                form.Size = New Drawing.Size(CInt(size(0)), CInt(size(1)))
            Case "checks"
                Console.WriteLine("CHECKS " & String.Join(";", CType(Member("checks"), List(Of CheckBox)).Select(Function(c) $"{c.Left},{c.Top}")))
        End Select
    End Sub
End Module
