Imports System.Xml
Imports System.Text
Imports ClosedXML.Excel

Namespace Appli

    ''' <summary>
    ''' The actions run by the library: the report engine (HTML document), Excel fusion and mail merge.
    ''' </summary>
    Public Class Actions
        Private ReadOnly Pold As PolyData

        Public Sub New(Pold As PolyData)
            Me.Pold = Pold
        End Sub

        Private Shared Function Value(Dr As DataRow, Column As String) As String
            If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains(Column) Then Return ""
            Return General.Isnull(Dr(Column), "").ToString
        End Function

        ''' <summary>
        ''' Runs the report DrReport("ID") (table POLYREPORT, params/sql) with FILTER and the {FIELD} of RDatas.
        ''' Returns "NoData", "ERR: …", "OK …" when mailed, else the HTML document for the preview.
        ''' </summary>
        Public Function PolyReport(Smtp As SmtpImapConnect, DrReport As DataRow, RDatas As List(Of DataRow)) As String
            Try
                Dim Id As String = Value(DrReport, "ID")
                Dim Reports As DataTable = Pold.GetDataQuery("SELECT XML FROM POLYREPORT WHERE ID = @p0", "", False, False, True, Parameters:={Id})
                Dim Xml As String = If(Reports Is Nothing, "", General.Isnull(Reports.Rows(0)("XML"), "").ToString)
                If Xml = "" Then Return "ERR: l'état " & Id & " n'existe pas."
                Dim Doc As New XmlDocument
                Doc.LoadXml(Xml)
                Dim SqlNode As XmlNode = Doc.SelectSingleNode("polyreport/params/sql")
                If SqlNode Is Nothing OrElse SqlNode.InnerText.Trim = "" Then Return "ERR: l'état " & Id & " n'a pas de requête."
                Dim Sql As String = Polymorphe.PolymorpheFunctions.ReplaceFields(SqlNode.InnerText, Nothing, RDatas)
                Dim Filter As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "FILTER"), Nothing, RDatas)
                If Filter.Trim <> "" Then
                    Dim iOrder As Integer = Sql.LastIndexOf("ORDER BY", StringComparison.OrdinalIgnoreCase)
                    Dim Order As String = If(iOrder > 0, Sql.Substring(iOrder), "")
                    If iOrder > 0 Then Sql = Sql.Substring(0, iOrder)
                    Sql = "SELECT * FROM (" & Sql & ") PR_DATA WHERE " & Filter & " " & Order
                End If
                Dim Dt As DataTable = Pold.GetDataQuery(Sql, "", False, False, True, Nothing, 30000, False, False)
                If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return "NoData"
                Dim Title As String = CType(Doc.SelectSingleNode("polyreport/params"), XmlElement)?.GetAttribute("title")
                If String.IsNullOrEmpty(Title) Then Title = Id
                Dim Name As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "PDFNAME"), Dt.Rows(0), RDatas)
                If Name = "" Then Name = Id
                For Each C In IO.Path.GetInvalidFileNameChars
                    Name = Name.Replace(C, "-"c)
                Next
                Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Temp")
                IO.Directory.CreateDirectory(Dir)
                Dim FileName As String = IO.Path.Combine(Dir, IO.Path.GetFileNameWithoutExtension(Name) & ".html")
                IO.File.WriteAllText(FileName, GetHtml(Title, Dt), Encoding.UTF8)
                Select Case Value(DrReport, "TYPE").ToLower
                    Case "envoi par mail"
                        Dim MailTo As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "EMAIL"), Dt.Rows(0), RDatas)
                        If MailTo.IndexOf("@") = -1 Then Return "ERR: pas d'adresse mail pour l'état " & Id
                        Web.Mail.SendMail(Smtp, MailTo, Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "SUBJECT"), Dt.Rows(0), RDatas),
                                          Polymorphe.PolymorpheFunctions.ReplaceFields(Value(DrReport, "BODY"), Dt.Rows(0), RDatas) & If(Smtp.SmtpSignature <> "", vbCrLf & Smtp.SmtpSignature, ""),
                                          {FileName}, Value(DrReport, "CC"), Value(DrReport, "CCI"), False, False, "", False, True)
                        Return "OK: état envoyé à " & MailTo
                    Case "imprimer", "export pdf"
                        Return "ERR: l'impression et l'export PDF du nouveau moteur d'état ne sont pas disponibles ; document : " & FileName
                End Select
                Return FileName
            Catch ex As Exception
                Return "ERR: " & ex.Message
            End Try
        End Function

        Private Shared Function GetHtml(Title As String, Dt As DataTable) As String
            Dim Cols = Dt.Columns.Cast(Of DataColumn).Where(Function(c) Not c.ColumnName.StartsWith("__")).ToList
            Dim Enc = Function(o As Object) Net.WebUtility.HtmlEncode(If(TypeOf o Is Date, CDate(o).ToString("dd/MM/yyyy"), General.Isnull(o, "").ToString))
            Dim Sb As New StringBuilder
            Sb.Append("<!DOCTYPE html><html><head><meta charset=""utf-8""><title>").Append(Enc(Title)).Append("</title>")
            Sb.Append("<style>body{font-family:Arial}table{border-collapse:collapse}td,th{border:1px solid #999;padding:2px 6px}th{background:#ddd}</style></head><body>")
            Sb.Append("<h1>").Append(Enc(Title)).Append("</h1><table><tr>")
            For Each C In Cols
                Sb.Append("<th>").Append(Enc(C.ColumnName)).Append("</th>")
            Next
            Sb.Append("</tr>")
            For Each Dr As DataRow In Dt.Rows
                Sb.Append("<tr>")
                For Each C In Cols
                    Sb.Append(If(PolyData.DataColumnIsNumeric(C), "<td style=""text-align:right"">", "<td>")).Append(Enc(Dr(C))).Append("</td>")
                Next
                Sb.Append("</tr>")
            Next
            Return Sb.Append("</table></body></html>").ToString
        End Function

        Private Shared Function LoadTable(Dt As DataTable, Datas As String) As DataTable
            For Each Line In If(Datas, "").Split("¦"c)
                If Not Line.Contains("¶") Then Continue For
                Dim Cols() As String = Line.Split("¶"c)
                Dim Dr As DataRow = Dt.NewRow
                For i = 0 To Math.Min(Cols.Length, Dt.Columns.Count) - 1
                    If Cols(i) <> "" Then
                        Try
                            Dr(i) = Cols(i)
                        Catch
                        End Try
                    End If
                Next
                Dt.Rows.Add(Dr)
            Next
            Return Dt
        End Function

        Private Shared Function GetPath(Pold As PolyData, Path As String) As String
            If Path <> "" AndAlso Not IO.File.Exists(Path) AndAlso Not IO.Path.IsPathRooted(Path) Then Path = IO.Path.Combine(Pold.GetParameter("Chemin_Etat", ""), Path)
            Return Path
        End Function

        Private Shared Function GetOutput(Name As String, Template As String) As String
            If Name = "" Then Return ""
            If Not Name.Contains("\") AndAlso Not Name.Contains("/") Then
                Dim Dir As String = IO.Path.Combine(Application.StartupPath, "Temp")
                IO.Directory.CreateDirectory(Dir)
                Name = IO.Path.Combine(Dir, Name)
            End If
            If IO.Path.GetExtension(Name) = "" Then Name &= IO.Path.GetExtension(Template)
            Return Name
        End Function

        Private Shared Sub OpenFile(FileName As String)
            Try
                Process.Start(New ProcessStartInfo(FileName) With {.UseShellExecute = True})
            Catch ex As Exception
                General.ShowMsg("Ouverture de " & FileName & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' "Fusion Excel": PARAMETERS = GetXlsFusionParams¥GetXlsFusionLinks strings. The first row of the
        ''' query (SQL, {FIELD} of RDatas) fills the CELLs of the linked FIELDs in sheet SHEET of a copy of
        ''' TEMPLATE saved as OUTPUT, mailed to MAIL_AD when given, opened when OPEN and OpenAllowed.
        ''' </summary>
        Public Shared Sub XlsFusion(Smtp As SmtpImapConnect, Pold As PolyData, Dr As DataRow, RDatas As List(Of DataRow), OpenAllowed As Boolean)
            Try
                Dim Parts() As String = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥"c)
                If Parts.Length < 2 Then Exit Sub
                Dim Params As DataTable = LoadTable(TablesDefinition.GetXlsFusionParams, Parts(0))
                Dim Links As DataTable = LoadTable(TablesDefinition.GetXlsFusionLinks, Parts(1))
                If Params.Rows.Count = 0 Then Exit Sub
                Dim P As DataRow = Params.Rows(0)
                Dim Template As String = GetPath(Pold, Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "TEMPLATE"), Nothing, RDatas))
                If Not IO.File.Exists(Template) Then
                    General.ShowMsg("Le modèle Excel " & Template & " n'existe pas.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                    Exit Sub
                End If
                Dim Data As DataRow = Nothing
                Dim Sql As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "SQL"), Nothing, RDatas)
                If Sql <> "" Then
                    Dim Dt As DataTable = Pold.GetDataQuery(Sql, "", False, False, True, Nothing, 30000, False, False)
                    If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then
                        General.ShowMsg("Aucune donnée pour la fusion Excel.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                        Exit Sub
                    End If
                    Data = Dt.Rows(0)
                End If
                Dim Output As String = GetOutput(Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "OUTPUT"), Data, RDatas), Template)
                If Output = "" Then Output = GetOutput(IO.Path.GetFileNameWithoutExtension(Template) & " " & Now.ToString("ddMMyy HHmmss"), Template)
                Using Wb As New XLWorkbook(Template)
                    Dim Ws As IXLWorksheet = If(Value(P, "SHEET") <> "", Wb.Worksheet(Value(P, "SHEET")), Wb.Worksheet(1))
                    For Each L As DataRow In Links.Rows
                        Dim Cell As String = Value(L, "CELL"), Field As String = Value(L, "FIELD")
                        If Cell = "" OrElse Field = "" Then Continue For
                        Dim V As String = Polymorphe.PolymorpheFunctions.ReplaceFields("{" & Field.Trim("{"c, "}"c) & "}", Data, RDatas)
                        If V = "{" & Field.Trim("{"c, "}"c) & "}" Then Continue For
                        Dim D As Decimal
                        If Decimal.TryParse(V, D) Then Ws.Cell(Cell).Value = D Else Ws.Cell(Cell).Value = V
                    Next
                    Wb.SaveAs(Output)
                End Using
                Dim MailTo As String = Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "MAIL_AD"), Data, RDatas)
                If MailTo.Contains("@") AndAlso Smtp IsNot Nothing Then Web.Mail.SendMail(Smtp, MailTo, Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "MAIL_SUBJECT"), Data, RDatas),
                    Polymorphe.PolymorpheFunctions.ReplaceFields(Value(P, "MAIL_BODY"), Data, RDatas), {Output}, "", "", False, False, "", False, False)
                If OpenAllowed AndAlso General.Isnull(P("OPEN"), "True").ToString.ToLower <> "false" Then OpenFile(Output)
            Catch ex As Exception
                General.ShowMsg("Fusion Excel" & vbCrLf & ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' "Publipostage": PARAMETERS = document¥query¥preview¥output name¥don't open. A .docx is merged
        ''' (one page per row of the query), a .xlsx gets the {FIELD} of each row in a copy of its first sheet.
        ''' </summary>
        Public Shared Sub Publipostage(Pold As PolyData, Dr As DataRow, RDatas As List(Of DataRow))
            Dim S() As String = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥"c)
            If S.Length < 3 Then Exit Sub
            Dim Template As String = GetPath(Pold, Polymorphe.PolymorpheFunctions.ReplaceFields(S(0), Nothing, RDatas))
            Dim Rows As New List(Of DataRow)
            Dim Sql As String = Polymorphe.PolymorpheFunctions.ReplaceFields(S(1), Nothing, RDatas)
            If Sql.Trim <> "" Then
                Dim Dt As DataTable = Pold.GetDataQuery(Sql, "", False, False, True, Nothing, 30000, False, False)
                If Dt IsNot Nothing Then Rows.AddRange(Dt.Rows.Cast(Of DataRow))
            ElseIf RDatas IsNot Nothing AndAlso RDatas.Count > 0 Then
                Rows.Add(RDatas(0))
            End If
            If Rows.Count = 0 Then
                General.ShowMsg("Aucune donnée pour le publipostage.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                Exit Sub
            End If
            Dim Output As String = GetOutput(Polymorphe.PolymorpheFunctions.ReplaceFields(If(S.Length >= 4, S(3), ""), Rows(0), RDatas), Template)
            Dim Result As String
            If Template.ToLower.EndsWith(".xlsx") Then
                Result = XlsMerge(Template, Output, Rows)
            Else
                Result = Export.WordExport.Fusion(Template, Output, Rows)
            End If
            If Result.StartsWith("ERR:") Then
                General.ShowMsg(Result, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            ElseIf Not (S.Length >= 5 AndAlso S(4).ToLower = "true") Then
                OpenFile(Result)
            End If
        End Sub

        Private Shared Function XlsMerge(Template As String, Output As String, Rows As List(Of DataRow)) As String
            Try
                If Not IO.File.Exists(Template) Then Return "ERR: le modèle " & Template & " n'existe pas."
                If Output = "" Then Output = GetOutput(IO.Path.GetFileNameWithoutExtension(Template) & " " & Now.ToString("ddMMyy HHmmss"), Template)
                Using Wb As New XLWorkbook(Template)
                    Dim Model As IXLWorksheet = Wb.Worksheet(1)
                    For i = Rows.Count - 1 To 0 Step -1
                        Dim Ws As IXLWorksheet = If(i = 0, Model, Model.CopyTo(Model.Name & " " & (i + 1), Model.Position + 1))
                        For Each C In Ws.CellsUsed(Function(x) x.DataType = XLDataType.Text AndAlso x.GetString.Contains("{"))
                            C.Value = Polymorphe.PolymorpheFunctions.ReplaceFields(C.GetString, Rows(i), Nothing)
                        Next
                    Next
                    Wb.SaveAs(Output)
                End Using
                Return Output
            Catch ex As Exception
                Return "ERR: " & ex.Message
            End Try
        End Function

    End Class

End Namespace
