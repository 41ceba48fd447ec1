Imports System.IO.Compression
Imports System.Xml
Imports ExcelEditor

Public Class ExcelEditorTests
    ''' <summary>
    ''' The template workbook as it is copied into the output folder; every workbook here starts
    ''' from it.
    ''' </summary>
    Private Shared ReadOnly Template As String = Path.Combine(OutputFolder, "Template", "証憑台帳.xlsx")
    ''' <summary>
    ''' SpreadsheetML main namespace, used to find the hyperlink element by namespace.
    ''' </summary>
    Private Const Main As String = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"

    ''' <summary>A copy of the template workbook (Sheet1 with a header row), each change replacing text in a part; a part it lacks starts as sheet1.xml.</summary>
    Private Function NewWorkbook(ParamArray changes As (Name As String, Find As String, Replacement As String)()) As String
        ' Each workbook gets a folder of its own, so tests share no files.
        Dim book = Path.Combine(NewFolder(), "book.xlsx")
        File.Copy(Template, book)
        Using zip = ZipFile.Open(book, ZipArchiveMode.Update)
            For Each change In changes
                ' The base text is read before any delete, because entry may be the very part
                ' about to be replaced.
                Dim entry = If(zip.GetEntry(change.Name), zip.GetEntry("xl/worksheets/sheet1.xml"))
                Dim text As String
                Using reader As New StreamReader(entry.Open())
                    text = reader.ReadToEnd()
                End Using
                ' The part is deleted and created again, so that the new entry holds exactly the
                ' replaced text.
                zip.GetEntry(change.Name)?.Delete()
                Using writer As New StreamWriter(zip.CreateEntry(change.Name).Open())
                    ' A Find with no match leaves the text as it is, so a change such as "A1:D1"
                    ' to "A1:D1" just copies sheet1.xml under a new name.
                    writer.Write(text.Replace(change.Find, change.Replacement))
                End Using
            Next
        End Using
        Return book
    End Function

    Private Function Part(book As String, name As String) As XmlDocument
        Dim doc As New XmlDocument
        Using zip = ZipFile.OpenRead(book)
            ' The part is loaded in full before the zip is closed.
            doc.Load(zip.GetEntry(name).Open())
        End Using
        Return doc
    End Function

    ''' <summary>
    ''' Value stays Nothing when not given, as for Empty columns.
    ''' </summary>
    Private Function Column(type As ExcelEditorClass.DataType, Optional value As String = Nothing) As ExcelEditorClass.ColumnData
        Return New ExcelEditorClass.ColumnData With {.DataType = type, .Value = value}
    End Function

    Private Function Rows(sheet As XmlDocument) As List(Of XmlElement)
        Return sheet.GetElementsByTagName("row").Cast(Of XmlElement)().ToList()
    End Function

    <Fact>
    Public Sub AddsRowsUnderARenamedAndAnAddedSheet()
        Dim book = NewWorkbook()
        Dim work = Path.Combine(NewFolder(), "work")
        Dim editor As New ExcelEditorClass(work)
        Assert.True(editor.OpenExcelFile(book))
        Dim row = New List(Of ExcelEditorClass.ColumnData) From {
            Column(ExcelEditorClass.DataType.String, "山田商店"),
            New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Date, .ValueDate = #10/5/2024#},
            New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Numeric, .Value = "12800", .IsCamma = True},
            New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Link, .Value = "receipt.jpg", .ValueHyperLink = "/data/receipt.jpg"},
            Column(ExcelEditorClass.DataType.Empty)}
        ' The template holds only Sheet1; the asserts below show that the first call renames it to
        ' "2024年" and the second adds a sheet.
        editor.AddNewRow(row, "2024年")
        editor.AddNewRow(row, "2025年")
        editor.Close()

        ' Close removes the work folder and keeps the previous workbook beside it: book.xlsx
        ' leaves book.old.
        Assert.False(Directory.Exists(work))
        Assert.True(File.Exists(Path.ChangeExtension(book, "old")))
        Dim sheets = Part(book, "xl/workbook.xml").GetElementsByTagName("sheet").Cast(Of XmlElement)().Select(Function(s) s.GetAttribute("name")).ToList()
        Assert.Equal({"2024年", "2025年"}, sheets)
        Dim first = Part(book, "xl/worksheets/sheet1.xml")
        ' Row 1 is the header and row 2 the new row.
        Assert.Equal({"1", "2"}, Rows(first).Select(Function(r) r.GetAttribute("r")))
        ' The Empty fifth column writes no cell, so both the dimension and the cells stop at
        ' column D.
        Assert.Equal("A1:D2", CType(first.GetElementsByTagName("dimension")(0), XmlElement).GetAttribute("ref"))
        Dim cells = Rows(first)(1).GetElementsByTagName("c").Cast(Of XmlElement)().ToList()
        Assert.Equal({"A2", "B2", "C2", "D2"}, cells.Select(Function(c) c.GetAttribute("r")))
        ' The string cell holds a shared-string index: the four headers take 0 to 3, so 山田商店 is 4.
        Assert.Equal("4", cells(0).InnerText)
        ' A date is stored as its OLE Automation serial number.
        Assert.Equal((#10/5/2024#).ToOADate().ToString(), cells(1).InnerText)
        ' The number is written without grouping; the comma display comes from its style.
        Assert.Equal("12800", cells(2).InnerText)
        Dim styles = Part(book, "xl/styles.xml").GetElementsByTagName("cellXfs")(0).ChildNodes.Cast(Of XmlElement)().ToList()
        ' Built-in numFmtId 14 is a short date; the Numeric cell with IsCamma uses format 5.
        Assert.Equal("14", styles(CInt(cells(1).GetAttribute("s"))).GetAttribute("numFmtId"))
        Assert.Equal("5", styles(CInt(cells(2).GetAttribute("s"))).GetAttribute("numFmtId"))
        ' The link cell uses a format whose xfId is 1.
        Assert.Equal("1", styles(CInt(cells(3).GetAttribute("s"))).GetAttribute("xfId"))
        Dim strings = Part(book, "xl/sharedStrings.xml").GetElementsByTagName("t").Cast(Of XmlElement)().Select(Function(t) t.InnerText).ToList()
        Assert.Equal({"取引年月日", "取引金額", "取引先", "ファイル", "山田商店", "receipt.jpg"}, strings)
        Dim link = CType(Part(book, "xl/worksheets/_rels/sheet1.xml.rels").GetElementsByTagName("Relationship")(0), XmlElement)
        Assert.Equal("file:///data/receipt.jpg", link.GetAttribute("Target"))
        Dim hyperlink = CType(first.GetElementsByTagName("hyperlink", Main)(0), XmlElement)
        Assert.Equal("D2", hyperlink.GetAttribute("ref"))
        ' The sheet's hyperlink refers to its relationship by the same id.
        Assert.Equal(link.GetAttribute("Id"), hyperlink.GetAttribute("id", "http://schemas.openxmlformats.org/officeDocument/2006/relationships"))
        ' The added sheet starts from the plain worksheet and gets the next relationship id.
        Assert.Equal({"2"}, Rows(Part(book, "xl/worksheets/sheet2.xml")).Select(Function(r) r.GetAttribute("r")))
        Dim added = Part(book, "xl/_rels/workbook.xml.rels").GetElementsByTagName("Relationship").Cast(Of XmlElement)().Last()
        ' The new sheet's relationship comes last in the workbook's relationships.
        Assert.Equal({"rId4", "worksheets/sheet2.xml"}, {added.GetAttribute("Id"), added.GetAttribute("Target")})
    End Sub

    <Fact>
    Public Sub RefusesAWorkFolderThatHoldsFiles()
        Dim work = NewFolder()
        File.WriteAllText(Path.Combine(work, "other.txt"), "")
        ' A work folder that already holds a file makes OpenExcelFile return False.
        Assert.False(New ExcelEditorClass(work).OpenExcelFile(NewWorkbook()))
    End Sub

    <Fact>
    Public Sub NumbersTheNewRowAfterTheDimensionAndReusesSharedStrings()
        ' The dimension claims rows up to 20 though the sheet data holds only the header row.
        Dim book = NewWorkbook(("xl/worksheets/sheet1.xml", "A1:D1", "A1:F20"))
        Dim editor As New ExcelEditorClass(Path.Combine(NewFolder(), "work"))
        editor.OpenExcelFile(book)
        ' The Empty first column writes no cell, so the first cell is in B; "取引先" is already a
        ' header string, so its index 2 is reused.
        editor.AddNewRow(New List(Of ExcelEditorClass.ColumnData) From {Column(ExcelEditorClass.DataType.Empty), Column(ExcelEditorClass.DataType.String, "取引先")}, "Sheet1")
        editor.Close()
        Dim sheet = Part(book, "xl/worksheets/sheet1.xml")
        Dim cell = CType(Rows(sheet).Last().FirstChild, XmlElement)
        Assert.Equal("B21", cell.GetAttribute("r"))
        Assert.Equal("2", cell.InnerText)
        Assert.Equal(4, Part(book, "xl/sharedStrings.xml").GetElementsByTagName("si").Count)
        ' The new row is numbered after the dimension's last row, 20 + 1 = 21, and the dimension's
        ' end column shrinks from F to B, the new row's last cell.
        Assert.Equal("A1:B21", CType(sheet.GetElementsByTagName("dimension")(0), XmlElement).GetAttribute("ref"))
    End Sub

    <Fact>
    Public Sub WritesEachSheetToItsOwnPartAndANewSheetUnderUnusedNumbers()
        ' As saved after the second of three sheets was deleted: sheet ids 1 and 3, parts sheet1.xml and sheet2.xml.
        Dim book = NewWorkbook(("xl/workbook.xml", "</sheets>", "<sheet name=""2024年"" sheetId=""3"" r:id=""rId4""/></sheets>"),
            ("xl/_rels/workbook.xml.rels", "</Relationships>", "<Relationship Id=""rId4"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet2.xml""/></Relationships>"),
            ("xl/worksheets/sheet2.xml", "A1:D1", "A1:D1"))
        Dim editor As New ExcelEditorClass(Path.Combine(NewFolder(), "work"))
        editor.OpenExcelFile(book)
        ' "2024年" points to sheet2.xml through rId4, so its row must land there and sheet1.xml
        ' keep only its header.
        editor.AddNewRow(New List(Of ExcelEditorClass.ColumnData) From {Column(ExcelEditorClass.DataType.String, "山田商店")}, "2024年")
        ' "2025年" is new and should take sheetId 4, one above the highest id 3, and a part of its
        ' own.
        editor.AddNewRow(New List(Of ExcelEditorClass.ColumnData) From {Column(ExcelEditorClass.DataType.String, "鈴木商店")}, "2025年")
        editor.Close()
        Assert.Equal(1, Rows(Part(book, "xl/worksheets/sheet1.xml")).Count)
        ' 山田商店 is shared string 4, after the four headers.
        Assert.Equal("4", Rows(Part(book, "xl/worksheets/sheet2.xml")).Last().InnerText)
        Dim added = Part(book, "xl/workbook.xml").GetElementsByTagName("sheet").Cast(Of XmlElement)().Last()
        Assert.Equal({"2025年", "4"}, {added.GetAttribute("name"), added.GetAttribute("sheetId")})
        Dim target = Part(book, "xl/_rels/workbook.xml.rels").GetElementsByTagName("Relationship").Cast(Of XmlElement)().
            Single(Function(r) r.GetAttribute("Id") = added.GetAttribute("r:id")).GetAttribute("Target")
        ' 鈴木商店 comes next as 5, in the new sheet's only row.
        Assert.Equal("5", Rows(Part(book, "xl/" & target)).Single().InnerText)
        ' The package gives the new part the worksheet content type.
        Dim types = Part(book, "[Content_Types].xml").GetElementsByTagName("Override").Cast(Of XmlElement)()
        Assert.Contains(types, Function(t) t.GetAttribute("PartName") = "/xl/" & target AndAlso t.GetAttribute("ContentType").EndsWith("worksheet+xml"))
    End Sub

    <Fact>
    Public Sub AddsTheFirstLinkOfASheetAndADateTimeUnderACommaCulture()
        ' A sheet saved with no links and with page margins, and a plain currency format before the applied one.
        Dim book = NewWorkbook(("xl/worksheets/sheet1.xml", "<hyperlinks/>", "<pageMargins left=""0.7"" right=""0.7"" top=""0.75"" bottom=""0.75"" header=""0.3"" footer=""0.3""/>"),
            ("xl/styles.xml", "<xf numFmtId=""5""", "<xf numFmtId=""5"" fontId=""0"" fillId=""0"" borderId=""0"" xfId=""0""/><xf numFmtId=""5"""))
        ' The thread culture is saved and restored in Finally, so the tests that follow are not
        ' affected.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' de-DE writes decimals with a comma; the serial must still be written with a point.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim editor As New ExcelEditorClass(Path.Combine(NewFolder(), "work"))
            editor.OpenExcelFile(book)
            editor.AddNewRow(New List(Of ExcelEditorClass.ColumnData) From {
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Date, .ValueDate = #10/5/2024 12:00:00 PM#},
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Numeric, .Value = "12800", .IsCamma = True},
                New ExcelEditorClass.ColumnData With {.DataType = ExcelEditorClass.DataType.Link, .Value = "receipt.jpg", .ValueHyperLink = "/data/receipt.jpg"}}, "Sheet1")
            editor.Close()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Dim sheet = Part(book, "xl/worksheets/sheet1.xml")
        Dim cells = Rows(sheet).Last().ChildNodes.Cast(Of XmlElement)().ToList()
        ' Noon on 5 Oct 2024 gives 45570.5; the Numeric cell must take style 3, not the plain
        ' numFmtId 5 entry placed ahead of it.
        Assert.Equal({"45570.5", "3"}, {cells(0).InnerText, cells(1).GetAttribute("s")})
        ' The hyperlinks element goes where the schema orders it, after the data and before the margins.
        Assert.Equal({"sheetData", "hyperlinks", "pageMargins"}, sheet.DocumentElement.ChildNodes.Cast(Of XmlNode)().Skip(1).Select(Function(n) n.LocalName))
        ' The link is the third column, so the hyperlink refers to C2.
        Assert.Equal("C2", CType(sheet.GetElementsByTagName("hyperlink")(0), XmlElement).GetAttribute("ref"))
    End Sub
End Class
