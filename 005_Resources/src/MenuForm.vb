' Start-up and main menu for the application. Load sets up the process and settings, builds
' instncObj1 through OutsideDllClass, may run a one-time event-log setup, and then uses the
' license state to enable or limit the feature buttons. Shown forces the set-up wizard while the
' folders are unset. instncObj1 must exist before ckLic, CheckEventLog's caller and FormClosed use
' it. Lic is shared between Load and the license button, and the camera button hands the saved
' camera settings to an external tool and stores what it prints back.
Imports CommonData
Imports System.Globalization
Imports System.Threading
Imports ExcelEditor
Imports Newtonsoft.Json
Imports System.IO

Public Class MenuForm
    Inherits Form

    ''' <summary>
    ''' Load disables the three feature buttons on isFalse and may show the days left on isTrial;
    ''' isTrue changes nothing.
    ''' </summary>
    Public Enum licMode As Integer
        isTrue = 1
        isFalse = 0
        isTrial = 9
    End Enum
    Private Dec_Key() As Byte = New Byte(31) {}
    Private Dec_IV() As Byte = New Byte(15) {}
    Public instncObj1 As OutsideDllClass.OutsideDellInstanceData
    ''' <summary>
    ''' Stays isFalse until Load calls ckLic, and is later replaced by whatever LicenseForm returns.
    ''' </summary>
    Private Lic As licMode = licMode.isFalse
    Private Sub MenuForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The count includes this process, so a third copy ends at once while two are already
        ' running.
        If Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 2 Then End
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ja-JP", False)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.DoubleBuffer, True)

        ' The usual My.Settings pattern: the first run after an upgrade copies the earlier user
        ' settings forward, then clears the flag and saves so this runs only once.
        If My.Settings.UpdateRequired Then
            My.Settings.Upgrade()
            My.Settings.UpdateRequired = False
            My.Settings.Save()
        End If
        Try
            ' Everything below depends on this instance, so a failure here shows the error and
            ' ends the program.
            instncObj1 = OutsideDllClass.GetOutsideDllInstance("LC.vvv", Dec_Key, Dec_IV, "License", "ClLicC")
        Catch ex As Exception
            MessageBoxEx.Show(Me, "必要なモジュールの初期化に失敗しました。" & vbNewLine &
                                ex.Message, "起動時エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            WindowState = FormWindowState.Minimized
            Close()
            End
        End Try
        OutsideDllClass.SetProperty(instncObj1, "PushID", 123906117)
        OutsideDllClass.SetProperty(instncObj1, "PopID", 223867812)
        OutsideDllClass.SetProperty(instncObj1, "Name", "ScannerStorageHelper")
        ' The Name just stored is read back and passed in; a False result ends the program.
        If Not Me.CheckEventLog(CStr(OutsideDllClass.GetProperty(instncObj1, "Name"))) Then
            End
        End If

        ' On isFalse the Return skips the trial notice; the license, environment and close buttons
        ' stay usable.
        Lic = ckLic()
        If Lic = licMode.isFalse Then
            ErrorProvider1.SetError(btnLicense, "30日間の試用期間が切れました。" & vbNewLine &
                                      "継続して使用される場合はライセンスキーを入力してください。")
            btnCamCut.Enabled = False
            btnImageCut.Enabled = False
            btnHelper.Enabled = False
            Return
        ElseIf Lic = licMode.isTrial Then
            ' For example, LastDay 21 gives 10 and a notice, while LastDay 22 gives 9 and no
            ' notice; the notice appears only on the listed days.
            Dim cnt = 31 - OutsideDllClass.GetProperty(instncObj1, "LastDay")
            If cnt = 15 OrElse cnt = 10 OrElse cnt = 7 OrElse cnt = 3 OrElse cnt = 2 OrElse cnt = 1 OrElse cnt = 0 Then
                ErrorProvider1.Icon = SystemIcons.Information
                ErrorProvider1.SetError(btnLicense, $"残り試用期間は{31 - OutsideDllClass.GetProperty(instncObj1, "LastDay")}日です。")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Asks the instance for the license state of the saved key. If the returned key differs, it is
    ''' saved so later calls and logs use it. When isLogCheck is True, the check is also logged.
    ''' </summary>
    Private Function ckLic(Optional isLogCheck As Boolean = True) As licMode
        Dim _ret As ClLicCData.CkLicInfo =
            CType(OutsideDllClass.DoMethod(instncObj1, "ckLic", My.Settings.LicenseKey, isLogCheck), ClLicCData.CkLicInfo)
        'EXCELツールが有効キーかつライセンスキーと合わない場合はライセンスキーを更新
        If _ret.key <> My.Settings.LicenseKey Then
            My.Settings.LicenseKey = _ret.key
            My.Settings.Save()
        End If
        If isLogCheck Then
            OutsideDllClass.DoMethod(instncObj1, "SetLog", ClLicCData.logMode.logForLicenceCheck, My.Settings.LicenseKey)
        End If
        Return _ret.lic
    End Function

    ''' <summary>
    ''' Setup runs only when the saved key equals this one value; any other key returns True at
    ''' once. Declining HowToUseForm ends the program.
    ''' </summary>
    Public Function CheckEventLog(ByVal SERVICE_NAME As String) As Boolean
        Dim errorMessage = String.Empty
        Try
            If My.Settings.LicenseKey = "118840868" Then
                Using _form = New HowToUseForm
                    If _form.ShowDialog() <> DialogResult.OK Then
                        End
                    End If
                End Using
                Dim _Process = New Process
                _Process.StartInfo.FileName = "Tools\スキャナ保存ヘルパーイベントログ初期設定.exe"
                _Process.StartInfo.CreateNoWindow = True
                _Process.StartInfo.Verb = "RunAs" '管理者として実行
                If Not File.Exists(_Process.StartInfo.FileName) Then
                    MessageBoxEx.Show(Me, $"プログラム[{_Process.StartInfo.FileName}]が見つかりません。" & vbNewLine &
                                        "セキュリティソフトによる隔離や該当ファイルが削除されていないか動作環境を確認してください。", "起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End
                End If
                ' Any old result file is removed first, so only the tool's own output from this
                ' run can count as success.
                If File.Exists("initResult.txt") Then
                    File.Delete("initResult.txt")
                End If
                _Process.Start()
                _Process.WaitForExit()
                _Process.Close()
                _Process.Dispose()
                ' Only the exact text "OK" passes. If the tool wrote no file, ReadAllText throws
                ' and the catch puts its message in the error text.
                If File.ReadAllText("initResult.txt") = "OK" Then
                    Return True
                Else
                    If File.Exists("initResult.txt") Then
                        File.Delete("initResult.txt")
                    End If
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            errorMessage = vbNewLine & ex.Message
        End Try
        ' Reached only when the set-up tool failed; the program ends after this message.
        MessageBoxEx.Show(Me, "イベントログの初期設定に失敗しました。" & errorMessage, "起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Return False
    End Function
    Private Sub MenuForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Shown runs after Load, including when Load returned early on an expired license. If the
        ' wizard still leaves either folder empty, the program ends.
        If My.Settings.ImageFolder.Equals(String.Empty) Then
            'init
            Using sfrm = New InitWizardForm
                sfrm.ShowDialog()
            End Using
            If My.Settings.ImageFolder.Equals(String.Empty) OrElse My.Settings.RegistFolder.Equals(String.Empty) Then
                End
            End If
        End If

    End Sub

    Private Sub btnEmviroment_Click(sender As Object, e As EventArgs) Handles btnEmviroment.Click
        Using sfrm = New InitWizardForm
            sfrm.ShowDialog()
        End Using

    End Sub

    Private Sub btnHelper_Click(sender As Object, e As EventArgs) Handles btnHelper.Click
        Using sfrm = New StorageHelperForm
            sfrm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Closing the menu ends the program and raises FormClosed, which writes the end-of-app log.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnCamCut_Click(sender As Object, e As EventArgs) Handles btnCamCut.Click
        Try
            Dim _Psi As ProcessStartInfo = New ProcessStartInfo
            _Psi.FileName = "Tools\DocumentScanForm.exe"
            _Psi.CreateNoWindow = True
            ' Output can be redirected only when UseShellExecute is False. Each setting is quoted
            ' so values with spaces arrive as single arguments.
            _Psi.UseShellExecute = False
            _Psi.RedirectStandardOutput = True
            _Psi.Arguments = $"""{My.Settings.UseCameraName}"" ""{My.Settings.UseResolution}"" ""{My.Settings.ImageFolder}"""
            If Not File.Exists(_Psi.FileName) Then
                MessageBoxEx.Show(Me, "プログラム[DocumentScanForm.exe]が見つかりません。" & vbNewLine &
                                        "セキュリティソフトによる隔離や該当ファイルが削除されていないか動作環境を確認してください。", "起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            Dim _ps As Process = Process.Start(_Psi)
            _ps.WaitForExit()
            Activate()
            Dim _wk = _ps.StandardOutput.ReadToEnd()
            ' Carriage returns are dropped and the rest is split at line feeds, so both CR LF and
            ' Mono's LF line ends work; line one is the camera name and line two is the resolution.
            Dim _SettingValue = _wk.Replace(vbCr, String.Empty).Split(ControlChars.Lf)
            ' If the tool prints fewer than two lines, the second index throws before Save, and
            ' the catch reports it.
            My.Settings.UseCameraName = _SettingValue(0)
            My.Settings.UseResolution = _SettingValue(1)
            My.Settings.Save()
            _ps.Close()
            _ps.Dispose()
        Catch ex As Exception
            MessageBoxEx.Show(Me, "証憑をWebカメラでスキャンを起動時にエラーが発生して処理できませんでした。" & vbNewLine &
                                ex.Message, "起動エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Also runs after the Exit Sub on a missing file, so the menu regains focus in every
            ' case.
            Activate()
        End Try
    End Sub

    Private Sub btnLicense_Click(sender As Object, e As EventArgs) Handles btnLicense.Click
        Using _licFrm = New LicenseForm
            ' Passes the current state in and takes the form's result back. Only isTrue re-enables
            ' the buttons, and nothing here disables them again.
            _licFrm.lic = Lic
            _licFrm.ShowDialog(Me)
            Lic = _licFrm.lic
            If Lic = licMode.isTrue Then
                btnCamCut.Enabled = True
                btnImageCut.Enabled = True
                btnHelper.Enabled = True
            End If
        End Using
    End Sub

    Private Sub MenuForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Logs the end of the session with whatever license key is saved at closing time.
        OutsideDllClass.DoMethod(instncObj1, "SetLog", ClLicCData.logMode.logForEndThisApp, My.Settings.LicenseKey)
    End Sub

End Class
