' Sends the rendered report by mail, runs an optional trace query afterwards and can copy the PDF
' elsewhere. It also supplies helpers that resolve output file paths, build section titles for the
' designer tree, and work out the font, colours and rectangle of a cell from its XML element. The
' mail path runs SendMail(), then the overload, which prints and mails, then Trace, which runs the
' SQL and refreshes data, then CopyPDF. Cell styling starts from XML attributes; outside Create
' mode, __Font__, __BackColor__ and __ForeColor__ columns in Pr.Datas can override it per row,
' read from Pr.DrPrint. Positions depend on the shared _Zoom, _Vrl, MgLeft and _y.
#Region "Imports"

Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Xml
Imports SQPZFunctions.General

#End Region

Partial Public Class PolyReportBuild
    Inherits UserControl

#Region "Variables"

    'Mode Preview

    'Zoom
    'Retrait Normal
    'Variable de hauteur de section

#End Region

#Region "Sendmail"

    ''' <summary>
    ''' Reads every mail setting from the _DrParam row and does nothing when that row is Nothing.
    ''' TRACE_ENVOI is used in preference to TRACE, and TextBrut is always passed as False from
    ''' here.
    ''' </summary>
    Public Sub SendMail()

        If _DrParam IsNot Nothing Then

            ' The report PDF must be element 0, because the overload prints into Attachments(0).
            ' The DOC and ATTACH files returned by GetFilesAssociatesDocs come after it.
            Dim s() As String = {GetFilename(Isnull(_DrParam.Item("PDFNAME"), "export.pdf"))}
            s = GetFilesAssociatesDocs(CallPol, s, _DrParam, "DOC")
            s = GetFilesAssociatesDocs(CallPol, s, _DrParam, "ATTACH")

            SendMail(s,
                     Isnull(_DrParam.Item("EMAIL"), ""),
                     Isnull(_DrParam.Item("SUBJECT"), ""),
                     Isnull(_DrParam.Item("BODY"), ""),
                     Isnull(_DrParam.Item("MAILFROM"), ""),
                     Isnull(_DrParam.Item("DIRECTSEND"), False),
                     Isnull(_DrParam("CC"), ""),
                     Isnull(_DrParam("CCI"), ""),
                     False,
                     Isnull(_DrParam("TRACE_ENVOI"), Isnull(_DrParam("TRACE"), "")),
                     Isnull(_DrParam.Item("ACCUSE_RECEPTION_MAIL"), False),
                     Isnull(_DrParam.Item("ACCUSE_LECTURE_MAIL"), False),
                     Isnull(_DrParam.Item("IMPORTANCE_MAIL"), ""))

        End If

    End Sub

    Public Sub SendMail(Attachments() As String, MailTo As String, Subject As String, Body As String,
                        MailFrom As String, DirectSend As Boolean, CC As String, CCI As String, TextBrut As Boolean, SQLTrace As String, Optional OriginatorDeliveryReportRequested As Boolean = False, Optional ReadReceiptRequested As Boolean = False, Optional Importance As String = "")

        ' The resolved path is written back into element 0, so the mailed attachment is the same
        ' file that Print produces.
        Dim Filename = GetFilename(Attachments(0))
        Attachments(0) = Filename

        ' Trace skips its SQL while _StopTrace is True, so any trace reached during this Print
        ' does nothing. The flag is cleared before the explicit Trace call below, so the trace
        ' query runs once, after the mail is sent.
        _StopTrace = True
        Print(Filename, False, True)
        _StopTrace = False

        GlobalFunctions.SendMail(CallPol, MailTo, Subject, Body, Attachments, MailFrom, DirectSend, CC, CCI, "Default", TextBrut, OriginatorDeliveryReportRequested, ReadReceiptRequested, Importance)

        ' Runs after GlobalFunctions.SendMail has returned, so the trace records a sent mail;
        ' Trace then also handles the optional PDF copy.
        Trace(SQLTrace, Filename)

    End Sub

#End Region

#Region "Trace"

    ''' <summary>
    ''' When SQL is not empty and tracing is not suppressed, the SQL's field references are filled
    ''' from the caller's current row, the SQL is executed, and the caller's data is reloaded so the
    ''' screen shows its effect.
    ''' </summary>
    Private Sub Trace(SQL As String, Filename As String)

        'Insertion du Tracage SQL
        If SQL <> "" And _StopTrace = False Then
            If CallPol IsNot Nothing Then SQL = ReplaceAccodance(CallPol, CallPol?.CurrentDr, SQL, False, False, Nothing, Nothing, False, False, False, Nothing)
            Pold.ExecuteQuery(SQL, False, 0)
            If CallPol IsNot Nothing Then
                ' In grid mode each row selected by cell is refreshed one by one, then the current
                ' data as a whole. Otherwise only CurrentDr is reloaded.
                If CallPol.CurrentPolyGrid.IsGrid Then

                    For Each row As DataRow In CallPol.CurrentPolyGrid.SelectedRowsByCell
                        CallPol.RefreshData(row)
                    Next

                    CallPol.RefreshCurrentData(CallPol)

                Else

                    CallPol.RefreshData(CallPol.CurrentDr)

                End If

                CallPol.CurrentPolyGrid.Refresh()
            End If
        End If

        ' Runs whether or not the trace SQL ran, including when SQL is empty or _StopTrace is
        ' True.
        CopyPDF(Filename)

    End Sub

    ''' <summary>
    ''' COPY_PDF holds a destination path template. It is resolved against the current row, its
    ''' folder is created if needed, and the file is overwritten if it exists. For example,
    ''' C:\Archive\Out\Doc.pdf gives the folder C:\Archive\Out. A result with no backslash makes
    ''' Substring fail, and that error, like any copy error, is shown through PolyStatusInfos
    ''' instead of being thrown.
    ''' </summary>
    Private Sub CopyPDF(FileName As String)

        If _DrParam IsNot Nothing Then
            Dim CopyTo As String = Isnull(_DrParam.Item("COPY_PDF"), "")
            If CopyTo <> "" Then
                Try
                    CopyTo = ReplaceAccodanceAndExecuteSQL(CallPol, CallPol?.CurrentDr, CopyTo, False, False, Nothing, Nothing, False, False)
                    Dim Folder = CopyTo.Substring(0, CopyTo.LastIndexOf("\"))
                    If Not IO.Directory.Exists(Folder) Then IO.Directory.CreateDirectory(Folder)
                    IO.File.Copy(FileName, CopyTo, True)
                Catch ex As Exception
                    PolyStatusInfos("Erreur de copie du PDF vers " & CopyTo & vbCrLf & ex.Message, Nothing)
                End Try
            End If
        End If

    End Sub

#End Region

#Region "Calculs Utiles"

    ''' <summary>
    ''' Resolves a filename template into a full .PDF path. An empty result becomes
    ''' StartupPath\Document.PDF. Characters that are invalid in file names are replaced with "-", a
    ''' bare name goes under StartupPath\Temp, and a missing extension is added. Example: "Inv:12/A"
    ''' becomes "Inv-12-A", then StartupPath\Temp\Inv-12-A.PDF.
    ''' </summary>
    Public Function GetFilename(Filename As String) As String

        If CallPol IsNot Nothing AndAlso CallPol.CurrentDr IsNot Nothing Then
            Filename = ReplaceAccodanceAndExecuteSQL(CallPol, CallPol?.CurrentDr, Filename, False, False, Nothing, Nothing, False, True)
        End If

        If Filename = "" Then
            Filename = Application.StartupPath & "\Document.PDF"
        End If

        ' The first two characters are kept as they are so the colon of a drive prefix such as
        ' "C:" survives. On Windows "/" is turned into "-" rather than treated as a separator.
        Filename = Filename.Substring(0, 2) & Filename.Substring(2).Replace("/", If(IO.Path.DirectorySeparatorChar = "/"c, "/", "-")).Replace(Chr(34), "-").Replace(":", "-").Replace("*", "-").Replace("?", "-").Replace("<", "-").Replace(">", "-").Replace("|", "-")
        If Not Filename.Contains("\") AndAlso Not Filename.Contains(IO.Path.DirectorySeparatorChar) Then Filename = Application.StartupPath & "\Temp\" & Filename
        If Not Filename.ToLower.EndsWith(".pdf") Then Filename = Filename & ".PDF"

        Return Filename

    End Function

    ''' <summary>
    ''' Builds the label shown for a report node in the designer tree. Leading spaces indent it by
    ''' depth, and Nm holds the fieldname of an enclosing group, which is appended to the headers,
    ''' details and footers labels.
    ''' </summary>
    Friend Function GetLibSectionTitle(Elt As Xml.XmlElement) As String

        Dim Nm As String = ""
        If Elt.ParentNode IsNot Nothing AndAlso Elt.ParentNode.Name = "group" Then
            Nm = GetAttribute(Elt.ParentNode, "fieldname", False)
        End If

        If Elt.Name = "group" Then
            Return GetAttribute(Elt, "fieldname", False)
        ElseIf {"pageheader", "pagefooter"}.Contains(Elt.Name) Then
            Return GetIndexOfSection(Elt, False)
        ElseIf Elt.Name = "headers" Then
            Return "     En-Têtes de Groupe " & Nm
        ElseIf Elt.Name = "details" Then
            Return "     Détails " & Nm
        ElseIf Elt.Name = "footers" Then
            Return "     Pieds de Groupe " & Nm
        ElseIf Elt.ParentNode IsNot Nothing AndAlso Elt.ParentNode.ParentNode.Name = "group" Then
            Return "          " + GetAttribute(Elt.ParentNode.ParentNode, "fieldname", False) + " " + GetIndexOfSection(Elt, False)
        ElseIf Elt.Name = "detail" Then
            Return GetIndexOfSection(Elt, False)
        End If

        Return ""

    End Function

    ''' <summary>
    ''' Gives the 1-based position of Elt among parent children with the same name, counting earlier
    ''' same-named siblings. For children header, detail, header, the second header gives "en-tête
    ''' 2", or just "2" when JustIndex is True. Returns "" when there is no parent.
    ''' </summary>
    Private Function GetIndexOfSection(Elt As Xml.XmlElement, JustIndex As Boolean) As String

        Dim Idx As Int16 = 1

        If Elt.ParentNode Is Nothing Then
            Return ""
        End If

        Dim i As Int16
        For i = 0 To Elt.ParentNode.ChildNodes.Count - 1
            If Elt.ParentNode.ChildNodes(i) Is Elt Then
                Return If(JustIndex = False, Trad(Elt.Name) & " ", "") & Idx.ToString
            ElseIf Elt.Name = Elt.ParentNode.ChildNodes(i).Name Then
                Idx += 1
            End If
        Next
        Return ""

    End Function

    ''' <summary>
    ''' Turns section element names into French labels; any other name, such as "detail", is
    ''' returned unchanged.
    ''' </summary>
    Private Function Trad(Word As String) As String

        Select Case Word.ToLower
            Case "header"
                Return "en-tête"
            Case "footer"
                Return "pied"
            Case "pageheader"
                Return "en-tête de page"
            Case "pagefooter"
                Return "pied de page"
        End Select

        Return Word

    End Function

    ''' <summary>
    ''' Walks up the ancestors until a group element and returns its fieldname. It returns "" when
    ''' the chain ends, including at the document node, which TryCast turns into Nothing.
    ''' </summary>
    Private Function GetGroupByXmlElement(Elt As Xml.XmlElement) As String
        If Elt Is Nothing Then Return ""
        If Elt.Name = "group" Then
            Return Elt.GetAttribute("fieldname")
        Else
            Return GetGroupByXmlElement(TryCast(Elt.ParentNode, Xml.XmlElement))
        End If
    End Function

#End Region

#Region "Font, Cell"

    ''' <summary>
    ''' The cell's left is shifted by Pr.Left, then all four values are scaled by _Zoom. The x
    ''' origin is _Vrl in Create mode and MgLeft otherwise, and y is offset by the current _y.
    ''' Example: left 10, Pr.Left 5 and _Zoom 2 give x = MgLeft + 30.
    ''' </summary>
    Private Function GetCellRect(Elt As Xml.XmlElement, Pr As PolyReport) As RectangleF

        Dim l As Decimal = GetAttribute(Elt, "left", True) + (If(Pr Is Nothing, 0, Pr.Left))
        Dim t As Decimal = GetAttribute(Elt, "top", True)
        Dim w As Decimal = GetAttribute(Elt, "width", True)
        Dim h As Decimal = GetAttribute(Elt, "height", True)

        l *= _Zoom
        t *= _Zoom
        w *= _Zoom
        h *= _Zoom

        Return New RectangleF(If(Create, _Vrl, MgLeft) + l, _y + t, w, h)

    End Function

    ''' <summary>
    ''' Designer tree nodes get fixed fonts. A cell with a readable defaultfont uses it and leaves
    ''' the Select at once, which skips both the attributes and the row overrides. Bold, Italic and
    ''' Underline are held as 1, 2 and 4 and become True when nonzero in the overload.
    ''' </summary>
    Private Function GetFont(Elt As Xml.XmlElement, Pr As PolyReport, Value As Object, Sz As SizeF) As Object

        Dim Family As String = _Ft.Name
        Dim Size As Decimal = _Ft.Size

        Dim Bold As Int32 = 0
        Dim Italic As Int32 = 0
        Dim Underline As Int32 = 0

        ' A "*" in font-size marks the size as a starting point that is later fitted to the cell
        ' size Sz.
        Dim MagicFont As Boolean = Elt.GetAttribute("font-size").Contains("*")

        Select Case Elt.Name
            Case "group"
                Return New Font("Arial", 9, FontStyle.Bold)
            Case "header", "detail", "footer", "pageheader", "pagefooter",
                 "headers", "details", "footers"
                Return New Font("Arial", 7)
            Case "cell"
                If Elt.GetAttribute("defaultfont") <> "" Then
                    Dim DefFont = GetFontFromString(Elt.GetAttribute("defaultfont"))
                    If DefFont IsNot Nothing Then
                        Family = DefFont.Name
                        Size = DefFont.Size
                        Bold = If(DefFont.Bold, 1, 0)
                        Italic = If(DefFont.Italic, 2, 0)
                        Underline = If(DefFont.Underline, 4, 0)
                        Exit Select
                    End If
                End If
                Family = If(Elt.GetAttribute("font-family") = "", _Ft.FontFamily.Name, Elt.GetAttribute("font-family"))
                If Elt.GetAttribute("font-size") <> "" And IsNumeric(Elt.GetAttribute("font-size").ToString.Replace("*", "")) Then
                    Size = Elt.GetAttribute("font-size").ToString.Replace("*", "")
                Else
                    Size = _Ft.Size
                End If
                Bold = If(Elt.GetAttribute("font-weight").ToString.ToLower = "bold", 1, 0)
                Italic = If(Elt.GetAttribute("font-style").ToString.ToLower = "italic", 2, 0)
                Underline = If(Elt.GetAttribute("text-decoration").ToString.ToLower = "underline", 4, 0)
                ' The row override column is __Font__ followed by the field name, or __Font__All
                ' as a fallback. Its value is a list separated by ";" or ",". Example:
                ' "Arial;12;bold" sets family Arial, size 12 and bold, and "14*" sets size 14 with
                ' fitting.
                If Create = False AndAlso Pr.Datas IsNot Nothing AndAlso (Pr.Datas.Columns.Contains("__Font__" & GetFieldName(Elt)) Or Pr.Datas.Columns.Contains("__Font__All")) Then
                    Dim fts() As String = Nothing
                    If Pr.Datas.Columns.Contains("__Font__" & GetFieldName(Elt)) Then
                        fts = Isnull(Pr.DrPrint.Item("__Font__" & GetFieldName(Elt)), "").ToString.Replace(";", ",").Split(",")
                    ElseIf Pr.Datas.Columns.Contains("__Font__All") Then
                        fts = Isnull(Pr.DrPrint.Item("__Font__All"), "").ToString.Replace(";", ",").Split(",")
                    End If
                    If fts IsNot Nothing Then
                        For Each ft As String In fts
                            Select Case ft.ToLower
                                Case "bold"
                                    Bold = 1
                                Case "italic"
                                    Italic = 2
                                Case "underline"
                                    Underline = 4
                                Case Else
                                    If IsNumeric(ft) Then
                                        Size = ft
                                    ElseIf ft.EndsWith("*") Then 'Expanded
                                        Try : Size = ft.Replace("*", "") : MagicFont = True : Catch : End Try
                                    Else
                                        Family = ft
                                    End If
                            End Select
                        Next
                    End If
                End If
        End Select

        Return GetFont(Family, Size, Bold, Italic, Underline, Value, If(MagicFont, Sz, Nothing))

    End Function

    ''' <summary>
    ''' Combines the three flags into a FontStyle. An empty SzMagicFont, which is what the caller
    ''' passes when the size is not marked with "*", means no fitting. Otherwise GetMagicSizeFont
    ''' adjusts the size for the value text, and only the resulting size is kept. Any failure
    ''' returns Arial 10.
    ''' </summary>
    Public Function GetFont(FontFamily As String, FontSize As Decimal, Bold As Boolean, Italic As Boolean, Underline As Boolean, Value As Object, SzMagicFont As SizeF) As Object
        Try
            Dim FStyle As FontStyle

            If Bold And Italic And Underline Then
                FStyle = FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline
            ElseIf Bold And Italic Then
                FStyle = FontStyle.Bold Or FontStyle.Italic
            ElseIf Italic And Underline Then
                FStyle = FontStyle.Italic Or FontStyle.Underline
            ElseIf Bold And Underline Then
                FStyle = FontStyle.Bold Or FontStyle.Underline
            ElseIf Underline Then
                FStyle = FontStyle.Underline
            ElseIf Italic Then
                FStyle = FontStyle.Italic
            ElseIf Bold Then
                FStyle = FontStyle.Bold
            Else
                FStyle = FontStyle.Regular
            End If

            If SzMagicFont <> Nothing Then
                Dim vFont As New Font(FontFamily, FontSize, FStyle)
                vFont = GetMagicSizeFont(CStr(Value), vFont, SzMagicFont, 4)
                FontSize = vFont.Size
            End If

            Return New Font(FontFamily, FontSize, FStyle)
        Catch
        End Try
        Return New Font("Arial", 10)
    End Function

    ''' <summary>
    ''' Returns the field name only when the whole inner text is a single placeholder. "{Total}"
    ''' gives "Total", while "{A} {B}" and "Sum {A}" give "".
    ''' </summary>
    Private Function GetFieldName(Elt As Xml.XmlElement) As String
        Dim Cont As String = Elt.InnerText
        If Cont.StartsWith("{") And Cont.EndsWith("}") And Cont.LastIndexOf("{") = 0 Then
            Return Cont.Substring(1, Cont.Length - 2)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Designer tree nodes get fixed greys. A cell uses its backcolor attribute, defaulting to
    ''' Transparent, unless it is not in Create mode and a __BackColor__ column exists for its
    ''' field. In that case the row value is used, and a null value means Transparent.
    ''' </summary>
    Private Function GetBackColor(Elt As Xml.XmlElement, Pr As PolyReport) As Color

        Select Case Elt.Name
            Case "group"
                Return Color.Gray
            Case "headers", "details", "footers"
                Return Color.DarkGray
            Case "header", "pageheader", "detail", "footer", "pagefooter"
                Return Color.LightGray
            Case "cell"
                Dim CellColor = GetColor(GetAttribute(Elt, "backcolor", False), Color.Transparent)
                If Create Then
                    Return CellColor
                ElseIf Pr.Datas IsNot Nothing AndAlso Pr.Datas.Columns.Contains("__BackColor__" & GetFieldName(Elt)) Then
                    Return GetColor(Isnull(Pr.DrPrint.Item("__BackColor__" & GetFieldName(Elt)), "Transparent"), Color.Transparent)
                Else
                    Return CellColor
                End If
            Case Else
                Return Color.White
        End Select

    End Function

    ''' <summary>
    ''' Follows the same rules as GetBackColor: a forecolor attribute defaulting to Black, with a
    ''' per-row override from the __ForeColor__ column outside Create mode. A null row value is read
    ''' as "Black".
    ''' </summary>
    Private Function GetForeColor(Elt As Xml.XmlElement, Pr As PolyReport) As Color

        Select Case Elt.Name
            Case "group"
                Return Color.Black
            Case "headers", "header", "pageheader"
                Return Color.Blue
            Case "details", "detail"
                Return Color.Maroon
            Case "footers", "footer", "pagefooter"
                Return Color.DarkGreen
            Case "cell"
                Dim CellColor = GetColor(GetAttribute(Elt, "forecolor", False), Color.Black)
                If Create Then
                    Return CellColor
                ElseIf Pr.Datas IsNot Nothing AndAlso Pr.Datas.Columns.Contains("__ForeColor__" & GetFieldName(Elt)) Then
                    Return GetColor(Isnull(Pr.DrPrint.Item("__ForeColor__" & GetFieldName(Elt)), "Black"), Color.White)
                Else
                    Return CellColor
                End If
            Case Else
                Return Color.Black
        End Select

    End Function

#End Region

End Class
