' Drives the quick-search box and the control's global keyboard shortcuts, and places loaded
' objects into the two-panel view. Keys typed in TxtSearch go to SearchOk, SearchDown, SearchUp,
' the refresh handler or SearchCancel. Each of these acts on the PolySearch popup grid when one is
' open, and otherwise on CurrentPolyGrid. SearchOk builds a WHERE clause from the selected search
' row's "__PK__" column, reloads the polymorphe with it and closes the search. CmdKey handles
' specific shortcuts first, several only for the "dbo" user, then falls back to Alt-letter menu
' shortcuts and the current grid. ViewObjectInPols puts an object into a split panel and brings
' CurrentPol, the context menu and the stored type settings in line with it.
Imports SQPZFunctions

Partial Public Class Polymorphes
    Inherits UserControl

    ''' <summary>
    ''' ViewObjectInPols sets this, through Pols, to the last object it placed in a split panel.
    ''' </summary>
    Public LastLoadObject As Object


    Public Sub SearchOk()
        If PolySearch Is Nothing Then
            Try
                ' With no search popup open, Enter just selects row 0 of the current grid and
                ' refreshes it; any exception is silently ignored.
                CurrentPolyGrid.Pol.CurrentDr = GlobalPolymorphe.GetDrByRowIndex(CurrentPolyGrid, 0)
                CurrentPolyGrid.Pol.RefreshCurrentData(CurrentPolyGrid.Pol)
                CurrentPolyGrid.Focus()
            Catch

            End Try
        Else
            Try
                ' These Exit Sub guards also skip the SearchCancel call after End Try, so the
                ' popup stays open when it has no table or no rows.
                If PolySearch.Pg.CurrentDt Is Nothing Then Exit Sub
                If PolySearch.Pg.Bs.Count = 0 Then Exit Sub
                Dim LoadP As Polymorphe = CurrentPol
                ' A report preview open in the active tab is closed before the data is reloaded
                ' under it.
                If Not PTab.CurrentPTab Is Nothing AndAlso Not PTab.CurrentPTab.CurrentObject Is Nothing AndAlso PTab.CurrentPTab.CurrentObject.GetType Is GetType(PolyReportDesign) Then
                    CType(PTab.CurrentPTab.CurrentObject, PolyReportDesign).Btn_ClosePreview.PerformClick()
                End If
                ' Climbs only one level to the parent, unlike GetMainPol, which climbs to the
                ' root.
                If LoadP.ParentPolymorphe IsNot Nothing Then
                    LoadP = LoadP.ParentPolymorphe
                End If
                Dim SearchResult = PolySearch.Result
                Dim NewWhere As String
                ' The base filter comes from the same level as LoadP, so the existing filter is
                ' kept and the key condition is ANDed onto it. Example: Where "TYPE='C'" and a
                ' selected __PK__ID of 12 give "TYPE='C' AND [ID] = '12'".
                If CurrentPol.ParentPolymorphe Is Nothing Then
                    NewWhere = CurrentPol.Where
                Else
                    NewWhere = CurrentPol.ParentPolymorphe.Where
                End If
                If NewWhere <> "" Then NewWhere &= " AND "

                ' Only the first column whose upper-cased name starts with "__PK__" is used (Exit
                ' For). Substring(6) strips that six-character prefix, so "__pk__CODE" becomes
                ' "CODE".
                Dim PkFinded As Boolean = False
                For Each col As DataColumn In PolySearch.Pg.CurrentDt.Columns
                    If col.ColumnName.ToUpper.StartsWith("__PK__") Then
                        PkFinded = True
                        Dim ColName As String = col.ColumnName.Substring(6)
                        If LoadP.CurrentDt.Columns.Contains(ColName) Then
                            ' The key is always compared as a quoted string, and single quotes in
                            ' the value are doubled.
                            NewWhere &= "[" & ColName & "] = '" & PolySearch.Pg.CurrentDr(col.ColumnName).ToString.Replace("'", "''") & "'"
                        Else
                            PolyMessage(Appli.App.Traduction("Attention, votre requête de recherche contient le champ ") & ColName & Appli.App.Traduction(", ce champ n'existe pas dans la table ") & LoadP.TableMain & Appli.App.Traduction(", vous devez la rectifier "), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            ' Exit Try jumps past the Catch to SearchCancel, so the popup closes
                            ' after the warning.
                            Exit Try
                        End If
                        Exit For
                    End If
                Next
                ' Without a key column, NewWhere may still hold the base filter ending in " AND ",
                ' so nothing is loaded.
                If NewWhere = "" Or PkFinded = False Then
                    PolyMessage(Appli.App.Traduction("Attention, votre requête de recherche ne contient pas de champ de clé primaire.") & vbNewLine & Appli.App.Traduction("Vous devez en ajouter un si vous souhaitez faire fonctionner la recherche"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Try
                End If

                ' StopEvt holds back _GED2 events while the data reloads; it is reset here and
                ' also in the Catch, so a failed load does not leave it set.
                If Not _GED2 Is Nothing Then
                    _GED2.StopEvt = True
                End If
                LoadP.LoadData(NewWhere, False, Nothing)
                If Not _GED2 Is Nothing Then
                    _GED2.StopEvt = False
                    ' After the reload, the document view moves to the folder of the newly loaded
                    ' grid.
                    _GED2.LoadUrl(GetPathGEDAndCreateDirectory(LoadP.CurrentPolyGrid, False), False)
                End If
            Catch ex As Exception
                If Not _GED2 Is Nothing Then
                    _GED2.StopEvt = False
                End If
                PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End Try
            ' Reached after success, after each warning that uses Exit Try and after exceptions,
            ' so the search is closed in all those cases.
            SearchCancel(Nothing, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Forwards a Down key either to the current grid, then refreshes its data, or to the popup
    ''' grid, keeping focus there.
    ''' </summary>
    Public Sub SearchDown()
        If PolySearch Is Nothing Then
            Try
                CurrentPolyGrid.SendKey(New KeyEventArgs(Keys.Down))
                CurrentPolyGrid.Pol.RefreshCurrentData(Nothing)
            Catch
            End Try
        Else
            PolySearch.Pg.SendKey(New KeyEventArgs(Keys.Down))
            PolySearch.Pg.Focus()
        End If
    End Sub
    Public Sub SearchUp()
        If PolySearch Is Nothing Then
            Try
                CurrentPolyGrid.SendKey(New KeyEventArgs(Keys.Up))
                CurrentPolyGrid.Pol.RefreshCurrentData(Nothing)
            Catch
            End Try
        Else
            PolySearch.Pg.SendKey(New KeyEventArgs(Keys.Up))
            PolySearch.Pg.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the key has been handled. Branch order matters: specific shortcuts are
    ''' tested first, then Alt-letter menu shortcuts, then the current grid.
    ''' </summary>
    Public Function CmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If keyData = Keys.F1 Then
            ' The help panel is created once and reused; only its news data is reloaded on each
            ' F1.
            If PHelp Is Nothing Then
                PHelp = New PolyHelp
            End If
            PHelp.LoadDataNews()
            AddInSPPanel(PHelp, False, "Aide Générale de Séquoia", DefaultBackColorAction)
            Return True
        ElseIf keyData = Keys.Alt + Keys.Q Then
            HideSubMenu(0)
            ' Only one query editor exists at a time. PQuery_FormClosed clears PQuery, so a later
            ' Alt+Q builds a new one; otherwise the open one is restored and activated.
            If PQuery Is Nothing Then
                If Pold.Username.ToLower <> "dbo" Then
                    PolyMessage(Appli.App.Traduction("Vous ne pouvez accéder au générateur de requête que si vous êtes connecté en Administrateur (SA)"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Return True
                End If
                PQuery = New PolyQueryEditor2("", "", Nothing, Nothing)
                PQuery.ShowOkCancel = False
                PQuery.Text = "Serveur : " & Pold.Server & ", Base : " & Pold.Database
                PQuery.Show()
                PQuery.CurrentPolyQuery.Focus()
            Else
                PQuery.WindowState = PQuery.LastWindowsState
                PQuery.Activate()
            End If
            Return True
        ElseIf keyData = Keys.Alt + Keys.N And Pold.Username = "dbo" Then
            ' The Yes and No buttons are relabelled "Polymorphe" and "Polyreport", so Yes creates
            ' a polymorphe and No opens a new report design.
            Dim PMsg = New PolyMsg("Quel Type de document souhaitez-vous créer", "Nouveau Document", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, False)
            PMsg.BtnOk.Text = "Polymorphe"
            PMsg.BtnOk.Image = My.Resources.SubReport
            PMsg.BtnNo.Text = "Polyreport"
            PMsg.BtnNo.Image = My.Resources.Report
            Select Case PMsg.ShowDialog
                Case DialogResult.Yes ' Insert New Polymorphe
                    TS_NewPolymorphe_Click(Nothing, Nothing)
                Case DialogResult.No
                    LoadPolyReport("", "", True, True, False, "", "", Nothing, 0, DefaultBackColorAction)
                Case DialogResult.Cancel
                    Return True
            End Select
            Return True
        ElseIf keyData = Keys.Alt + Keys.O And Pold.Username = "dbo" Then
            OpenPolyMorpheAndPolyReport("*")
            Return True
        ElseIf keyData = Keys.Alt + Keys.V And Pold.Username = "dbo" Then
            ' When the clipboard holds no text, this branch ends without a Return, so the function
            ' returns False and the key is left unhandled.
            If My.Computer.Clipboard.ContainsText Then
                Dim T = My.Computer.Clipboard.GetText
                ' The leading tag of the clipboard text decides what is pasted: polymorphes
                ' through the toolbar handler, reports into a fresh designer panel.
                If T.StartsWith("<sequoia_copypolymorphes") Then
                    Ts_PastePolymorphe_Click(Nothing, Nothing)
                End If
                If T.StartsWith("<sequoia_copypolyreports") Then
                    Dim Prp As New PolyReportDesign(Nothing, 0)
                    ' The current polymorphe is saved in OldPol before the report designer takes
                    ' over the panel.
                    OldPol = CurrentPol
                    AddInSPPanel(Prp, False, "Création PolyReport", DefaultBackColorAction)
                    Prp.Visible = True
                    Prp.Focus()
                    Prp.Ts_PastePolyReport_Click(Nothing, Nothing)
                End If
                Return True
            End If
        ElseIf keyData = Keys.Alt + Keys.C And Pold.Username = "dbo" Then
            Ts_CopyPolymorphe_Click(Nothing, Nothing)
            Return True
        ElseIf keyData = Keys.Shift + Keys.Tab AndAlso CurrentPol IsNot Nothing Then
            ' In create mode Shift+Tab is not consumed and falls out of CmdKey with False.
            If Not CurrentPol.Create Then
                Me.ViewOrNotSecondPanel(False)
                Return True
            End If
        ElseIf keyData = Keys.Alt + Keys.Add And Pold.Username = "dbo" Then
            ' Re-processes every row of POLYMORPHE3 and then POLYMENU3 synchronously, parsing each
            ' XML column and passing it on. DoEvents lets the status label repaint. A row with
            ' malformed XML throws out of CmdKey, because there is no Try here.
            Dim Dt = Pold.GetDataQuery("SELECT ID, XML FROM POLYMORPHE3")
            For Each Dr As DataRow In Dt.Rows
                Dim XDoc As New Xml.XmlDocument
                XDoc.LoadXml(Dr("XML"))
                StInfos.Text = "Traitement Polymorphe : " + Dr(0)
                Application.DoEvents()
                SQPZFunctions.Polymorphe.PolymorpheFunctions.SetPolymorphePZ(Dr("ID"), XDoc)
            Next
            Dt = Pold.GetDataQuery("SELECT ID, XML FROM POLYMENU3")
            For Each Dr As DataRow In Dt.Rows
                Dim XDoc As New Xml.XmlDocument
                XDoc.LoadXml(Dr("XML"))
                StInfos.Text = "Traitement menu : " + Dr(0)
                Application.DoEvents()
                SQPZFunctions.Polymorphe.PolymorpheFunctions.SetPolyMenuPZ(Dr("ID"), XDoc)
            Next
            StInfos.Text = "Traitement Terminé"
            Return True
        ElseIf keyData = Keys.Control + Keys.Tab AndAlso CurrentPol IsNot Nothing Then
            If Not CurrentPol.Create Then
                Me.ViewOrNotSecondPanel(True)
                Return True
            End If
        ElseIf keyData = Keys.Control + Keys.Enter Then
            ' Ctrl+Enter goes back one level from a sub-polymorphe to its parent and then puts the
            ' caret in the search box.
            If CurrentPol IsNot Nothing AndAlso CurrentPol.ParentPolymorphe IsNot Nothing Then
                CurrentPol = CurrentPol.ParentPolymorphe
            End If
            TxtSearch.SelectAll()
            TxtSearch.Focus()
            Return True
        Else
            ' For a flags value, Keys.ToString gives text such as "F, Alt", so Sh becomes "F".
            ' "Menu" is the Alt key pressed on its own and is ignored. The context menu gets the
            ' shortcut first, then the main menu.
            If My.Computer.Keyboard.AltKeyDown = True And My.Computer.Keyboard.CtrlKeyDown = False Then
                Dim Sh As String = keyData.ToString.Split(",")(0).Trim
                If Sh <> "Menu" Then
                    If CPMnu.ShortCut(Sh) = True Then
                        Return True
                    Else
                        Return PMnu.ShortCut(Sh)
                    End If
                End If
            End If
            ' While the search box has focus, every key except F8 is left to the text box.
            If Pols.TxtSearch.Focused = True And keyData <> Keys.F8 Then
                Return False
            Else
                If CurrentPolyGrid IsNot Nothing Then
                    ' A grid that is not in create mode always gets the key; in create mode it
                    ' gets the key only while it has focus.
                    If CurrentPolyGrid.Create = False Then
                        Return CurrentPolyGrid.CmdKey(msg, keyData)
                    Else
                        If CurrentPolyGrid.Focused = True Then
                            Return CurrentPolyGrid.CmdKey(msg, keyData)
                        Else
                            Return False
                        End If
                    End If
                Else
                    Return False
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Ctrl+Tab (True) and Shift+Tab (False) step through the layouts. With True: if Panel2 is
    ''' collapsed both panels are shown, otherwise Panel1 is collapsed so Panel2 stands alone. False
    ''' does the same for Panel1. Controls(0) is used because ViewObjectInPols keeps one control per
    ''' panel.
    ''' </summary>
    Public Sub ViewOrNotSecondPanel(View As Boolean)
        If View = True Then
            If Spc_Double.Panel2.Controls.Count > 0 Then
                If Spc_Double.Panel2Collapsed = True Then
                    Spc_Double.Panel2Collapsed = False
                Else
                    Spc_Double.Panel1Collapsed = True
                End If
                Spc_Double.Panel2.Controls(0).Focus()
            End If
        Else
            If Spc_Double.Panel1Collapsed = True Then
                Spc_Double.Panel1Collapsed = False
            Else
                Spc_Double.Panel2Collapsed = True
            End If
            If Spc_Double.Panel1.Controls.Count > 0 Then   ' bug mais ça peut arriver
                Spc_Double.Panel1.Controls(0).Focus()
            End If
        End If
    End Sub
    Private Sub PQuery_FormClosed(sender As Object, e As FormClosedEventArgs) Handles PQuery.FormClosed
        ' Cleared so that the next Alt+Q in CmdKey creates a new editor.
        PQuery = Nothing
    End Sub

    Private Sub TxtSearch_TextChanged(sender As Object, e As EventArgs) Handles TxtSearch.TextChanged
        ' Typing passes True as the second Search argument, while a click (next handler) passes
        ' False.
        Search(TxtSearch.Text, True, False)
        TxtSearch.Focus()
    End Sub
    Private Sub TxtSearch_Click(sender As Object, e As EventArgs) Handles TxtSearch.Click
        Search(TxtSearch.Text, False, False)
        TxtSearch.Focus()
    End Sub
    Private Sub TxtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtSearch.KeyDown
        If e.KeyCode = Keys.Return Then
            SearchOk()
        End If
        If e.KeyCode = Keys.Down Then
            SearchDown()
        End If
        If e.KeyCode = Keys.Up Then
            SearchUp()
        End If
        If e.KeyCode = Keys.F5 Then
            TSRefreshText_Click(Nothing, Nothing)
        End If

        If e.KeyCode = Keys.Escape Then
            SearchCancel(Nothing, Nothing)
        End If

    End Sub
    Private Sub TxtSearch_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtSearch.KeyUp
        ' Up moves the caret to the end only when there is text; Down always does.
        If e.KeyCode = Keys.Down Or (e.KeyCode = Keys.Up And TxtSearch.Text.Length > 0) Then
            TxtSearch.SelectionStart = TxtSearch.Text.Length  ' pb de positionnement du curseur lorsqu'on monte sans que le Texte soit vide
        End If
    End Sub
    Private Sub PolySearch_ValueValidate(P As PolyGrid, Result As Object) Handles PolySearch.ValueValidate
        ' Validating a value in the popup grid has the same effect as pressing Enter.
        SearchOk()
    End Sub
    Private Sub Polymorphe_BeforeLoadData(P As Polymorphe)
        RaiseEvent PolymorpheBeforeLoadData(P)
    End Sub
    ''' <summary>
    ''' The public event is raised first, so handlers can change NewValue, which is ByRef, before
    ''' the grid's own handler gets the value.
    ''' </summary>
    Public Sub Polymorphe_BeforeValueValidate(P As PolyGrid, ByRef NewValue As Object)
        RaiseEvent PolymorpheBeforeValueValidate(P, NewValue)
        P.EventBeforeValueValidate(NewValue)
    End Sub
    Public Sub Polymorphe_BeforeDeletedDataRow(P As PolyGrid)
        RaiseEvent PolymorpheBeforeDeletedDataRow(P)
        P.EventDeleteDatarow()
    End Sub
    Public Sub Polymorphe_ValueValidate(P As PolyGrid, NewValue As Object)
        ' The context menu is reloaded before the validation event is raised.
        CPMnu.LoadDtMenu()
        RaiseEvent PolymorpheValueValidate(P, NewValue)
        P.EventValueValidate(NewValue)
    End Sub
    Private Sub Polymorphe_DeleteDatarow(P As PolyGrid, Dr As DataRow)
        RaiseEvent PolymorpheDeleteDatarow(P, Dr)
    End Sub
    Private Sub LblSearch_Click(sender As Object, e As EventArgs) Handles LblSearch.Click
        ' Searching with an empty string clears the search, and then the label is hidden.
        Search("", True, False)
        TxtSearch.SelectAll()
        TxtSearch.Focus()
        LblSearch.Visible = False
    End Sub
    Private Sub PgPolymorphes_DragDrop(sender As Object, e As DragEventArgs) Handles PgPolymorphes.DragDrop
        ' A drop removes the selected elements from the current grid, marks the polymorphe as
        ' changed in create mode and rebuilds the list.
        CurrentPolyGrid.DeleteSelectedElements()
        CurrentPol.ModifyCreate = True
        LoadList()
    End Sub

    Private Sub Polymorphes_MouseDown(sender As Object, e As MouseEventArgs) Handles Sp.MouseDown, Me.MouseDown
    End Sub

    Private Sub BtnYouTube_Click(sender As Object, e As EventArgs) Handles BtnYouTube.Click
        FollowHyperLink("https://www.youtube.com/channel/CHANNEL_ID/videos")
    End Sub
    Public Sub ViewObjectInPols(o As Object)
        If o IsNot Nothing Then
            Dim PSp As SplitterPanel
            ' An unset tag or a tag of "1" sends the object to Panel1; any other tag sends it to
            ' Panel2. The tag is read late-bound because o is an Object.
            PSp = If(o.tag = "1" Or o.tag = Nothing, Spc_Double.Panel1, Spc_Double.Panel2)

            ' The panel is cleared first, so it only ever holds the newly added object.
            PSp.Controls.Clear()
            PSp.Controls.Add(o)
            Pols.LastLoadObject = o
            ' Dispatch compares the full type name as a string, so the namespace must match
            ' exactly.
            Select Case o.GetType.ToString
                Case "Sequoia_PX_NET.Polymorphe"
                    ' Computed before CurrentPol is replaced; InitCreate runs only when the create
                    ' mode actually changes.
                    Dim NewCreate As Boolean = If(CurrentPol Is Nothing, False, CurrentPol.Create <> o.Create)
                    CurrentPol = o
                    ' When the polymorphe has an active secondary polymorphe, that one becomes
                    ' current and takes the focus.
                    If CurrentPol.ActivePolSec IsNot Nothing Then CurrentPol = CurrentPol.ActivePolSec
                    CurrentPol.CurrentPolyGrid.Focus()
                    If NewCreate = True Then InitCreate(o.Create)
                    CPMnu.LoadData(CurrentPol.Id, Nothing, True, False)

                    ' The type is read from the root polymorphe, and its TableMain picks which
                    ' config key stores it; other tables store nothing.
                    Dim P As Polymorphe = GetMainPol(CurrentPol)
                    If P.CurrentDt IsNot Nothing AndAlso P.CurrentDt.Columns.Contains("TYPE") Then
                        If P.TableMain = "ET_GLOBAL" Then
                            Pold.SetConfig("Type_En_Cours", P.TypeET_TIERS_ART)
                        ElseIf P.TableMain = "TIERS" Then
                            Pold.SetConfig("Tiers_Type", P.TypeET_TIERS_ART)
                        ElseIf P.TableMain = "ARTICLE" Then
                            Pold.SetConfig("Article_Type", P.TypeET_TIERS_ART)
                        End If
                    End If
                    If Not _GED Is Nothing Then _GED.LoadData(False)
                    If Not _GED2 Is Nothing Then
                        _GED2.LoadUrl(GetPathGEDAndCreateDirectory(Pols.CurrentPolyGrid, False), False)
                    End If
                Case "Sequoia_PX_NET.PolyGraph"
                    InitCreate(False)   ' Pour permettre de créer des graph depuis une page polymorphe
                    CPMnu.LoadData("System__PolyGraph", General.GetXmlElementFromXElement(Appli.App.Xelt("xMenuGraph")), True, False)
                Case "Sequoia_PX_NET.PolyGrid"
                    CPMnu.LoadData(Nothing, Nothing, True, False)
            End Select
        End If

    End Sub
    Private Function GetMainPol(P As Polymorphe) As Polymorphe
        ' Follows ParentPolymorphe links up to the root; P itself must not be Nothing.
        Do While P.ParentPolymorphe IsNot Nothing
            P = P.ParentPolymorphe
        Loop
        Return P
    End Function

    Private Sub Btn_Shared_Click(sender As Object, e As EventArgs) Handles BtnAction.Click
        HideSubMenu(0)
        If Not GlobalFunctions.Pols.CurrentPolyGrid Is Nothing Then DestroyTxt(GlobalFunctions.Pols.CurrentPolyGrid)
        ' Any text box on the current grid is removed first, then the reminder list opens,
        ' filtered to rows whose SOLDE is 0 or null.
        LoadPolymorphe("TIERS_SUIVI_RAPPEL", "ISNULL(SOLDE,0) = 0", "", "Rappel Action", "", False, False, False, True, False, False, False, False, False, Nothing)
    End Sub

    Private Sub Lbl_ReduceMenu_MouseEnter(sender As Object, e As EventArgs) Handles Lbl_ReduceMenu.MouseEnter
        ' Window repainting is frozen while the menu panel is resized, then released by passing
        ' IntPtr.Zero.
        LockWindowUpdate(Me.Handle)
        Lbl_ReduceMenu.Visible = False
        Pnl_Right.Visible = True
        Pnl_Menu.Height = PMnuHeigt
        LockWindowUpdate(IntPtr.Zero)
    End Sub

    Private Sub Lbl_ReduceCMenu_MouseEnter(sender As Object, e As EventArgs) Handles Lbl_ReduceCMenu.MouseEnter
        Lbl_ReduceCMenu.Visible = False
        Pnl_CPmnu.Width = CPMnuWidth
    End Sub
    Private Sub PMnu_MouseLeave(sender As Object, e As EventArgs) Handles PMnu.MouseLeave
        ' The menu collapses on mouse leave only when no submenu is open and auto-hide is on.
        If _SubMenu = False Then
            If AutoHiddenMenu = True Then
                VisibleHiddenMenu()
            End If
        End If
    End Sub

    Private Sub CPMnu_MouseLeave(sender As Object, e As EventArgs) Handles CPMnu.MouseLeave
        If _SubMenu = False Then
            If AutoHiddenCMenu = True Then
                VisibleHiddenCMenu()
            End If
        End If
    End Sub

    Public Sub VisibleHiddenMenu()
        Pnl_Right.Visible = Not AutoHiddenMenu
        Lbl_ReduceMenu.Visible = AutoHiddenMenu
        ' When hidden, the menu panel shrinks to a 12-pixel strip that shows the reduce label;
        ' hovering that label restores PMnuHeigt.
        Pnl_Menu.Height = If(AutoHiddenMenu = False, PMnuHeigt, 12)
        PMnu.Refresh()
    End Sub
    Public Sub VisibleHiddenCMenu()
        Lbl_ReduceCMenu.Visible = AutoHiddenCMenu
        ' Same pattern as VisibleHiddenMenu, but for the context menu's width, using CPMnuWidth.
        Pnl_CPmnu.Width = If(AutoHiddenCMenu = False, CPMnuWidth, 12)
        CPMnu.Refresh()
    End Sub

    Private Sub TSMenuOnLeft_Click(sender As Object, e As EventArgs) Handles TSMenuOnLeft.Click
        ' The menu side is toggled, applied at once and saved to the application config so it
        ' persists.
        MnuOnLeft = Not MnuOnLeft
        PositioningMenuLeftRight()
        Appli.App.SetConfigElement("MnuOnLeft", MnuOnLeft)
    End Sub

    Private Sub TSColor_Click(sender As Object, e As EventArgs) Handles TSColor.Click
        Pols.LoadPolymorphe("SYS_COULEUR", "", "", "Paramétrage des Couleurs", "")
        ' The colour table opens with row insertion and deletion both turned off.
        Pols.CurrentPol.NotInsertedRow = True
        Pols.CurrentPol.NotDeletedRow = True
    End Sub

    Private Sub TSTactile_Click(sender As Object, e As EventArgs) Handles TSTactile.Click
        Me.Tactile = Not TSTactile.Checked
    End Sub

End Class
