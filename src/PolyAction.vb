' Edits one action's XML configuration. LoadData copies the params, actionlist, menuvisibility and
' autostart children of the action element into four DataTables, binds them to the grids, and
' turns buttons red when flagged rows exist. Moving through the action list builds an editor
' control for the row's ACTION type and docks it in Pnl. BtnApply_Click rebuilds the element's
' children from those tables. It relies on _Xml, which only LoadData sets. The programming dialog
' edits a progaction child directly inside the same element.
Imports System.Xml
Imports SQPZFunctions

Public Class PolyAction : Inherits BaseForm
    ''' <summary>
    ''' Working copies of the single-row action parameters, the step list, per-user visibility and
    ''' per-user auto-start. They are written back to _Xml only by BtnApply_Click.
    ''' </summary>
    Friend DtAction As DataTable
    Friend DtActionList As DataTable
    Friend DtMenuVisibility As DataTable
    Friend DtActionAuto As DataTable
    Dim _Xml As XmlElement
    Dim _ParentPolygrid As PolyGrid
    Dim _MenuId As String
    ''' <summary>
    ''' The tables come from table definitions, so they have their columns before any XML fills
    ''' them. Auto-start reuses the visibility definition, so both have the NON_VISIBLE column. Pg
    ''' blocks row insertion and deletion.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        IdSave = "PolyAction"
        DtAction = Appli.TablesDefinition.GetActionParams
        DtActionList = Appli.TablesDefinition.GetActionListDatatable
        DtMenuVisibility = Appli.TablesDefinition.GetMenuVisibility
        DtActionAuto = Appli.TablesDefinition.GetMenuVisibility
        Pg_ActionList.ViewRowHeader = True
        ' Ajoutez le code d'initialisation après l'appel InitializeComponent().
        Pg.Id = "Action_List_Params"
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
    End Sub
    ''' <summary>
    ''' When Xml is Nothing, only the three fields are stored and nothing is bound.
    ''' </summary>
    Public Sub LoadData(MenuId As String, Xml As XmlElement, ParentPolyGrid As PolyGrid)
        _MenuId = MenuId
        _Xml = Xml
        _ParentPolygrid = ParentPolyGrid
        If _Xml IsNot Nothing Then
            XmlUtilities.FillDataTableWithXml(_Xml.SelectSingleNode("params"), DtAction)
            XmlUtilities.FillDataTableWithXml(_Xml.SelectSingleNode("actionlist"), DtActionList)
            XmlUtilities.FillDataTableWithXml(_Xml.SelectSingleNode("menuvisibility"), DtMenuVisibility)
            XmlUtilities.FillDataTableWithXml(_Xml.SelectSingleNode("autostart"), DtActionAuto)
            WashDtUser(DtMenuVisibility)
            WashDtUser(DtActionAuto)
            ' Red means at least one user row carries NON_VISIBLE = 1.
            If DtMenuVisibility.Select("NON_VISIBLE = 1").Count > 0 Then
                BtnVisibility.ForeColor = Color.Red
            End If
            If DtActionAuto.Select("NON_VISIBLE = 1").Count > 0 Then
                BtnAuto.ForeColor = Color.Red
            End If
            Dim Xe As XElement = Appli.Xelt("xAction")
            ' Only on the SQPX_BASE database is the {ID} cell of the xAction layout made editable.
            If Pold.Database = "SQPX_BASE" Then
                Dim XcellId As XElement = Xe.Descendants("cell").FirstOrDefault(Function(c) c.Attribute("field")?.Value = "{ID}")
                If XcellId IsNot Nothing Then XcellId.Attribute("readonly").Value = "false"
            End If
            Pg.LoadData(Xe, DtAction, False, False, False)
            ' When the params node gave no row, a blank row with an empty TITLE is added and
            ' selected, so a first row exists for editing.
            If Pg.Bs.Count = 0 Then
                Pg.CurrentDt.Rows.Add(Pg.CurrentDt.NewRow)
                Pg.CurrentDt.Rows(0)("TITLE") = ""
                Pg.CurrentDr = Pg.CurrentDt.Rows(0)
                Pg.SelectFirstCell()
            End If
            ' A missing ID gets a new GUID, so every saved action has an identifier.
            If IsDBNull(DtAction.Rows(0)("ID")) Then DtAction.Rows(0)("ID") = Guid.NewGuid
            Pg_ActionList.LoadData(Appli.Xelt("xActionList"), DtActionList, False, True, True)
            ' Menus starting with "#Polymorphe#" offer only Polymorphe Secondaire and Graphique.
            ' "General" gets the full list minus Polymorphe Secondaire. Every other menu gets the
            ' full list.
            If MenuId.StartsWith("#Polymorphe#") Then
                LoadComboList(Pg_ActionList, "ACTION", "LIST:Polymorphe Secondaire|Graphique", True, False, 0, 0, "")
            ElseIf MenuId <> "General" Then
                LoadComboList(Pg_ActionList, "ACTION", "LIST:Polymorphe|Polymorphe Secondaire|PolyReport|Requête|Graphique|Fonction Personnalisée|Fonction Standard|Prompt IA|Publipostage|Fusion Excel|Mail|Lien Hypertexte|Actualiser|Tout Actualiser|Tout Actualiser Parent|Actualiser la Recherche|Fonction Système", True, False, 0, 0, "")
            Else
                LoadComboList(Pg_ActionList, "ACTION", "LIST:Polymorphe|PolyReport|Requête|Graphique|Fonction Personnalisée|Fonction Standard|Prompt IA|Publipostage|Fusion Excel|Mail|Lien Hypertexte|Actualiser|Tout Actualiser|Tout Actualiser Parent|Actualiser la Recherche|Fonction Système", True, False, 0, 0, "")
            End If
            TestBtnProg()
        End If
    End Sub
    ''' <summary>
    ''' The button shows only when the menu id equals "programmation", ignoring case. It is red
    ''' while a progaction child exists.
    ''' </summary>
    Private Sub TestBtnProg()
        BtnProg.Visible = _MenuId.ToLower = "programmation"
        If _Xml.SelectSingleNode("progaction") IsNot Nothing Then
            BtnProg.ForeColor = Color.Red
        Else
            BtnProg.ForeColor = Color.Black
        End If
    End Sub
    ''' <summary>
    ''' A missing progaction is built from the xProgAction template and appended before the dialog
    ''' opens. OK copies the result's inner XML, Abort removes the node, and any other result leaves
    ''' the node in place, even a freshly added template.
    ''' </summary>
    Private Sub BtnProg_Click(sender As Object, e As EventArgs) Handles BtnProg.Click
        Dim XmlProg As XmlElement = _Xml.SelectSingleNode("progaction")
        If XmlProg Is Nothing Then
            XmlProg = _Xml.AppendChild(_Xml.OwnerDocument.ImportNode(General.GetXmlElementFromXElement(Appli.Xelt("xProgAction")), True))
        End If
        Dim f As New PolyProg(XmlProg)
        Select Case f.ShowDialog()
            Case DialogResult.OK
                XmlProg.InnerXml = f.Result.InnerXml
            Case DialogResult.Abort
                _Xml.RemoveChild(XmlProg)
        End Select
        TestBtnProg()
    End Sub
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        ' The loop runs backwards because removing a child shifts the indexes after it. A forward
        ' loop would skip the node that follows each removal. Only subactions and progaction
        ' survive.
        For i = _Xml.ChildNodes.Count - 1 To 0 Step -1
            If Not {"subactions", "progaction"}.Contains(_Xml.ChildNodes(i).Name.ToLower) Then _Xml.RemoveChild(_Xml.ChildNodes(i))
        Next
        _Xml.RemoveAllAttributes()
        ' Row 0 is the single parameters row, serialized under a new params element.
        CompressActionImage(DtAction.Rows(0))
        Dim XmlDt As XmlElement = _Xml.OwnerDocument.CreateElement("params")
        XmlDt.AppendChild(_Xml.OwnerDocument.ImportNode(XmlUtilities.GetDatatableToXml(DtAction, False), True))
        _Xml.AppendChild(XmlDt)

        XmlDt = _Xml.OwnerDocument.CreateElement("actionlist")
        ' Steps without an ID get a GUID string, so each step is identified in the saved XML.
        For Each Dr As DataRow In DtActionList.Rows
            If General.Isnull(Dr("ID"), "") = "" Then Dr("ID") = Guid.NewGuid.ToString
        Next
        XmlDt.AppendChild(_Xml.OwnerDocument.ImportNode(XmlUtilities.GetDatatableToXml(DtActionList, False), True))
        _Xml.AppendChild(XmlDt)

        ' The menuvisibility and autostart elements are written only when rows remain after
        ' ClearDtNonVisible. An empty table leaves no element.
        ClearDtNonVisible(DtMenuVisibility)
        If DtMenuVisibility.Rows.Count > 0 Then
            XmlDt = _Xml.OwnerDocument.CreateElement("menuvisibility")
            XmlDt.AppendChild(_Xml.OwnerDocument.ImportNode(XmlUtilities.GetDatatableToXml(DtMenuVisibility, False), True))
            _Xml.AppendChild(XmlDt)
        End If

        ClearDtNonVisible(DtActionAuto)
        If DtActionAuto.Rows.Count > 0 Then
            XmlDt = _Xml.OwnerDocument.CreateElement("autostart")
            XmlDt.AppendChild(_Xml.OwnerDocument.ImportNode(XmlUtilities.GetDatatableToXml(DtActionAuto, False), True))
            _Xml.AppendChild(XmlDt)
        End If

        ' When progaction holds exactly one row, POLYCONFIG3 entries named "ProgAction_" plus its
        ' ID are deleted for the current database USER. Quotes are doubled to keep the SQL literal
        ' intact.
        If _Xml.SelectSingleNode("progaction/DocumentElement") IsNot Nothing Then
            Dim DtProg As DataTable = Appli.TablesDefinition.GetProgAction
            XmlUtilities.FillDataTableWithXml(_Xml.SelectSingleNode("progaction/DocumentElement"), DtProg)
            If DtProg.Rows.Count = 1 Then
                Pold.ExecuteQuery("DELETE POLYCONFIG3 WHERE PARAMETRE = 'ProgAction_" & DtProg.Rows(0)("ID").ToString.Replace("'", "''") & "' AND UTILISATEUR = USER", False, 0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The icon table is loaded on first use and kept in DtIcon. On OK, the chosen ICON is copied
    ''' into the current parameters row.
    ''' </summary>
    Private Sub Btn_Icon_Click(sender As Object, e As EventArgs) Handles Btn_Icon.Click
        If DtIcon Is Nothing Then DtIcon = GetActionImage()
        Dim f As New PolyList(Me)
        f.LoadData(General.GetXmlElementFromXElement(Appli.Xelt("xListIcon")), DtIcon)
        If f.ShowDialog = DialogResult.OK Then
            Pg.CurrentDr("ICON") = f.Pg.CurrentDr("ICON")
            Pg.Refresh()
        End If
    End Sub
    Private Sub BtnVisibility_Click(sender As Object, e As EventArgs) Handles BtnVisibility.Click
        ' The dialog works on a copy, so Cancel leaves DtMenuVisibility untouched. On OK the copy
        ' replaces it and the button colour is recomputed.
        Dim f As New MenuVisibility() With {.Text = "Visibilité de l'action " + Pg.CurrentDt.Rows(0)("TITLE")}
        Dim Dt As DataTable = DtMenuVisibility.Copy
        f.LoadData(Dt, Appli.Xelt("xUserList"))
        If f.ShowDialog = DialogResult.OK Then
            DtMenuVisibility = Dt
            If DtMenuVisibility.Select("NON_VISIBLE = 1").Count > 0 Then
                BtnVisibility.ForeColor = Color.Red
            Else
                BtnVisibility.ForeColor = Color.Black
            End If
        End If
    End Sub
    ''' <summary>
    ''' This reuses the visibility dialog with relabelled options. RBNV reads "Démarrage Auto", so
    ''' NON_VISIBLE = 1 here marks auto-start, which turns BtnAuto red.
    ''' </summary>
    Private Sub BtnAuto_Click(sender As Object, e As EventArgs) Handles BtnAuto.Click
        Dim f As New MenuVisibility() With {.Text = "Démarrage automatique de l'action " + Pg.CurrentDt.Rows(0)("TITLE")}
        f.RBNV.Text = "Démarrage Auto"
        f.RBV.Text = "Pas de Démarrage Auto"
        Dim Dt As DataTable = DtActionAuto.Copy
        f.LoadData(Dt, Appli.Xelt("xActionAuto"))
        If f.ShowDialog = DialogResult.OK Then
            DtActionAuto = Dt
            If DtActionAuto.Select("NON_VISIBLE = 1").Count > 0 Then
                BtnAuto.ForeColor = Color.Red
            Else
                BtnAuto.ForeColor = Color.Black
            End If
        End If

    End Sub
    ''' <summary>
    ''' LastDr is the row whose editor is shown. IsNewValue forces a rebuild for that same row after
    ''' a value changes.
    ''' </summary>
    Dim IsNewValue As Object = False
    Dim LastDr As DataRow
    ''' <summary>
    ''' Re-entering the cell after validation lets a changed ACTION value swap the editor at once.
    ''' </summary>
    Private Sub Pg_ActionList_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg_ActionList.ValueValidate
        IsNewValue = True
        Pg_ActionList_EnterCell(P, P.CurrentCell)
    End Sub
    Private Sub Pg_ActionList_EnterCell(P As PolyGrid, Pc As PolyCell) Handles Pg_ActionList.EnterCell
        ' Nothing happens for a missing, detached or deleted row, an empty ACTION, or a return to
        ' the same row without a new value.
        If P.CurrentDr Is Nothing OrElse P.CurrentDr.RowState = DataRowState.Detached OrElse P.CurrentDr.RowState = DataRowState.Deleted Then Exit Sub
        If General.Isnull(P.CurrentDr("ACTION"), "") = "" Then Exit Sub
        If LastDr IsNot Nothing AndAlso LastDr Is P.CurrentDr AndAlso Not IsNewValue Then Exit Sub
        IsNewValue = False
        LastDr = P.CurrentDr
        Dim s As Object = Nothing
        Select Case P.CurrentDr("ACTION")
            Case "Polymorphe"
                s = New ActionPolymorphe
            Case "Polymorphe Secondaire"
                s = New ActionPolymorpheSec
            Case "PolyReport"
                s = New ActionPolyReport
            Case "Requête"
                s = New ActionQuery
            Case "Graphique"
                s = New ActionGraph
            Case "Fonction Personnalisée"
                s = New ActionPerso
            Case "Fonction Standard"
                s = New ActionStandardFunction
            ' "Fonction Système" uses the same ActionPerso editor as "Fonction Personnalisée".
            Case "Fonction Système"
                s = New ActionPerso
            Case "Publipostage"
                s = New ActionOpenXml
            Case "Fusion Excel"
                s = New ActionXlsLink
            Case "Lien Hypertexte"
                s = New ActionHyperlink
            Case "Mail"
                s = New ActionMail
            Case "Prompt IA"
                s = New ActionIA
            ' An unrecognised ACTION value empties the panel and resets nothing else.
            Case Else
                Pnl.Controls.Clear()
                Exit Sub
        End Select
        LoadAction(s, P.CurrentDr)
    End Sub
    ''' <summary>
    ''' sender is typed Object, so Dock and LoadData are resolved late at run time. LockWindowUpdate
    ''' freezes redrawing during the swap, and IntPtr.Zero releases it. Pnl holds at most one
    ''' editor, which the new one replaces.
    ''' </summary>
    Private Sub LoadAction(sender As Object, dr As DataRow)
        LockWindowUpdate(Handle)
        sender.Dock = DockStyle.Fill
        If Pnl.Controls.Count = 1 Then Pnl.Controls.RemoveAt(0)
        sender.LoadData(dr, _ParentPolygrid)
        Pnl.Controls.Add(sender)
        Pnl.Refresh()
        LockWindowUpdate(IntPtr.Zero)
    End Sub
    ''' <summary>
    ''' A resize reapplies Pnl's left, top, width and height to the docked editor.
    ''' </summary>
    Private Sub PolyAction_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Pnl.Controls.Count = 1 Then
            Pnl.Controls(0).SetBounds(Pnl.Left, Pnl.Top, Pnl.Width, Pnl.Height)
        End If
    End Sub

End Class
