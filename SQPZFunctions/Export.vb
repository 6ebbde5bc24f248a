Imports ClosedXML.Excel
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Export

    ''' <summary>
    ''' Writes DataTables into workbooks through ClosedXML and sets their print layout. InsertData
    ''' picks the columns, then styles each cell with StyleValue, which reads the row's "__" style
    ''' columns, and ExcelFormat, which turns a .NET format into an Excel one. GetCellRef builds
    ''' references, and AdjustPrint accepts them with or without "$".
    ''' </summary>
    Public Module XlsExport

        ''' <summary>
        ''' Writes Data into sheet "Sheet1" of FileName (created or completed) from StartCell: column titles
        ''' when WithTitles, number formats of the columns when WithFormats, borders when WithBorders,
        ''' filter and column widths when WithFilter. Columns "__ForeColor__X", "__BackColor__X",
        ''' "__Font__X" ("Arial;20;Bold") and "__Format__X" (X = field or All) style the cells and are not written.
        ''' </summary>
        Public Sub InsertData(FileName As String, Data As DataTable, Columns As List(Of Polymorphe.PolyColumn), Sheet As Object, StartCell As String, EndCell As String,
                              WithTitles As Boolean, WithFormats As Boolean, WithBorders As Boolean, WithFilter As Boolean, OpenFile As Boolean)
            Dim Dir As String = IO.Path.GetDirectoryName(FileName)
            ' GetDirectoryName gives "" for a bare file name, so nothing is created in that case.
            If Dir <> "" AndAlso Not IO.Directory.Exists(Dir) Then IO.Directory.CreateDirectory(Dir)
            ' An existing file is opened and added to, so its other sheets, and any cells outside
            ' the written block, are kept.
            Using Wb As XLWorkbook = If(IO.File.Exists(FileName), New XLWorkbook(FileName), New XLWorkbook)
                ' A Sheet that is not a non-empty string, such as a number, falls back to
                ' "Sheet1".
                Dim SheetName As String = If(TypeOf Sheet Is String AndAlso CStr(Sheet) <> "", CStr(Sheet), "Sheet1")
                Dim Ws As IXLWorksheet = Nothing
                If Not Wb.TryGetWorksheet(SheetName, Ws) Then Ws = Wb.Worksheets.Add(SheetName)
                Dim First As IXLCell = Ws.Cell(If(String.IsNullOrEmpty(StartCell), "A1", StartCell))
                Dim Row As Integer = First.Address.RowNumber, Col0 As Integer = First.Address.ColumnNumber
                Dim Cols As New List(Of Polymorphe.PolyColumn)
                If Columns IsNot Nothing Then
                    ' Keeps the order of Columns. A hidden column, or a field missing from Data,
                    ' is dropped, and the columns after it shift left.
                    Cols = Columns.Where(Function(c) c.Visible AndAlso Data.Columns.Contains(c.FieldName)).ToList
                Else
                    For Each C As DataColumn In Data.Columns
                        ' Width 0 makes the width step below leave these columns as they are.
                        If Not C.ColumnName.StartsWith("__") Then Cols.Add(New Polymorphe.PolyColumn(Nothing, Nothing) With {.FieldName = C.ColumnName, .Title = C.ColumnName, .DataType = C.DataType, .Width = 0})
                    Next
                End If
                ' TitleRow stays on the start row even without titles, so the filter range then
                ' begins at the first data row.
                Dim TitleRow As Integer = Row
                If WithTitles Then
                    For i = 0 To Cols.Count - 1
                        With Ws.Cell(Row, Col0 + i)
                            .Value = Cols(i).Title
                            .Style.Font.Bold = True
                            .Style.Fill.BackgroundColor = XLColor.LightGray
                        End With
                    Next
                    Row += 1
                End If
                For Each Dr As DataRow In Data.Rows
                    ' Deleted rows are skipped before their values are read, and they take up no
                    ' sheet row.
                    If Dr.RowState = DataRowState.Deleted Then Continue For
                    For i = 0 To Cols.Count - 1
                        Dim F As String = Cols(i).FieldName
                        Dim Cell As IXLCell = Ws.Cell(Row, Col0 + i)
                        ' DBNull is written as Nothing, so the cell stays empty.
                        Cell.Value = XLCellValue.FromObject(If(IsDBNull(Dr(F)), Nothing, Dr(F)))
                        ' Order of precedence: the row's "__Format__" value (field column first,
                        ' then "All"), then the grid format only when WithFormats. For example,
                        ' "N2" becomes "#,##0.00".
                        Dim Fmt As String = StyleValue(Dr, "__Format__", F)
                        If Fmt = "" AndAlso WithFormats Then Fmt = Cols(i).Format
                        Fmt = ExcelFormat(Fmt)
                        If Fmt <> "" AndAlso Cell.DataType <> XLDataType.Text Then Cell.Style.NumberFormat.Format = Fmt
                        ' Dates with no number format are shown as day/month/year.
                        If Cell.DataType = XLDataType.DateTime AndAlso Fmt = "" Then Cell.Style.DateFormat.Format = "dd/mm/yyyy"
                        Dim Fc As String = StyleValue(Dr, "__ForeColor__", F)
                        ' ColorTranslator.FromHtml takes "#RRGGBB" or a colour name.
                        If Fc <> "" Then Cell.Style.Font.FontColor = XLColor.FromColor(ColorTranslator.FromHtml(Fc))
                        Dim Bc As String = StyleValue(Dr, "__BackColor__", F)
                        If Bc <> "" Then Cell.Style.Fill.BackgroundColor = XLColor.FromColor(ColorTranslator.FromHtml(Bc))
                        ' "Arial;20;Bold" gives name, size and style. An empty value splits into
                        ' one empty part, so no font setting changes.
                        Dim Ft() As String = StyleValue(Dr, "__Font__", F).Split(";"c)
                        If Ft(0) <> "" Then Cell.Style.Font.FontName = Ft(0)
                        If Ft.Length > 1 AndAlso IsNumeric(Ft(1)) Then Cell.Style.Font.FontSize = CDbl(Ft(1))
                        If Ft.Length > 2 Then
                            ' A style part sets both Bold and Italic, so "Italic" alone also
                            ' clears bold.
                            Cell.Style.Font.Bold = Ft(2).ToLower.Contains("bold")
                            Cell.Style.Font.Italic = Ft(2).ToLower.Contains("italic")
                        End If
                        If WithBorders Then Cell.Style.Border.OutsideBorder = XLBorderStyleValues.Thin
                    Next
                    Row += 1
                Next
                ' Row is now one past the last written row. With titles and one data row, Row - 1
                ' = TitleRow + 1, so the filter is set. Without titles, at least two rows are
                ' needed, and the first data row serves as the filter header.
                If WithFilter AndAlso Cols.Count > 0 AndAlso Row - 1 > TitleRow Then
                    Ws.Range(TitleRow, Col0, Row - 1, Col0 + Cols.Count - 1).SetAutoFilter()
                    For i = 0 To Cols.Count - 1
                        ' The grid width is divided by 7 with a floor of 4: 140 gives 20, and 14
                        ' gives 4.
                        If Cols(i).Width > 0 Then Ws.Column(Col0 + i).Width = Math.Max(4, Cols(i).Width / 7)
                    Next
                End If
                Wb.SaveAs(FileName)
            End Using
            ' UseShellExecute opens the workbook with the program linked to its extension.
            If OpenFile Then Process.Start(New ProcessStartInfo(FileName) With {.UseShellExecute = True})
        End Sub

        Private Function StyleValue(Dr As DataRow, Prefix As String, Field As String) As String
            ' The field-specific column wins. If it is empty for this row, the "All" column is
            ' used.
            For Each N In {Prefix & Field, Prefix & "All"}
                If Dr.Table.Columns.Contains(N) Then
                    Dim S As String = General.Isnull(Dr(N), "").ToString
                    If S <> "" Then Return S
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' .NET format of a grid column ("N2", "C", "P1", "dd/MM/yyyy", "0.00"…) as an Excel number format.
        ''' </summary>
        Private Function ExcelFormat(Fmt As String) As String
            If String.IsNullOrEmpty(Fmt) Then Return ""
            ' One letter with optional decimals; no digits means 2. Examples: "P1" gives "0.0%",
            ' "F0" gives "0", and "C" gives "#,##0.00 €".
            Dim M = Text.RegularExpressions.Regex.Match(Fmt, "^([NnFfCcPp])(\d*)$")
            If M.Success Then
                Dim D As Integer = If(M.Groups(2).Value = "", 2, CInt(M.Groups(2).Value))
                Dim Dec As String = If(D > 0, "." & New String("0"c, D), "")
                Select Case M.Groups(1).Value.ToUpper
                    Case "N" : Return "#,##0" & Dec
                    Case "F" : Return "0" & Dec
                    Case "C" : Return "#,##0" & Dec & " €"
                    Case "P" : Return "0" & Dec & "%"
                End Select
            End If
            ' Any other pattern with placeholders or date letters passes through with "MM" changed
            ' to "mm", so "dd/MM/yyyy" becomes "dd/mm/yyyy". A format such as "G" gives "".
            If Fmt.IndexOfAny("0#dMyHhms".ToCharArray) >= 0 Then Return Fmt.Replace("MM", "mm")
            Return ""
        End Function

        ''' <summary>
        ''' Cell reference of a 1-based column and row: (7, 12, True) → "$G$12", (7, 12, False) → "G12".
        ''' </summary>
        Public Function GetCellRef(Col As Integer, Row As Integer, Absolute As Boolean) As String
            Dim Letters As String = ""
            ' Base 26 without a zero digit. Col 28 gives R = 1 ("B"), then Col = 1 gives "A", so
            ' the result is "AB". A Col of 0 or less gives no letters.
            Do While Col > 0
                Dim R As Integer = (Col - 1) Mod 26
                Letters = ChrW(65 + R) & Letters
                Col = (Col - 1) \ 26
            Loop
            Return If(Absolute, "$" & Letters & "$" & Row, Letters & Row)
        End Function

        ''' <summary>
        ''' Print set-up of a sheet: print area, rows of TitleRange repeated on each page, landscape, one page wide.
        ''' </summary>
        Public Sub AdjustPrint(FileName As String, Sheet As String, PrintArea As String, TitleRange As String)
            Using Wb As New XLWorkbook(FileName)
                Dim Ws As IXLWorksheet = Wb.Worksheet(Sheet)
                ' Earlier print areas are cleared so only PrintArea prints. "$" is stripped so
                ' absolute references from GetCellRef work.
                Ws.PageSetup.PrintAreas.Clear()
                Ws.PageSetup.PrintAreas.Add(PrintArea.Replace("$", ""))
                If Not String.IsNullOrEmpty(TitleRange) Then
                    Dim Rg = Ws.Range(TitleRange)
                    ' Only the first and last rows of TitleRange are used; its columns are
                    ' ignored.
                    Ws.PageSetup.SetRowsToRepeatAtTop(Rg.FirstRow.RowNumber, Rg.LastRow.RowNumber)
                End If
                Ws.PageSetup.PageOrientation = XLPageOrientation.Landscape
                ' One page wide, with 0 allowing any number of pages tall.
                Ws.PageSetup.FitToPages(1, 0)
                Wb.Save()
            End Using
        End Sub

    End Module

    ''' <summary>
    ''' Mail merge into .docx files with the Open XML SDK. Fusion copies the template and repeats
    ''' its body once per row, and MergeParagraph fills each paragraph's {FIELD} tokens.
    ''' </summary>
    Public Module WordExport

        ''' <summary>
        ''' Mail merge of a .docx: the template's body is repeated for each row (page break between rows) with
        ''' its {FIELD} tokens replaced. OutFile "" = Temp folder. Returns the merged file or "ERR:…".
        ''' </summary>
        Public Function Fusion(TemplateDocx As String, OutFile As String, Rows As List(Of DataRow)) As String
            Try
                If Not IO.File.Exists(TemplateDocx) Then Return "ERR: le modèle " & TemplateDocx & " n'existe pas."
                If Rows Is Nothing OrElse Rows.Count = 0 Then Return "ERR: aucune donnée à fusionner."
                If String.IsNullOrEmpty(OutFile) Then
                    Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Temp")
                    IO.Directory.CreateDirectory(Dir)
                    ' The name is stamped to the second, so two merges of one template in the same
                    ' second write the same file.
                    OutFile = IO.Path.Combine(Dir, IO.Path.GetFileNameWithoutExtension(TemplateDocx) & " " & Now.ToString("ddMMyy HHmmss") & ".docx")
                End If
                ' The template itself is never edited. An existing OutFile is overwritten.
                IO.File.Copy(TemplateDocx, OutFile, True)
                Using Doc = WordprocessingDocument.Open(OutFile, True)
                    Dim Body As W.Body = Doc.MainDocumentPart.Document.Body
                    ' The last section properties are set aside and appended again after every
                    ' copy, so they stay the body's last child.
                    Dim SectPr = Body.Elements(Of W.SectionProperties).LastOrDefault
                    ' The model is cloned before RemoveAllChildren empties the body.
                    Dim Model = Body.ChildElements.Where(Function(e) e IsNot SectPr).Select(Function(e) e.CloneNode(True)).ToList
                    Body.RemoveAllChildren()
                    For i = 0 To Rows.Count - 1
                        ' The page break goes between copies, never before the first one.
                        If i > 0 Then Body.AppendChild(New W.Paragraph(New W.Run(New W.Break With {.Type = W.BreakValues.Page})))
                        For Each E In Model
                            Dim C = E.CloneNode(True)
                            Dim Ps = C.Descendants(Of W.Paragraph).ToList
                            ' Descendants does not include the element itself, so a top-level
                            ' paragraph is added here; paragraphs inside tables come from
                            ' Descendants.
                            If TypeOf C Is W.Paragraph Then Ps.Add(CType(C, W.Paragraph))
                            For Each P In Ps
                                MergeParagraph(P, Rows(i))
                            Next
                            Body.AppendChild(C)
                        Next
                    Next
                    If SectPr IsNot Nothing Then Body.AppendChild(SectPr.CloneNode(True))
                    Doc.MainDocumentPart.Document.Save()
                End Using
                Return OutFile
            Catch ex As Exception
                ' Failures come back as text starting with "ERR: " instead of an exception.
                Return "ERR: " & ex.Message
            End Try
        End Function

        Private Sub MergeParagraph(P As W.Paragraph, Dr As DataRow)
            Dim Texts = P.Descendants(Of W.Text).ToList
            If Texts.Count = 0 Then Exit Sub
            ' Word can split a token across several runs, so all the texts are joined before
            ' replacing.
            Dim S As String = String.Concat(Texts.Select(Function(t) t.Text))
            If Not S.Contains("{") Then Exit Sub
            Dim R As String = Polymorphe.PolymorpheFunctions.ReplaceFields(S, Dr, Nothing)
            ' Paragraphs with no replacement keep their runs and formatting unchanged.
            If R = S Then Exit Sub
            ' The merged text goes into the first Text and the others are emptied, so the whole
            ' paragraph takes the first run's formatting. Preserve keeps leading and trailing
            ' spaces.
            Texts(0).Text = R
            Texts(0).Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve
            For i = 1 To Texts.Count - 1
                Texts(i).Text = ""
            Next
        End Sub

    End Module

End Namespace
