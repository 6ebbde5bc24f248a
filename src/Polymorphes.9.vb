' Context-menu and toolbar handlers of the Polymorphes user control that edit the XML layout
' behind the current PolyGrid: inserted rows and columns, split-panel visibility, line heights,
' user properties, cell groups, copy and paste of cell XML, pivot definitions and a generated
' SELECT column list. Most editing handlers change the XML of CurrentPolyGrid or its cells,
' rebuild the display with PolyGridInitPaint and Refresh, then set CurrentPol.ModifyCreate to True
' to mark the layout as changed. Other handlers open polymorph or report documents from a list and
' drive the search window. Search uses the PolySearch of the current polymorph or its parent, and
' filters the main grid directly when neither has one.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports SQPZFunctions
Imports SQPZFunctions.Appli
Partial Public Class Polymorphes
    Inherits UserControl

    ''' <summary>
    ''' Runs after an insertion. It saves the current cell's row, column and Top, refreshes the
    ''' grid, then selects the cell again by position and restores Top so the view does not jump.
    ''' For example, a cell at row 2, column 3 inserted through Cmnu_InsRight gives row 2, column 4
    ''' as the new current cell. Any other sender keeps column 3.
    ''' </summary>
    Private Sub FinalizeNewRowAndColumn(sender As Object)
        Dim c As PolyCell
        Dim IndexRow, IndexColumn, IndexTop As Short
        c = CurrentPolyGrid.CurrentCell
        If c IsNot Nothing Then

            If c IsNot Nothing Then
                IndexRow = c.Row
                IndexColumn = c.Column
                IndexTop = c.Top
            End If
            RefreshPolygrid()
            ' The +1 shift applies only when the sender is Cmnu_InsRight or Cmnu_InsBottom. Every
            ' other sender selects the same row and column as before the refresh.
            CurrentPolyGrid.CurrentCell = GetCellByRowColum(CurrentPolyGrid, IndexRow, IndexColumn + If((sender Is Cmnu_InsRight Or sender Is Cmnu_InsBottom), 1, 0))
            ' Top is restored after the refresh because RefreshPolygrid runs between capture and
            ' reselection.
            CurrentPolyGrid.CurrentCell.Top = IndexTop
            BuildSelectedZoneByCurrentCell(CurrentPolyGrid)
            CurrentPolyGrid.Refresh()
            CurrentPol.ModifyCreate = True
        End If
    End Sub
    ''' <summary>
    ''' Toggles the top panel but never leaves both panels collapsed. For example, with the bottom
    ''' already collapsed, hiding the top reopens the bottom. HideBottom is saved as the inverse of
    ''' the new top state, not read back from Panel2Collapsed.
    ''' </summary>
    Private Sub Cmnu_HideTop_Click(sender As Object, e As EventArgs) Handles Cmnu_HideTop.Click
        CurrentPol.Spc_Pol.Panel1Collapsed = Not CurrentPol.Spc_Pol.Panel1Collapsed
        If CurrentPol.Spc_Pol.Panel1Collapsed And CurrentPol.Spc_Pol.Panel2Collapsed Then
            CurrentPol.Spc_Pol.Panel2Collapsed = False
        End If

        App.SetConfigElement("polymorphe/" & CurrentPol.Id & "/HideTop", CurrentPol.Spc_Pol.Panel1Collapsed)
        App.SetConfigElement("polymorphe/" & CurrentPol.Id & "/HideBottom", Not CurrentPol.Spc_Pol.Panel1Collapsed)
    End Sub

    ''' <summary>
    ''' Mirror of Cmnu_HideTop_Click for the bottom panel. If collapsing the bottom would hide both
    ''' panels, the top is reopened, and HideTop is saved as the inverse of the bottom state.
    ''' </summary>
    Private Sub Cmnu_HideBottom_Click(sender As Object, e As EventArgs) Handles Cmnu_HideBottom.Click
        CurrentPol.Spc_Pol.Panel2Collapsed = Not CurrentPol.Spc_Pol.Panel2Collapsed
        If CurrentPol.Spc_Pol.Panel1Collapsed And CurrentPol.Spc_Pol.Panel2Collapsed Then
            CurrentPol.Spc_Pol.Panel1Collapsed = False
        End If

        App.SetConfigElement("polymorphe/" & CurrentPol.Id & "/HideBottom", CurrentPol.Spc_Pol.Panel2Collapsed)
        App.SetConfigElement("polymorphe/" & CurrentPol.Id & "/HideTop", Not CurrentPol.Spc_Pol.Panel2Collapsed)
    End Sub

    ''' <summary>
    ''' The menu check mark drives the value: checked applies "totalcolumn" with "empty", unchecked
    ''' applies an empty string. Afterwards the current cell is looked up again at the same row and
    ''' column of the grid.
    ''' </summary>
    Private Sub Cmnu_TotalColumn_Click(sender As Object, e As EventArgs) Handles Cmnu_TotalColumn.Click
        Cmnu_TotalColumn.Checked = Not Cmnu_TotalColumn.Checked
        ApplyProperty("totalcolumn", If(Cmnu_TotalColumn.Checked, "empty", ""))

        CurrentPolyGrid.CurrentCell = GetCellByRowColum(CurrentPolyGrid, CurrentCell.Row, CurrentCell.Column)
    End Sub

    ''' <summary>
    ''' The input box opens with the current fixed height as its default. Cancelling, an empty
    ''' answer or a non-numeric answer leaves the grid and the modified flag untouched. An accepted
    ''' string is converted implicitly on assignment.
    ''' </summary>
    Private Sub Cmnu_FixedHeightLine_Click(sender As Object, e As EventArgs) Handles Cmnu_FixedHeightLine.Click
        Dim s As String
        s = PolyInputBox("Hauteur fixe de vos lignes", "Polymorphe 3.0", CurrentPolyGrid.FixedHeightLine, "", False)
        If s <> "" And IsNumeric(s) Then
            CurrentPolyGrid.FixedHeightLine = s
            CurrentPol.ModifyCreate = True
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the fixed height, applied to MaxHeightLine.
    ''' </summary>
    Private Sub Cmnu_MaxHeightLine_Click(sender As Object, e As EventArgs) Handles Cmnu_MaxHeightLine.Click
        Dim s As String
        s = PolyInputBox("Hauteur maximum de vos lignes", "Polymorphe 3.0", CurrentPolyGrid.MaxHeightLine, "", False)
        If s <> "" And IsNumeric(s) Then
            CurrentPolyGrid.MaxHeightLine = s
            CurrentPol.ModifyCreate = True
        End If
    End Sub

    ''' <summary>
    ''' Edits the user-property table of field cells. The current cell's "userproperty" child is
    ''' created if missing, so it exists even when the dialog is cancelled. Its "datas" attribute is
    ''' parsed with ¦ and ¶ as separators. On OK, the one serialized string is written to every
    ''' selected cell, not only the current one.
    ''' </summary>
    Private Sub TsPropertyGroupOrUser_Click(sender As Object, e As EventArgs) Handles TsPropertyGroupOrUser.Click
        Dim c As PolyCell, M As MenuVisibility
        Dim dt As DataTable
        Dim xe As Xml.XmlElement
        Dim xp As XElement
        Dim s As String
        If CurrentPolyGrid Is Nothing OrElse CurrentPolyGrid.CurrentCell Is Nothing Then
            Exit Sub
        End If
        c = CurrentPolyGrid.CurrentCell
        ' Non-field cells have no user properties, so the handler stops here.
        If Not CellIsField(CurrentPolyGrid, c) Then Exit Sub
        M = New MenuVisibility
        M.Text = "Définition de la propriété du champ " + c.FieldNameWithoutAccodance
        dt = TablesDefinition.GetUserProperty
        xe = c.Xml.SelectSingleNode("userproperty")
        If xe Is Nothing Then
            xe = c.Xml.OwnerDocument.CreateElement("userproperty")
            c.Xml.AppendChild(xe)
        End If
        LoadDatatableWithStringValue(dt, xe.GetAttribute("datas"), "¦", "¶")
        xp = App.Xelt("xUserProperty")
        M.LoadData(dt, xp)
        M.RBNV.Visible = False
        M.RBV.Visible = False
        If M.ShowDialog() = DialogResult.OK Then
            ' The table goes through ClearDtUSerProperty before serialization, so the stored
            ' string comes from the table as it is after that call.
            ClearDtUSerProperty(dt)
            s = GetStringWithDatatable(dt, "¦", "¶")
            ' The loop reuses c, so after it c no longer refers to the current cell.
            For Each c In CurrentPolyGrid.SelectedCells
                xe = c.Xml.SelectSingleNode("userproperty")
                If xe Is Nothing Then
                    xe = c.Xml.OwnerDocument.CreateElement("userproperty")
                    c.Xml.AppendChild(xe)
                End If
                xe.SetAttribute("datas", s)
            Next
            CurrentPol.ModifyCreate = True
        End If
    End Sub

    ''' <summary>
    ''' CreateNewField handles the dialog's CreateNewField event. LoadList runs once the dialog
    ''' closes, whatever its result.
    ''' </summary>
    Private Sub TS_CreateNewField_Click(sender As Object, e As EventArgs) Handles TS_CreateNewField.Click
        Dim a As New AddField(CurrentPolyGrid.CurrentDt.TableName)
        AddHandler a.CreateNewField, AddressOf CreateNewField
        a.ShowDialog(Me)
        LoadList()
    End Sub

    ''' <summary>
    ''' Builds a comma-separated column list for a SELECT statement and copies it to the clipboard.
    ''' It needs a DataTable stored under the "TableMain" extended property.
    ''' </summary>
    Private Sub TS_CreateSelect_Click(sender As Object, e As EventArgs) Handles TS_CreateSelect.Click
        Dim Pg As PolyGrid = Pols.CurrentPolyGrid
        If Not Pg.CurrentDt.ExtendedProperties.Contains("TableMain") Then
            PolyMessage(App.Traduction("Vous ne pouvez pas créer de chaine SELECT dans un polymorphe sans table principale"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            Dim Alias1 As String = PolyInputBox("Alias a utiliser dans votre chaine", "Polymorphe 3.0", Nothing, "", False)

            Dim Champ As String
            Dim Liste As New ArrayList
            Dim MsgText As String = ""
            Dim DtMain As DataTable = Pg.CurrentDt.ExtendedProperties("TableMain")

            For Each xe As Xml.XmlElement In Pg.Pol.Xml.SelectNodes("descendant::cell")
                ' Braces are stripped and the name upper-cased, so a field "{Nom}" is checked
                ' against the main table as "NOM".
                Champ = xe.GetAttribute("field").Replace("{", "").Replace("}", "").ToUpper
                ' Only fields that exist in the main table are kept, each once, in document order:
                ' cells first, then columns.
                If DtMain.Columns.Contains(Champ) And Not Liste.Contains(Champ) Then
                    Liste.Add(Champ)
                End If
            Next
            For Each xe As Xml.XmlElement In Pg.Pol.Xml.SelectNodes("descendant::column")
                Champ = xe.GetAttribute("field").Replace("{", "").Replace("}", "").ToUpper
                If DtMain.Columns.Contains(Champ) And Not Liste.Contains(Champ) Then
                    Liste.Add(Champ)
                End If
            Next
            ' Primary-key columns and the four audit columns are appended if absent. The audit
            ' columns are added without checking that the main table has them.
            For Each dc As DataColumn In DtMain.PrimaryKey()
                If Not Liste.Contains(dc.ColumnName) Then
                    Liste.Add(dc.ColumnName)
                End If
            Next
            If Not Liste.Contains("DATE_CREATION") Then
                Liste.Add("DATE_CREATION")
            End If
            If Not Liste.Contains("DATE_MODIFICATION") Then
                Liste.Add("DATE_MODIFICATION")
            End If
            If Not Liste.Contains("CREATEUR") Then
                Liste.Add("CREATEUR")
            End If
            If Not Liste.Contains("CREATEUR_MODIFICATION") Then
                Liste.Add("CREATEUR_MODIFICATION")
            End If

            ' Each name is prefixed with the alias and followed by ", ", so the text ends with a
            ' trailing separator. For example, alias "t" with field {Nom} and key ID gives "t.NOM,
            ' t.ID, t.DATE_CREATION, t.DATE_MODIFICATION, t.CREATEUR, t.CREATEUR_MODIFICATION, ".
            ' An empty alias still leaves the leading dot.
            For Each s As String In Liste
                MsgText &= Alias1 & "." & s & ", "
            Next
            CopyToClipboard(MsgText)
            PolyMessage(App.Traduction("Votre chaine SELECT a été copiée dans le presse-papier."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
    End Sub
    ''' <summary>
    ''' Called when AddField reports a new field. It inserts a column to the right, then binds
    ''' whatever cell is current after that insertion to "{FieldName}" and repaints.
    ''' </summary>
    Private Sub CreateNewField(TableName As String, FieldName As String)
        LoadList()
        Cmnu_InsRight_Click(Cmnu_InsRight, Nothing)
        CurrentCell.Xml.SetAttribute("field", "{" & FieldName & "}")
        PolyGridInitPaint(CurrentPolyGrid)
        CurrentPolyGrid.Refresh()
        PolyStatusInfos("Le champ " & FieldName & " a été ajouté a la table " & TableName, Nothing)
    End Sub


    Private Sub TS_OpenPolymorphe_Click(sender As Object, e As EventArgs) Handles TS_OpenPolymorphe.Click
        OpenPolyMorpheAndPolyReport("*")
    End Sub
    ''' <summary>
    ''' Type "p" lists polymorphs, "r" lists reports, and "*" joins both queries with UNION. Each
    ''' row's __ID carries a "P_" or "R_" prefix, which later selects the loader.
    ''' </summary>
    Public Sub OpenPolyMorpheAndPolyReport(Type As String)
        Dim d As New PolyList(Pols)
        Dim s As String = ""
        If {"p", "*"}.Contains(Type) Then
            s &= "SELECT ID 'Nom du document', 'P_' + ID __ID, 'Polymorphe' Type, 'LightYellow' __BackColor__Type FROM POLYMORPHE3 "
        End If
        If Type = "*" Then
            s &= "UNION "
        End If
        If {"r", "*"}.Contains(Type) Then
            s &= "SELECT ID 'Nom du document', 'R_' + ID __ID, 'PolyReport' Type, 'YellowGreen' __BackColor__Type FROM POLYREPORT "
        End If
        s &= "ORDER BY Type, ID"

        d.LoadData(s)
        d.Pg.AdjustAllColumnsWidth(200)
        d.Pg.SelectedZones.Add("-2, 0, -2, 0")
        ' Result returns the prefixed __ID. Substring(2) strips the two-character prefix, so
        ' "P_CLIENTS" loads polymorph "CLIENTS".
        d.FieldResult = "__ID"
        With d
            If .ShowDialog(Me) = DialogResult.OK AndAlso .Result <> "" Then
                If .Result.StartsWith("P_") Then
                    LoadPolymorphe(.Result.Substring(2), "", "", "", "")
                    Pols.InitCreate(True)
                Else
                    LoadPolyReport(.Result.Substring(2), "", True, True, False, "", "", Nothing, 0, Color.Red)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the outer XML of each selected cell that has any into a new "partialpolygrid"
    ''' document. Nodes are imported rather than moved, so the grid's own XML stays in place. The
    ''' serialized text goes to the clipboard for TSPaste_Click.
    ''' </summary>
    Private Sub TSCopy_Click(sender As Object, e As EventArgs) Handles TSCreateCopy.Click
        Dim Pg As PolyGrid = CurrentPolyGrid
        Dim xd As New Xml.XmlDocument
        Dim xe As Xml.XmlElement = xd.CreateElement("partialpolygrid")
        xd.AppendChild(xe)
        For Each c As PolyCell In CurrentPolyGrid.SelectedCells
            If c.Xml IsNot Nothing AndAlso c.Xml.OuterXml <> "" Then
                xe.AppendChild(xd.ImportNode(GetXmlElementFromString(c.Xml.OuterXml), True))
            End If
        Next
        CopyToClipboard(xd.OuterXml)
    End Sub

    ''' <summary>
    ''' Pastes text produced by TSCopy_Click. The wrapper is renamed "row", and element names become
    ''' "column" for a grid or "cell" otherwise. These are plain text replacements, so matching text
    ''' inside attribute values changes as well.
    ''' </summary>
    Private Sub TSPaste_Click(sender As Object, e As EventArgs) Handles TSCreatePaste.Click
        Dim Pg As PolyGrid = CurrentPolyGrid
        Dim s As String = My.Computer.Clipboard.GetText
        s = s.Replace("partialpolygrid", "row")
        If Pg.IsGrid Then
            s = s.Replace("<cell", "<column")
        Else
            s = s.Replace("<column", "<cell")
        End If
        ' Malformed clipboard text, or a missing current cell or parent, lands in the Catch and is
        ' reported to the user. The layout is not marked modified.
        Try
            Dim xe As New Xml.XmlDocument
            xe.LoadXml(s)
            Dim xe3 As Xml.XmlElement = xe.ChildNodes(0)
            Dim xe2 As Xml.XmlElement = Pg.CurrentCell.Xml
            Dim xeDivision As Xml.XmlElement = xe2.ParentNode
            Dim xeDivisionParent As Xml.XmlElement = xeDivision.ParentNode
            ' In grid mode each pasted element goes after the previous one, starting at the
            ' current cell, so the copied order is kept. For example, two copied cells become two
            ' columns right after the current one. Otherwise the whole row is inserted after the
            ' current cell's parent.
            If Pg.IsGrid Then
                Dim xeLast As Xml.XmlNode = xe2
                For Each xe1 As Xml.XmlElement In xe3.ChildNodes
                    xeLast = xeDivision.InsertAfter(xe2.OwnerDocument.ImportNode(xe1, True), xeLast)
                Next
            Else
                xeDivisionParent.InsertAfter(xe2.OwnerDocument.ImportNode(xe3, True), xeDivision)
            End If
            PolyGridInitPaint(CurrentPolyGrid)
            CurrentPolyGrid.Refresh()
            CurrentPol.ModifyCreate = True
        Catch ex As Exception
            PolyMessage(App.Traduction("Données non conformes.") & vbLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Edits the pivot linked to the current cell. An existing pivot is passed to the dialog as
    ''' name¶description¶source¥mappage, and an empty string means a new pivot. The grid's column
    ''' names are passed as a "LIST:" string separated by ";".
    ''' </summary>
    Private Sub Cmnu_Pivot_Click(sender As Object, e As EventArgs) Handles Cmnu_Pivot.Click
        Dim s = ""
        Dim cols = "LIST:  "
        For Each dc As DataColumn In CurrentPolyGrid.CurrentDt.Columns
            cols &= dc.ColumnName & ";"
        Next
        cols = GetRemoveString(cols, 1)
        Dim xp = CurrentCell.Pivot
        If xp IsNot Nothing Then
            s = xp.Name & "¶" & xp.GetAttribute("description") & "¶" & xp.GetAttribute("source") & "¥" & xp.GetAttribute("mappage")
        End If
        Dim PP As New PolyPivot
        PP.LoadData(s, cols)
        If PP.ShowDialog = DialogResult.OK Then
            ' A new pivot becomes a child of a "pivots" container, created on demand. The element
            ' is named after CHAMP in the dialog's first row, so that value must be a valid XML
            ' name or CreateElement throws.
            If xp Is Nothing Then
                Dim xedefs = CType(CurrentPolyGrid.Xml.SelectSingleNode("pivots"), Xml.XmlElement)
                If xedefs Is Nothing Then
                    xedefs = CurrentPolyGrid.Xml.AppendChild(CurrentPolyGrid.Xml.OwnerDocument.CreateElement("pivots"))
                End If
                xp = xedefs.AppendChild(CurrentPolyGrid.Xml.OwnerDocument.CreateElement(PP.DtP.Rows(0)("CHAMP")))
            End If
            xp.SetAttribute("description", Isnull(PP.DtP.Rows(0)("DESCRIPTION"), ""))
            xp.SetAttribute("source", Isnull(PP.DtP.Rows(0)("SOURCE"), ""))
            xp.SetAttribute("mappage", GetStringWithDatatable(PP.DtPDef, "¦", "¶"))
            ' The "pivot" attribute is cleared from every column before it is set on columns whose
            ' field name matches a CHAMP row. Each column therefore ends up linked to this pivot
            ' or to none.
            For Each pc In CurrentPolyGrid.Columns
                pc.Xml.RemoveAttribute("pivot")
            Next
            For Each pc In CurrentPolyGrid.Columns
                For Each dr As DataRow In PP.DtPDef.Rows
                    If dr("CHAMP") = pc.FieldNameWithoutAccodance Then
                        pc.Xml.SetAttribute("pivot", xp.Name)
                    End If
                Next
            Next
            PolyGridInitPaint(CurrentPolyGrid)
            CurrentPolyGrid.Refresh()
            CurrentPol.ModifyCreate = True
        End If
        ' The dialog is disposed whether or not it returned OK.
        PP.Dispose()
    End Sub

    ''' <summary>
    ''' Wraps the selected elements in a new "group" element. This applies only to non-grid layouts,
    ''' and the group is placed under the parent of the first selected element.
    ''' </summary>
    Private Sub TSGroupField_Click(sender As Object, e As EventArgs) Handles TSGroupField.Click
        If CurrentPolyGrid Is Nothing OrElse CurrentPolyGrid.IsGrid Then Exit Sub
        If CurrentPolyGrid.SelectedXlmElements Is Nothing OrElse CurrentPolyGrid.SelectedXlmElements.Count = 0 Then Exit Sub
        ' The parent and previous sibling are read before any move, because moving the elements
        ' detaches the first one from its position.
        Dim xePere As Xml.XmlElement = CurrentPolyGrid.SelectedXlmElements(0).ParentNode
        Dim xePrec As Xml.XmlElement = CurrentPolyGrid.SelectedXlmElements(0).PreviousSibling
        Dim xeGroup = xePere.OwnerDocument.CreateElement("group")
        Dim ListXe As New List(Of Xml.XmlElement)
        ' The selection is copied to a fixed list first, so the moves walk a snapshot rather than
        ' the source collection.
        For Each xe As Xml.XmlElement In CurrentPolyGrid.SelectedXlmElements
            ListXe.Add(xe)
        Next
        For Each xe As Xml.XmlElement In ListXe
            xeGroup.AppendChild(xe)
        Next
        ' Groups emptied by the move are gathered, then removed in a second pass, so ChildNodes is
        ' not altered while it is being enumerated.
        Dim ListEmpty As New List(Of Xml.XmlNode)
        For Each xeg As Xml.XmlNode In xePere.ChildNodes
            If xeg.Name = "group" And Not xeg.HasChildNodes Then
                ListEmpty.Add(xeg)
            End If
        Next
        For Each xeg As Xml.XmlNode In ListEmpty
            xePere.RemoveChild(xeg)
        Next
        ' The group takes the first selected element's old place: after its previous sibling, or
        ' first in the parent when it had none.
        If xePrec IsNot Nothing Then
            xePere.InsertAfter(xeGroup, xePrec)
        Else
            If xePere.HasChildNodes Then
                xePere.InsertBefore(xeGroup, xePere.ChildNodes(0))
            Else
                xePere.AppendChild(xeGroup)
            End If
        End If
        PolyGridInitPaint(CurrentPolyGrid)
        Refresh()
        CurrentPol.ModifyCreate = True
    End Sub

    ''' <summary>
    ''' Undoes a group. The children of the group holding the first selected element move up to the
    ''' group's parent, keeping their order, and the empty group is removed. For example, parent [A,
    ''' G(x, y), B] becomes [A, x, y, B].
    ''' </summary>
    Private Sub TSDissociateGroup_Click(sender As Object, e As EventArgs) Handles TSDissociateField.Click
        If CurrentPolyGrid Is Nothing OrElse CurrentPolyGrid.IsGrid Then Exit Sub
        If CurrentPolyGrid.SelectedXlmElements Is Nothing OrElse CurrentPolyGrid.SelectedXlmElements.Count = 0 Then Exit Sub
        Dim xeGroup As Xml.XmlElement = CurrentPolyGrid.SelectedXlmElements(0).ParentNode
        Dim xePere As Xml.XmlElement = xeGroup.ParentNode
        Dim xeprec As Xml.XmlElement = xeGroup.PreviousSibling
        Dim ListXe As New List(Of Xml.XmlElement)
        For Each xe As Xml.XmlElement In xeGroup.ChildNodes
            ListXe.Add(xe)
        Next
        For Each xe In ListXe
            If xeprec IsNot Nothing Then
                xePere.InsertAfter(xe, xeprec)
            Else
                If xePere.HasChildNodes Then
                    xePere.InsertBefore(xe, xePere.ChildNodes(0))
                Else
                    xePere.AppendChild(xe)
                End If
            End If
            ' Advancing xeprec makes each child follow the one placed before it. Without this, the
            ' children would come out in reverse order.
            xeprec = xe
        Next
        xePere.RemoveChild(xeGroup)
        PolyGridInitPaint(CurrentPolyGrid)
        Refresh()
        CurrentPol.ModifyCreate = True
    End Sub

    ''' <summary>
    ''' Closes the text submenu and runs the same cancel path as SearchCancel.
    ''' </summary>
    Private Sub TSCancelText_Click(sender As Object, e As EventArgs) Handles TSCancelText.Click
        HideSubMenu(0)
        SearchCancel(Nothing, Nothing)
    End Sub

    Private Sub TSCutText_Click(sender As Object, e As EventArgs) Handles TSCutText.Click
        TxtSearch.Cut()
    End Sub

    Private Sub TSCopyText_Click(sender As Object, e As EventArgs) Handles TSCopyText.Click
        TxtSearch.Copy()
    End Sub

    Private Sub TSPasteText_Click(sender As Object, e As EventArgs) Handles TSPasteText.Click
        TxtSearch.Paste()
    End Sub

    Private Sub TSDeleteText_Click(sender As Object, e As EventArgs) Handles TSDeleteText.Click
        TxtSearch.Text = ""
    End Sub

    Private Sub TSSelectAllText_Click(sender As Object, e As EventArgs) Handles TSSelectAllText.Click
        TxtSearch.SelectAll()
    End Sub

    ''' <summary>
    ''' Uses the same PolySearch lookup as Search: the current polymorph first, then its parent. It
    ''' clears LastSearchPattern, refreshes the search grid and replays the text-changed handler
    ''' with the current text.
    ''' </summary>
    Private Sub TSRefreshText_Click(sender As Object, e As EventArgs) Handles TSRefreshText.Click
        If CurrentPol IsNot Nothing Then
            PolySearch = CurrentPol.PolySearch
            If PolySearch Is Nothing AndAlso CurrentPol.ParentPolymorphe IsNot Nothing Then
                PolySearch = CurrentPol.ParentPolymorphe.PolySearch
            End If
            If PolySearch IsNot Nothing Then
                PolySearch.LastSearchPattern = ""
                PolySearch.Pg.TSRefresh_Click(Nothing, Nothing)
                TxtSearch_TextChanged(Nothing, Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' With no PolySearch, the main grid is filtered directly, on Pol.SQLSearch or on the first
    ''' column's field when SQLSearch is empty. Only if that grid has no columns does it fall back
    ''' to the current grid, and only when that is a grid.
    ''' </summary>
    Public Sub Search(Search As String, Refresh As Boolean, Optional OnlyViewRecord As Boolean = False)
        If CurrentPol IsNot Nothing Then
            PolySearch = CurrentPol.PolySearch
            If PolySearch Is Nothing AndAlso CurrentPol.ParentPolymorphe IsNot Nothing Then
                PolySearch = CurrentPol.ParentPolymorphe.PolySearch
            End If
            Dim StartTime As Date
            If PolySearch Is Nothing Then
                If CurrentPolyGrid?.Pol IsNot Nothing Then
                    Dim Pg As PolyGrid = GetMainPol(CurrentPol).Gr
                    If Pg.Columns.Count > 0 Then
                        Pg.ApplyFilter(Search, If(Pg.Pol.SQLSearch = "", Pg.Columns(0).FieldNameWithoutAccodance, Pg.Pol.SQLSearch))
                        Exit Sub
                    End If
                    If CurrentPolyGrid.IsGrid And CurrentPolyGrid.Pol IsNot Nothing Then
                        CurrentPolyGrid.ApplyFilter(Search, If(CurrentPolyGrid.Pol.SQLSearch = "", CurrentPolyGrid.Columns(0).FieldNameWithoutAccodance, CurrentPolyGrid.Pol.SQLSearch))
                        Exit Sub
                    End If
                End If
            End If
            If PolySearch IsNot Nothing Then
                ' The filter is reapplied only when Refresh is True. Otherwise the search window
                ' shows its previous results, sorted by ORDRE.
                If Refresh Then
                    PolySearch.ApplyFilter(Search)
                End If
                PolySearch.Pg_FieldSearch.Bs.Sort = "ORDRE"
                ' Waits in a tight loop for loading to finish, for at most about three seconds. On
                ' timeout it sets LoadDataComplete itself, so later calls do not wait again.
                StartTime = Now
                Do While Not PolySearch.LoadDataComplete
                    If StartTime < Now.AddSeconds(-3) Then
                        PolySearch.LoadDataComplete = True
                        Exit Do
                    End If
                Loop
                ' OnlyViewRecord applies the field search at once without showing the search
                ' window.
                If OnlyViewRecord Then
                    PolySearch.Btn_Apply_FieldSearch_Click(Nothing, Nothing)
                    Exit Sub
                End If
                If Not PolySearch.Visible Then
                    ' The window opens in screen coordinates just below Pnl_Menu with a 2-pixel
                    ' inset. For example, an 800×600 control with a 30-pixel menu panel and a
                    ' 40-pixel PMnu places it at client point (2, 32), sized 796×558.
                    Dim Pt As New Point(2, Pnl_Menu.Height + 2)
                    Pt = PointToScreen(Pt)
                    PolySearch.SetBounds(Pt.X, Pt.Y, Width - 4, Height - PMnu.Height - 2)
                    PolySearch.Show(Me)
                    AdjustVerticalScrollBar(PolySearch.Pg_FieldSearch)
                    PolySearch.Pg_FieldSearch.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no edit box open in the search grid, cancelling hides the search window and reactivates
    ''' the parent form. Otherwise only the edit box is destroyed, so a second cancel is needed to
    ''' hide the window.
    ''' </summary>
    Public Sub SearchCancel(sender As Object, e As EventArgs)
        If PolySearch IsNot Nothing Then
            If PolySearch.Pg.Txt Is Nothing Then
                PolySearch.Visible = False
                Pols.ParentForm.Activate()
                Exit Sub
            End If
            DestroyTxt(PolySearch.Pg)
        End If
    End Sub

End Class
