' Edits an .xlsx workbook by unpacking it into a work folder, changing its XML parts in memory,
' and zipping the folder back in place of the original. OpenExcelFile extracts the package and
' calls LastAbend, which locks the source file and has InitData load the workbook, its
' relationships, the shared strings and the style indexes. Each AddNewRow call first selects the
' named sheet through SetTargetSheetSet, which saves the sheet loaded before it, then appends one
' row. The row's strings go into the shared string table and its links into the sheet's
' relationships part. Close saves every part, keeps the original as .old, rebuilds the zip and
' deletes the work folder.
Option Strict On
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ExcelEditorClass
	Implements IDisposable

	Private _workFolderPath As String = String.Empty
	Private _xlsxFilePath As String = String.Empty
	Private _ExcelFileStream As IO.FileStream = Nothing
	''' <summary>
	''' Maps each sheet name to the number in its part name, e.g. "Sheet1" to "1" for
	''' worksheets/sheet1.xml.
	''' </summary>
	Private _RegistSheet As New Dictionary(Of String, String)
	''' <summary>
	''' Holds the si entries of sharedStrings in document order, so a list index is the shared
	''' string index written into a cell.
	''' </summary>
	Private _RegistStringValue As New List(Of String)
	''' <summary>
	''' Last used row of the current sheet, reread from its dimension whenever a sheet is selected
	''' and raised by one before each new row.
	''' </summary>
	Private _LastRow As Integer = 2
	''' <summary>
	''' Highest numeric rId in the current sheet's relationships; each new link takes the next
	''' number.
	''' </summary>
	Private _HyperLinkMaxID As Integer = 0
	Private _DocWorkbook As Xml.XmlDocument
	Private _DocWorkbookRes As Xml.XmlDocument
	Private _DocSharedStrings As Xml.XmlDocument
	Private _DocResource As Xml.XmlDocument
	Private _DocSheet As Xml.XmlDocument
	''' <summary>
	''' The ref attribute of the current sheet's dimension element; AddNewRow moves its end to the
	''' last cell written.
	''' </summary>
	Private _LastDataCell As Xml.XmlAttribute
	Private disposedValue As Boolean
	''' <summary>
	''' Name of the sheet now loaded; it stays empty until the first AddNewRow, so the first switch
	''' has no earlier sheet to save.
	''' </summary>
	Private _BeforeSheetName As String = ""
	Private _NowSheetIndex As String = ""
	''' <summary>
	''' Set when a sheet is created, so that Save also writes workbook.xml and its relationships;
	''' cleared by each Save.
	''' </summary>
	Private _IsSheetAdd As Boolean = False
	Private Const _ConResourceDefault As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""></Relationships>"
	''' <summary>
	''' Worksheet elements that the schema orders after hyperlinks, used to find where a new
	''' hyperlinks element goes.
	''' </summary>
	Private ReadOnly _ConAfterHyperlinks As String() = {"printOptions", "pageMargins", "pageSetup", "headerFooter", "rowBreaks", "colBreaks",
		"customProperties", "cellWatches", "ignoredErrors", "smartTags", "drawing", "legacyDrawing", "legacyDrawingHF", "picture",
		"oleObjects", "controls", "webPublishItems", "tableParts", "extLst"}
	''' <summary>
	''' Indexes into cellXfs used as a cell's s attribute; "0" stays when InitData finds no match.
	''' </summary>
	Private _StyleHyperLink As String = "0"
	Private _StyleDate As String = "0"
	Private _StyleAmount As String = "0"

	''' <summary>
	''' WorkFolderPath receives the unpacked package and must be missing or hold no files when
	''' OpenExcelFile runs.
	''' </summary>
	Public Sub New(ByVal WorkFolderPath As String)
		_workFolderPath = WorkFolderPath
	End Sub

	''' <summary>
	''' Returns False without extracting when the work folder already holds any file, even in a
	''' subfolder, so leftover parts are never mixed with a new package.
	''' </summary>
	Public Function OpenExcelFile(ByVal xlsxFilePath As String) As Boolean
		_xlsxFilePath = xlsxFilePath

		If Not IO.Directory.Exists(_workFolderPath) Then
			IO.Directory.CreateDirectory(_workFolderPath)
		Else
			If IO.Directory.GetFiles(_workFolderPath, "*", IO.SearchOption.AllDirectories).Length <> 0 Then
				Return False
			End If
		End If
		System.IO.Compression.ZipFile.ExtractToDirectory(_xlsxFilePath, _workFolderPath)
		LastAbend()
		Return True
	End Function

	Public Sub LastAbend()
		' Keeps a read handle on the source file until Close or Dispose. Other processes can read it but
		' not write it in the meantime.
		_ExcelFileStream = IO.File.Open(_xlsxFilePath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
		InitData()
	End Sub

	''' <summary>
	''' Each list entry becomes a cell whose column comes from its index. With _LastRow 5 and three
	''' entries, the row is 6 with cells A6, B6 and C6.
	''' </summary>
	Public Sub AddNewRow(ByVal ColumnValues As List(Of ColumnData), ByVal SheetName As String)
		SetTargetSheetSet(SheetName)

		Dim nodeSheetDataSet = _DocSheet.GetElementsByTagName("sheetData")
		_LastRow += 1
		' The row takes sheetData's namespace so that it is saved in the sheet's namespace and not
		' as an unqualified element.
		Dim rowElement As Xml.XmlElement = _DocSheet.CreateElement("row", nodeSheetDataSet(0).NamespaceURI)
		SetAttribute(_DocSheet, rowElement, "r", _LastRow.ToString())
		SetAttribute(_DocSheet, rowElement, "spans", "1:10")
		Dim lastCellName = ""
		For i = 0 To ColumnValues.Count - 1
			Dim columnValue = ColumnValues.Item(i)
			If columnValue.DataType = DataType.Empty Then
				Continue For
			End If
			' The column letters follow the list index, so index 2 gives C and index 26 gives AA.
			' Empty entries are skipped but still use up their letter.
			Dim cellName As String = If(i >= 26, Chr(&H40 + i \ 26), "") + Chr(&H41 + i Mod 26) + _LastRow.ToString
			Dim cell As Xml.XmlElement = _DocSheet.CreateElement("c", rowElement.NamespaceURI)
			SetAttribute(_DocSheet, cell, "r", cellName)
			rowElement.AppendChild(cell)

			' Link cells get t="s" so their value is read as a shared string index. Numeric cells
			' get no type, so the value is read as a number, and the amount style is added only
			' when IsCamma is set.
			Select Case columnValue.DataType
				Case DataType.String
					SetAttribute(_DocSheet, cell, "t", "s")
					rowElement.AppendChild(cell)
				Case DataType.Date
					SetAttribute(_DocSheet, cell, "s", _StyleDate)
					rowElement.AppendChild(cell)

				Case DataType.Link
					SetAttribute(_DocSheet, cell, "s", _StyleHyperLink)
					SetAttribute(_DocSheet, cell, "t", "s")
					rowElement.AppendChild(cell)

				Case DataType.Numeric
					If columnValue.IsCamma Then
						SetAttribute(_DocSheet, cell, "s", _StyleAmount)
					End If

			End Select

			Dim valueElement As Xml.XmlElement = _DocSheet.CreateElement("v", rowElement.NamespaceURI)
			Select Case columnValue.DataType
				Case DataType.String, DataType.Link
					' A repeated string reuses the index of its first match. A new one is appended
					' to both the sst element and the list, which keeps the two aligned: with four
					' strings already held, the new one gets index 4.
					Dim valueIndex As Integer
					If _RegistStringValue.Contains(columnValue.Value) Then
						'登録済み文字列
						valueIndex = _RegistStringValue.IndexOf(columnValue.Value)
					Else
						valueIndex = _RegistStringValue.Count
						Dim sstElement = _DocSharedStrings.GetElementsByTagName("sst")(0)
						Dim siElement = _DocSharedStrings.CreateElement("si", sstElement.NamespaceURI)
						Dim tElement = _DocSharedStrings.CreateElement("t", sstElement.NamespaceURI)
						tElement.AppendChild(_DocSharedStrings.CreateTextNode(columnValue.Value))
						siElement.AppendChild(tElement)
						sstElement.AppendChild(siElement)
						'新規の文字列
						_RegistStringValue.Add(columnValue.Value)
					End If
					valueElement.AppendChild(_DocSheet.CreateTextNode(valueIndex.ToString))
					If columnValue.DataType = DataType.Link Then
						' ハイパーリンクの場合
						_HyperLinkMaxID += 1
						Dim idStr As String = "rId" + _HyperLinkMaxID.ToString()
						'リンクの設定
						Dim tmp = _DocSheet.GetElementsByTagName("hyperlinks")(0)
						If tmp Is Nothing Then
							' A sheet without links has no hyperlinks element. It goes before the first
							' element that the schema orders after it.
							tmp = _DocSheet.CreateElement("hyperlinks", _DocSheet.DocumentElement.NamespaceURI)
							_DocSheet.DocumentElement.InsertBefore(tmp, _DocSheet.DocumentElement.ChildNodes.Cast(Of Xml.XmlNode).
								FirstOrDefault(Function(n) _ConAfterHyperlinks.Contains(n.LocalName)))
						End If
						Dim tmpHyperLink = _DocSheet.CreateElement("hyperlink", tmp.NamespaceURI)
						SetAttribute(_DocSheet, tmpHyperLink, "ref", cellName)
						SetAttribute(_DocSheet, tmpHyperLink, "r:id", idStr, tmp.GetNamespaceOfPrefix("r"))
						tmp.AppendChild(tmpHyperLink)
						'参照リンクの設定
						tmp = _DocResource.GetElementsByTagName("Relationships")(0)
						Dim tmpRelationship = _DocResource.CreateElement("Relationship", tmp.NamespaceURI)
						SetAttribute(_DocResource, tmpRelationship, "Id", idStr)
						SetAttribute(_DocResource, tmpRelationship, "Type",
							 "http://schemas.openxmlformats.org/officeDocument/2006/relationships/hyperlink")
						SetAttribute(_DocResource, tmpRelationship, "Target", "file://" + columnValue.ValueHyperLink)
						SetAttribute(_DocResource, tmpRelationship, "TargetMode", "External")
						tmp.AppendChild(tmpRelationship)
					End If

				Case DataType.Date
					' Stored as an OLE serial day number with a point for the decimals. The date style
					' makes it display as a date.
					valueElement.AppendChild(_DocSheet.CreateTextNode(columnValue.ValueDate.ToOADate.ToString(Globalization.CultureInfo.InvariantCulture)))
				Case DataType.Numeric
					' Value is written as given, with no conversion.
					valueElement.AppendChild(_DocSheet.CreateTextNode(columnValue.Value))
			End Select
			cell.AppendChild(valueElement)
			lastCellName = cellName
		Next

		' A row whose entries are all Empty is still appended, but the dimension then stays as it
		' was.
		nodeSheetDataSet(0).AppendChild(rowElement)
		If lastCellName <> "" Then
			' Only the end of the range changes: "A1:D5" with last cell C6 becomes "A1:C6".
			_LastDataCell.Value = _LastDataCell.Value.Split(":"c)(0) & ":" & lastCellName
		End If

	End Sub

	''' <summary>
	''' Writes the in-memory parts back into the work folder. sharedStrings is written on every
	''' call, but the sheet parts only once a sheet has been selected.
	''' </summary>
	Public Sub Save()
		If _IsSheetAdd Then
			_DocWorkbook.Save(GetFullPath("xl\workbook.xml"))
			_DocWorkbookRes.Save(GetFullPath("xl\_rels\workbook.xml.rels"))
		End If
		_IsSheetAdd = False
		_DocSharedStrings.Save(GetFullPath("xl\sharedStrings.xml"))
		If Not _NowSheetIndex.Equals(String.Empty) Then
			_DocResource.Save(GetFullPath(String.Format("xl\worksheets\_rels\sheet{0}.xml.rels", _NowSheetIndex)))
			_DocSheet.Save(GetFullPath(String.Format("xl\worksheets\sheet{0}.xml", _NowSheetIndex)))
		End If
	End Sub

	Public Sub Close()
		Save()
		' The lock stream is released before the move, because its share mode allows other readers
		' but does not allow the file to be renamed.
		_ExcelFileStream.Close()
		' Any earlier .old file is replaced, so book.xlsx becomes book.old and only the latest
		' original is kept.
		Dim oldfilePath = IO.Path.ChangeExtension(_xlsxFilePath, "old")
		If IO.File.Exists(oldfilePath) Then
			IO.File.Delete(oldfilePath)
		End If
		IO.File.Move(_xlsxFilePath, oldfilePath)
		Dim enc = System.Text.Encoding.GetEncoding("UTF-8")
		' With includeBaseDirectory False the parts sit at the root of the zip, and entry names
		' are UTF-8 encoded.
		System.IO.Compression.ZipFile.CreateFromDirectory(_workFolderPath, _xlsxFilePath, System.IO.Compression.CompressionLevel.Fastest, False, enc)

		' Removing the work folder lets a later OpenExcelFile on the same folder pass its
		' empty-folder check.
		IO.Directory.Delete(_workFolderPath, True)
		Dispose()
	End Sub


	Private Sub InitData()
		_DocWorkbook = GetXMLDocument("xl\workbook.xml")
		_DocWorkbookRes = GetXMLDocument("xl\_rels\workbook.xml.rels")
		' The part number is taken from the relationship target, so the target
		' "worksheets/sheet3.xml" stores "3".
		For Each workSheet As Xml.XmlElement In _DocWorkbook.GetElementsByTagName("sheets")(0).ChildNodes
			' A sheet's part is the target of its relationship. Its number can differ from the
			' sheet id once sheets were deleted or reordered.
			Dim relation = _DocWorkbookRes.GetElementsByTagName("Relationship").Cast(Of Xml.XmlElement).
				First(Function(r) r.GetAttribute("Id") = workSheet.GetAttribute("id", workSheet.GetNamespaceOfPrefix("r")))
			_RegistSheet.Add(workSheet.Attributes("name").Value, Regex.Match(relation.GetAttribute("Target"), "sheet(\d+)\.xml").Groups(1).Value)
		Next

		_DocSharedStrings = GetXMLDocument("xl\sharedStrings.xml")
		' The first child of each si supplies the text. An empty t element has no text node and is
		' stored as an empty string, so the list indexes stay aligned with the si entries.
		For Each element As Xml.XmlElement In _DocSharedStrings.GetElementsByTagName("si")
			If element.ChildNodes(0).FirstChild Is Nothing Then
				' 空文字
				_RegistStringValue.Add(String.Empty)
			Else
				_RegistStringValue.Add(element.ChildNodes(0).FirstChild.Value)

			End If
		Next

		' ハイパーリンクのスタイルを探して、見つかったのであればそのスタイルを使用する
		Dim doc = GetXMLDocument("xl\styles.xml")
		' The position of an xf in cellXfs is the number that a cell's s attribute refers to.
		Dim cellXfs = doc.GetElementsByTagName("cellXfs")(0)
		Dim cellXfList = cellXfs.ChildNodes
		Dim hyperlinkXfId As String = ""
		' Finds the xfId of the cell style with that name; the loop below then takes the first
		' cellXfs entry built on it as the link style.
		For Each cellStyle As Xml.XmlNode In doc.GetElementsByTagName("cellStyles")(0).ChildNodes
			If cellStyle.Attributes("name").Value = "ハイパーリンク" Then
				hyperlinkXfId = cellStyle.Attributes("xfId").Value
				Exit For
			End If
		Next
		For i = 0 To cellXfList.Count - 1
			If cellXfList(i).Attributes("xfId").Value = hyperlinkXfId Then
				_StyleHyperLink = i.ToString
				Exit For
			End If
		Next

		' The date style is the first xf with number format 14, no fill, and both number format
		' and alignment applied.
		For i = 0 To cellXfList.Count - 1
			If cellXfList(i).Attributes("numFmtId").Value = "14" AndAlso
			cellXfList(i).Attributes("fillId").Value = "0" AndAlso
			cellXfList(i).Attributes("applyNumberFormat") IsNot Nothing AndAlso
			 cellXfList(i).Attributes("applyNumberFormat").Value = "1" AndAlso
			 cellXfList(i).Attributes("applyAlignment") IsNot Nothing AndAlso
			 cellXfList(i).Attributes("applyAlignment").Value = "1" Then
				_StyleDate = i.ToString
				Exit For
			End If
		Next
		' When nothing matched, a left-aligned date xf is appended at index Count (twelve existing
		' xfs give "12"). styles.xml is saved at once because this document is not kept in a
		' field.
		If _StyleDate = "0" Then
			_StyleDate = cellXfList.Count.ToString()
			Dim xfDataNode = doc.CreateElement("xf", cellXfs.NamespaceURI)
			SetAttribute(doc, xfDataNode, "numFmtId", "14")
			SetAttribute(doc, xfDataNode, "fontId", "0")
			SetAttribute(doc, xfDataNode, "fillId", "0")
			SetAttribute(doc, xfDataNode, "borderId", "0")
			SetAttribute(doc, xfDataNode, "xfId", "0")
			SetAttribute(doc, xfDataNode, "applyNumberFormat", "1")
			SetAttribute(doc, xfDataNode, "applyAlignment", "1")
			Dim xfDataAlignmentNode = doc.CreateElement("alignment", cellXfs.NamespaceURI)
			SetAttribute(doc, xfDataAlignmentNode, "horizontal", "left")
			xfDataNode.AppendChild(xfDataAlignmentNode)
			cellXfs.AppendChild(xfDataNode)
			doc.Save(GetFullPath("xl\styles.xml"))
		End If

		' Takes the first xf with number format 5, the format applied and no fill; if there is
		' none, the next loop accepts any xf with format 5, and otherwise the default "0" stays.
		For i = 0 To cellXfList.Count - 1
			If cellXfList(i).Attributes("numFmtId").Value = "5" AndAlso
				 cellXfList(i).Attributes("applyNumberFormat") IsNot Nothing AndAlso
				 cellXfList(i).Attributes("applyNumberFormat").Value = "1" AndAlso
				 cellXfList(i).Attributes("fillId").Value = "0" Then
				_StyleAmount = i.ToString
				Exit For
			End If
		Next

		If _StyleAmount = "0" Then
			For i = 0 To cellXfList.Count - 1
				If cellXfList(i).Attributes("numFmtId").Value = "5" Then
					_StyleAmount = i.ToString
					Exit For
				End If
			Next
		End If

		' SetTargetSheetSet writes each sheet's rels part into this folder.
		Dim resBaseFolder = GetFullPath("xl\worksheets\_rels")
		If Not IO.Directory.Exists(resBaseFolder) Then
			IO.Directory.CreateDirectory(resBaseFolder)
		End If
	End Sub

	'対象シートの切り替え
	Private Sub SetTargetSheetSet(ByVal SheetName As String)
		' Consecutive rows for the same sheet keep using the documents already in memory. A real
		' switch saves first, because _DocSheet and _DocResource are about to be replaced.
		If _BeforeSheetName = SheetName Then
			Return
		End If
		If Not _BeforeSheetName.Equals(String.Empty) Then
			Save()
		End If
		_BeforeSheetName = SheetName

		' A workbook whose only sheet is Sheet1 has that sheet renamed and used. The mapping is
		' rebuilt under the new name, and workbook.xml is saved here because _IsSheetAdd stays
		' False.
		If _RegistSheet.Count = 1 AndAlso _RegistSheet.ContainsKey("Sheet1") Then
			'シートが一つしかなく、Sheet1の場合は１ページ目として使用
			_DocWorkbook.GetElementsByTagName("sheets")(0).FirstChild.Attributes("name").Value = SheetName
			_NowSheetIndex = _RegistSheet("Sheet1")
			_RegistSheet.Clear()
			_RegistSheet.Add(SheetName, _NowSheetIndex)
			_DocWorkbook.Save(GetFullPath("xl\workbook.xml"))
		Else
			If _RegistSheet.ContainsKey(SheetName) Then
				'既存シートの切り替え
				_NowSheetIndex = _RegistSheet(SheetName)
			Else
				'シートの新規生成
				' The new sheet id and part number are above every sheet id and part number in use.
				Dim lastIndex As Integer = 0
				For Each workSheet As Xml.XmlElement In _DocWorkbook.GetElementsByTagName("sheets")(0).ChildNodes
					' With sheetIds 1 and 2 and parts sheet1 and sheet4, the new sheet gets
					' sheetId 5 and the part sheet5.xml.
					lastIndex = Math.Max(lastIndex, Math.Max(CInt(workSheet.GetAttribute("sheetId")), CInt(_RegistSheet(workSheet.GetAttribute("name")))))
				Next
				_NowSheetIndex = (lastIndex + 1).ToString
				_RegistSheet.Add(SheetName, _NowSheetIndex)
				_IsSheetAdd = True
				' The new sheet's XML comes from an embedded resource; it is written to disk here
				' and loaded further below like any existing sheet.
				Dim myDLL As [Assembly] = Assembly.GetExecutingAssembly
				Using sr As New System.IO.StreamReader(myDLL.GetManifestResourceStream("ExcelEditor.DefautlSheet.txt"),
											Encoding.GetEncoding("UTF-8"))
					IO.File.WriteAllText(GetFullPath(String.Format("xl\worksheets\sheet{0}.xml", _NowSheetIndex)), sr.ReadToEnd)
				End Using
				'リソースファイルにシート情報追加
				Dim relationshipsNode = _DocWorkbookRes.GetElementsByTagName("Relationships")(0)
				Dim resId As Integer = 0
				For Each node As Xml.XmlNode In relationshipsNode.ChildNodes
					' The new workbook relationship takes one more than the highest number in any
					' existing Id, so with rId1 to rId7 present it gets rId8.
					resId = Math.Max(resId, CInt(Regex.Match(node.Attributes("Id").Value, "[\d]+").Value))
				Next
				resId += 1
				Dim newRid As String = String.Format("rId{0}", resId)
				Dim newRelationship = _DocWorkbookRes.CreateElement("Relationship", relationshipsNode.NamespaceURI)
				SetAttribute(_DocWorkbookRes, newRelationship, "Id", newRid)
				SetAttribute(_DocWorkbookRes, newRelationship, "Type",
							 "http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet")
				SetAttribute(_DocWorkbookRes, newRelationship, "Target", String.Format("worksheets/sheet{0}.xml", _NowSheetIndex))
				relationshipsNode.AppendChild(newRelationship)
				'コンテンツタイプにシート追加
				Dim docContentTypes = GetXMLDocument("[Content_Types].xml")
				Dim newOverride = docContentTypes.CreateElement("Override", docContentTypes.DocumentElement.NamespaceURI)
				SetAttribute(docContentTypes, newOverride, "PartName", String.Format("/xl/worksheets/sheet{0}.xml", _NowSheetIndex))
				SetAttribute(docContentTypes, newOverride, "ContentType", "application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml")
				docContentTypes.DocumentElement.AppendChild(newOverride)
				docContentTypes.Save(GetFullPath("[Content_Types].xml"))
				'シート情報の追加
				Dim sheetNode = _DocWorkbook.GetElementsByTagName("sheets")(0)
				Dim newSheet = _DocWorkbook.CreateElement("sheet", sheetNode.NamespaceURI)
				SetAttribute(_DocWorkbook, newSheet, "r:id", newRid, sheetNode.GetNamespaceOfPrefix("r"))
				SetAttribute(_DocWorkbook, newSheet, "sheetId", _NowSheetIndex)
				SetAttribute(_DocWorkbook, newSheet, "name", SheetName)
				sheetNode.AppendChild(newSheet)
			End If
		End If
		Dim resFile = GetFullPath(String.Format("xl\worksheets\_rels\sheet{0}.xml.rels", _NowSheetIndex))
		' A sheet without a rels part gets the empty default, so that links can be added to it.
		If Not IO.File.Exists(resFile) Then
			IO.File.WriteAllText(resFile, _ConResourceDefault)
		End If
		_DocResource = GetXMLDocument(String.Format("xl\worksheets\_rels\sheet{0}.xml.rels", _NowSheetIndex))
		'最大番号のリンクRid取得
		_HyperLinkMaxID = 0
		For Each r As Xml.XmlNode In _DocResource.GetElementsByTagName("Relationships")(0).ChildNodes
			' Only Ids starting with rId count toward the highest link number.
			If r.Attributes("Id") IsNot Nothing AndAlso r.Attributes("Id").Value.StartsWith("rId") Then
				_HyperLinkMaxID = Math.Max(_HyperLinkMaxID, CInt(Regex.Match(r.Attributes("Id").Value, "[\d]+").Value))
			End If
		Next

		_DocSheet = GetXMLDocument(String.Format("xl\worksheets\sheet{0}.xml", _NowSheetIndex))
		Dim dimensionNodeSet = _DocSheet.GetElementsByTagName("dimension")
		_LastDataCell = dimensionNodeSet(0).Attributes("ref")
		Dim dataR = _LastDataCell.Value.Split(":"c)
		' The row number comes from the text after the colon, or from the whole ref when there is
		' none, so "A1:C6" gives 6 and "A1" gives 1. If no digits are found, _LastRow keeps its
		' previous value.
		Dim rowNumberS = Regex.Match(If(dataR.Length = 2, dataR(1), dataR(0)), "[\d]+").Value
		If IsNumeric(rowNumberS) Then
			_LastRow = CInt(rowNumberS)
		End If
	End Sub

	Private Sub SetAttribute(ByRef Document As Xml.XmlDocument,
	 ByRef Element As Xml.XmlElement, ByVal AttributeName As String, ByVal Value As String, Optional ByVal NS As String = "")
		Dim tmp As Xml.XmlAttribute
		' With a namespace the attribute is created as a qualified name in it, so "r:id" is saved
		' with the r prefix bound to that namespace.
		If NS = "" Then
			tmp = Document.CreateAttribute(AttributeName)
		Else
			tmp = Document.CreateAttribute(AttributeName, NS)
		End If
		tmp.Value = Value
		Element.Attributes.Append(tmp)
	End Sub

	Private Function GetXMLDocument(ByVal FileName As String) As System.Xml.XmlDocument
		Dim myDoc As New Xml.XmlDocument
		' Without a resolver, no external DTD or entity is fetched while a part is loaded.
		myDoc.XmlResolver = Nothing
		myDoc.Load(GetFullPath(FileName))
		Return myDoc
	End Function

	Private Function GetFullPath(ByVal FileName As String) As String
		' Part names are relative to the work folder, with backslashes as separators.
		Return System.IO.Path.Combine(_workFolderPath, FileName)
	End Function

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			' The lock stream is closed only on an explicit dispose, and the flag makes any later
			' call do nothing.
			If disposing AndAlso _ExcelFileStream IsNot Nothing Then
				_ExcelFileStream.Close()
			End If
			Me.disposedValue = True
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	''' <summary>
	''' Empty entries write no cell but still take up their column.
	''' </summary>
	Public Enum DataType
		[String]
		[Date]
		Link
		Numeric
		Empty
	End Enum

	''' <summary>
	''' String and Link read Value, Link also reads ValueHyperLink, Date reads only ValueDate, and
	''' Numeric reads Value together with IsCamma.
	''' </summary>
	Public Structure ColumnData
		Public Property Value As String
		Public Property ValueDate As Date
		Public Property ValueHyperLink As String
		Public Property DataType As DataType
		Public Property IsCamma As Boolean
	End Structure

End Class
