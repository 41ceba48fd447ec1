Imports System.IO

''' <summary>
''' 環境設定(スキャン画像の保存先と証憑の保存フォルダー)
''' </summary>
Public Class InitWizardForm
    Private Sub InitWizardForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The boxes start from the saved settings, so reopening the wizard shows the folders now
        ' in use.
        txtImageFolder.Text = My.Settings.ImageFolder
        txtRegistFolder.Text = My.Settings.RegistFolder
    End Sub

    Private Sub btnImageFolder_Click(sender As Object, e As EventArgs) Handles btnImageFolder.Click
        SelectFolder(txtImageFolder)
    End Sub

    Private Sub btnRegistFolder_Click(sender As Object, e As EventArgs) Handles btnRegistFolder.Click
        SelectFolder(txtRegistFolder)
    End Sub

    Private Sub SelectFolder(target As TextBox)
        ' The dialog opens at the folder now in the box; Cancel leaves the box unchanged.
        Using dlg = New FolderBrowserDialog With {.SelectedPath = target.Text}
            If dlg.ShowDialog(Me) = DialogResult.OK Then
                target.Text = dlg.SelectedPath
            End If
        End Using
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' 空欄や存在しないフォルダーは受け付けず、ダイアログを開いたままにする
        For Each item In {(txtImageFolder, "スキャン画像の保存先フォルダー"), (txtRegistFolder, "証憑の保存フォルダー")}
            ' The boxes are checked in order; the first empty or missing folder gets the focus,
            ' and the method returns before anything is saved.
            If item.Item1.Text.Trim = String.Empty OrElse Not Directory.Exists(item.Item1.Text.Trim) Then
                MessageBoxEx.Show(Me, $"{item.Item2}に存在するフォルダーを指定してください。", "環境設定", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                item.Item1.Select()
                Return
            End If
        Next
        My.Settings.ImageFolder = txtImageFolder.Text.Trim
        My.Settings.RegistFolder = txtRegistFolder.Text.Trim
        ' Settings are saved before DialogResult is set; setting it closes the modal form with OK.
        My.Settings.Save()
        DialogResult = DialogResult.OK
    End Sub
End Class
