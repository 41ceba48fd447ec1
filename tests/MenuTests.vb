Imports CommonData

Public Class MenuTests
    ''' <summary>
    ''' The shared default settings instance, so whatever one test stores is still there for the
    ''' next; each test sets the keys it depends on before building a form.
    ''' </summary>
    Private ReadOnly settings As Global.My.MySettings = Global.My.MySettings.Default

    ''' <summary>
    ''' Points both folder settings at new, existing temp folders; the scan test expects ImageFolder
    ''' to reach the scan program as its third argument.
    ''' </summary>
    Private Sub SetFolders()
        settings.ImageFolder = NewFolder()
        settings.RegistFolder = NewFolder()
    End Sub

    ''' <summary>A program folder as the menu expects it under Mono: Tools/X.exe for a shell start, and an executable flat Tools\X.exe that File.Exists and a plain start find.</summary>
    Private Function ProgramFolder(name As String, source As String) As String
        Dim folder = NewFolder()
        Directory.CreateDirectory(Path.Combine(folder, "Tools"))
        File.Copy(source, Path.Combine(folder, "Tools", name))
        ' Copied outside Mono, whose MONO_IOMAP would map the backslash.
        Process.Start("cp", $"""{source}"" ""{folder}/Tools\{name}""").WaitForExit()
        ' The chmod marks the flat copy executable so a plain process start can run it; both
        ' external commands are waited for so the files are in place before the menu looks for
        ' them.
        Process.Start("chmod", $"+x ""{folder}/Tools\{name}""").WaitForExit()
        Return folder
    End Function

    ''' <summary>
    ''' Runs action with the current directory set to folder, where these tests expect the menu to
    ''' find Tools\X.exe, and restores the old directory even when an assertion inside throws, so
    ''' later tests keep the directory they started with.
    ''' </summary>
    Private Sub InFolder(folder As String, action As Action)
        Dim before = Environment.CurrentDirectory
        Environment.CurrentDirectory = folder
        Try
            action()
        Finally
            Environment.CurrentDirectory = before
        End Try
    End Sub

    <Fact>
    Public Sub FirstStartShowsHowToUseAndRegistersTheEventSource()
        settings.LicenseKey = "118840868"
        ' The real set-up program becomes Tools\<name> in a new folder and the event store sits
        ' beside it, so the run leaves initResult.txt and the source folder where the test reads
        ' them afterwards.
        Dim folder = ProgramFolder(InitLogName, Path.Combine(OutputFolder, InitLogName))
        Dim logFolder = Path.Combine(folder, "eventlog")
        ' Set on this process rather than on a start info because the menu starts the tool itself
        ' and a started child inherits this environment; it is cleared in Finally so later tests
        ' use the default event log.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & logFolder)
        Try
            Using menu As New MenuForm
                Dim result As Boolean
                ' Wrapped twice: InFolder so the tool is found from the current directory,
                ' AnswerDialogs so the modal how-to window is closed instead of blocking the test.
                Dim dialogs = AnswerDialogs(Sub() InFolder(folder, Sub() result = menu.CheckEventLog("ScannerStorageHelper")))
                Assert.Equal({"スキャナ保存ヘルパーの使い方"}, dialogs)
                Assert.True(result)
            End Using
        Finally
            Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", Nothing)
        End Try
        ' Read after the menu is gone; the file lands in folder because the tool ran there.
        Assert.Equal("OK", File.ReadAllText(Path.Combine(folder, "initResult.txt")))
        Assert.True(Directory.Exists(Path.Combine(logFolder, "Application", "ScannerStorageHelper")))
        ' A set-up tool that writes no result is reported before the program ends.
        Dim broken = ProgramFolder(InitLogName, SamplePicture)
        Using menu As New MenuForm
            Dim result = True
            Dim dialogs = AnswerDialogs(Sub() InFolder(broken, Sub() result = menu.CheckEventLog("ScannerStorageHelper")))
            ' Last() and StartsWith keep the check to the opening words of the final dialog,
            ' whatever is shown before it or appended to its text.
            Assert.StartsWith("イベントログの初期設定に失敗しました。", dialogs.Last())
            Assert.False(result)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceStandInRefusesAndTheWorkButtonsAreDisabled()
        ' A key that the licence check turns down at start-up.
        settings.LicenseKey = "ABC-123"
        SetFolders()
        Using menu As New MenuForm
            ' Show is needed before the asserts, because the button states and the error text are
            ' set while the form loads.
            menu.Show()
            Assert.False(menu.btnCamCut.Enabled)
            Assert.False(menu.btnHelper.Enabled)
            Assert.True(menu.btnLicense.Enabled)
            Assert.StartsWith("30日間の試用期間が切れました。", menu.ErrorProvider1.GetError(menu.btnLicense))
            ' The refusal's empty key replaces the stored one, so the next start is no first start.
            Assert.Equal("", settings.LicenseKey)
            ' Calls ckLic on the menu's licence object through OutsideDllClass.DoMethod with the
            ' key the first-start test stores, and casts the result to ClLicCData.CkLicInfo to
            ' read its lic field.
            Dim result = CType(OutsideDllClass.DoMethod(menu.instncObj1, "ckLic", "118840868", False), ClLicCData.CkLicInfo)
            Assert.Equal(ClLicCData.licMode.isFalse, result.lic)
        End Using
    End Sub

    <Fact>
    Public Sub ScanButtonStartsTheScanProgramAndKeepsWhatItPrints()
        settings.LicenseKey = ""
        SetFolders()
        ' The stored camera and resolution are expected to reach the scan program as its first two
        ' arguments.
        settings.UseCameraName = "前のカメラ"
        settings.UseResolution = "640×480"
        ' The driver runs under the scan program's name; in echo mode it records its arguments and
        ' prints the two parts of SCAN_DRIVER_CHOICE.
        Dim folder = ProgramFolder("DocumentScanForm.exe", Path.Combine(OutputFolder, "ScanDriver.exe"))
        Environment.SetEnvironmentVariable("SCAN_DRIVER_STEPS", "echo")
        ' The two printed values are what the menu is expected to store back as UseCameraName and
        ' UseResolution.
        Environment.SetEnvironmentVariable("SCAN_DRIVER_CHOICE", "Stand-in Document Camera|1280×720")
        Try
            Using menu As New MenuForm
                menu.Show()
                ' The licence stand-in disables the button: the test begins behind that gate.
                Dim errors = AnswerDialogs(Sub() InFolder(folder, Sub() CallPrivate(menu, "btnCamCut_Click", menu, EventArgs.Empty)))
                ' The joined dialog texts serve as the assert message, so a failure shows every
                ' dialog that appeared.
                Assert.True(errors.Count = 0, String.Join(" / ", errors))
                ' The driver writes ScanDriverArgs.txt into its working directory, so finding it
                ' in folder shows the program was started there.
                Assert.Equal({"前のカメラ", "640×480", settings.ImageFolder}, File.ReadAllLines(Path.Combine(folder, "ScanDriverArgs.txt")))
                Assert.Equal("Stand-in Document Camera", settings.UseCameraName)
                Assert.Equal("1280×720", settings.UseResolution)
                ' Without the program the menu says so and changes nothing.
                Dim messages = AnswerDialogs(Sub() InFolder(NewFolder(), Sub() CallPrivate(menu, "btnCamCut_Click", menu, EventArgs.Empty)))
                Assert.StartsWith("プログラム[DocumentScanForm.exe]が見つかりません。", messages.Single())
                Assert.Equal("Stand-in Document Camera", settings.UseCameraName)
            End Using
        Finally
            ' Cleared in Finally because the process environment outlives the test and is
            ' inherited by programs that later tests start.
            Environment.SetEnvironmentVariable("SCAN_DRIVER_STEPS", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub SetupDialogRefusesAMissingFolderAndSavesBoth()
        ' Both folders start empty, so a refused OK can be seen to leave RegistFolder unsaved.
        settings.ImageFolder = ""
        settings.RegistFolder = ""
        Dim images = NewFolder()
        Dim regist = NewFolder()
        Using dialog As New InitWizardForm
            dialog.Show()
            dialog.txtImageFolder.Text = images
            ' A path inside an existing folder that itself does not exist.
            dialog.txtRegistFolder.Text = Path.Combine(regist, "missing")
            Assert.Equal({"証憑の保存フォルダーに存在するフォルダーを指定してください。"}, AnswerDialogs(Sub() dialog.btnOK.PerformClick()))
            ' DialogResult stays None after the refused click, which keeps a modal wizard open for
            ' another try.
            Assert.Equal(DialogResult.None, dialog.DialogResult)
            Assert.Equal("", settings.RegistFolder)
            dialog.txtRegistFolder.Text = regist
            Assert.Empty(AnswerDialogs(Sub() dialog.btnOK.PerformClick()))
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        ' Reload rereads the stored settings, so the asserts check what the wizard saved and not
        ' only what was held in memory.
        settings.Reload()
        Assert.Equal(images, settings.ImageFolder)
        Assert.Equal(regist, settings.RegistFolder)
    End Sub

    <Fact>
    Public Sub LicenceDialogRefusesAKeyAndAnEmptyKey()
        settings.LicenseKey = ""
        Using menu As New MenuForm, dialog As New LicenseForm
            ' The menu is never shown here, so the licence object it would hold is set by hand
            ' before the dialog opens with the menu as owner.
            menu.instncObj1 = OutsideDllClass.GetOutsideDllInstance("LC.vvv", New Byte(31) {}, New Byte(15) {}, "License", "ClLicC")
            ' The dialog starts in the refused state and must keep that state and its label after
            ' both rejected attempts.
            dialog.lic = MenuForm.licMode.isFalse
            dialog.Show(menu)
            dialog.txtLicenseKey.Text = "1234-5678-9012"
            Assert.Equal({"ライセンスキーが正しくありません。"}, AnswerDialogs(Sub() dialog.btnRegist.PerformClick()))
            dialog.txtLicenseKey.Text = ""
            Assert.Equal({"ライセンスキーを入力してください。"}, AnswerDialogs(Sub() dialog.btnRegist.PerformClick()))
            Assert.Equal(MenuForm.licMode.isFalse, dialog.lic)
            Assert.Equal("試用期間が切れています", dialog.lblLicense.Text)
        End Using
        ' Neither attempt stored anything, so the key is still empty once the dialog is disposed.
        Assert.Equal("", settings.LicenseKey)
    End Sub
End Class
