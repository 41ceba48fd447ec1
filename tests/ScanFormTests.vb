''' <summary>
''' Drives ScanForm in a child Mono process through ScanDriver, which carries out a comma-separated
''' list of steps, prints a STATE line before each step and at the end, then prints the chosen
''' camera and resolution. Scan builds that child's environment, with libgcicamera.so preloaded and
''' STUB_CAMERA_JPEG naming the picture, and returns the printed lines; Saved loads the saved files
''' in name order. The tests read status text, button states and check-box counts from the STATE
''' lines, and size, brightness and number from the saved images.
''' </summary>
Public Class ScanFormTests
    Private Const Camera As String = "Stand-in Document Camera"
    Private Shared ReadOnly Driver As String = Path.Combine(OutputFolder, "ScanDriver.exe")

    ''' <summary>Runs ScanForm through the driver with the camera stand-in; returns the lines it printed.</summary>
    Private Function Scan(steps As String, output As String, Optional resolution As String = "1280×720",
                          Optional picture As String = Nothing) As List(Of String)
        ' MONO_IOMAP=all lets backslash paths resolve on this file system. If only replaces
        ' Nothing, so passing an empty picture keeps STUB_CAMERA_JPEG empty, which the
        ' missing-camera test relies on.
        Dim env As New Dictionary(Of String, String) From {
            {"SCAN_DRIVER_STEPS", steps}, {"MONO_IOMAP", "all"},
            {"LD_PRELOAD", Path.Combine(OutputFolder, "libgcicamera.so")},
            {"STUB_CAMERA_JPEG", If(picture, SamplePicture)}}
        ' The driver gets camera, resolution and output folder as its three arguments; output is
        ' split on line feeds with empty lines and lines starting with [ dropped, so indexes count
        ' only the driver's own lines.
        Return RunProgram(Driver, {Camera, resolution, output}, NewFolder(), env).Output.
            Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) Not l.StartsWith("[")).ToList()
    End Function

    Private Function Saved(folder As String) As List(Of Bitmap)
        ' Sorted by full path, so images come back in file-name order.
        Return Directory.GetFiles(folder).OrderBy(Function(f) f).Select(Function(f) New Bitmap(f)).ToList()
    End Function

    <Fact>
    Public Sub SnapshotFindsTheDocumentsAndSaveCutsEachUpright()
        Dim output = NewFolder()
        ' Worked order: lines(0) is printed before the first enter with 0 boxes, lines(1) before
        ' the second enter with 3 found, lines(2) once the queue is empty, and the last two lines
        ' are the camera and resolution printed as the form closes.
        Dim lines = Scan("enter,enter", output)
        ' Fields are status text, start-button text, start enabled, camera list enabled, camera,
        ' resolution and check-box count, separated by |.
        Assert.Equal($"STATE |停止(&S)|True|False|{Camera}|1280×720|0", lines(0))
        Assert.Equal($"STATE 3枚の証票を認識しました。|停止(&S)|True|False|{Camera}|1280×720|3", lines(1))
        Assert.Equal($"STATE 3枚の証票を保存フォルダーに保存しました。|停止(&S)|True|False|{Camera}|1280×720|0", lines(2))
        Assert.Equal({Camera, "1280×720"}, lines.Skip(3))
        ' Each document of the sample picture is a light portrait sheet, cut out on its own.
        For Each image In Saved(output)
            Assert.InRange(image.Width, 250, 420)
            Assert.InRange(image.Height, 360, 560)
            ' A pixel 20 rows above the bottom centre must have brightness over 0.8, i.e. still
            ' lie on the light sheet.
            Assert.True(image.GetPixel(image.Width \ 2, image.Height - 20).GetBrightness() > 0.8)
        Next
        ' Exactly one file per recognised document.
        Assert.Equal(3, Directory.GetFiles(output).Length)
    End Sub

    <Fact>
    Public Sub SaveCutsTheStillTheAreasWerePickedOnAfterThePictureChanged()
        Dim output = NewFolder()
        Dim picture = Path.Combine(NewFolder(), "camera.jpg")
        Dim blank = Path.Combine(NewFolder(), "blank.jpg")
        File.Copy(SamplePicture, picture)
        Using sample As New Bitmap(SamplePicture), black As New Bitmap(sample.Width, sample.Height)
            ' A black picture of the sample's size, swapped in later as the camera's frame.
            black.Save(blank, Imaging.ImageFormat.Jpeg)
        End Using
        ' Snapshot on the sample, switch the camera picture to black, then save: light cut-outs
        ' show the save used the still the areas were found on, not the newer frame.
        Dim lines = Scan($"enter,picture {blank},enter", output, picture:=picture)
        Assert.Contains($"STATE 3枚の証票を保存フォルダーに保存しました。|停止(&S)|True|False|{Camera}|1280×720|0", lines)
        For Each image In Saved(output)
            Assert.True(image.GetPixel(image.Width \ 2, image.Height - 20).GetBrightness() > 0.8)
        Next
    End Sub

    <Fact>
    Public Sub CheckBoxesStayOnTheirOwnDocumentsWhenTheWindowIsResized()
        ' Resized with a still shown, and the same still taken again at the new size.
        Dim lines = Scan("enter,resize 1000×700,checks,space,enter,checks", NewFolder())
        ' Each CHECKS line lists Left,Top pairs; splitting on ; and , turns, for example, CHECKS
        ' 12,40;300,41;600,39 into six integers.
        Dim places = lines.Where(Function(l) l.StartsWith("CHECKS ")).Select(Function(l) l.Substring(7).Split(";"c, ","c).Select(AddressOf Integer.Parse).ToList()).ToList()
        Assert.Equal(6, places(0).Count)
        ' Zip pairs each coordinate before and after the resize and retake, and each pair may
        ' differ by at most one pixel.
        Assert.All(places(0).Zip(places(1), Function(a, b) Math.Abs(a - b)), Sub(d) Assert.InRange(d, 0, 1))
    End Sub

    <Fact>
    Public Sub SaveCutsOnlyTheTickedDocumentsOrTheWholePictureWhenAsked()
        Dim output = NewFolder()
        ' Snapshot, untick box 0, save two; snapshot again, untick all, save: the empty selection
        ' raises the whole-picture question, which the driver answers Yes, so one full image is
        ' saved.
        Dim lines = Scan("enter,uncheck 0,enter,enter,uncheck all,enter", output)
        Assert.Contains("STATE 2枚の証票を保存フォルダーに保存しました。|停止(&S)|True|False|" & Camera & "|1280×720|0", lines)
        Assert.Contains("MESSAGE 切り出し領域が選択されていませんので全体を保存します。 よろしいですか？", lines)
        Assert.Contains("STATE 1枚の証票を保存フォルダーに保存しました。|停止(&S)|True|False|" & Camera & "|1280×720|0", lines)
        Dim images = Saved(output)
        Assert.Equal(3, images.Count)
        ' Sorted by name, the whole-picture file is expected last, at the full 1280×720 of the
        ' camera.
        Assert.Equal(New Size(1280, 720), images.Last().Size)
    End Sub

    <Fact>
    Public Sub RestartDropsTheStillAndStopStartSwitchesTheCamera()
        Dim output = NewFolder()
        ' enter takes a still, space drops it, the two stopstart clicks stop and restart the
        ' camera, and resolutions replaces the selected camera's list before reselecting it.
        Dim lines = Scan("enter,space,stopstart,stopstart,resolutions 640×480;1920×1080;1280×720", output)
        ' Skip(2) passes the lines printed before enter and space; the three taken precede each
        ' stopstart and the resolutions step, so the middle one shows the stopped camera with 開始
        ' and an enabled camera list.
        Assert.Equal({
            $"STATE 撮影した画像は使用しませんでした。|停止(&S)|True|False|{Camera}|1280×720|0",
            $"STATE 撮影した画像は使用しませんでした。|開始(&S)|True|True|{Camera}|1280×720|0",
            $"STATE 撮影した画像は使用しませんでした。|停止(&S)|True|False|{Camera}|1280×720|0"}, lines.Skip(2).Take(3))
        Assert.Empty(Directory.GetFiles(output))
        ' The chosen camera's resolutions are listed largest first.
        Assert.Contains("RESOLUTIONS 1920×1080;1280×720;640×480", lines)
    End Sub

    <Fact>
    Public Sub HandlesArgumentsResolutionAndMissingCamera()
        Dim output = NewFolder()
        ' A wrong number of arguments or a missing output folder ends the program at once.
        Dim program = Path.Combine(OutputFolder, "DocumentScanForm.exe")
        ' Run directly rather than through the driver, so empty output is the only sign the
        ' program ended without opening a window.
        Assert.Equal("", RunProgram(program, {Camera, "1280×720"}, NewFolder()).Output)
        Assert.Equal("", RunProgram(program, {Camera, "1280×720", Path.Combine(output, "missing")}, NewFolder()).Output)
        ' A resolution that isn't listed leaves the window open with the camera stopped.
        Assert.Equal($"STATE |開始(&S)|False|True|{Camera}||0", Scan("wait", output, "999×999")(0))
        ' With no camera connected the program says so and ends.
        Assert.Equal({"MESSAGE 接続しているカメラが見つかりませんでした。カメラを接続してから起動してください。", Camera, "999×999"},
                     Scan("wait", output, "999×999", ""))
    End Sub
End Class
