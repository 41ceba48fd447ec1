Imports System.IO.Compression
Imports System.Xml

Public Class StorageHelperTests
    Private ReadOnly settings As Global.My.MySettings = Global.My.MySettings.Default

    ''' <summary>
    ''' Writes a 40×30 PNG and returns only the bare file name, the form in which lstImages lists
    ''' images.
    ''' </summary>
    Private Function NewImage(folder As String, name As String) As String
        Using image As New Bitmap(40, 30)
            image.Save(Path.Combine(folder, name), Imaging.ImageFormat.Png)
        End Using
        Return name
    End Function

    ''' <summary>
    ''' Fills the form as a user would, with Nothing for an empty date, presses Save and returns the
    ''' dialog texts, an empty list when the save went through.
    ''' </summary>
    Private Function Save(form As StorageHelperForm, image As String, day As Date?, amount As String, client As String) As List(Of String)
        form.lstImages.SelectedItem = image
        form.dtDate.DateValue = day
        form.txtAmount.Text = amount
        form.cmbClient.Text = client
        Return AnswerDialogs(Sub() form.btnSave.PerformClick())
    End Function

    ''' <summary>
    ''' Reads one sheet of the .xlsx register as plain XML: workbook.xml lists the sheet names in
    ''' order and sheet N is taken from xl/worksheets/sheetN.xml, so a name found first in the list
    ''' opens sheet1.xml; each row comes back as its cells' inner texts joined by commas.
    ''' </summary>
    Private Function RegisterRows(book As String, sheet As String) As List(Of String)
        Using zip = ZipFile.OpenRead(book)
            Dim workbook As New XmlDocument
            workbook.Load(zip.GetEntry("xl/workbook.xml").Open())
            Dim names = workbook.GetElementsByTagName("sheet").Cast(Of XmlElement)().Select(Function(s) s.GetAttribute("name")).ToList()
            Dim doc As New XmlDocument
            doc.Load(zip.GetEntry($"xl/worksheets/sheet{names.IndexOf(sheet) + 1}.xml").Open())
            ' Dates are compared as the OLE Automation serial numbers that ToOADate gives, since
            ' cells are read by inner text.
            Return doc.GetElementsByTagName("row").Cast(Of XmlElement)().Select(Function(r) String.Join(",", r.ChildNodes.Cast(Of XmlElement)().Select(Function(c) c.InnerText))).ToList()
        End Using
    End Function

    <Fact>
    Public Sub SavesEachReceiptUnderItsNameWithARegisterRowAndTheClient()
        settings.ImageFolder = NewFolder()
        settings.RegistFolder = NewFolder()
        Dim first = NewImage(settings.ImageFolder, "scan1.png")
        Dim second = NewImage(settings.ImageFolder, "scan2.png")
        Using form As New StorageHelperForm
            form.Show()
            ' The list shows the bare names of the images in ImageFolder.
            Assert.Equal({first, second}, form.lstImages.Items.Cast(Of String)())
            Assert.Empty(Save(form, first, #10/5/2024#, "12800", "山田商店"))
            ' The first save adds its client to the combo box.
            Assert.Equal({"山田商店"}, form.cmbClient.Items.Cast(Of String)())
            Assert.Empty(Save(form, second, #10/6/2024#, "3500", "山田商店"))
            ' Each saved image leaves the list, so two saves empty it.
            Assert.Empty(form.lstImages.Items)
        End Using
        Dim regist = settings.RegistFolder
        ' Names are the date digits, the amount and the client joined by underscores with the .png
        ' kept, e.g. ..._12800_山田商店.png; the empty ImageFolder below shows the images were moved,
        ' not copied.
        Assert.True(File.Exists(Path.Combine(regist, "20241005_12800_山田商店.png")))
        Assert.True(File.Exists(Path.Combine(regist, "20241006_3500_山田商店.png")))
        Assert.Empty(Directory.GetFiles(settings.ImageFolder))
        Dim rows = RegisterRows(Path.Combine(regist, StorageHelperForm.RegisterFileName), "2024年")
        ' rows(0) is not checked; rows(1) and rows(2) hold the two receipts in save order.
        Assert.Equal(3, rows.Count)
        Assert.Equal($"{(#10/5/2024#).ToOADate()},12800,4,5", rows(1))
        Assert.Equal($"{(#10/6/2024#).ToOADate()},3500,4,6", rows(2))
        ' Reading with a fresh ClientAccessClass shows the form wrote the client file in that
        ' class's format.
        Dim clients = New ClientAccessClass().Deserialize(Path.Combine(regist, StorageHelperForm.ClientFileName))
        Assert.Equal({"山田商店"}, clients.ClientData.Select(Function(c) c.Name))
    End Sub

    <Fact>
    Public Sub RefusesAMissingFieldOrAnExistingNameAndMovesNothing()
        settings.ImageFolder = NewFolder()
        settings.RegistFolder = NewFolder()
        Dim image = NewImage(settings.ImageFolder, "scan.png")
        ' An empty file under the name the last complete save below would produce, so the name
        ' check has something to clash with.
        File.WriteAllText(Path.Combine(settings.RegistFolder, "20241005_100_既存.png"), "")
        Using form As New StorageHelperForm
            form.Show()
            ' Each refusal changes one field of that clashing set, so exactly one check fails each
            ' time, in the order date, amount, client, name.
            Assert.Equal({"取引年月日を入力してください。"}, Save(form, image, Nothing, "100", "既存"))
            Assert.Equal({"取引金額を入力してください。"}, Save(form, image, #10/5/2024#, "", "既存"))
            ' A client of only a space is refused like an empty one.
            Assert.Equal({"取引先を入力してください。"}, Save(form, image, #10/5/2024#, "100", " "))
            Assert.Equal({"保存フォルダーに同じ名前のファイル[20241005_100_既存.png]があります。"}, Save(form, image, #10/5/2024#, "100", "既存"))
            ' Save is pressed directly because the helper always selects an image first.
            form.lstImages.ClearSelected()
            Assert.Equal({"保存する画像を選択してください。"}, AnswerDialogs(Sub() form.btnSave.PerformClick()))
        End Using
        ' After all five refusals the image is still in ImageFolder and the register folder holds
        ' only the pre-made file.
        Assert.True(File.Exists(Path.Combine(settings.ImageFolder, image)))
        Assert.Equal(1, Directory.GetFiles(settings.RegistFolder).Length)
    End Sub

    <Fact>
    Public Sub ClientListRoundTrips()
        Dim fileName = Path.Combine(NewFolder(), "ClientData.json")
        Dim data As New ClientDataClass
        data.ClientData.Add(New ClientInfoClass With {.Name = "山田商店", .Furigana = "ヤマダショウテン", .Tel = "03-0000-0000", .RegistNumber = "T1234567890123"})
        ' Two separate ClientAccessClass instances, so only the file carries the data from
        ' Serialize to Deserialize.
        Call New ClientAccessClass().Serialize(data, fileName)
        Dim read = New ClientAccessClass().Deserialize(fileName).ClientData.Single()
        Assert.Equal({"山田商店", "ヤマダショウテン", "03-0000-0000", "T1234567890123"}, {read.Name, read.Furigana, read.Tel, read.RegistNumber})
    End Sub
End Class
