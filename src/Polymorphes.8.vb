' Runs a named standard action stored in a DataRow's PARAMETERS field, written as the procedure
' name, then ¥, then a parameter string that LoadDatatableWithStringValue loads into a value
' table. ActionStandard handles clipboard copying first and on its own. For most other procedures
' it then substitutes placeholders and runs the SQL in each parameter value. Finally it dispatches
' on the lowercased procedure name to a StandardFunctions instance, the mail and e-invoicing
' helpers, or the planning window. Values are read by row position, so each procedure expects its
' parameters in a fixed order. The ShowPlanning event raised by the "planning" branch is handled
' here by calling ActionStandard again with "polyplanning", which opens a Planning window or
' reuses one kept in Plannings.
Imports System.Net.Mail
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Printing
Imports Microsoft.Web.WebView2.Core
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports SQPZFunctions

Partial Public Class Polymorphes
    Inherits UserControl

    Private Sub ActionStandard(ByVal dr As DataRow)
        Dim dt As DataTable = Appli.TablesDefinition.GetActionStandard
        ' A null PARAMETERS becomes an empty string, which splits into one part, so the Length = 2
        ' check below fails and the method does nothing. For example "copyfile¥..." gives
        ' Procedure "copyfile" and everything after ¥ as the parameter string.
        Dim lstParameters As String() = Isnull(dr("PARAMETERS"), "").ToString.Split("¥")
        If lstParameters.Length = 2 Then
            Dim Procedure As String = lstParameters(0)
            ' The rows of dt, which every branch below reads by index, come from this string split
            ' on ¦ and ¶.
            LoadDatatableWithStringValue(dt, lstParameters(1), "¦", "¶")
            ' The clipboard path needs exactly three value rows: the text or query, the header
            ' flag and the separator. With any other count it falls through to the substitution
            ' loop, where no Case matches "copydatatoclipboard", so nothing is copied.
            If Procedure.ToLower = "copydatatoclipboard" And dt.Rows.Count = 3 Then
                Dim SqlRecup As String = dt.Rows(0)("VALUE")
                ' Only placeholders are replaced here. Text starting with "SELECT " in any case is
                ' then run as a query; any other text is copied as it is.
                SqlRecup = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, SqlRecup, False, False, Nothing, Nothing, False, False, False, Nothing)
                'Recupération d'un jeu de données dans une requete select
                If SqlRecup.ToUpper.StartsWith("SELECT ") Then
                    Dim dtRecup As DataTable = Pold.GetDataQuery(SqlRecup, "", False, False, False, Nothing, 30000, False, False)
                    ' When the query returns Nothing, SqlRecup still holds the substituted SQL
                    ' text, and that text is what reaches the clipboard.
                    If Not dtRecup Is Nothing Then
                        Dim WithHeader As Boolean = False
                        Dim sp As String = ChrW(9)
                        Try
                            ' A null or unconvertible header flag leaves WithHeader False.
                            WithHeader = CBool(Isnull(dt.Rows(1)("VALUE"), False))
                        Catch
                        End Try
                        Try
                            ' A null or unconvertible separator keeps the tab character.
                            sp = CStr(Isnull(dt.Rows(2)("VALUE"), ChrW(9)))
                        Catch
                        End Try
                        ' Formats the query result with the header flag and separator read above,
                        ' and the result replaces the SQL text as what gets copied.
                        Dim s As String = General.GetStringFromDataTable(dtRecup, WithHeader, sp)
                        SqlRecup = s
                    End If
                End If
                CopyToClipboard(SqlRecup)
                PolyStatusInfos("Les données ont été copiées dans votre presse-papier", Nothing)
                Exit Sub
            End If
            ' These procedures skip the generic substitution and keep their raw values. printdoc
            ' and mergepdffiles substitute their first value later with ReplaceAccodance instead.
            If ({"exportimage", "setfilter", "googleagenda", "printdoc", "mergepdffiles", "facturex"}.Contains(Procedure.ToLower)) = False Then
                Dim Cancel As Boolean = False
                For Each drValue As DataRow In dt.Rows
                    If IsDBNull(drValue("VALUE")) = False Then
                        ' Values are overwritten in dt, so the branches below read the substituted
                        ' results, while null values stay null and fall back to the Isnull
                        ' defaults. If Cancel is True after any value, the action stops before any
                        ' procedure runs.
                        drValue("VALUE") = ReplaceAccodanceAndExecuteSQL(CurrentPol, CurrentDatarow, CStr(drValue("VALUE")), True, Cancel, Nothing, Nothing, False, False)
                        If Cancel Then Exit Sub
                    End If
                Next
            End If
            ' A new StandardFunctions is created for each action, so nothing in it carries over
            ' between calls from here.
            Dim sqf As New StandardFunctions
            Select Case Procedure.ToLower
                Case "createuser"
                    sqf.SQ_CreateUser()
                Case "changepassword"
                    sqf.SQ_ChangePassword()
                Case "updatedevise"
                    sqf.SQ_UpdateDevise()
                Case "outlook_updatecontacts"
                    sqf.SQ_Outlook_UpdateContacts()
                Case "outlook_createappointment"
                    ' Needs at least ten value rows; an eleventh is read only when exactly eleven
                    ' exist and otherwise becomes "". Fewer than ten makes Rows(n) throw.
                    sqf.SQ_Outlook_CreateAppointment(Isnull(dt.Rows(0)("VALUE"), "01/01/1900"), Isnull(dt.Rows(1)("VALUE"), "01/01/1900"), Isnull(dt.Rows(2)("VALUE"), False), Isnull(dt.Rows(3)("VALUE"), 0), Isnull(dt.Rows(4)("VALUE"), ""), Isnull(dt.Rows(5)("VALUE"), 0), Isnull(dt.Rows(6)("VALUE"), ""), Isnull(dt.Rows(7)("VALUE"), ""), Isnull(dt.Rows(8)("VALUE"), ""), Isnull(dt.Rows(9)("VALUE"), True), If(dt.Rows.Count = 11, Isnull(dt.Rows(10)("VALUE"), ""), ""))
                Case "outlook_createtask"
                    sqf.SQ_Outlook_CreateTask(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), Isnull(dt.Rows(2)("VALUE"), ""))
                Case "getclipboardandexecuteprocedure"
                    sqf.SQ_GetClipBoardAndExecuteProcedure(Isnull(dt.Rows(0)("VALUE"), ""), IsTrue(Isnull(dt.Rows(1)("VALUE"), "")))
                Case "getfileandexecuteprocedure"
                    sqf.SQ_GetFileAndExecuteProcedure(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), IsTrue(Isnull(dt.Rows(2)("VALUE"), "")))
                Case "viewmessageinmessagebox"
                    sqf.SQ_ViewMessageInMessageBox(Isnull(dt.Rows(0)("VALUE"), ""))
                Case "viewmessageinstatusbar"
                    sqf.SQ_ViewMessageInStatusBar(Isnull(dt.Rows(0)("VALUE"), ""))
                Case "copyfile"
                    sqf.SQ_CopyFile(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), IsTrue(Isnull(dt.Rows(2)("VALUE"), "")), Isnull(dt.Rows(3)("VALUE"), ""), Isnull(dt.Rows(4)("VALUE"), ""), IsTrue(Isnull(dt.Rows(5)("VALUE"), "")), False)
                Case "movefile"
                    sqf.SQ_MoveFile(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), IsTrue(Isnull(dt.Rows(2)("VALUE"), "")), Isnull(dt.Rows(3)("VALUE"), ""), Isnull(dt.Rows(4)("VALUE"), ""), IsTrue(Isnull(dt.Rows(5)("VALUE"), "")))
                Case "movedirectory"
                    sqf.SQ_MoveDirectory(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), IsTrue(Isnull(dt.Rows(2)("VALUE"), "")))
                Case "deletefile"
                    sqf.SQ_DeleteFile(Isnull(dt.Rows(0)("VALUE"), ""), IsTrue(Isnull(dt.Rows(1)("VALUE"), "")))
                Case "restoredatabaseas"
                    sqf.SQ_RestoreDataBaseAs()
                Case "generateursaisie"
                    sqf.SQ_GenerateurSaisie()
                Case "generateursaisiedemand"
                    sqf.SQ_GenerateurSaisieDemand()
                Case "getapplicationwordtotranslate"
                    sqf.SQ_GetApplicationWordToTranslate()
                Case "planning"
                    Try
                        ' Errors such as having no current row are swallowed. The event fires only
                        ' for a PLANNING_TACHES row and carries that row's PLANNING key.
                        If Pols.CurrentDatarow.Table.TableName = "PLANNING_TACHES" Then
                            RaiseEvent ShowPlanning(CStr(Pols.CurrentDatarow("PLANNING")))
                        End If
                    Catch
                    End Try
                Case "polyplanning"
                    ' Both the missing row and the empty current table give the same warning and
                    ' open nothing.
                    If CurrentDatarow Is Nothing Then
                        PolyMessage(Appli.App.Traduction("Pour visualiser le planning, vous devez avoir au moins une tache dans votre liste de tâches"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Else
                        If CurrentPol.CurrentDt.Rows.Count = 0 Then
                            PolyMessage(Appli.App.Traduction("Pour visualiser le planning, vous devez avoir au moins une tache dans votre liste de tâches"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Else
                            ' A current row from any other table does nothing.
                            If CurrentDatarow.Table.TableName = "PLANNING_TACHES" Then
                                Dim Planning As Planning = Nothing
                                Dim si_PlanningKey As String = CurrentDatarow("PLANNING")
                                ' A planning already opened for this key is found by Id, then only
                                ' restored and focused below, not initialized again.
                                For Each PL As Planning In Plannings
                                    If PL.Id = si_PlanningKey Then
                                        Planning = PL
                                        Exit For
                                    End If
                                Next
                                If Planning Is Nothing Then
                                    ' The new planning is attached to the current grid through its
                                    ' Pl property.
                                    Planning = New Planning(CurrentPolyGrid, si_PlanningKey)
                                    CurrentPolyGrid.Pl = Planning
                                    ' Doubling quotes keeps the key a valid SQL literal, so O'Neil
                                    ' becomes 'O''Neil'. Rows(0) requires a PLANNING_PLANNINGS row
                                    ' with that key.
                                    Dim drPlanning As DataRow = Pold.GetDataQuery("SELECT * FROM PLANNING_PLANNINGS WHERE PLANNING = '" & si_PlanningKey.Replace("'", "''") & "'", "", False, False, False, Nothing, 30000, False, False).Rows(0)
                                    Dim dd As Date = Date.Today
                                    Try
                                        ' For example, a DECALAGE_JOUR_DEPART of 3 on a Thursday
                                        ' gives the Monday of that week, which the next step
                                        ' leaves unchanged. A null or unconvertible offset keeps
                                        ' today.
                                        dd = dd.AddDays(-Isnull(drPlanning("DECALAGE_JOUR_DEPART"), 0))
                                    Catch
                                    End Try
                                    ' Moves the start back to the Monday of its week. DayOfWeek
                                    ' counts Sunday as 0, so a Wednesday (3) moves by -2 days to
                                    ' Monday and a Sunday moves by -6 days, to the Monday before.
                                    dd = dd.AddDays(-((CInt(dd.DayOfWeek) + 6) Mod 7))
                                    Try
                                        ' When the third column of the first value row, with
                                        ' quotes removed, is a date, it replaces the computed
                                        ' start, and that date is not moved to a Monday.
                                        If IsDate(dt.Rows(0)(2).ToString.Replace("'", "")) Then
                                            dd = CDate(dt.Rows(0)(2).ToString.Replace("'", ""))
                                        End If
                                    Catch
                                    End Try
                                    ' HORIZON defaults to 3 and PLAGE_VISIBLE to "0;24". The third
                                    ' argument is the negation of VOIR_WEEKEND, so a null gives
                                    ' True.
                                    Planning.Pp.Init(dd, Isnull(drPlanning("HORIZON"), 3), Not Isnull(drPlanning("VOIR_WEEKEND"), False), Isnull(drPlanning("PLAGE_VISIBLE"), "0;24"), CurrentDatarow.Table)
                                    Plannings.Add(Planning)
                                    Try
                                        ' After Init, the view moves to the first value when it
                                        ' converts to a date; otherwise it stays at the start
                                        ' date.
                                        Dim dtFocus As Date = CDate(dt.Rows(0)("VALUE"))
                                        Planning.Pp.GotoDate(dtFocus)
                                    Catch
                                    End Try
                                    Planning.Show(Me)
                                End If
                                ' A minimized window, whether new or reused, is brought back
                                ' maximized before it takes focus.
                                If Planning.WindowState = FormWindowState.Minimized Then
                                    Planning.WindowState = FormWindowState.Maximized
                                End If
                                Planning.Focus()
                            End If
                        End If
                    End If
                Case "flashcb"
                    ' Only the first two value rows are required. Rows three to six are read when
                    ' present and otherwise default to "false", False, "" and False.
                    sqf.SQ_FlashCB(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), If(dt.Rows.Count >= 3, Isnull(dt.Rows(2)("VALUE"), "false"), "false"), If(dt.Rows.Count >= 4, Isnull(dt.Rows(3)("VALUE"), False), False), If(dt.Rows.Count >= 5, Isnull(dt.Rows(4)("VALUE"), ""), ""), If(dt.Rows.Count >= 6, Isnull(dt.Rows(5)("VALUE"), False), False))
                Case "flashcbqte"
                    ' As for flashcb, rows three to six are optional, defaulting to "false", 0,
                    ' False and "".
                    sqf.SQ_FlashCBQte(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), If(dt.Rows.Count >= 3, Isnull(dt.Rows(2)("VALUE"), "false"), "false"), If(dt.Rows.Count >= 4, Isnull(dt.Rows(3)("VALUE"), 0), 0), If(dt.Rows.Count >= 5, Isnull(dt.Rows(4)("VALUE"), False), False), If(dt.Rows.Count >= 6, Isnull(dt.Rows(5)("VALUE"), ""), ""))
                Case "configurateur"
                    sqf.SQ_Configurateur()
                Case "pzconfig"
                    sqf.SQ_PZConfig()
                Case "sqpzconfig"
                    sqf.SQ_SQPZConfig()
                Case "loadappli"
                    sqf.SQ_LoadAppli(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""))
                Case "calculbesoinparralele"
                    sqf.SQ_CalculBesoinParralele()
                Case "newrecord"
                    sqf.SQ_NewRecord()
                Case "deleterecord"
                    sqf.SQ_DeleteRecord()
                Case "applyfilterincurrentpol"
                    sqf.SQ_ApplyFilterInCurrentPol(Isnull(dt.Rows(0)("VALUE"), ""))
                Case "applyfilterselectedcells"
                    sqf.SQ_ApplyFilterSelectedCells()
                Case "reinitfilter"
                    sqf.SQ_ReinitFilter()
                Case "exporticons"
                    sqf.SQ_ExportIcons()
                Case "importicons"
                    sqf.SQ_ImportIcons()
                Case "xmltotable"
                    ' The third value is read only when there are exactly three rows; otherwise ""
                    ' is passed.
                    sqf.SQ_XmlToTable(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), If(dt.Rows.Count = 3, Isnull(dt.Rows(2)("VALUE"), ""), ""))
                Case "jsontotable"
                    sqf.SQ_JSonToTable(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), If(dt.Rows.Count = 3, Isnull(dt.Rows(2)("VALUE"), ""), ""))
                Case "getspatialposition"
                    sqf.SQ_GetSpatialPosition()
                Case "exportimage"
                    sqf.SQ_ExportImage(Isnull(dt.Rows(0)("VALUE"), ""))
                Case "duplique_article"
                    sqf.SQ_Duplique_Article()
                Case "duplique_article2"
                    sqf.SQ_Duplique_Article2()
                Case "restorerecord"
                    sqf.SQ_RestoreRecord()
                Case "api_gettext"
                    sqf.SQ_API_GetText(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""))
                Case "api_post"
                    sqf.SQ_API_Post(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""), Isnull(dt.Rows(2)("VALUE"), ""))
                Case "setfilter"
                    sqf.SQ_SetFilter(Isnull(dt.Rows(0)("VALUE"), ""))
                Case "printdoc"
                    ' printdoc skipped the generic loop, so its first value is substituted here
                    ' against the current pol and row.
                    sqf.SQ_PrintDoc(ReplaceAccodance(CurrentPol, CurrentDatarow, CStr(Isnull(dt.Rows(0)("VALUE"), "")), False, False, Nothing, Nothing, False, False, False, Nothing))
                Case "mergepdffiles"
                    sqf.SQ_MergePDFFiles(ReplaceAccodance(CurrentPol, CurrentDatarow, CStr(Isnull(dt.Rows(0)("VALUE"), "")), False, False, Nothing, Nothing, False, False, False, Nothing), Isnull(dt.Rows(1)("VALUE"), ""), Isnull(dt.Rows(2)("VALUE"), False))
                Case "getflashprocedure"
                    sqf.SQ_GetFlashProcedure()
                Case "setflashprocedure"
                    sqf.SQ_SetFlashProcedure()
                Case "modifyflashprocedure"
                    sqf.SQ_ModifyFlashProcedure()
                Case "loadimapmails"
                    ' Each call builds a new SmtpImapConnect from Pold.
                    SQPZFunctions.Web.Mail.LoadImapMails(Pold, New SmtpImapConnect(Pold, True))
                Case "loadimapfoldersinfos"
                    SQPZFunctions.Web.Mail.LoadImapFoldersInfos(Pold, New SmtpImapConnect(Pold, True))
                Case "pa_uploadinvoices"
                    ' The "{ID$}" placeholder is resolved against the current row, and the
                    ' resulting text is passed to the upload.
                    SQPZFunctions.PolyReport.EFacture.UploadInvoices(ReplaceAccodance(CurrentPol, CurrentDatarow, "{ID$}", False, False, Nothing, Nothing, False, False, False, Nothing))
                Case "pa_uploadereporting"
                    Dim STrim As String = ReplaceAccodance(Nothing, Nothing, "{dates}", True, False, Nothing, Nothing, False, False, False, Nothing)
                    ' An empty result ends the action. Otherwise the text must contain a ";",
                    ' because both the first and second parts are read; for example "a;b" passes
                    ' "a" and "b".
                    If STrim = "" Then Exit Sub
                    SQPZFunctions.PolyReport.EFacture.UploadEReporting(Isnull(dt.Rows(0)("VALUE"), ""), STrim.Split(";")(0), STrim.Split(";")(1))
                Case "pa_downloadinvoices"
                    SQPZFunctions.PolyReport.EFacture.DownloadInvoices()
                Case "pa_downloadevents"
                    SQPZFunctions.PolyReport.EFacture.SynchronizeEvents()
                Case "pa_downloadinfosociety"
                    Try
                        ' Errors are shown in a message box instead of propagating out of the
                        ' action.
                        sqf.SQ_PA_DownloadInfoSociety(Isnull(dt.Rows(0)("VALUE"), ""), Isnull(dt.Rows(1)("VALUE"), ""))
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                Case "createged"
                    sqf.SQ_CreateGED()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' "planning" shows the planning of the current PLANNING_TACHES row, as "polyplanning" does.
    ''' </summary>
    Private Sub Polymorphes_ShowPlanning(PlanningName As String) Handles Me.ShowPlanning
        ' ActionStandard reads only dr("PARAMETERS"), so a table with that single column is
        ' enough.
        Dim Dt As New DataTable
        Dt.Columns.Add("PARAMETERS")
        ' "polyplanning¥" splits into the procedure name and an empty string, which passes the
        ' two-part check. The polyplanning branch picks the planning from CurrentDatarow, and its
        ' dt.Rows(0) reads sit inside Try blocks, so missing values just keep the computed start
        ' date.
        ActionStandard(Dt.Rows.Add("polyplanning¥"))
    End Sub
End Class
