Imports System.Drawing.Printing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Namespace PolyReport

    Public Module PDF

        ''' <summary>
        ''' Writes into Destination the pages of the PDF files in order (Files: String() or any array of paths).
        ''' </summary>
        Public Sub MergePDFFiles(Destination As String, Files As Object)
            ' Output collects the pages of every input and is written only after all inputs have
            ' been read, so an input that fails to open ends the merge before anything is saved.
            Using Output As New PdfDocument
                For Each F As Object In CType(Files, IEnumerable)
                    ' Import mode is what lets AddPage copy the pages into Output, and each input
                    ' is closed once its pages are copied; the file order of Files gives the page
                    ' order.
                    Using Input As PdfDocument = PdfReader.Open(CStr(F), PdfDocumentOpenMode.Import)
                        For Each Page As PdfPage In Input.Pages
                            Output.AddPage(Page)
                        Next
                    End Using
                Next
                ' GetDirectoryName gives "" for a bare file name, so CreateDirectory runs only
                ' when Destination names a folder, and it does nothing if the folder already
                ' exists.
                Dim Dir As String = System.IO.Path.GetDirectoryName(Destination)
                If Dir <> "" Then System.IO.Directory.CreateDirectory(Dir)
                Output.Save(Destination)
            End Using
        End Sub

        ''' <summary>
        ''' Config key under which the printer settings of a document are kept: "PrintSettings_" and the id,
        ''' characters other than letters and digits written as "_" and their hexadecimal code.
        ''' </summary>
        Public Function GetStringIdPrint(Id As String) As String
            Dim Sb As New Text.StringBuilder("PrintSettings_")
            For Each C As Char In If(Id, "")
                ' Because "_" is itself escaped, each id gives a distinct key; for example "A-1"
                ' becomes "PrintSettings_A_002D1", "é" becomes "_00E9", and a Nothing id gives
                ' "PrintSettings_".
                If (C >= "A"c AndAlso C <= "Z"c) OrElse (C >= "a"c AndAlso C <= "z"c) OrElse (C >= "0"c AndAlso C <= "9"c) Then Sb.Append(C) Else Sb.Append("_" & AscW(C).ToString("X4"))
            Next
            Return Sb.ToString
        End Function

    End Module

    ''' <summary>
    ''' Plain record of the printer choices that are kept, with public settable properties and a
    ''' parameterless constructor so that XmlSerializer can write and read it.
    ''' </summary>
    Public Class PrinterSnapshot
        Public Property PrinterName As String = ""
        Public Property Copies As Short = 1
        Public Property Collate As Boolean
        Public Property Duplex As Duplex = Duplex.Default
        Public Property Landscape As Boolean
        Public Property PaperName As String = ""
        Public Property PaperSourceName As String = ""
    End Class

    ''' <summary>
    ''' Saves and restores PrinterSettings through a PrinterSnapshot turned into XML and then
    ''' base64, so the settings fit in one config string under the key from GetStringIdPrint.
    ''' </summary>
    Public Class PrinterSettingsSerializer

        ''' <summary>
        ''' The printer settings kept for IdPrint (Appli.App config), else the default printer's.
        ''' </summary>
        Public Shared Function GetMyPrinterSettings(IdPrint As String) As PrinterSettings
            Dim Ps As New PrinterSettings
            Dim S As String = General.Isnull(Appli.App.GetConfigElement(PDF.GetStringIdPrint(IdPrint), ""), "").ToString
            ' No stored value means the PrinterSettings of the default printer come back
            ' unchanged.
            If S = "" Then Return Ps
            ' Any exception from decoding or applying stops the restore there, and Ps is still
            ' returned with whatever was applied before it.
            Try
                Dim Snap As PrinterSnapshot = FromBase64(S)
                ' An empty stored name keeps the default printer rather than selecting a printer
                ' with no name.
                If Snap.PrinterName <> "" Then Ps.PrinterName = Snap.PrinterName
                Ps.Copies = Snap.Copies
                Ps.Collate = Snap.Collate
                Ps.Duplex = Snap.Duplex
                Ps.DefaultPageSettings.Landscape = Snap.Landscape
                ' Paper sizes and sources are matched by name only for a printer that exists; if
                ' nothing matches, the default stays, and if several match, the last one wins.
                If Ps.IsValid Then
                    For Each P As PaperSize In Ps.PaperSizes
                        If P.PaperName = Snap.PaperName Then Ps.DefaultPageSettings.PaperSize = P
                    Next
                    For Each P As PaperSource In Ps.PaperSources
                        If P.SourceName = Snap.PaperSourceName Then Ps.DefaultPageSettings.PaperSource = P
                    Next
                End If
            Catch
            End Try
            Return Ps
        End Function

        Public Shared Function Capture(Ps As PrinterSettings) As PrinterSnapshot
            ' A Duplex value outside the enum is stored as Default so that it can be serialized,
            ' and a missing paper size or source is stored as "".
            Return New PrinterSnapshot With {.PrinterName = Ps.PrinterName, .Copies = Ps.Copies, .Collate = Ps.Collate, .Duplex = If([Enum].IsDefined(GetType(Duplex), Ps.Duplex), Ps.Duplex, Duplex.Default),
                .Landscape = Ps.DefaultPageSettings.Landscape, .PaperName = If(Ps.DefaultPageSettings.PaperSize?.PaperName, ""),
                .PaperSourceName = If(Ps.DefaultPageSettings.PaperSource?.SourceName, "")}
        End Function

        Public Shared Function ToBase64(Snapshot As PrinterSnapshot) As String
            Using Ms As New System.IO.MemoryStream
                Call New Xml.Serialization.XmlSerializer(GetType(PrinterSnapshot)).Serialize(Ms, Snapshot)
                Return Convert.ToBase64String(Ms.ToArray)
            End Using
        End Function

        Public Shared Function FromBase64(S As String) As PrinterSnapshot
            ' FromBase64String throws on text that is not base64, and GetMyPrinterSettings catches
            ' that exception.
            Using Ms As New System.IO.MemoryStream(Convert.FromBase64String(S))
                Return CType(New Xml.Serialization.XmlSerializer(GetType(PrinterSnapshot)).Deserialize(Ms), PrinterSnapshot)
            End Using
        End Function

    End Class

    ''' <summary>
    ''' Calls to the approved e-invoicing platform. Its address is SYS_PARAMETRE "PA_Url" (e.g.
    ''' "https://platform/api"), its token "PA_Token".
    ''' </summary>
    Public Module EFacture

        ''' <summary>
        ''' Joins the PA_Url parameter and Path with exactly one "/", so a base ending in "/" plus
        ''' "invoices" gives base + "/invoices"; when the parameter is empty it warns and returns
        ''' "", which every caller takes as a signal to stop.
        ''' </summary>
        Private Function Address(Path As String) As String
            Dim U As String = ""
            If General.Pold IsNot Nothing Then U = General.Pold.GetParameter("PA_Url", "")
            If U = "" Then
                General.ShowMsg("L'adresse de votre plateforme agréée n'est pas renseignée (paramètre PA_Url).", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                Return ""
            End If
            Return U.TrimEnd("/"c) & "/" & Path
        End Function

        ''' <summary>
        ''' Without General.Pold the token is "", and that empty token is what gets passed to the
        ''' HTTP calls.
        ''' </summary>
        Private Function Token() As String
            Return If(General.Pold Is Nothing, "", General.Pold.GetParameter("PA_Token", ""))
        End Function

        ''' <summary>
        ''' Shows the platform's reply: a reply that starts with "Erreur" is shown as an error,
        ''' anything else as a successful transfer; it returns "" without sending when no address is
        ''' set.
        ''' </summary>
        Private Function Post(Path As String, Json As Newtonsoft.Json.Linq.JObject) As String
            Dim U As String = Address(Path)
            If U = "" Then Return ""
            Dim R As String = Web.Http.HttpPost(U, Json.ToString, Token)
            General.ShowMsg(If(R.StartsWith("Erreur"), R, "Transfert effectué." & vbCrLf & R), If(R.StartsWith("Erreur"), General.TypeMessage.Err_Message, General.TypeMessage.Information), Nothing, "Plateforme agréée", 0, "", False)
            Return R
        End Function

        ''' <summary>
        ''' Sends the invoices whose ids are listed (",", ";" separated, quotes allowed).
        ''' </summary>
        Public Sub UploadInvoices(Ids As String)
            ' Both separators split the list, and blanks and single quotes are trimmed, so " '12'
            ' ; 15,," gives ["12","15"].
            Dim L = If(Ids, "").Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim.Trim("'"c)).Where(Function(s) s <> "")
            ' With no ids left, nothing is sent and no message is shown.
            If Not L.Any Then Exit Sub
            Post("invoices", New Newtonsoft.Json.Linq.JObject From {{"ids", New Newtonsoft.Json.Linq.JArray(L)}})
        End Sub

        Public Sub UploadEReporting(Kind As String, DateFrom As String, DateTo As String)
            ' Kind and the dates go into the JSON exactly as given, with no parsing or checking.
            Post("ereporting", New Newtonsoft.Json.Linq.JObject From {{"type", Kind}, {"from", DateFrom}, {"to", DateTo}})
        End Sub

        ''' <summary>
        ''' Loads the received invoices into table PA_FACTURES.
        ''' </summary>
        Public Sub DownloadInvoices()
            Dim U As String = Address("invoices")
            If U = "" Then Exit Sub
            Dim S As String = Web.Http.GetStringFromAPI(U, Token)
            ' An empty reply leaves PA_FACTURES untouched.
            If S <> "" Then Appli.StandardFunctions.JsonToTable(S, "PA_FACTURES")
        End Sub

        ''' <summary>
        ''' Loads the platform's events (status changes) into table PA_EVENEMENTS.
        ''' </summary>
        Public Sub SynchronizeEvents()
            Dim U As String = Address("events")
            If U = "" Then Exit Sub
            Dim S As String = Web.Http.GetStringFromAPI(U, Token)
            ' An empty reply leaves PA_EVENEMENTS untouched.
            If S <> "" Then Appli.StandardFunctions.JsonToTable(S, "PA_EVENEMENTS")
        End Sub

        ''' <summary>
        ''' Company information of a SIREN; kept in config "PA_Societe_" &amp; Society when Save, else shown.
        ''' </summary>
        Public Sub GetSocietyInfos(Society As String, Siren As String, Save As Boolean)
            ' Spaces are removed and the SIREN is escaped for the path, so "123 456 789" asks for
            ' "companies/123456789".
            Dim U As String = Address("companies/" & Uri.EscapeDataString(If(Siren, "").Replace(" ", "")))
            If U = "" Then Exit Sub
            Dim S As String = Web.Http.GetStringFromAPI(U, Token)
            If S = "" Then Exit Sub
            ' With Save, the raw JSON reply is stored as the config value, and otherwise it is
            ' shown titled with Society.
            If Save Then General.Pold.SetConfig("PA_Societe_" & Society, S) Else General.ShowMsg(S, General.TypeMessage.Information, Nothing, Society, 0, "", False)
        End Sub

    End Module

End Namespace
