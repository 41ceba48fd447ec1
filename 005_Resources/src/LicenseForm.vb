Imports CommonData

''' <summary>
''' バージョン情報とライセンスキーの登録
''' </summary>
Public Class LicenseForm
    ''' <summary>ライセンスの状態(メニューとの受け渡し)</summary>
    Public Property lic As MenuForm.licMode = MenuForm.licMode.isFalse

    Private Sub LicenseForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblProduct.Text = "スキャナ保存ヘルパー"
        lblVersion.Text = "バージョン " & Application.ProductVersion
        ShowLicense()
    End Sub

    Private Sub ShowLicense()
        ' Any state other than isTrue and isTrial, the default isFalse included, shows the expired
        ' text.
        Select Case lic
            Case MenuForm.licMode.isTrue
                lblLicense.Text = "ライセンス登録済み"
            Case MenuForm.licMode.isTrial
                lblLicense.Text = "試用期間中"
            Case Else
                lblLicense.Text = "試用期間が切れています"
        End Select
    End Sub

    Private Sub btnRegist_Click(sender As Object, e As EventArgs) Handles btnRegist.Click
        Dim key = txtLicenseKey.Text.Trim
        ' A blank key is refused before the licence module is called.
        If key = String.Empty Then
            MessageBoxEx.Show(Me, "ライセンスキーを入力してください。", "ライセンス登録", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' メニューが読み込んだライセンスモジュールで確認する
        Dim _ret = CType(OutsideDllClass.DoMethod(CType(Owner, MenuForm).instncObj1, "ckLic", key, False), ClLicCData.CkLicInfo)
        ' The check goes through Owner cast to MenuForm, so this form must be shown with a
        ' MenuForm as its owner; the key stored is the one the module returns, not the typed text.
        If _ret.lic = ClLicCData.licMode.isTrue Then
            My.Settings.LicenseKey = _ret.key
            My.Settings.Save()
            ' lic is updated so that the owner can read the new state after the form closes, and
            ' the label is refreshed.
            lic = MenuForm.licMode.isTrue
            ShowLicense()
            MessageBoxEx.Show(Me, "ライセンスを登録しました。", "ライセンス登録", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBoxEx.Show(Me, "ライセンスキーが正しくありません。", "ライセンス登録", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
End Class
