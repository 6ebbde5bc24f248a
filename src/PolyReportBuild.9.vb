' Helpers of the report designer control, working over its element table Dt (each row holds an XML
' element in ELT, a Y position, a computed VALUE and for printing a source row DR) and the report
' XML document Doc. At design time they find sections, size them, track selection and list the
' report query's fields. Save first cleans the document with Nettoyage, which runs the report SQL
' through GetListOfField, and then writes it to the POLYREPORT table. At print time they resolve
' images and QR codes, compute aggregate formulas with filters built from the enclosing groups,
' read keep-together and repeat-on-page settings up the XML and parent reports, and finally
' substitute the total page count. GetReportImage builds a throwaway non-design instance to render
' one element.
Imports System.IO
Imports System.Xml

Imports SQPZFunctions
Imports Sequoia_PX_NET.GlobalFunctions

Partial Public Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Clears the selected flag on every element row; ELT is used late-bound and must hold an
    ''' XmlElement.
    ''' </summary>
    Public Sub DeselectAll()
        For Each Dr As DataRow In Dt.Rows
            Dr("ELT").RemoveAttribute("selected")
        Next
    End Sub
    ''' <summary>
    ''' Runs the report's stored SQL and returns its column names, then fixed pseudo-fields,
    ''' separated by ";". For columns A and __K with WithLIST True and WithHidden False the result
    ''' is "LIST:A;__param__;...;getdate". Returns Nothing when the query yields no table.
    ''' </summary>
    Public Function GetListOfField(WithLIST As Boolean, WithHidden As Boolean) As String
        Dim Liste As String = If(WithLIST = True, "LIST:", "")

        Dim Sql As String = Me.Doc.SelectSingleNode("polyreport/params/sql").InnerText
        Dim DtColumn As DataTable = Pold.GetDataQuery(Sql, "", False, True, True, Nothing, 30000, False, False)
        If DtColumn Is Nothing Then Return Nothing

        For Each K As DataColumn In DtColumn.Columns
            ' Names starting with "__" are hidden columns and are kept only when WithHidden is
            ' set.
            If K.ColumnName.StartsWith("__") = False Or WithHidden = True Then
                Liste &= K.ColumnName & ";"
            End If
        Next
        Liste &= "__param__;pagenumber;lastrecord;lastrecordofgroup;firstrecord;firstrecordofgroup;numberofrecords;totalpagecount;user;getdate;"
        ' Drops the trailing ";" left after the fixed pseudo-field list.
        If Liste <> "LIST:" Or Liste <> "" Then Liste = Liste.Substring(0, Liste.Length - 1)

        Return Liste
    End Function
    ''' <summary>
    ''' Returns the nearest header, detail, footer, pageheader or pagefooter element lying above y,
    ''' or Nothing if there is none.
    ''' </summary>
    Private Function GetPreviousSection(y As Integer) As XmlElement
        ' These are the rows above y, nearest first; the nearest is the row that starts at the dragged edge.
        Dim aRow As DataRow() = Me.Dt.Select("Y < " & y.ToString, "Y DESC")
        For i = 1 To aRow.Length - 1
            Dim Elt As XmlElement = CType(aRow(i)("ELT"), XmlElement)
            If {"header", "detail", "footer", "pageheader", "pagefooter"}.Contains(Elt.Name) Then
                Return Elt
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Height a section needs: the lowest bottom (top + height) among its child elements, and the
    ''' topendsection of any element elsewhere whose endsection names this section's id. Example:
    ''' children at 2+5 and 10+3 give 13, and a line ending here with topendsection 15 raises it to
    ''' 15.
    ''' </summary>
    Private Function GetMaxHeightInSection(Elt As XmlElement) As Decimal
        Dim AHeight As Decimal = 0
        For i = 0 To Elt.ChildNodes.Count - 1
            ' Text and comment nodes carry no position and are skipped.
            If Elt.ChildNodes(i).GetType Is GetType(XmlElement) Then
                Dim EltChild As XmlElement = CType(Elt.ChildNodes(i), XmlElement)
                Dim DoIt As Boolean
                If {"line", "rectangle"}.Contains(EltChild.Name) Then
                    ' A line or rectangle with endsection reaches into another section, so its own
                    ' height would overstate this one; its end is counted in the section it ends
                    ' in.
                    DoIt = (GetAttribute(EltChild, "endsection", False) = "")
                Else
                    DoIt = True
                End If
                If DoIt Then
                    Dim YBottom As Decimal = GetAttribute(EltChild, "top", True) + GetAttribute(EltChild, "height", True)
                    If YBottom > AHeight Then AHeight = YBottom
                End If
            End If
        Next

        ' A section without an id cannot be the end of a spanning element.
        Dim IdSection As String = Elt.GetAttribute("id")
        If IdSection <> "" Then
            For Each Dr As DataRow In Me.Dt.Rows
                If Dr("ELT").GetAttribute("endsection") = IdSection Then
                    Dim YBottom As Decimal = GetAttribute(CType(Dr("ELT"), XmlElement), "topendsection", True)
                    If YBottom > AHeight Then AHeight = YBottom
                End If
            Next
        End If
        Return AHeight
    End Function
    ''' <summary>
    ''' True only when exactly one element is selected; Like "true*" counts any value beginning with
    ''' "true".
    ''' </summary>
    Private Function GetOneSelected() As Boolean
        Dim Tot As Short = 0
        For Each Dr As DataRow In Me.Dt.Rows
            If GetAttribute(CType(Dr("ELT"), XmlElement), "selected", False) Like "true*" Then Tot += 1
        Next
        Return (Tot = 1)
    End Function

    ''' <summary>
    ''' Cleans the document, copies the stored XML into XML_SAVE as a backup before overwriting,
    ''' then inserts or updates the row; ids and XML are quoted by doubling single quotes.
    ''' </summary>
    Public Sub Save()

        Nettoyage(CType(Me.Doc.ChildNodes(0), XmlElement))
        Pold.ExecuteQuery("UPDATE POLYREPORT SET XML_SAVE = XML WHERE ID = '" + Me.Id.Replace("'", "''") + "'", False, 0)
        ' An empty scalar means no row exists yet, so the report is inserted rather than updated.
        If Pold.GetDataScalar("SELECT ID FROM POLYREPORT WHERE ID = '" + Me.Id.Replace("'", "''") + "'", False, False, 30000) = "" Then
            Pold.ExecuteQuery("INSERT POLYREPORT(ID, XML) SELECT '" + Me.Id.Replace("'", "''") + "','" & Me.Doc.OuterXml.Replace("'", "''") & "'", False, 0)
        Else
            Pold.ExecuteQuery("UPDATE POLYREPORT SET XML = '" + Me.Doc.OuterXml.Replace("'", "''") + "' WHERE ID = '" + Me.Id.Replace("'", "''") + "'", False, 0)
        End If
        ' Clears the unsaved-changes flag only after the write calls have run.
        Me.DoSave = False
        PolyStatusInfos("Votre Polyreport a été sauvegardé avec succès.", Nothing)

        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Caches the visible field list wrapped in ";" so Nettoyage_Boucle can test ";name;"
    ''' membership, strips the tree, then moves every subreport to the end of its parent, since
    ''' AppendChild of an existing node moves it.
    ''' </summary>
    Public Sub Nettoyage(Elt As XmlElement)

        LNettoyage = ";" & GetListOfField(False, False) & ";"

        Nettoyage_Boucle(Elt)

        Dim Col As XmlNodeList = Me.Doc.ChildNodes(0).SelectNodes("descendant::subreport")
        If Col.Count > 100 Then Col = Me.Doc.ChildNodes(0).SelectNodes("descendant::subreport")
        For Each X As XmlNode In Col
            If X.GetType Is GetType(XmlElement) Then
                X.ParentNode.AppendChild(X)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes print-time and selection attributes and any attribute whose value is "false" or
    ''' empty, recurses into child elements, and turns an RTF cell whose plain text is exactly
    ''' {field} of a known field into plain text with its formatting held in attributes.
    ''' </summary>
    Private Sub Nettoyage_Boucle(Elt As XmlElement)
        Elt.RemoveAttribute("printy")
        Elt.RemoveAttribute("selected")
        If {"headers", "footers", "details"}.Contains(Elt.Name) Then Elt.RemoveAttribute("height")
        ' Walks backwards because RemoveAttributeAt shifts the indexes of later attributes.
        For i As Short = Elt.Attributes.Count - 1 To 0 Step -1
            If {"false", ""}.Contains(Elt.Attributes(i).Value) Then Elt.RemoveAttributeAt(i)
        Next
        For i = 0 To Elt.ChildNodes.Count - 1
            If Elt.ChildNodes(i).GetType Is GetType(XmlElement) Then
                Nettoyage_Boucle(CType(Elt.ChildNodes(i), XmlElement))
            End If
        Next
        ' Relies on LNettoyage having been set by Nettoyage beforehand.
        If Elt.Name = "cell" AndAlso Elt.InnerXml.StartsWith("{\rtf1") Then
            ' The RichTextBox serves as the RTF parser to read the plain text and formatting.
            Me.RTB.Rtf = Elt.InnerXml
            If RTB.Text.StartsWith("{") And RTB.Text.EndsWith("}") Then
                Dim Txt = RTB.Text.Substring(1, RTB.Text.Length - 2)
                If LNettoyage.Contains(";" + Txt + ";") Then
                    Elt.InnerXml = RTB.Text
                    ' Selecting all text makes the Selection properties describe the whole cell.
                    RTB.SelectAll()
                    Elt.SetAttribute("font-size", RTB.SelectionFont.Size)
                    Elt.SetAttribute("forecolor", RTB.SelectionColor.ToArgb)
                    Elt.SetAttribute("font-family", RTB.SelectionFont.Name)
                    If RTB.SelectionFont.Bold Then Elt.SetAttribute("font-weight", "bold")
                    If RTB.SelectionFont.Italic Then Elt.SetAttribute("font-style", "italic")
                    If RTB.SelectionFont.Underline Then Elt.SetAttribute("text-decoration", "underline")
                    ' An ARGB of -1 is opaque white, which is not stored as a background.
                    If RTB.SelectionBackColor.ToArgb <> -1 Then Elt.SetAttribute("backcolor", RTB.SelectionBackColor.ToArgb)
                    If RTB.SelectionAlignment = HorizontalAlignment.Center Then
                        Elt.SetAttribute("text-align", "center")
                        ' Children were already processed above, so leaving here skips only the
                        ' right-alignment test.
                        Exit Sub
                    End If
                    If RTB.SelectionAlignment = HorizontalAlignment.Right Then Elt.SetAttribute("text-align", "right")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' True when the current element's text is {name} and name is in the full field list, hidden
    ''' columns included; "{__id}" matches when the query has __id, "{x" never does.
    ''' </summary>
    Public Function CurrentCellIsField() As Boolean
        Dim Elt As XmlElement = CurrentElement()
        If Elt Is Nothing Then Return False
        If Elt.InnerText.StartsWith("{") And Elt.InnerText.EndsWith("}") Then
            Dim Liste As String = Elt.InnerText.Substring(1, Elt.InnerText.Length - 2)
            Dim Lst As String = GetListOfField(False, True)
            Lst = ";" + Lst + ";"
            If Lst.Contains(";" + Liste + ";") Then Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Content starting with two digits is a space-separated list of decimal byte values, decoded
    ''' once and cached in ListImg per element; other content is a field or path. Design mode
    ''' resolves a path and falls back to a placeholder picture; print mode prefers a non-null
    ''' Byte() column value. Any exception yields Nothing.
    ''' </summary>
    Public Function GetImageFromElement(Elt As XmlElement, Pr As PolyReport) As Image
        If Elt.Name <> "image" Or Elt.InnerXml = "" Then Return Nothing
        Try
            Dim Img As Bitmap = Nothing
            ' Content shorter than two characters throws here and the outer Catch returns Nothing.
            If IsNumeric(Elt.InnerXml.Substring(0, 2)) = True Then
                For Each Bm In ListImg
                    ' Elements are matched by reference, so each element keeps its own decoded
                    ' bitmap.
                    If Bm.Key Is Elt Then
                        Img = Bm.Value
                        Exit For
                    End If
                Next
                If Img Is Nothing Then
                    Try
                        Dim aListOfString As String() = Elt.InnerXml.ToString.ToString.Split(" ")
                        Dim tableau As Byte() = New Byte(aListOfString.Length - 1) {}
                        For i = 0 To aListOfString.Length - 1
                            ' A token that is not a number from 0 to 255 throws, and the inner
                            ' Catch leaves Img as Nothing.
                            tableau(i) = CType(aListOfString(i), Byte)
                        Next
                        Img = Bitmap.FromStream(New MemoryStream(tableau))
                        ListImg.Add(Elt, Img)
                    Catch
                    End Try
                End If
            Else
                If Me.Create = True Then
                    Img = GetImageFromFile(ReplaceAccodanceReport21(Elt, Elt.InnerText, Pr, Pr.DrPrint, True, False, False))
                    If Img Is Nothing Then Img = My.Resources.ImageNB
                Else
                    ' Braces are stripped, so "{Photo}" names the column Photo.
                    Dim Champ As String = Elt.InnerText.Replace("{", "").Replace("}", "")
                    If Pr.DrPrint.Table.Columns.Contains(Champ) Then
                        If Pr.DrPrint.Table.Columns(Champ).DataType Is GetType(Byte()) And IsDBNull(Pr.DrPrint(Champ)) = False Then
                            Img = GetImageFromBytes(CType(Pr.DrPrint(Champ), Byte()))
                        Else
                            Img = GetImageFromFile(ReplaceAccodanceReport21(Elt, Elt.InnerText, Pr, Pr.DrPrint, True, False, False))
                        End If
                    Else
                        Img = GetImageFromFile(ReplaceAccodanceReport21(Elt, Elt.InnerText, Pr, Pr.DrPrint, True, False, False))
                    End If

                End If
            End If

            ' The backcolor colour is made transparent in the returned bitmap.
            If Elt.GetAttribute("backcolor") <> "" Then
                Dim BackColor As Color = GetColor(Elt.GetAttribute("backcolor"), Color.Black)
                CType(Img, Bitmap).MakeTransparent(BackColor)
            End If
            Return Img
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns Nothing when the path does not exist.
    ''' </summary>
    Private Function GetImageFromFile(Filename As String) As Drawing.Bitmap
        If File.Exists(Filename) Then
            Return New Drawing.Bitmap(Filename)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' In design mode returns a sample picture. Otherwise fills the {width}, {height} and {text}
    ''' placeholders of the configured URL template, URL-encoding the data, and downloads the image;
    ''' w 100, h 100 and "a b" give "100", "100" and "a+b". Empty data or template gives Nothing; a
    ''' failure shows the URL in StAlert.
    ''' </summary>
    Private Function GetQrCode(Data As String, w As Int16, h As Int16) As Image
        If Me.Create Then
            Return My.Resources.QRCode2
        End If
        Dim Url As String = ""
        Try
            If Data = "" Then Return Nothing
            If Sequoia_PX_NET.GlobalFunctions.QRCodeString = "" Then Return Nothing
            Url = Sequoia_PX_NET.GlobalFunctions.QRCodeString.Replace("{width}", w.ToString).Replace("{height}", h.ToString).Replace("{text}", System.Net.WebUtility.UrlEncode(Data))
            Return Bitmap.FromStream(New MemoryStream(SQPZFunctions.Web.Http.GetByteFromAPI(Url)))
        Catch ex As Exception
            GlobalFunctions.StAlert.Text = "Définition de l'url non correct pour générer un QRCode" & vbCrLf & Url
        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' The default engine's picture of an element of report Id (General.ReportImageEvent) for the row Dr, W × H mm, drawn by this engine's preview code;
    ''' a drawing takes the size LoadDrawing gives its cell, its resolution telling that size in mm.
    ''' </summary>
    Friend Shared Sub GetReportImage(Id As String, Elt As XmlElement, Dr As DataRow, Value As String, W As Single, H As Single, ByRef Img As Image)
        ' A non-design instance, so images and QR codes resolve real row data instead of
        ' placeholders.
        Dim B As New PolyReportBuild(Nothing, Id, Nothing, "", True) With {._Create = False}
        B.PrMain.Datas = Dr.Table
        B.PrMain.DrPrint = Dr
        ' Converts millimetres to pixels with _Zoom; with a _Zoom of 4, W 20 would give 80 pixels.
        Dim Px As New Size(CInt(W * B._Zoom), CInt(H * B._Zoom))
        Select Case Elt.Name
            Case "image" : Img = B.GetImageFromElement(Elt, B.PrMain)
            Case "chart" : Img = B.GetChart(B.PrMain, Elt, Px.Width, Px.Height)
            ' Cells are rendered as QR codes, and an empty value gets a fixed sample text.
            Case "cell" : Img = B.GetQrCode(If(Value = "", "www.editeur-logiciel.example", Value), Px.Width, Px.Height)
            Case "drawing"
                Dim R As RectangleF = B.LoadDrawing(Elt, B.PrMain)
                ' A zero-width drawing leaves Img as it was passed in.
                If R.Width = 0 Then Exit Sub
                Img = New Bitmap(CInt(R.Width), CInt(R.Height))
                ' _Zoom × 25.4 dots per inch equals _Zoom pixels per millimetre, so the bitmap's
                ' physical size matches the cell in mm.
                CType(Img, Bitmap).SetResolution(B._Zoom * 25.4, B._Zoom * 25.4)
                Using G As Graphics = Graphics.FromImage(Img)
                    ' Relies on LoadDrawing having added the drawing's row as the last row of Dt.
                    B.PaintDrawing(B.Dt.Rows(B.Dt.Rows.Count - 1)("VALUE"), New RectangleF(0, 0, R.Width, R.Height), G, 0)
                End Using
        End Select
    End Sub

    ''' <summary>
    ''' Empties the element table and each sub-report's data to release rows; errors during disposal
    ''' are ignored.
    ''' </summary>
    Private Sub PolyReportBuild_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        Try
            Dt.Rows.Clear()
            For Each Pr In PolyReports
                If Pr.Datas IsNot Nothing Then Pr.Datas.Rows.Clear()
                Pr = Nothing
            Next
            PolyReports.Clear()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' For each VALUE that, with spaces removed, starts with =sum, =avg, =min, =max or =count,
    ''' aggregates the source table rows matching every enclosing group's value. Example:
    ''' "=sum({Amount})" over amounts 10.00 and 20.50 gives 30.50, shown as "30.5" with format "n*".
    ''' </summary>
    Private Sub ReplaceCalc(Pr As PolyReport)
        For Each Dr As DataRow In Dt.Rows
            Dim Val As String = Isnull(Dr("VALUE"), "").ToString.Replace(" ", "").ToLower

            If Val.StartsWith("=sum") Or Val.StartsWith("=avg") Or Val.StartsWith("=min") Or Val.StartsWith("=max") Or Val.StartsWith("=count") Then
                Dim Format As String = CType(Dr("ELT"), XmlElement).GetAttribute("format")
                Dim CalcFunction As String = Dr("VALUE").ToString.Substring(1, Dr("VALUE").IndexOf("(") - 1).ToLower()
                ' Takes everything after the first six characters; "=sum({Amount})" gives
                ' "Amount})", cut at "}" below to "Amount".
                Dim ParamSum As String = Dr("VALUE").ToString.Substring(6)

                If ParamSum.Contains("}") Then
                    ParamSum = ParamSum.Substring(0, ParamSum.IndexOf("}"))
                    ' The great-grandparent's fieldname is used only to pick a default format.
                    Dim FieldName As String = CType(CType(Dr("ELT"), XmlElement).ParentNode.ParentNode.ParentNode, XmlElement).GetAttribute("fieldname")
                    Dim TotCalc As Decimal = 0
                    ' Min and max start from extreme values so the first real value replaces them.
                    If CalcFunction = "min" Then
                        TotCalc = 99999999999
                    ElseIf CalcFunction = "max" Then
                        TotCalc = -999999999999
                    End If
                    Dim DrFilter As DataRow = Dr("DR")
                    Dim aRow As DataRow() = DrFilter.Table.Select(GetFilterOperation(CType(Dr("ELT"), XmlElement), DrFilter))
                    If aRow.Length > 0 Then
                        If CalcFunction = "count" Then
                            ' Count is the number of filtered rows, whatever the column.
                            TotCalc = aRow.Length
                        Else
                            For Each Drsq As DataRow In aRow
                                If Drsq.Table.Columns.Contains(ParamSum) Then
                                    ' DBNull counts as 0 for sum, avg, min and max alike.
                                    Dim Val2 As Decimal = Isnull(Drsq(ParamSum), 0)
                                    If CalcFunction = "sum" OrElse CalcFunction = "avg" Then
                                        TotCalc += Val2
                                    ElseIf CalcFunction = "min" Then
                                        TotCalc = If(Val2 < TotCalc, Val2, TotCalc)
                                    ElseIf CalcFunction = "max" Then
                                        TotCalc = If(Val2 > TotCalc, Val2, TotCalc)
                                    End If
                                End If
                            Next
                            If CalcFunction = "avg" Then
                                TotCalc = TotCalc / aRow.Length
                            End If
                        End If
                    Else
                        ' With no matching row every function gives 0.
                        TotCalc = 0
                    End If
                    If Format = "" Then Format = GetStandardFormatDecimal(Dr("DR").Table, FieldName)
                    If Format.ToLower = "n*" Then
                        Dr("VALUE") = GetFormattingNumericAuto(TotCalc.ToString)
                    Else
                        Dr("VALUE") = TotCalc.ToString(Format)
                    End If

                    ' A zero total is blanked when the main report, this report or the element
                    ' asks for it.
                    If (PrMain.ZeroNoVisible Or Pr.ZeroNoVisible Or GetAttribute(CType(Dr("ELT"), XmlElement), "zeronovisible", False) = "true") AndAlso TotCalc = 0 Then Dr("VALUE") = ""

                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Only when a "." is present, strips trailing zeros and then a trailing dot: "12.500" gives
    ''' "12.5", "3.000" gives "3", and "100" stays unchanged.
    ''' </summary>
    Private Function GetFormattingNumericAuto(Value As String) As String
        If Value.Contains(".") Then
            Try
                Do While Value.EndsWith("0")
                    Value = Value.Substring(0, Value.Length - 1)
                Loop
                If Value.EndsWith(".") Then Value = Value.Substring(0, Value.Length - 1)
            Catch
            End Try
        End If
        Return Value
    End Function
    ''' <summary>
    ''' Joins the current values of groups z down to 0 and the printed row's values for the same
    ''' fields, lower-cased with a separator, and reports any difference; a change in an outer group
    ''' therefore also counts.
    ''' </summary>
    Private Function GetGroupValueChanged(Pr As PolyReport, z As Short)
        Dim GroupValue As String = ""
        Dim DrValue As String = ""
        For Y2 = z To 0 Step -1
            Dim G As PolyReportGroup = Pr.Groups.Item(Y2)
            GroupValue += Isnull(G.CurrentValue, "").ToString.ToLower + "Ð"
            DrValue += Isnull(Pr.DrPrint(G.FieldName), "").ToString.ToLower + "Ð"

        Next
        Return (GroupValue <> DrValue)

    End Function
    ''' <summary>
    ''' Walks up to the polyreport root adding one equality per enclosing group whose field exists
    ''' in the row's table, innermost first. Groups Country (text) and Year (numeric) with "O'Neil"
    ''' and 2020 give "ISNULL([Year],0)=2020 AND ISNULL([Country],'')='O''Neil'". An empty filter
    ''' selects every row.
    ''' </summary>
    Private Function GetFilterOperation(Elt As XmlElement, Dr As DataRow) As String
        Dim Filter As String = ""
        Do While Elt.Name <> "polyreport"
            Elt = CType(Elt.ParentNode, XmlElement)
            If Elt.Name = "group" Then
                If Dr.Table.Columns.Contains(Elt.GetAttribute("fieldname")) Then
                    Dim Col As DataColumn = Dr.Table.Columns(Elt.GetAttribute("fieldname"))
                    Dim Val As String = Isnull(Dr(Elt.GetAttribute("fieldname")), "").ToString.Replace("'", "''")

                    ' Numeric values go unquoted, and an empty one is compared as 0.
                    If GlobalPolymorphe.ColumnIsNumeric(Col) Then
                        Filter += "ISNULL([" & Elt.GetAttribute("fieldname") & "],0)=" & If(Val = "", "0", Val) & " AND "
                    Else
                        Filter += "ISNULL([" & Elt.GetAttribute("fieldname") & "],'')='" & Dr(Elt.GetAttribute("fieldname")).ToString.Replace("'", "''") & "' AND "
                    End If
                End If

            End If
        Loop
        If Filter.EndsWith(" AND ") Then Filter = Filter.Substring(0, Filter.Length - 5)
        Return Filter
    End Function
    ''' <summary>
    ''' Stores the current print position truncated to three decimals, so 12.34567 becomes 12.345;
    ''' Nettoyage_Boucle removes it before saving.
    ''' </summary>
    Private Sub SetPrintY(Elt As XmlElement)
        If Elt IsNot Nothing Then
            Elt.SetAttribute("printy", Math.Floor(_y * 1000) / 1000)
        End If
    End Sub
    ''' <summary>
    ''' Checks the element and its direct parent only.
    ''' </summary>
    Private Function GetPrintBottom(Elt As XmlElement) As Boolean
        If GetAttribute(Elt, "printbottompage", False) = "true" Then Return True
        If GetAttribute(CType(Elt.ParentNode, XmlElement), "printbottompage", False) = "true" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Keeps one PolyReport per subreport element, matched by reference and created on first
    ''' request.
    ''' </summary>
    Private Function GetSr(Id As String, Elt As XmlElement) As PolyReport
        For Each PrPolyReports In PolyReports
            If PrPolyReports.EltSr Is Elt Then
                Return PrPolyReports
            End If
        Next
        PolyReports.Add(New PolyReport(Id, Elt, Me.CallPol, _Ft.Size))
        Return PolyReports(PolyReports.Count - 1)
    End Function
    ''' <summary>
    ''' Returns the printy of the outermost keepunit ancestor, since later matches overwrite earlier
    ''' ones, using the first child's printy for headers, details and footers. A positive value
    ''' found through the parent report overrides it; 0 means none.
    ''' </summary>
    Private Function GetyKeepUnit(Elt As XmlElement, Pr As PolyReport) As Decimal
        Dim y As Decimal = 0
        Do While Elt.Name <> "polyreport"
            If Elt.GetAttribute("keepunit") = "true" Then
                If {"headers", "details", "footers"}.Contains(Elt.Name) And Elt.FirstChild IsNot Nothing Then
                    y = GetAttribute(CType(Elt.FirstChild, XmlElement), "printy", True)
                Else
                    y = GetAttribute(Elt, "printy", True)
                End If
            End If
            Elt = CType(Elt.ParentNode, XmlElement)
        Loop
        If Pr.EltParentReport IsNot Nothing Then
            Dim YParent As Decimal = GetyKeepUnit(Pr.EltParentReport, Pr.ParentReport)
            If YParent > 0 Then y = YParent
        End If
        Return y
    End Function
    ''' <summary>
    ''' True when this element, any ancestor, or the subreport element of any parent report chain
    ''' has repeatoneachpage set to true.
    ''' </summary>
    Private Function SectionIsRepeatOnEachPage(Elt As XmlElement, Pr As PolyReport) As Boolean
        Dim Reponse As Boolean = False
        Do While Elt.Name <> "polyreport"
            If GetAttribute(Elt, "repeatoneachpage", False) = "true" Then Return True
            Elt = CType(Elt.ParentNode, XmlElement)
        Loop
        If Pr.EltParentReport IsNot Nothing Then
            Dim R2 As Boolean = SectionIsRepeatOnEachPage(Pr.EltParentReport, Pr.ParentReport)
            If R2 Then Reponse = R2
        End If
        Return Reponse
    End Function

    ''' <summary>
    ''' Replaces the first total page count placeholder in each string VALUE once the count is
    ''' known; "Page 3/{totalpagecount}" with 9 pages becomes "Page 3/9".
    ''' </summary>
    Private Sub ReplaceTotalPageCount()
        For i = Dt.Rows.Count - 1 To 0 Step -1
            If Dt.Rows(i).Item("VALUE").GetType Is GetType(String) Then
                Dim Text As String = Dt.Rows(i).Item("VALUE")
                ' In RTF the braces are escaped, so the match is "{totalpagecount\}" (17
                ' characters), and _y - 1 also drops the backslash in front of it.
                If Text.StartsWith("{\rtf1") Then
                    Dim _y As Integer = Text.IndexOf("{totalpagecount\}", StringComparison.CurrentCultureIgnoreCase)
                    If _y > 0 Then
                        Dt.Rows(i).Item("VALUE") = Text.Substring(0, _y - 1) + Me.TotalPageCount.ToString() + Text.Substring(_y + 17)
                    End If

                Else
                    ' Plain text holds the 16-character placeholder, removed whole.
                    Dim _y As Integer = Text.IndexOf("{totalpagecount}", StringComparison.CurrentCultureIgnoreCase)
                    If _y >= 0 Then
                        Dt.Rows(i).Item("VALUE") = Text.Substring(0, _y) + Me.TotalPageCount.ToString() + Text.Substring(_y + 16)
                    End If
                End If
            End If
        Next

    End Sub
End Class
