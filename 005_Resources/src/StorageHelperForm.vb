Imports ExcelEditor
Imports System.IO

''' <summary>
''' スキャン画像に取引年月日・取引金額・取引先からなる名前を付けて保存フォルダーへ移し、台帳へ1行追加する
''' </summary>
Public Class StorageHelperForm
    ''' <summary>保存フォルダーの台帳(無ければプログラムに添付の雛形を複写する)</summary>
    Public Const RegisterFileName As String = "証憑台帳.xlsx"
    ''' <summary>保存フォルダーの取引先一覧</summary>
    Public Const ClientFileName As String = "ClientData.json"
    ''' <summary>
    ''' Extensions are compared against the lowercased file extension, so ".JPG" matches as well.
    ''' </summary>
    Private ReadOnly imageExtensions As String() = {".jpg", ".jpeg", ".png", ".bmp", ".gif", ".tif", ".tiff"}

    Private Sub StorageHelperForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The date starts blank, so MissingInput asks for it until one is chosen.
        dtDate.DateValue = Nothing
        LoadClients()
        LoadImages()
    End Sub

    Private Sub LoadImages()
        lstImages.Items.Clear()
        ' The preview is cleared with the list, since the image it showed may have been moved.
        picImage.Image = Nothing
        ' A missing image folder gives an empty list rather than an error.
        If Not Directory.Exists(My.Settings.ImageFolder) Then Return
        ' Files are sorted by path, so the list keeps the same order on every reload.
        For Each f In Directory.GetFiles(My.Settings.ImageFolder).OrderBy(Function(x) x)
            If imageExtensions.Contains(Path.GetExtension(f).ToLower) Then
                lstImages.Items.Add(Path.GetFileName(f))
            End If
        Next
    End Sub

    Private Function ReadClients() As ClientDataClass
        Dim fileName = Path.Combine(My.Settings.RegistFolder, ClientFileName)
        ' With no client file yet, an empty list is returned, so the first run works.
        If File.Exists(fileName) Then
            Return New ClientAccessClass().Deserialize(fileName)
        End If
        Return New ClientDataClass
    End Function

    Private Sub LoadClients()
        cmbClient.Items.Clear()
        For Each client In ReadClients().ClientData
            cmbClient.Items.Add(client.Name)
        Next
    End Sub

    Private Sub lstImages_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstImages.SelectedIndexChanged
        ' The event also fires with nothing selected, after the list has been cleared.
        If lstImages.SelectedItem Is Nothing Then Return
        ' 移動できるよう、ファイルを開いたままにしない
        Using img = Image.FromStream(New MemoryStream(File.ReadAllBytes(Path.Combine(My.Settings.ImageFolder, CStr(lstImages.SelectedItem)))))
            ' New Bitmap makes a copy that does not depend on img, which is disposed when the
            ' Using ends.
            picImage.Image = New Bitmap(img)
        End Using
    End Sub

    Private Function MissingInput() As String
        ' The fields are checked in form order and the first missing one's message is returned; an
        ' empty string means everything is filled in.
        If lstImages.SelectedItem Is Nothing Then Return "保存する画像を選択してください。"
        If Not dtDate.DateValue.HasValue Then Return "取引年月日を入力してください。"
        If txtAmount.Text.Trim = String.Empty Then Return "取引金額を入力してください。"
        If cmbClient.Text.Trim = String.Empty Then Return "取引先を入力してください。"
        Return String.Empty
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim message = MissingInput()
        If message <> String.Empty Then
            MessageBoxEx.Show(Me, message, "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim tradeDate = dtDate.DateValue.Value
        ' Value strips the commas the box shows while it is out of focus.
        Dim amount = txtAmount.Value
        Dim client = cmbClient.Text.Trim
        Dim source = Path.Combine(My.Settings.ImageFolder, CStr(lstImages.SelectedItem))
        ' For example, 5 Oct 2024, 12800 and 山田商店 with scan.jpg give "20241005_12800_山田商店.jpg";
        ' the client text goes into the name as typed.
        Dim dest = Path.Combine(My.Settings.RegistFolder, $"{tradeDate:yyyyMMdd}_{amount}_{client}{Path.GetExtension(source)}")
        ' An existing file is never overwritten; nothing is moved or recorded.
        If File.Exists(dest) Then
            MessageBoxEx.Show(Me, $"保存フォルダーに同じ名前のファイル[{Path.GetFileName(dest)}]があります。", "保存エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Try
            ' The preview is released first, so that it holds nothing tied to the file being
            ' moved.
            picImage.Image = Nothing
            ' The order is move, ledger row, then client list; if a later step throws, the earlier
            ' steps stay done and the message below reports the error.
            File.Move(source, dest)
            AddRegisterRow(tradeDate, amount, client, dest)
            AddClient(client)
        Catch ex As Exception
            MessageBoxEx.Show(Me, "保存時にエラーが発生しました。" & vbNewLine & ex.Message, "保存エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Amount and client are cleared and both lists reloaded whether or not the save succeeded;
        ' the date is kept.
        txtAmount.Text = String.Empty
        cmbClient.Text = String.Empty
        LoadClients()
        LoadImages()
    End Sub

    Private Sub AddRegisterRow(tradeDate As Date, amount As Decimal, client As String, fileName As String)
        Dim book = Path.Combine(My.Settings.RegistFolder, RegisterFileName)
        If Not File.Exists(book) Then
            ' On first use the template from the program's Template folder is copied into the save
            ' folder.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Template", RegisterFileName), book)
        End If
        ' 失敗しても台帳を開いたままにしない
        Using editor As New ExcelEditorClass(Path.Combine(Path.GetTempPath(), "ScannerStorageHelper_" & Guid.NewGuid().ToString("N")))
            ' Each call works in a new, uniquely named temp folder; a False result becomes an
            ' IOException, which btnSave catches.
            If Not editor.OpenExcelFile(book) Then
                Throw New IOException("台帳の作業フォルダーを作成できませんでした。")
            End If
            ' Columns go in the order date, amount, client, link; the link shows the file name and
            ' points at the full path, and the sheet is named by year, e.g. "2024年".
            editor.AddNewRow(New List(Of ExcelEditorClass.ColumnData) From {
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Date, .ValueDate = tradeDate},
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Numeric, .Value = amount.ToString(), .IsCamma = True},
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.String, .Value = client},
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Link, .Value = Path.GetFileName(fileName), .ValueHyperLink = fileName}
            }, $"{tradeDate.Year}年")
            editor.Close()
        End Using
    End Sub

    Private Sub AddClient(client As String)
        Dim data = ReadClients()
        ' The name must match exactly; a client already listed leaves the file untouched.
        If data.ClientData.Any(Function(c) c.Name = client) Then Return
        data.ClientData.Add(New ClientInfoClass With {.Name = client})
        Call New ClientAccessClass().Serialize(data, Path.Combine(My.Settings.RegistFolder, ClientFileName))
    End Sub
End Class
