' Runs the actions behind a menu item for the Polymorphes control. Action takes the item's XML and
' first clears transient UI: the search list, submenus, auto-hidden menus and any in-cell editor.
' Print, report and graph commands go straight to their targets; every other item has its action
' list loaded into a table, and each active row runs according to its ACTION kind. Report rows go
' through ActionPolyReport, which either calls the newer report engine and shows the result in a
' designer, or uses LoadPolyReport, optionally once per row of a dispatch query. The fields
' CancelAction, NoData, BfPolyReport and NewGraph carry state between these steps.
Imports System.Net.Http
Imports System.Drawing.Drawing2D
Imports SQPZFunctions
Imports SQPZFunctions.IA

Partial Public Class Polymorphes
    Inherits UserControl
    ''' <summary>
    ''' Set to the current polymorphe when a new-format report preview is shown.
    ''' </summary>
    Public OldPol As Polymorphe
    Private _SubMenu As Boolean

    ''' <summary>
    ''' Public so a running action can set it; Action resets it before each row and ends the list
    ''' after any row that leaves it True.
    ''' </summary>
    Public CancelAction As Boolean
    ''' <summary>
    ''' When set, print and polyreport menu commands are sent to this window's preview instead of
    ''' the current tab. It is created once and then reused by ActionPolyReport.
    ''' </summary>
    Friend BfPolyReport As BaseFormPolyReport

    Friend WithEvents PolySearch As PolyList

    Public Sub Action(ByVal xml As Xml.XmlElement, MenuOrigin As String) Handles CPMnu.Action, PMnu.Action
        Dim ShiftKeyDown As Boolean = My.Computer.Keyboard.ShiftKeyDown
        If xml Is Nothing Then
            Exit Sub
        End If
        ' Hides the search list, submenus and in-cell editor first, so no transient UI stays open
        ' while the action runs.
        If PolySearch IsNot Nothing Then
            PolySearch.Hide()
        End If
        _SubMenu = False
        If FSMnu IsNot Nothing Then
            HideSubMenu(0)
        End If
        If AutoHiddenMenu Then
            VisibleHiddenMenu()
        End If
        If AutoHiddenCMenu Then
            VisibleHiddenCMenu()
        End If
        If CurrentPolyGrid?.Txt IsNot Nothing Then
            DestroyTxt(CurrentPolyGrid)
        End If
        ' No action runs while the current polymorphe is in create mode.
        If (Pols.CurrentPol IsNot Nothing) AndAlso Pols.CurrentPol.Create Then
            Exit Sub
        End If
        ' These three prefixes skip the title, the confirmation and the action list. Print and
        ' polyreport commands go to the independent report window if one exists, otherwise to the
        ' current tab's object.
        If xml.GetAttribute("action").StartsWith("__print__") Then
            If BfPolyReport IsNot Nothing Then
                BfPolyReport.PrPRev.PolyMenu(xml.GetAttribute("action"))
            Else
                PTab.CurrentPTab.CurrentObject?.PolyMenu(xml.GetAttribute("action"))
            End If
            Exit Sub
        ElseIf xml.GetAttribute("action").StartsWith("__polyreport__") Then
            If BfPolyReport IsNot Nothing Then
                BfPolyReport.PrPRev.PolyMenu(xml.GetAttribute("action"))
            Else
                PTab.CurrentPTab.CurrentObject?.PolyMenu(xml.GetAttribute("action"))
            End If
            Exit Sub
        ElseIf xml.GetAttribute("action").StartsWith("__graph__") Then
            Pgraph.PolyMenu(xml.GetAttribute("action"))
            Exit Sub
        End If
        Dim Title As String = ""
        ' The '&' characters are stripped from the title. The title is then passed through
        ' ReplaceAccodanceAndExecuteSQL with the current polymorphe and row, and is reused in the
        ' confirmation and in several actions.
        If xml.SelectSingleNode("params/DocumentElement/actionparams/TITLE") IsNot Nothing Then
            Title = xml.SelectSingleNode("params/DocumentElement/actionparams/TITLE").InnerText.Replace("&", "")
        End If
        Title = ReplaceAccodanceAndExecuteSQL(CurrentPol, CurrentDatarow, Title, False, False, Nothing, Nothing, False, False)
        ' AndAlso ensures the question is shown only when CONFIRM is "true" in any letter case.
        ' Answering No cancels the whole action list.
        If (xml.SelectSingleNode("params/DocumentElement/actionparams/CONFIRM") IsNot Nothing) AndAlso xml.SelectSingleNode("params/DocumentElement/actionparams/CONFIRM").InnerXml.ToLower = "true" _
            AndAlso (PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir exécuter cette action, ") & Title, "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.No) Then
            Exit Sub
        End If
        Dim dt As DataTable = Appli.TablesDefinition.GetActionListDatatable
        ' Each row of the actionlist node becomes one action, and the rows run in document order.
        XmlUtilities.FillDataTableWithXml(xml.SelectSingleNode("actionlist"), dt)
        ' Starts at -1 so the first row gets index 0. The index counts every row, including
        ' inactive ones and rows with a null ACTION.
        Dim ActionNumber As Integer = -1
        NewGraph = False
        Dim TabColor As Color = DefaultBackColorAction
        If xml.SelectSingleNode("params/DocumentElement/actionparams/BACKCOLOR") IsNot Nothing Then
            TabColor = GetColor(xml.SelectSingleNode("params/DocumentElement/actionparams/BACKCOLOR").InnerXml, Nothing)
        End If
        ' Computed once before the loop and shared by the Excel fusion and mail-merge actions.
        Dim rdata = GetRDatas(CurrentPol, Nothing)
        For Each Dr As DataRow In dt.Rows
            ActionNumber += 1
            Dim ExecuteAction As ExecuteAction = ExecuteAction.Execute
            CancelAction = False
            If Not IsDBNull(Dr("ACTION")) Then
                If Not isnull(Dr("INACTIF"), False) Then
                    ' A CONDITION decides whether the row runs and whether the list stops. For
                    ' example, with rows [A inactive, B whose condition gives QuitAction, C], A is
                    ' skipped, B does not run, and the loop ends before C.
                    If Not IsDBNull(Dr("CONDITION")) Then
                        ExecuteAction = GetExecuteAction(Dr("CONDITION"), Nothing)
                    End If
                    If ExecuteAction = ExecuteAction.Execute Or ExecuteAction = ExecuteAction.ExecuteAndQuit Then
                        Select Case Dr("ACTION").ToLower
                            Case "polymorphe"
                                LoadPolAndPolSec(Dr, Title, "", TabColor)
                            Case "polymorphe secondaire"
                                ' A secondary polymorphe gets a value taken from PARAMETERS and no
                                ' tab colour. The flag is set on the polymorphe that is current
                                ' after loading.
                                LoadPolAndPolSec(Dr, Title, GetInfoWithParameters(Dr("PARAMETERS"), 1, 0), Nothing)
                                CurrentPol.LoadFrom3DOrMenu = True
                            Case "polyreport"
                                ActionPolyReport(Dr, MenuOrigin, xml, ActionNumber, TabColor, Nothing)
                            Case "prompt ia"
                                ' The fields are split on '¶', and at least five are required with
                                ' the expected provider label in field 0; otherwise nothing
                                ' happens. Field 2 is the prompt template and field 1 is decrypted
                                ' using the upper-cased database name.
                                Dim params As String() = Dr("PARAMETERS").ToString.Split("¶")
                                If params.Length >= 5 AndAlso params(0) = "Mistral IA" Then
                                    Dim blnError As Boolean = False
                                    Dim sql As String = ReplaceAccodance(CurrentPol, CurrentPol?.CurrentDr, params(2), True, blnError, Nothing, Nothing, False, False, False, Nothing)
                                    If blnError Then
                                        ' A substitution error stops the whole action list, not
                                        ' just this row.
                                        Exit Sub
                                    Else
                                        sql = Pold.CompileFunction(sql, False)
                                        Dim mistral As MistralService = New MistralService(New HttpClient(), Decrypt(params(1), Pold.Database.ToUpper))
                                        ' Waits on the query result and shows the returned text in
                                        ' a message box.
                                        PolyMessage(mistral.Query(sql).Result, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                    End If
                                End If
                            Case "requête"
                                ActionQuery(Dr, Title, TabColor)
                            Case "graphique"
                                ActionGraph(Dr)
                            Case "mail"
                                ActionMail(Dr)
                            Case "lien hypertexte"
                                ActionFollowHyperlink(Dr)
                            Case "fonction standard"
                                ActionStandard(Dr)
                            Case "fonction système"
                                Appli.App.Action_SystemFunctions(Dr)
                            Case "fonction personnalisée"
                                ' The third column, by position, is raised to handlers of
                                ' ExecPersoFunction; a null value becomes "".
                                RaiseEvent ExecPersoFunction(isnull(Dr(2), ""))
                            Case "fusion excel"
                                Appli.Actions.XlsFusion(New SmtpImapConnect(Pold, True), Pold, Dr, rdata, True)
                            Case "publipostage"
                                Appli.Actions.Publipostage(Pold, Dr, rdata)
                            Case "etat"
                                ActionReport(Dr, Title, MenuOrigin, xml, ActionNumber)
                            Case "actualiser"
                                If CurrentPol IsNot Nothing Then
                                    ' In grid mode each selected row is refreshed, then one
                                    ' grouped RefreshCurrentData call and a repaint follow. In
                                    ' form mode only the current data is refreshed.
                                    If CurrentPolyGrid.IsGrid Then
                                        For Each Rw As DataRow In CurrentPolyGrid.SelectedRowsByCell
                                            CurrentPol.RefreshData(Rw)
                                        Next
                                        'Regroupement des executions tableau
                                        CurrentPol.RefreshCurrentData(CurrentPol)
                                        CurrentPolyGrid.Refresh()
                                    Else
                                        CurrentPol.RefreshCurrentData(Nothing)
                                    End If
                                End If
                            Case "tout actualiser"
                                If CurrentPol IsNot Nothing Then
                                    ' The search list is reloaded with its saved SQL before all
                                    ' data is refreshed.
                                    If CurrentPol.PolySearch IsNot Nothing Then
                                        CurrentPol.PolySearch.LoadData(CurrentPol.PolySearch.SQLSearch)
                                    End If
                                    CurrentPol.RefreshDatas()
                                End If
                            Case "tout actualiser parent"
                                If (CurrentPol IsNot Nothing) AndAlso (CurrentPol.ParentPolymorphe IsNot Nothing) Then
                                    CurrentPol.ParentPolymorphe.RefreshDatas()
                                End If
                            Case "actualiser la recherche"
                                If (CurrentPol IsNot Nothing) AndAlso (CurrentPol.PolySearch IsNot Nothing) Then
                                    CurrentPol.PolySearch.LoadData(CurrentPol.PolySearch.SQLSearch)
                                End If
                        End Select
                    End If
                    ' QuitAction and ExecuteAndQuit both end the list after this row, whether or
                    ' not the row ran.
                    If ExecuteAction = ExecuteAction.QuitAction Or ExecuteAction = ExecuteAction.ExecuteAndQuit Then
                        Exit For
                    End If
                End If
                If CancelAction Then
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ignores all of its arguments and only shows a warning that this report format is no longer
    ''' handled.
    ''' </summary>
    Private Sub ActionReport(Dr As DataRow, Title As String, MenuOrigin As String, XmlAction As Xml.XmlElement, ActionNumber As Short)
        PolyMessage("Les états développés avec Crystal Reports ne peuvent plus être pris en charge sur la version SQPX.NET, demandez-nous un devis pour la migration de vos états.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Reset at the start of ActionPolyReport and read at its end to choose between the timing
    ''' message and clearing the status.
    ''' </summary>
    Private NoData As Boolean

    Friend WithEvents PrNew As PolyReport

    Public Sub ActionPolyReport(ByVal dr As DataRow, ByVal MenuOrigin As String, XmlAction As Xml.XmlElement, ActionNumber As Short, Optional ColorTab As Color = Nothing, Optional ByVal PrPrev As PolyReportDesign = Nothing)
        ' The old format can be forced. Otherwise holding Shift flips IsNewReport, and the flipped
        ' value stays for later calls until Shift flips it again.
        If UseOldreportFormat Then
            IsNewReport = False
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            IsNewReport = Not IsNewReport
        End If
        NoData = False
        If (dr Is Nothing) OrElse (isnull(dr("PARAMETERS"), "") = "") Then
            Exit Sub
        End If
        Dim ms As Date = Now
        Dim dtParams As DataTable = Appli.TablesDefinition.GetPolyReportParams
        ' PARAMETERS holds two parts separated by '¥'. The first is one serialized parameter row
        ' using '¦' and '¶' separators; the optional second part holds the print user parameters.
        Dim sparams = dr("PARAMETERS").ToString.Split("¥")
        LoadDatatableWithStringValue(dtParams, sparams(0), "¦", "¶")
        Dim dreport As DataRow = dtParams.Rows(0)
        ' Kept before any dispatch so that each recipient's FILTER is built from the same original
        ' text, not from the previous iteration's result.
        Dim filter As String = isnull(dreport(1), "")
        Dim ModePrint As PolyReportMode
        ' A TYPE not listed here leaves ModePrint at the enum's zero value.
        Select Case isnull(dreport("TYPE"), "").ToString.ToLower
            Case "apercu"
                ModePrint = PolyReportMode.Preview
            Case "imprimer"
                ModePrint = PolyReportMode.Print
            Case "envoi par mail"
                ModePrint = PolyReportMode.SendMail
            Case "export pdf"
                ModePrint = PolyReportMode.ExportPDF
        End Select

        If IsNewReport Then
            Dim ms2 As Date = Now
            Dim result As String = New Appli.Actions(Pold).PolyReport(New SmtpImapConnect(Pold, True), dreport, GetRDatas(CurrentPol, Nothing))

            StProgress.Value = 0
            ' The engine's string result is read in order. "NoData" and any "ERR:" text go to the
            ' status bar. A leading "OK", in any case, means a mailing finished. Anything else is
            ' report data for the preview.
            If result = "NoData" Then
                PolyStatusAlert("Votre état ne comporte pas de données.")
                Exit Sub
            ElseIf result.Contains("ERR:") Then
                PolyStatusAlert(result)
                Exit Sub
            ElseIf result.StartsWith("OK", StringComparison.CurrentCultureIgnoreCase) Then
                PolyStatusInfos("Traitement des emails terminé en " & GetDifTimeSecond(ms2, Now), Nothing)
                Exit Sub
            End If
            ' Printing, mailing and PDF export are complete at this point; only a preview goes on.
            If ModePrint <> PolyReportMode.Preview Then
                Exit Sub
            End If
            ' A designer passed in by the caller is reused. Otherwise a new one is bound to this
            ' menu XML and action index, and gets a calling polymorphe only when the menu origin
            ' is "CPMnu".
            Dim StartWithAction As Boolean = (PrPrev Is Nothing)
            If StartWithAction Then
                PrPrev = New PolyReportDesign(XmlAction, ActionNumber) With {.StartWithAction = True, .MenuOrigin = MenuOrigin, .CallPolymorphe = If(MenuOrigin = "CPMnu", Pols.CurrentPol, Nothing), .IsNewReport = Me.IsNewReport}
            End If
            PrPrev.LoadData(dreport("ID"), isnull(dreport("FILTER"), ""), result, dr, dreport, If(sparams.Length >= 2, sparams(1), ""))
            OldPol = CurrentPol
            PolyStatusAlert("")
            ' In independent-window mode a single window is kept, and later reports only swap its
            ' preview. In docked mode only a newly created designer is added to the panel, because
            ' a designer passed in is already hosted.
            If Pold.GetConfig("PolyReport_IndependantWindow") = "true" Then
                If BfPolyReport Is Nothing Then
                    BfPolyReport = New BaseFormPolyReport(Pols, PrPrev, True)
                Else
                    BfPolyReport.PrPRev = PrPrev
                End If
                BfPolyReport.TopMost = True
                BfPolyReport.Show()
            ElseIf StartWithAction Then
                AddInSPPanel(PrPrev, isnull(dreport("SECONDPANEL"), False), dreport("ID"), ColorTab)
                PrPrev.Visible = True
                PrPrev.Focus()
            End If
            PolyStatusInfos("Votre état à été exécuté en " & GetDifTimeSecond(ms2, Now), Nothing)
            Exit Sub
        End If
        Dim userParam As String = ""
        ' A non-empty third column holds a dispatch query that returns one row per document. The
        ' columns are read by position: 0 is the dispatch key, 1 is the e-mail address or the PDF
        ' name, 2 to 9 are the subject, body, PDF name, CC, CCI, sender, COPY_PDF and DOC.
        If isnull(dreport(2), "") <> "" Then
            Dim FilterSQL As String = dreport(2)
            Dim blnError As Boolean
            Dim dtFilter As DataTable = Pold.GetDataQuery(ReplaceAccodance(Pols.CurrentPol, Nothing, FilterSQL, True, blnError, Nothing, Nothing, False, False, False, Nothing), "", False, False, False, Nothing, 30000, False, False)
            ' A failed substitution or query ends the method without a status message.
            If blnError Or dtFilter Is Nothing Then
                Exit Sub
            End If
            Dim msSend As Date = Now
            For i As Integer = 0 To dtFilter.Rows.Count - 1
                PolyStatusInfos("Envoi du document " & (i + 1).ToString & "/" & dtFilter.Rows.Count.ToString, Nothing)
                Dim row As DataRow = dtFilter.Rows(i)
                If ModePrint = PolyReportMode.ExportPDF Then
                    dreport("PDFNAME") = row(1)
                Else
                    dreport("EMAIL") = row(1)
                End If
                ' Columns beyond the query's width are left unchanged. For example, a three-column
                ' query sets only EMAIL and SUBJECT per row, so BODY keeps its value from the
                ' parameters.
                If row.Table.Columns.Count > 2 Then
                    dreport("SUBJECT") = row(2)
                End If
                If row.Table.Columns.Count > 3 Then
                    dreport("BODY") = row(3)
                End If
                If row.Table.Columns.Count > 4 Then
                    ' An empty fifth column keeps the current PDF name instead of clearing it.
                    dreport("PDFNAME") = If(isnull(row(4), "") = "", dreport("PDFNAME"), row(4))
                End If
                If row.Table.Columns.Count > 5 Then
                    dreport("CC") = row(5)
                End If
                If row.Table.Columns.Count > 6 Then
                    dreport("CCI") = row(6)
                End If
                If row.Table.Columns.Count > 7 Then
                    dreport("MAILFROM") = row(7)
                End If
                If row.Table.Columns.Count > 8 Then
                    dreport("COPY_PDF") = row(8)
                End If
                If row.Table.Columns.Count > 9 Then
                    dreport("DOC") = row(9)
                End If
                ' Single quotes in the key are doubled before "{dispatch}" is replaced, so a key
                ' O'Neil is inserted as O''Neil in a SQL literal.
                dreport("FILTER") = filter.ToLower.Replace("{dispatch}", row(0).ToString.Replace("'", "''"))
                ' Dispatched documents always pass False for SecondPanel; only the single-report
                ' call below reads it from the parameters.
                LoadPolyReport(dreport, False, False, ModePrint, False, If(sparams.Length >= 2, sparams(1), ""), MenuOrigin, XmlAction, ActionNumber, ColorTab)
            Next
            PolyStatusInfos("Envoi des documents terminé en " & GetDifTimeSecond(msSend, Now), Nothing)
        Else
            LoadPolyReport(dreport, False, False, ModePrint, isnull(dreport("SECONDPANEL"), False), If(sparams.Length >= 2, sparams(1), ""), MenuOrigin, XmlAction, ActionNumber, ColorTab)
        End If
        If Not NoData Then
            PolyStatusOperations("Construction de l'état exécutée en " & GetDifTimeSecond(ms, Now))
        Else
            PolyStatusOperations("")
            PolyStatusInfos("", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Builds a parameter row holding only ID and FILTER, then calls the row overload in Preview
    ''' mode.
    ''' </summary>
    Public Sub LoadPolyReport(ByVal Id As String, ByVal Filter As String, ByVal NewTab As Boolean, ByVal Create As Boolean, ByVal SecondPanel As Boolean, ByVal PrintUserParams As String, ByVal MenuOrigin As String, XmlAction As Xml.XmlElement, ActionNumber As Short, ColorTab As Color)
        Dim drow As DataRow = Appli.TablesDefinition.GetPolyReportParams.NewRow
        drow("ID") = Id
        drow("FILTER") = Filter
        LoadPolyReport(drow, NewTab, Create, PolyReportMode.Preview, SecondPanel, PrintUserParams, MenuOrigin, XmlAction, ActionNumber, ColorTab)
    End Sub

    ''' <summary>
    ''' Reset to False at the start of each Action call.
    ''' </summary>
    Private NewGraph As Boolean

End Class
