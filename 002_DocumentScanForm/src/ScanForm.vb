' Drives a document camera: on load it reads a camera name, a resolution and an output folder from
' the command line, loads an external scanning module, and calls a native CameraInfo export that
' writes CameraInfo.dat, which is parsed into a camera-to-resolutions map for the two combo boxes.
' Start opens an OpenCV VideoCapture, and a BackgroundWorker grabs frames into the shared _frame
' Mat, which ProgressChanged draws letterboxed with the offsets computed by setsize. SnapShot
' switches on the picture box SizeMode: Normal is live preview, so it freezes a frame and asks the
' module for document areas, shown as checkboxes and red outlines; Zoom is a shown still, so it
' cuts the checked areas into the output folder and resumes preview. Anything that touches or
' disposes _capture or _frame must first wait on workerStopped, since the worker uses both. On
' close, the chosen camera and resolution are written to the console.
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.IO
Imports OpenCvSharp
Imports OpenCvSharp.Extensions
Imports Point = System.Drawing.Point
Imports Size = System.Drawing.Size
Imports System.Runtime.InteropServices
Imports System.Text

Public Class ScanForm
    ''' <summary>
    ''' Keys are camera names from CameraInfo.dat, and values are that camera's resolutions as "W×H"
    ''' strings, without duplicates and in file order.
    ''' </summary>
    Private cameraList As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Set when loading fails, so that Closed does not read the combo selections.
    ''' </summary>
    Private isLoadErr As Boolean = False

    ''' <summary>選択しているカメラ名</summary>
    Public Property UseCameraName As String = ""
    ''' <summary> 選択している解像度 </summary>
    Public Property UseResolution As String = ""
    ''' <summary> 出力先パス </summary>
    Public Property OutputPath As String = ""

    ''' <summary>
    ''' 32-byte key, passed only to GetOutsideDllInstance together with the module file name and the
    ''' 16-byte IV below.
    ''' </summary>
    Dim Dec_Key() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0,
&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

    Dim Dec_IV() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0,
&H0, &H0}

    ''' <summary>
    ''' Shared module instance created in Load; SetImage and ImageCut drive it only by property and
    ''' method names through OutsideDllClass.
    ''' </summary>
    Private Shared scanModule As OutsideDllClass.OutsideDellInstanceData

    ''' <summary>
    ''' The same export comes from a 32-bit and a 64-bit library; Load picks one by IntPtr.Size.
    ''' </summary>
    <DllImport("GCI32.dll", EntryPoint:="CameraInfo")>
    Private Shared Function CameraInfo32() As Integer
    End Function
    <DllImport("GCI.dll", EntryPoint:="CameraInfo")>
    Private Shared Function CameraInfo() As Integer
    End Function
    Private Sub ScanForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            '必須option指定
            If Environment.GetCommandLineArgs.Count <> 4 Then
                End
            End If

            '書類カメラ名
            Me.UseCameraName = Environment.GetCommandLineArgs(1)
            ' Matched later against the resolution list with FindString, in the list's "W×H" form,
            ' e.g. "1920×1080".
            Me.UseResolution = Environment.GetCommandLineArgs(2)
            '出力先パス
            If Not Directory.Exists(Environment.GetCommandLineArgs(3)) Then
                End
            End If
            Me.OutputPath = Environment.GetCommandLineArgs(3)
            '切り出しクラス初期化
            Try
                '******************************************
                'それぞれの環境で作成したフォルダ/クラス名に変更してください
                scanModule = OutsideDllClass.GetOutsideDllInstance("DocumentScanForm.DS.vvv", Dec_Key, Dec_IV, "DocumentScan", "DocumentScanClass")
            Catch ex As Exception
                End
            End Try
            ' Hidden while camera data is gathered; only a successful load reaches Visible = True
            ' below, and every failure path closes the form.
            Me.Visible = False

            'Camera情報取得
            If IO.File.Exists("CameraInfo.dat") Then
                IO.File.Delete("CameraInfo.dat")
            End If
            Dim cameraResult As Integer
            If IntPtr.Size = 4 Then
                cameraResult = CameraInfo32()
            Else
                cameraResult = CameraInfo()
            End If

            ' Results 1 to 3 close the form; any other value goes on to read the file, and a
            ' missing file makes StreamReader throw into the outer Catch.
            Select Case cameraResult
                'COM初期化失敗
                Case 1
                    isLoadErr = True
                    MessageBox.Show(Me, "カメラ情報取得時にエラーが発生しました。やり直してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                    Exit Sub
                    'COM初期化失敗
                Case 2
                    isLoadErr = True
                    MessageBox.Show(Me, "カメラ情報取得時にCOMの初期化に失敗しました。やり直してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                    Exit Sub
                    'カメラ情報取得失敗
                Case 3
                    isLoadErr = True
                    MessageBox.Show(Me, "接続しているカメラが見つかりませんでした。カメラを接続してから起動してください。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Me.Close()
                    Exit Sub

            End Select

            '取得した情報を使う
            Dim readData As String
            Using sr As New StreamReader("CameraInfo.dat", System.Text.Encoding.UTF8)
                readData = sr.ReadToEnd()
            End Using
            If File.Exists("CameraInfo.dat") Then
                Threading.Thread.Sleep(100)
                File.Delete("CameraInfo.dat")
            End If
            Dim CameraName As String = ""
            Dim resolutions As List(Of String)
            ' Splits on CR, so every piece after the first starts with LF. A piece containing both
            ' "|" and "/" is a resolution "W/H|n"; any other piece names a camera. For example,
            ' "\n640/480|30" becomes "640×480" because 30 > 9, while "640/480|5" is dropped.
            For Each line In readData.Split(vbCr)
                If line.IndexOf("|") <> -1 AndAlso line.IndexOf("/") <> -1 Then
                    Dim resolutionWithNoOf = line.Split("|"c)
                    If resolutionWithNoOf.Length = 2 AndAlso CInt(resolutionWithNoOf(1).Replace(" ", "")) > 9 Then
                        Dim resolution As String = resolutionWithNoOf(0).Replace("/", "×").Replace(vbLf, "")
                        If Not resolutions.Contains(resolution) Then
                            resolutions.Add(resolution)
                        End If
                    End If
                Else
                    ' A piece that is only LF is a blank line and is skipped. Any other piece
                    ' stores the previous camera and starts a new list; a repeated camera name
                    ' makes Dictionary.Add throw into the outer Catch.
                    If line <> vbLf Then
                        If CameraName <> "" Then
                            cameraList.Add(CameraName, resolutions)
                        End If
                        CameraName = line.Trim
                        resolutions = New List(Of String)
                    End If
                End If
            Next
            ' Stores the last camera, which no later name line flushes.
            If CameraName <> "" Then
                cameraList.Add(CameraName, resolutions)
            End If


            ' The combo index is later given to VideoCapture as the device index, so the order of
            ' cameras in the file decides which device opens.
            Me.cmbCameraList.Items.Clear()
            For Each Kvp In cameraList
                Me.cmbCameraList.Items.Add(Kvp.Key)
            Next

            ' Setting the selection raises cmbCameraList_SelectedIndexChanged synchronously, which
            ' fills the resolution list before it is searched below.
            If Me.UseCameraName <> String.Empty Then
                If cameraList.ContainsKey(Me.UseCameraName) Then
                    Me.cmbCameraList.SelectedItem = Me.UseCameraName
                Else
                    Me.cmbCameraList.SelectedIndex = 0
                End If
            Else
                Me.cmbCameraList.SelectedIndex = 0
            End If


            Application.DoEvents()

            ' The preview starts by itself only when the resolution argument is found in the list;
            ' otherwise the user picks one and presses Start.
            If UseResolution <> "" Then
                ' FindString returns the first item that begins with the text, ignoring case;
                ' items are ordered largest area first.
                Dim index As Integer = cmbResolutionList.FindString(UseResolution)
                If index <> -1 Then
                    cmbResolutionList.SelectedIndex = index

                    Me.btnStart.Enabled = True

                    Me.ActiveControl = gpbSnapShot
                    Start()

                End If

            End If

            Me.Visible = True

        Catch ex As Exception
            ' Any exception during load lands here, shows its message and closes the form;
            ' isLoadErr keeps Closed from saving selections.
            isLoadErr = True
            MessageBox.Show("起動時にエラーが発生しました。やり直してください。" & vbCrLf &
                        ex.Message, "起動時エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()


        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the resolution list for the chosen camera, ordered by pixel area with the largest
    ''' first, and disables Start until one is picked. For example, 1920×1080 (2073600) is listed
    ''' before 640×480 (307200).
    ''' </summary>
    Private Sub cmbCameraList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCameraList.SelectedIndexChanged
        '解像度選択肢更新
        Me.cmbResolutionList.Items.Clear()
        Me.cmbResolutionList.SelectedIndex = -1
        btnStart.Enabled = False
        Dim order As New Dictionary(Of Integer, Double)
        For i As Integer = 0 To Me.cameraList(CStr(Me.cmbCameraList.SelectedItem)).Count - 1
            Dim widthHeight = Me.cameraList(CStr(Me.cmbCameraList.SelectedItem))(i).Split("×"c)
            order.Add(i, CInt(CDbl(widthHeight(0)) * CInt(widthHeight(1))))
        Next

        For Each Kvp In From x In order Order By x.Value Descending
            Me.cmbResolutionList.Items.Add(Me.cameraList(CStr(Me.cmbCameraList.SelectedItem))(Kvp.Key))
        Next

    End Sub

    ''' <summary>
    ''' The button caption holds the state: "開始(&amp;S)" means stopped, and any other caption means
    ''' running.
    ''' </summary>
    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        If btnStart.Text = "開始(&S)" Then
            Start()
            Me.ActiveControl = gpbSnapShot
        Else
            ' Stopping disposes the capture, so the next Start opens the device again with
            ' whatever camera and resolution are selected then.
            isDrawPolygon = False
            AllObjectDispose()
            btnStart.Text = "開始(&S)"
            cmbCameraList.Enabled = True
            cmbResolutionList.Enabled = True
            gpbSnapShot.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' gpbSnapShot is enabled in Finally, so it is enabled even when CameraOn throws.
    ''' </summary>
    Private Sub Start()
        btnStart.Text = "停止(&S)"
        cmbCameraList.Enabled = False
        cmbResolutionList.Enabled = False

        Try
            CameraOn()
        Catch ex As Exception
            Throw ex
        Finally
            gpbSnapShot.Enabled = True

        End Try
    End Sub
    ''' <summary>
    ''' Waits for the worker before disposing the capture, frame, bitmap, graphics and shown still.
    ''' With isClose it also disposes the worker and its event, so that call must come last; only
    ''' Closed makes it.
    ''' </summary>
    Private Sub AllObjectDispose(Optional isClose As Boolean = False)
        If previewWorker.IsBusy Then
            previewWorker.CancelAsync()
        End If
        ' Waits until the worker has seen the cancellation and left its grab and decode, before
        ' _capture and _frame, which DoWork uses, are disposed.
        workerStopped.WaitOne()

        If _capture IsNot Nothing Then
            _capture.Dispose()
        End If
        _capture = Nothing

        If _bmp IsNot Nothing Then
            _bmp.Dispose()
        End If
        _bmp = Nothing

        If _frame IsNot Nothing Then
            _frame.Dispose()
        End If
        _frame = Nothing

        If _graphic IsNot Nothing Then
            _graphic.Dispose()
        End If
        _graphic = Nothing


        If picOriginImage.Image IsNot Nothing Then
            picOriginImage.Image.Dispose()
        End If

        picOriginImage.Image = Nothing

        ClearImageCutInfo()

        Threading.Thread.Sleep(100)
        If isClose Then
            previewWorker.Dispose()
            previewWorker = Nothing
            workerStopped.Dispose()
        End If

        GC.Collect()
    End Sub

    ''' <summary>
    ''' Opened once per Start and kept open across snapshots and restarts until AllObjectDispose.
    ''' </summary>
    Private _capture As VideoCapture
    ''' <summary>
    ''' Frame buffer written by the worker and read by the draw, snapshot and cut steps.
    ''' </summary>
    Private _frame As Mat

    ''' <summary>
    ''' Created over _frame.Data with _frame's stride, so it shares _frame's memory and is disposed
    ''' alongside it; SetImage sends its Size to the module.
    ''' </summary>
    Private _bmp As Bitmap
    ''' <summary>
    ''' Taken with CreateGraphics for the preview; it is recreated on resize and disposed when a
    ''' still is shown.
    ''' </summary>
    Private _graphic As Graphics
    Private WithEvents previewWorker As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    ''' <summary>Set while previewWorker is not using _capture and _frame.</summary>
    Private workerStopped As New Threading.ManualResetEvent(True)
    ''' <summary>
    ''' xH and yH are the letterbox offsets, drawWidth and drawHeight the drawn size, and
    ''' imageRatio the image-to-screen scale set by setsize.
    ''' </summary>
    Private xH As Integer, yH As Integer, drawWidth As Integer, drawHeight As Integer, imageRatio As Double
    Private _frame2 As Mat

    Private boxs As New List(Of Rectangle)
    ''' <summary>
    ''' Four corners per detected area in image pixels, indexed by a checkbox's Name; Paint and the
    ''' resize handler scale them to the screen.
    ''' </summary>
    Private cutboxs As New List(Of Point())
    Private boxRotate As New List(Of Integer)
    ''' <summary>
    ''' One checkbox per area: Name is its position in display order, and Tag is its index in area,
    ''' which ImageCut passes to the module.
    ''' </summary>
    Private checks As New List(Of CheckBox)
    Private area As List(Of Rectangle)
    Private cutArea As List(Of Point2f())
    ''' <summary>
    ''' Gates the outline drawing in Paint.
    ''' </summary>
    Private isDrawPolygon As Boolean = False

    Private m_pen As Pen = New Pen(Color.Red, 2.0F)
    ''' <summary>
    ''' The first call opens the device at the chosen resolution; later calls reuse the open capture
    ''' and only clear the still and the areas. Both paths recreate _graphic, recompute the
    ''' letterbox and restart the worker.
    ''' </summary>
    Private Sub CameraOn()
        'Capture open
        If _capture Is Nothing Then
            _capture = New VideoCapture(Me.cmbCameraList.SelectedIndex)
            If Not _capture.IsOpened() Then
                MessageBox.Show("camera was not found!")
                Return
            End If

            '取得解像度
            Dim widthHeight = Me.cmbResolutionList.SelectedItem.ToString.Split("×"c)
            ' Implicit String-to-Double conversion, e.g. "1280×720" gives 1280 and 720.
            Dim width As Double = widthHeight(0)
            Dim height As Double = widthHeight(1)
            ' カメラからキャプチャ開始
            _capture.Set(VideoCaptureProperties.FrameWidth, width)
            _capture.Set(VideoCaptureProperties.FrameHeight, height)
            _capture.FourCC = "MJPG"

            ' Bitmap に変換してキャプチャ画像を再表示
            _frame = New Mat(CInt(height), CInt(width), MatType.CV_8UC3)
            _bmp = New Bitmap(_frame.Cols, _frame.Rows, CInt(_frame.Step()), PixelFormat.Format24bppRgb, _frame.Data)
            Me.picOriginImage.SizeMode = PictureBoxSizeMode.Normal

        Else
            If picOriginImage.Image IsNot Nothing Then
                picOriginImage.Image.Dispose()
            End If
            picOriginImage.Image = Nothing
            Me.picOriginImage.SizeMode = PictureBoxSizeMode.Normal
            ClearImageCutInfo()
        End If

        _graphic = Me.picOriginImage.CreateGraphics

        setsize()
        ' Cleared before the worker starts, so a WaitOne that follows blocks until the worker's
        ' Finally sets it.
        workerStopped.Reset()
        previewWorker.RunWorkerAsync()
    End Sub
    Private Sub previewWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles previewWorker.DoWork
        Try
            ' One grab and decode per pass, then ReportProgress hands drawing to the UI thread;
            ' the 100 ms sleep caps the preview at about ten updates per second.
            Do Until previewWorker.CancellationPending
                _capture.Grab()
                ' Decodes the grabbed frame into the existing _frame through OpenCvSharp's native
                ' binding of operator >>.
                NativeMethods.videoio_VideoCapture_operatorRightShift_Mat(_capture.CvPtr, _frame.CvPtr)
                previewWorker.ReportProgress(0)

                Threading.Thread.Sleep(100)
            Loop
        Finally
            workerStopped.Set()
        End Try
    End Sub

    Private Sub previewWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles previewWorker.ProgressChanged
        Try

            If _bmp IsNot Nothing AndAlso _graphic IsNot Nothing Then
                ' This runs on the UI thread and draws straight onto the picture box, bypassing
                ' Paint, so the preview is not kept across repaints. Mono's libgdiplus draws
                ' nothing for a 24bpp bitmap on outside memory such as _bmp, so a copy is drawn.
                Using frameImage = BitmapConverter.ToBitmap(_frame)
                    _graphic.DrawImage(frameImage, xH, yH, drawWidth, drawHeight)
                End Using
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With areas shown, the letterbox is recomputed and each checkbox is moved to the first corner
    ''' of its outline. In live preview, a new Graphics is taken for the new size.
    ''' </summary>
    Private Sub picOriginImage_SizeChanged(sender As Object, e As EventArgs) Handles picOriginImage.SizeChanged
        If _frame IsNot Nothing Then

            If picOriginImage.Controls.Count <> 0 Then
                setsize()

                For Each chk As CheckBox In picOriginImage.Controls
                    Dim point = cutboxs(CInt(chk.Name))(0)
                    chk.Location = New Point(CInt(point.X * imageRatio + xH), CInt(point.Y * imageRatio + yH))
                Next
            Else
                _graphic.Dispose()
                _graphic = Me.picOriginImage.CreateGraphics
                setsize()
                picOriginImage.Invalidate()

            End If
        End If
    End Sub


    ''' <summary>
    ''' Fits the frame into the picture box keeping its aspect ratio and centres it. Example: a
    ''' 640×480 box and a 1920×1080 frame give xd 0.333 and yd 0.444, so imageRatio is 0.333, the
    ''' drawn size 640×360, xH 0 and yH 60. Requires _frame to be set.
    ''' </summary>
    Private Sub setsize()

        Dim xd As Double = CDbl(Me.picOriginImage.Size.Width) / CDbl(_frame.Cols)
        Dim yd As Double = CDbl(Me.picOriginImage.Size.Height) / CDbl(_frame.Rows)
        imageRatio = Math.Min(xd, yd)
        drawWidth = CInt(_frame.Cols * imageRatio)
        drawHeight = CInt(_frame.Rows * imageRatio)
        xH = CInt((Me.picOriginImage.Size.Width - drawWidth) / 2)
        yH = CInt((Me.picOriginImage.Size.Height - drawHeight) / 2)
    End Sub

    Private Sub btnSnapShot_Click(sender As Object, e As EventArgs) Handles btnSnapShot.Click
        SnapShot()

    End Sub

    Private Sub SnapShot()
        previewWorker.CancelAsync()
        ' The worker must be done with _capture and _frame before they are read here.
        workerStopped.WaitOne()
        ' Only the live preview takes a new frame; a shown still keeps the frame its areas
        ' were picked on, for cutting.
        If Me.picOriginImage.SizeMode = PictureBoxSizeMode.Normal Then _capture.Read(_frame)

        ' An empty frame changes nothing, and the preview stays stopped.
        If Not _frame.Empty Then
            If Me.picOriginImage.SizeMode = PictureBoxSizeMode.Normal Then '撮影
                _graphic.Dispose()
                ' Zoom scales and centres the still with the same ratio and offsets that setsize
                ' computed, so the checkboxes and outlines line up with it.
                picOriginImage.SizeMode = PictureBoxSizeMode.Zoom
                ' Clone detaches the shown image from the temporary bitmap that Using disposes.
                Using still = BitmapConverter.ToBitmap(_frame)
                    picOriginImage.Image = still.Clone
                End Using
                ' Detection gets its own copy, while _frame keeps the frozen frame for cutting.
                Using still = _frame.Clone
                    SetImage(still)
                End Using
                btnSnapShot.Text = "切り出し保存" & vbCrLf & "[ENTER]"
                btnRestart.Enabled = True

            ElseIf Me.picOriginImage.SizeMode = PictureBoxSizeMode.Zoom Then '切り出し
                isDrawPolygon = False
                Dim count As Integer = 0
                ' With nothing checked, index -1 asks the module to save the whole image after the
                ' user confirms.
                If Me.checks.Where(Function(x) x.Checked).Count = 0 Then
                    If MessageBox.Show("切り出し領域が選択されていませんので全体を保存します。" & vbCrLf &
                                   "よろしいですか？", "領域未選択", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Call ImageCut(-1, True)
                        count += 1
                    Else
                        Exit Sub

                    End If
                Else

                    For Each chk As CheckBox In Me.checks.Where(Function(x) x.Checked).OrderBy(Function(x) x.Name)
                        Call ImageCut(CInt(chk.Tag), True)
                        count += 1
                    Next
                End If

                ToolStripStatusLabel1.Text = String.Format("{0}枚の証票を保存フォルダーに保存しました。", count)

                btnSnapShot.Text = "スナップショット" & vbCrLf & "[ENTER]"
                btnRestart.Enabled = False
                ' Resumes the live preview with the still and the areas cleared.
                CameraOn()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Handlers are detached before each checkbox is disposed; the lists are emptied so that Name
    ''' and Tag indexes start again from 0.
    ''' </summary>
    Private Sub ClearImageCutInfo()
        For Each chk As CheckBox In checks
            RemoveHandler chk.Enter, AddressOf CheckBox_Enter
            RemoveHandler chk.KeyDown, AddressOf CheckBox_KeyDown
            chk.Dispose()
        Next
        picOriginImage.Controls.Clear()
        checks.Clear()
        boxs.Clear()
        cutboxs.Clear()
        boxRotate.Clear()
    End Sub
    ''' <summary>
    ''' Sends the frame size to the module and runs GetImageArea. On success, area holds bounding
    ''' rectangles and cutArea four corners relative to each rectangle. On failure or an exception,
    ''' no areas exist and the user can only save the whole frame.
    ''' </summary>
    Private Sub SetImage(matOrgin As Mat)
        Try
            ClearImageCutInfo()
            OutsideDllClass.SetProperty(scanModule, "currentImageSize", _bmp.Size)
            If Not CBool(OutsideDllClass.DoMethod(scanModule, "GetImageArea", matOrgin)) Then
                ToolStripStatusLabel1.Text = "証票を認識できませんでした。"
                Me.Update()
                Me.Activate()
            Else
                area = OutsideDllClass.GetProperty(scanModule, "area")
                cutArea = OutsideDllClass.GetProperty(scanModule, "cutArea")
                ToolStripStatusLabel1.Text = String.Format("{0}枚の証票を認識しました。", cutArea.Count)


                SetAreaDraw()
                isDrawPolygon = True
                If checks IsNot Nothing AndAlso checks.Count <> 0 Then
                    ' Focus goes to the first checkbox so that keyboard use starts on the first
                    ' area.
                    checks(0).Select()
                End If
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "証票の認識時にエラーが発生しました。" & ex.Message
            Me.Update()
            Me.Activate()
        End Try
    End Sub
    ''' <summary>
    ''' Sorts by 300-pixel X bands and then again by 300-pixel Y bands; because OrderBy is stable,
    ''' the Y band leads. For example, a rectangle at (700,100) comes before one at (100,650).
    ''' </summary>
    Private Sub SetAreaDraw()

        Dim CheckCount As Integer = 0

        For Each rectImage In area.OrderBy(Function(x) CInt(x.X / 300)).OrderBy(Function(x) CInt(x.Y / 300))
            Dim chk As New CheckBox With {.Checked = True, .AutoSize = False, .Size = New Size(15, 15), .CheckAlign = ContentAlignment.MiddleCenter, .Name = CStr(CheckCount), .Tag = area.IndexOf(rectImage)}
            AddHandler chk.Enter, AddressOf CheckBox_Enter
            AddHandler chk.KeyDown, AddressOf CheckBox_KeyDown
            Dim index = area.IndexOf(rectImage)
            ' The checkbox sits on the area's first corner in screen terms, image point ×
            ' imageRatio + offset. With ratio 0.333 and yH 60, the corner (300,300) maps to
            ' (100,160).
            chk.Location = New Point(CInt((rectImage.X + cutArea(index)(0).X) * imageRatio + xH), CInt((rectImage.Y + cutArea(index)(0).Y) * imageRatio + yH))
            picOriginImage.Controls.Add(chk)
            checks.Add(chk)

            ' Corners become absolute image pixels by adding each relative cutArea point to its
            ' rectangle's origin.
            Dim cutPointArray() As Point = {New Point(CInt(rectImage.X + cutArea(index)(0).X), CInt(rectImage.Y + cutArea(index)(0).Y)),
                New Point(CInt(rectImage.X + cutArea(index)(1).X), CInt(rectImage.Y + cutArea(index)(1).Y)),
                New Point(CInt(rectImage.X + cutArea(index)(2).X), CInt(rectImage.Y + cutArea(index)(2).Y)),
                New Point(CInt(rectImage.X + cutArea(index)(3).X), CInt(rectImage.Y + cutArea(index)(3).Y))}

            cutboxs.Add(cutPointArray)
            boxRotate.Add(0)
            CheckCount += 1
        Next

    End Sub

    Private Sub CheckBox_Enter(sender As Object, e As EventArgs)

    End Sub
    Private Sub CheckBox_KeyDown(sender As Object, e As KeyEventArgs)

    End Sub
    ''' <summary>
    ''' Draws each area outline scaled with the current ratio and offsets, so outlines follow
    ''' resizes; nothing is drawn unless isDrawPolygon is set.
    ''' </summary>
    Private Sub picOriginImage_Paint(sender As Object, e As PaintEventArgs) Handles picOriginImage.Paint
        Try


            If isDrawPolygon Then
                For i As Integer = 0 To cutboxs.Count - 1
                    Dim rectArray() As Point = cutboxs(i)

                    Dim pntArray(3) As Point
                    pntArray(0) = New Point(CInt(xH + rectArray(0).X * imageRatio), CInt(yH + rectArray(0).Y * imageRatio))
                    pntArray(1) = New Point(CInt(xH + rectArray(1).X * imageRatio), CInt(yH + rectArray(1).Y * imageRatio))
                    pntArray(2) = New Point(CInt(xH + rectArray(2).X * imageRatio), CInt(yH + rectArray(2).Y * imageRatio))
                    pntArray(3) = New Point(CInt(xH + rectArray(3).X * imageRatio), CInt(yH + rectArray(3).Y * imageRatio))
                    e.Graphics.DrawPolygon(m_pen, pntArray)
                Next

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The module cuts from _frame, the frozen frame; no is an index in area, or -1 for the whole
    ''' image, and the result is written to OutputPath.
    ''' </summary>
    Private Sub ImageCut(no As Integer, isWrite As Boolean)
        OutsideDllClass.DoMethod(scanModule, "ImageCut", _frame, no, isWrite, OutputPath)


    End Sub
    ''' <summary>
    ''' Values 1 to 3 are clockwise quarter turns. RotateFlip works on the given image itself, and
    ''' that same object is returned.
    ''' </summary>
    Private Function ImageRotate(ByVal img As Image, ByVal rotate As Integer) As Image
        Select Case rotate
            Case 0
                Return img
            Case 1
                img.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 2
                img.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 3
                img.RotateFlip(RotateFlipType.Rotate270FlipNone)
            Case Else
                img.RotateFlip(RotateFlipType.RotateNoneFlipNone)

        End Select
        Return img
    End Function

    ''' <summary>
    ''' Saves the current selections unless loading failed, then releases everything, including the
    ''' worker.
    ''' </summary>
    Private Sub ScanForm_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed

        If Not isLoadErr Then

            Me.UseCameraName = CStr(cmbCameraList.SelectedItem)
            Me.UseResolution = CStr(cmbResolutionList.SelectedItem)
        End If
        AllObjectDispose(True)

    End Sub

    Private Sub cmbResolutionList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbResolutionList.SelectedIndexChanged
        If Not btnStart.Enabled Then
            btnStart.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Discards the still and its areas and resumes preview on the open capture.
    ''' </summary>
    Private Sub btnRestart_Click(sender As Object, e As EventArgs) Handles btnRestart.Click
        Restart()

    End Sub
    Private Sub Restart()
        ToolStripStatusLabel1.Text = "撮影した画像は使用しませんでした。"
        isDrawPolygon = False
        btnSnapShot.Text = "スナップショット" & vbCrLf & "[ENTER]"
        btnRestart.Enabled = False
        CameraOn()

    End Sub

    ''' <summary>
    ''' Enter snapshots or cuts, and Space discards the still, each only while its button is
    ''' enabled. BeginInvoke runs the action after this key handler returns.
    ''' </summary>
    Private Sub ScanForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.Enter AndAlso Me.btnSnapShot.Enabled Then
            Me.BeginInvoke(New MethodInvoker(AddressOf SnapShot))
            e.Handled = True

        ElseIf e.KeyData = Keys.Space AndAlso Me.btnRestart.Enabled Then
            Me.BeginInvoke(New MethodInvoker(AddressOf Restart))
            e.Handled = True

        End If

    End Sub

    ''' <summary>
    ''' Writes the camera and then the resolution to standard output, one per line.
    ''' </summary>
    Private Sub ScanForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Console.WriteLine(Me.UseCameraName)
        Console.WriteLine(Me.UseResolution)

    End Sub
End Class
