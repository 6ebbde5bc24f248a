' Builds the grid's right-click menu and handles its items. On opening, each item is shown,
' hidden, enabled or disabled from the grid's state: an open cell editor in Txt, the current cell
' and row, grid versus single-record view, the owning Pol view, the clipboard and the lock flags.
' Most Click handlers first close an open editor with DestroyTxt, then hand off to shared helpers
' such as InitNewDatarow, PolyGrid_DeleteRecord, CopySelection, PasteData or SetFilter. Undo and
' redo move UndoRedo entries between Pol's two stacks and save the row through Pold, putting the
' entry back if the save fails. Filters are kept in CurrentFilter, keyed by field name, and
' cleared by resetting Bs.Filter.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Drawing.Drawing2D
Imports System.Formats.Asn1.AsnWriter
Imports System.Runtime.CompilerServices
Imports System.Runtime.Intrinsics.Arm
Imports System.Security.AccessControl
Imports System.Transactions
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports SQPZFunctions.General

Imports St = Sequoia_PX_NET.GlobalDeclic
Imports SQPZFunctions
Imports SQPZFunctions.DataManager
Imports SQPZFunctions.Appli
Imports SQPZFunctions.Polymorphe
Imports SQPZFunctions.Controleurs
Imports SQPZFunctions.Spell
Imports System.ComponentModel.Design
Imports Microsoft.Win32
Imports System.Security.Policy
Imports Microsoft.Data.SqlClient
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms

Partial Public Class PolyGrid
    Inherits UserControl

    Friend Sub Cmnu_Opening(sender As Object, e As CancelEventArgs) Handles Cmnu.Opening
        If Not Txt Is Nothing Then
            ' Interdiction de surcharger les menus du clic droit lorsque l'on est dans une cellule en modification
            e.Cancel = True
            Exit Sub
        End If
        ' The three filter items and their separator appear only in grid view when the current
        ' cell's Row is -2. Without a current cell, or outside grid view, they are hidden.
        If Not CurrentCell Is Nothing And IsGrid Then
            TSReinitFilter.Visible = CurrentCell.Row = -2
            TSSave2Filter.Visible = CurrentCell.Row = -2
            TSSavedFilters.Visible = CurrentCell.Row = -2
            SepFilter.Visible = CurrentCell.Row = -2
        Else
            TSReinitFilter.Visible = False
            TSSave2Filter.Visible = False
            TSSavedFilters.Visible = False
            SepFilter.Visible = False
        End If
        ' Saving a filter only makes sense once CurrentFilter holds at least one field.
        TSSave2Filter.Enabled = CurrentFilter.Count > 0
        TSNavigator.Visible = False
        TSPrint.Visible = Not IsGrid
        TSFilter.Visible = IsGrid
        Try
            ' The test reads CurrentDt.TableName even when there is no current row, because And
            ' does not short-circuit. Any exception in it just hides the item.
            TSRgpd.Visible = CurrentDt.TableName = "TIERS" And Not CurrentDr Is Nothing
        Catch
            TSRgpd.Visible = False
        End Try
        TSNewUnder.Visible = False
        ' With no owning Pol view, the menu is cut down to new and delete plus a few
        ' table-structure items. The Else branch builds the full menu for a Pol view.
        If Pol Is Nothing Then
            TSNew.Visible = Not NotInsertedRow
            TSDelete.Visible = Not NotDeletedRow
            If Not NotDeletedRow Then
                ' And binds tighter than Or. So delete is enabled in grid view only when rows are
                ' selected, and always in single-record view.
                TSDelete.Enabled = IsGrid And SelectedRows.Count > 0 Or Not IsGrid
            End If
            ToolStripSeparator1.Visible = False
            TSGed.Visible = False
            ToolStripSeparator4.Visible = False
            TSCopyBas.Visible = False
            ToolStripSeparator2.Visible = False
            TSUndo.Visible = False
            TSRedo.Visible = False
            ToolStripSeparator11.Visible = False
            TSTab.Visible = False
            Ts_Unlock.Visible = False
            ToolStripSeparator12.Visible = False
            ToolStripSeparator14.Visible = False
            ToolStripSeparator18.Visible = False
            TSPreviousRecord.Visible = False
            TSNextRecord.Visible = False
            TS_Traduction.Visible = False
            TSProperty.Visible = False
            TSMultiSearch.Visible = False
            TSCut.Visible = False
            ' A row whose __ReadOnly__All column is true can't be deleted, whatever the rules
            ' above allowed.
            If CurrentDt.Columns.Contains("__ReadOnly__All") And Not CurrentDr Is Nothing Then
                If Isnull(CurrentDr("__ReadOnly__All"), False) Then TSDelete.Enabled = False
            End If
            If CurrentDt.TableName = "TableStructure" Then
                TSCreateIndex.Visible = True
                TSCreateLink.Visible = True
                ' Index and link creation need both a selected row and a Tag value.
                TSCreateIndex.Enabled = SelectedRows.Count > 0 And Not [Tag] Is Nothing
                TSCreateLink.Enabled = SelectedRows.Count > 0 And Not [Tag] Is Nothing
            End If
        Else
            ' Start from disabled, so a read-only view keeps new and delete off.
            TSDelete.Enabled = False
            TSNew.Enabled = False
            If Not IsReadOnly Then
                TSNew.Enabled = Not NotInsertedRow
                If Not NotDeletedRow Then
                    TSDelete.Enabled = IsGrid And SelectedRows.Count > 0 Or Not IsGrid
                End If
            End If
            If Not Pol.CurrentDt Is Nothing AndAlso Pol.CurrentDt.Columns.Contains("__ReadOnly__All") AndAlso Not CurrentDr Is Nothing Then
                If Isnull(CurrentDr("__ReadOnly__All"), False) Then TSDelete.Enabled = False
            End If
            TSCopyBas.Visible = CurrentRowIndex > 0 And IsGrid And Not Pol Is Nothing And Not IsReadOnly

            ' Copying more than one cell while export is forbidden is refused. Otherwise copy is
            ' enabled as soon as any zone is selected. Cut also requires delete to be allowed.
            TSCopySelection.Enabled = If(SelectedCells?.Count > 1 And ExportForbidden, False, SelectedZones.Count > 0)
            TSCut.Enabled = TSCopySelection.Enabled And TSDelete.Enabled
            TSPasteData.Enabled = False
            TSMultiSearch.Enabled = Not Pol.ParentPolymorphe Is Nothing
            ' An internal row copy in General.DtCopy takes priority: pasting it creates rows, so
            ' it follows TSNew.Enabled.
            If Not General.DtCopy Is Nothing Then
                TSPasteData.Enabled = TSNew.Enabled
            Else
                Try
                    If Not CurrentCell Is Nothing Then
                        ' With a current cell, the clipboard must match the column type: a Byte[]
                        ' column accepts an image, any other column accepts text. Clipboard errors
                        ' are swallowed and leave paste disabled.
                        If CurrentDt.Columns.Contains(CurrentCell.FieldNameWithoutAccodance) Then
                            If CurrentDt.Columns.Item(CurrentCell.FieldNameWithoutAccodance).DataType.ToString = "System.Byte[]" Then
                                TSPasteData.Enabled = My.Computer.Clipboard.ContainsImage()
                            Else
                                TSPasteData.Enabled = My.Computer.Clipboard.ContainsText()
                            End If
                        End If
                    ElseIf My.Computer.Clipboard.ContainsText() Then
                        ' With no current cell, paste is allowed for copied polymorph data or for
                        ' text that PolymorpheFunctions.DataIsTable accepts as a table.
                        Dim Data As String = My.Computer.Clipboard.GetText()
                        If Data.Contains("<sequoia_copypolymorphes") Then
                            TSPasteData.Enabled = True
                            ' The rest of the menu setup still runs, so the item text, undo and
                            ' redo, lock rules and export items below are updated as well.
                        ElseIf PolymorpheFunctions.DataIsTable(Data) Then
                            TSPasteData.Enabled = True
                        End If
                    End If
                Catch
                End Try
            End If
            ' The label matches TSProperty_Click: the dbo user gets the creation mode, every other
            ' user reloads the structure.
            TSProperty.Text = Traduction(If(Pold.Username = "dbo", "Mode Création", "Recharger la structure"))
            TSFrozen.Visible = IsGrid
            TSHideColumn.Visible = IsGrid
            TSViewAllColumn.Visible = IsGrid
            TSShowTotal.Visible = IsGrid
            ToolStripSeparator12.Visible = IsGrid
            ToolStripSeparator14.Visible = IsGrid
            TSSearch.Visible = IsGrid
            ' Undo and redo stay off until their stacks exist and hold at least one entry.
            If Pol.Undo Is Nothing Then
                TSUndo.Enabled = False
            Else
                TSUndo.Enabled = Pol.Undo.Count > 0
            End If
            If Pol.Redo Is Nothing Then
                TSRedo.Enabled = False
            Else
                TSRedo.Enabled = Pol.Redo.Count > 0
            End If
            ' Child views never get the tab switch. In single-record view or mass modification,
            ' only its text is set to the target mode, and its visibility is left as it was.
            ' Otherwise it is hidden.
            If Not Pol.ParentPolymorphe Is Nothing Then
                TSTab.Visible = False
            ElseIf Not IsGrid Or Pol.MassModification Then
                TSTab.Text = Traduction(If(IsGrid, "Revenir a la fiche individuelle", "Travailler sous forme de tableau"))
            Else
                TSTab.Visible = False
            End If
            If CurrentCell Is Nothing Or CurrentDr Is Nothing Then
                TSSearchOl.Enabled = False
            Else
                Try
                    ' The search item needs a non-empty value in the current field. A field
                    ' missing from the row throws and disables it.
                    TSSearchOl.Enabled = Isnull(CurrentDr(CurrentCell.FieldNameWithoutAccodance), "") <> ""
                Catch
                    TSSearchOl.Enabled = False
                End Try
            End If
            ' A locked view (IsSolde) blocks deleting and cutting.
            If GlobalPolymorphe.IsSolde(Pol, Pol) Then
                TSDelete.Enabled = False
                TSCut.Enabled = False
            End If
            If Not Pol.ParentPolymorphe Is Nothing Then
                ' A locked parent view also blocks new rows, undo, redo and paste in this child,
                ' unless NotCascadeLock is set.
                If GlobalPolymorphe.IsSolde(Pol.ParentPolymorphe, Pol.ParentPolymorphe) And Not Pol.NotCascadeLock Then
                    TSNew.Enabled = False
                    TSUndo.Enabled = False
                    TSRedo.Enabled = False
                    TSPasteData.Enabled = False
                End If
            End If

            If IsGrid Then
                ' AndAlso short-circuits, so the null test guards all three row checks.
                ' Insert-under is offered only on a data row from 0 to Bs.Count - 1, only while no
                ' DrUnder row is pending, and it follows TSNew so the lock rules above also apply
                ' to it.
                If Not CurrentCell Is Nothing AndAlso CurrentCell.Row <= Bs.Count - 1 AndAlso
                    DrUnder Is Nothing AndAlso CurrentCell.Row >= 0 Then TSNewUnder.Visible = TSNew.Enabled
            End If
            Ts_Unlock.Enabled = False
            ' Unlock is offered only to users with the unlock right, and only on a row whose SOLDE
            ' column is true.
            If Not CurrentDr Is Nothing AndAlso UserHasUnlockRight AndAlso CurrentDr.Table.Columns.Contains("SOLDE") Then
                Ts_Unlock.Enabled = Isnull(CurrentDr("SOLDE"), False)
            End If
            ' The navigator appears for the ET_GLOBAL and LG_GLOBALE main tables, compared in
            ' upper case, when a record is current.
            If Not CurrentDr Is Nothing AndAlso Not Pol.TableMain Is Nothing AndAlso {"ET_GLOBAL", "LG_GLOBALE"}.Contains(Pol.TableMain.ToUpper) Then TSNavigator.Visible = True
        End If

        ' Export stays visible unless forbidden, but is usable only in grid view.
        TSExportXls.Visible = ExportForbidden = False
        TSExportXls.Enabled = IsGrid

        ' A single-record view with no record has nothing to delete, whichever branch ran above.
        If Not IsGrid And CurrentDr Is Nothing Then TSDelete.Enabled = False
    End Sub



    Friend Sub TSReinitFilter_Click(sender As Object, e As EventArgs) Handles TSReinitFilter.Click, TsGED_ReinitFilter.Click
        ' Clearing CurrentFilter and Bs.Filter together keeps the filter menu and the bound view
        ' in step. Totals are then recomputed over the unfiltered rows.
        CurrentFilter.Clear()
        Bs.Filter = ""
        CalculatePolygridTotal(Me)
        Refresh()
    End Sub

    Private Sub TSSaveFilter_Click(sender As Object, e As EventArgs) Handles TSSave2Filter.Click, TSSave3Filter.Click
        ' Filters are stored against the grid's Id, so nothing is saved without one. Init's True
        ' flag opens the dialog for saving.
        If Id = "" Then Exit Sub
        Dim Frm As New ParamFilter
        Frm.Init(Me, True)
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub


    Private Sub TSSavedFilters_Click(sender As Object, e As EventArgs) Handles TSSavedFilters.Click
        If Id = "" Then Exit Sub
        Dim Frm As New ParamFilter
        ' False opens the same dialog on the saved filters.
        Frm.Init(Me, False)
        Frm.ShowDialog()
    End Sub


    Private Sub TSNew_Click(sender As Object, e As EventArgs) Handles TSNew.Click
        If Not Txt Is Nothing Then DestroyTxt(Me)
        If NotInsertedRow Then Exit Sub
        ' Clearing DrUnder cancels any pending insert-under row before a normal new row is
        ' started.
        DrUnder = Nothing
        InitNewDatarow(Me)
    End Sub

    Private Sub TSNewUnder_Click(sender As Object, e As EventArgs) Handles TSNewUnder.Click
        If Not Txt Is Nothing Then DestroyTxt(Me)
        If NotInsertedRow Then Exit Sub
        ' Only one insert-under row can be pending. A second click while DrUnder is set does
        ' nothing.
        If DrUnder Is Nothing Then
            DrUnder = GetNewDatarow(Me, Nothing)
            For Each dc As DataColumn In CurrentDt.Columns
                ' Every non-nullable column still DBNull is filled, first with an empty string and
                ' then, if the column type rejects that, with 0. This lets the row be inserted
                ' without a constraint error.
                If dc.AllowDBNull = False And IsDBNull(DrUnder(dc.ColumnName)) Then
                    Try
                        DrUnder(dc.ColumnName) = ""
                    Catch ex As Exception
                        DrUnder(dc.ColumnName) = 0
                    End Try
                End If
            Next
            ' The new row goes just above the current one. If CurrentDr is absent, IndexOf gives
            ' -1 and Math.Max puts it at index 0.
            CurrentDt.Rows.InsertAt(DrUnder, Math.Max(0, CurrentDt.Rows.IndexOf(CurrentDr)))
            GotoCell(Me, 0, -_CurrentCell.Column, False)
        End If
    End Sub

    Friend Sub TSDelete_Click(sender As Object, e As EventArgs) Handles TSDelete.Click
        If NotDeletedRow Then Exit Sub
        ' The same guards as the menu are re-checked here: deletion not forbidden and view not
        ' locked.
        If GlobalPolymorphe.IsSolde(Pol, Pol) Then Exit Sub
        If Not Txt Is Nothing Then DestroyTxt(Me)
        PolyGrid_DeleteRecord(Me)
    End Sub

    Friend Sub TSProperty_Click(sender As Object, e As EventArgs) Handles TSProperty.Click
        If Pols Is Nothing Then Exit Sub
        If Pol Is Nothing Then Exit Sub
        If Not Txt Is Nothing Then DestroyTxt(Me)
        ' True is passed only for the dbo user when the grid is not already in creation mode.
        ' Every other case reloads the structure.
        Pols.InitCreate(Pold.Username = "dbo" AndAlso Not Create)
    End Sub

    Friend Sub TSCut_Click(sender As Object, e As EventArgs) Handles TSCut.Click
        ' Cutting whole rows is refused when row deletion is forbidden.
        If SelectedRows.Count > 0 And NotDeletedRow Then Exit Sub
        If Not CutCopy(True) Then Exit Sub
        ' After a successful copy, a single non-row cut empties the current cell through
        ' ValueValidate. This happens only for a field cell that is neither read-only nor secure.
        If SelectedRows.Count = 0 And CellIsField(Me, CurrentCell) AndAlso Not CurrentCell.ReadOnly AndAlso Not CurrentCell.Secure Then
            GlobalPolymorphe.ValueValidate(Me, DBNull.Value)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when CopySelection ran and succeeded. An open editor, a forbidden
    ''' multi-cell copy and the GED copy path all return False, so TSCut_Click never clears a cell
    ''' after them.
    ''' </summary>
    Private Function CutCopy(Cut As Boolean) As Boolean
        If Not Txt Is Nothing Then
            Return False
        ElseIf ExportForbidden AndAlso If(SelectedCells?.Count, 0) > 1 Then
            PolyMessage("Vous n'avez pas l'autorisation de copier des données à partir de cet endroit", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        ElseIf GedActive Then
            GlobalFunctions._GED.Pg_GedCopy()
            Return False
        Else
            Return CopySelection(Me, Cut)
        End If
    End Function


    Friend Sub TSCopySelection_Click(sender As Object, e As EventArgs) Handles TSCopySelection.Click
        CutCopy(False)
    End Sub
    Private Sub TSPasteData_Click(sender As Object, e As EventArgs) Handles TSPasteData.Click
        If Not Txt Is Nothing Then Exit Sub
        ' When GED is active, paste goes to the GED component instead of the grid.
        If GedActive Then
            GlobalFunctions._GED.Pg_GedPaste()
        Else
            PasteData(Me)
        End If
    End Sub

    Private Sub TSCopyBas_Click(sender As Object, e As EventArgs) Handles TSCopyBas.Click
        If Not IsGrid Then Exit Sub
        ' Copies the current column's value from the row above. For example, with CurrentRowIndex
        ' 3 the value comes from Bs(2). The first row has no row above, so nothing happens.
        Dim i As Integer = CurrentRowIndex - 1
        If i >= 0 Then
            Dim R As DataRow = Bs(i).row
            ' A null value above is written straight into the current row. Otherwise the value
            ' goes through EditCell, or, when an editor is already open, into its text with the
            ' caret placed at the end.
            If IsDBNull(R(CurrentCell.FieldNameWithoutAccodance)) Then
                Try
                    CurrentDr(CurrentCell.FieldNameWithoutAccodance) = DBNull.Value
                Catch

                End Try
            ElseIf Txt Is Nothing Then
                Try
                    EditCell(Me, R(CurrentCell.FieldNameWithoutAccodance))
                Catch
                End Try
            Else
                Try
                    Txt.Text = R(CurrentCell.FieldNameWithoutAccodance)
                    Txt.SelectionStart = Txt.Text.Length
                Catch

                End Try
            End If
        End If
    End Sub


    Friend Sub TSRefresh_Click(sender As Object, e As EventArgs) Handles TSRefresh.Click
        If GedActive Then
            GlobalFunctions._GED.Pg_GedRefresh()
            Exit Sub
        End If
        ' A refresh cancels any pending insert-under row.
        DrUnder = Nothing
        ' With an editor open on a Pcb, the refresh is done by the Pcb's own grid instead.
        If Not Txt Is Nothing AndAlso Not Pcb Is Nothing Then
            Pcb.Pg.TSRefresh_Click(Nothing, Nothing)
            Exit Sub
        ElseIf Not Pol Is Nothing Then
            ' A Pol view reloads all its data in grid view, but only the current record in
            ' single-record view.
            If IsGrid Then
                Pol.RefreshDatas()
            Else
                Pol.RefreshCurrentData(Pol)
            End If
        ElseIf Not PolygridFromAction Is Nothing Then
            Pols.ActionQuery(PolygridFromAction, PolygridFromActionTitle, DefaultBackColorAction)
        ElseIf Not ParentPolyList Is Nothing Then
            ' A search list reruns its SQLSearch into the existing table, with a 30000 value
            ' passed to GetDataQuery. It then recomputes the totals of the list's grid.
            If Not ParentPolyList.SQLSearch Is Nothing Then
                CType(ParentPolyList.Pg.Bs.DataSource, DataTable).Rows.Clear()
                ParentPolyList.Pg.Bs.DataSource = Pold.GetDataQuery(ParentPolyList.SQLSearch, ParentPolyList.Pg.CurrentDt.TableName, False, False, False, ParentPolyList.Pg.CurrentDt, 30000, False, False)
                CalculatePolygridTotal(ParentPolyList.Pg)
            Else
                LoadData(Xml, SQLString, ViewFilter, ViewColumnHeader, ViewRowHeader, 0)
            End If
        Else
            LoadData(Xml, SQLString, ViewFilter, ViewColumnHeader, ViewRowHeader, 0)
        End If
        Refresh()
    End Sub

    Private Sub TSSearch_Click(sender As Object, e As EventArgs) Handles TSSearch.Click
        Dim Frm As New PolySearch
        Frm.LoadData(Me)
        ' The search dialog opens on the current column when there is one.
        If Not CurrentCell Is Nothing Then Frm.CbSearch.SelectedValue = CurrentCell.FieldNameWithoutAccodance
        Frm.Show(Me)
    End Sub

    Private Sub TSFilter_Click(sender As Object, e As EventArgs) Handles TSFilter.Click
        FilterSelectedValues()
    End Sub

    ''' <summary>
    ''' Rebuilds CurrentFilter from the selected cells. Each field gets one SPLIT_FILTER table, with
    ''' one row per selected cell holding the value, an OCCURS of 0 and SELECTED set to True. For
    ''' example, selecting values A and B in one column gives one table with two rows. Without a
    ''' current cell the existing filter is kept.
    ''' </summary>
    Public Sub FilterSelectedValues()
        If CurrentCell Is Nothing Then Exit Sub
        CurrentFilter.Clear()
        For Each C As PolyCell In SelectedCells
            If Not CurrentFilter.Contains(C.FieldNameWithoutAccodance) Then
                Dim DT As New DataTable("SPLIT_FILTER")
                DT.Columns.Add("VALUE")
                DT.Columns.Add("OCCURS", GetType(Integer))
                DT.Columns.Add("SELECTED", GetType(Boolean))
                CurrentFilter.Add(C.FieldNameWithoutAccodance, DT)
            End If
            Dim D2 As DataTable = CurrentFilter(C.FieldNameWithoutAccodance)
            D2.Rows.Add(C.Dr.Item(C.FieldNameWithoutAccodance), 0, True)
        Next
        SetFilter(Me, GetFilter(Me))
    End Sub

    ''' <summary>
    ''' Public counterpart of the reinit-filter menu item, with the same steps.
    ''' </summary>
    Public Sub ReinitFilter()
        CurrentFilter.Clear()
        Bs.Filter = ""
        CalculatePolygridTotal(Me)
        Refresh()
    End Sub

    Private Sub TSMultiSearch_Click(sender As Object, e As EventArgs) Handles TSMultiSearch.Click
        If Not Pol Is Nothing Then
            ' The multi-search list is created once, on first use, and its field search is applied
            ' straight away. Later calls reuse it.
            If Pol.PolySearch Is Nothing Then
                Pol.PolySearch = New PolyList(Me)
                Pol.PolySearch.InitSearch(Pol)
                Pol.PolySearch.Btn_Apply_FieldSearch_Click(Nothing, Nothing)
            End If
            Pols.Search("", False, False)
        End If
    End Sub

    Private Sub TSUndo_Click(sender As Object, e As EventArgs) Handles TSUndo.Click
        If Pol Is Nothing Then Exit Sub
        ' Undo needs a non-empty Undo stack. The Redo stack is created on first use.
        If Pol.Undo Is Nothing OrElse Pol.Undo.Count = 0 Then Exit Sub
        If Not Txt Is Nothing Then DestroyTxt(Me)
        If Pol.Redo Is Nothing Then Pol.Redo = New Stack(Of UndoRedo)()
        Dim UR As UndoRedo = Pol.Undo.Pop
        ' The redo entry records the field's current value before the undone value is written. For
        ' example, if the field holds 5 and the undo entry holds 3, redo receives 5 and the field
        ' becomes 3.
        Dim NewUR As New UndoRedo() With {.Dr = UR.Dr, .FieldName = UR.FieldName, .Value = UR.Dr(UR.FieldName)}
        Pol.Redo.Push(NewUR)
        ' On failure, WriteBack has already taken back the redo entry and returned the undo entry
        ' to its stack.
        If Not WriteBack(UR, Pol.Undo, Pol.Redo) Then Exit Sub
        Try
            Pol.RefreshCurrentData(Pol)
        Catch
        End Try
        ' Under Mono the view's refresh above doesn't repaint its grid: a row other than the current one kept its old value.
        Refresh()
    End Sub

    Private Sub TSRedo_Click(sender As Object, e As EventArgs) Handles TSRedo.Click
        If Pol Is Nothing Then Exit Sub
        If Pol.Redo Is Nothing OrElse Pol.Redo.Count = 0 Then Exit Sub
        If Not Txt Is Nothing Then DestroyTxt(Me)
        Dim UR As UndoRedo = Pol.Redo.Pop
        ' Mirror of undo: the current value goes onto Undo, then the redo value is written and
        ' saved.
        Dim NewUR As New UndoRedo() With {.Dr = UR.Dr, .FieldName = UR.FieldName, .Value = UR.Dr(UR.FieldName)}
        Pol.Undo.Push(NewUR)
        If Not WriteBack(UR, Pol.Redo, Pol.Undo) Then Exit Sub
        Try
            Pol.RefreshCurrentData(Pol)
        Catch
        End Try
        Refresh()
    End Sub

    ' Writes the entry's value back and saves the row. If the write or the save fails, the field is
    ' restored, the entry goes back from Target to Source, the error is shown and False is returned.
    Private Function WriteBack(UR As UndoRedo, Source As Stack(Of UndoRedo), Target As Stack(Of UndoRedo)) As Boolean
        ' OldValue is kept so that a failed write or save leaves the row unchanged.
        Dim OldValue As Object = UR.Dr(UR.FieldName)
        Try
            UR.Dr(UR.FieldName) = UR.Value
            ' A Failed or SaveError response is turned into an exception carrying Pold.LastError,
            ' so both cases take the same restore path.
            If {PolyData.SaveResponse.Failed, PolyData.SaveResponse.SaveError}.Contains(Pold.SaveDataRow(UR.Dr, False, "")) Then Throw New Exception(Pold.LastError)
            Return True
        Catch ex As Exception
            UR.Dr(UR.FieldName) = OldValue
            Target.Pop()
            Source.Push(UR)
            PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function

    Friend Sub TSShowTotal_Click(sender As Object, e As EventArgs) Handles TSShowTotal.Click
        ' Totals are recomputed right after the toggle, so the repaint shows the new state.
        Me.ViewTotal = Not Me.ViewTotal
        CalculatePolygridTotal(Me)
        Refresh()
    End Sub

    Friend Sub TS_Traduction_Click(sender As Object, e As EventArgs) Handles TS_Traduction.Click
        If Create Then Exit Sub
        If Not Txt Is Nothing Then DestroyTxt(Me)
        Dim S As String = ""
        ' This handler needs a current cell. The text to translate is the field name itself,
        ' unless the name contains a brace. In that case it is the current record's value in that
        ' field. An empty result opens no dialog.
        If Not CurrentCell.FieldName.Contains("{") Then
            S = CurrentCell.FieldName
        ElseIf Not CurrentDr Is Nothing Then
            Try
                S = Isnull(CurrentDr(CurrentCell.FieldNameWithoutAccodance), "")
            Catch

            End Try
        End If
        If S <> "" Then
            Dim Frm As New PolyTrad
            Frm.LoadData(S)
            Frm.ShowDialog()
            Frm.Dispose()
        End If
    End Sub
    Friend Sub TSPreviousRecord_Click(sender As Object, e As EventArgs) Handles TSPreviousRecord.Click, TSNextRecord.Click

        ' Faire avancer la sélection d'un enregistrement dans le tableau parent
        If Not Txt Is Nothing Then DestroyTxt(Me)
        If Pol Is Nothing Then Exit Sub
        Dim PG As PolyGrid
        ' The list whose selection is moved is the parent's search list if it has one, otherwise
        ' the parent's grid. With no parent view, it is this view's own search list. After moving,
        ' the search list is validated or the data is reloaded.
        If Not Pol.ParentPolymorphe Is Nothing Then
            If Not Pol.ParentPolymorphe.PolySearch Is Nothing Then
                PG = Pol.ParentPolymorphe.PolySearch.Pg
                Pols.PolySearch = Pol.ParentPolymorphe.PolySearch
                If TestF11F12(sender, PG) Then
                    If sender Is TSPreviousRecord Then
                        PG.SendKey(New KeyEventArgs(Keys.Up))
                    Else
                        PG.SendKey(New KeyEventArgs(Keys.Down))
                    End If
                    Pol.ParentPolymorphe.PolySearch.Valid()
                End If
            Else
                PG = Pol.ParentPolymorphe.Gr
                If TestF11F12(sender, PG) Then
                    If sender Is TSPreviousRecord Then
                        PG.SendKey(New KeyEventArgs(Keys.Up))
                    Else
                        PG.SendKey(New KeyEventArgs(Keys.Down))
                    End If
                    Pol.RefreshDatas()
                End If
            End If
        ElseIf Not Pol.PolySearch Is Nothing Then
            PG = Pol.PolySearch.Pg
            Pols.PolySearch = Pol.PolySearch
            If TestF11F12(sender, PG) Then
                If sender Is TSPreviousRecord Then
                    PG.SendKey(New KeyEventArgs(Keys.Up))
                Else
                    PG.SendKey(New KeyEventArgs(Keys.Down))
                End If
                Pol.PolySearch.Valid()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops previous at the first row and next at the last. For example, with Bs.Count 10, next on
    ''' row 9 returns False. A grid with no current cell returns False too.
    ''' </summary>
    Private Function TestF11F12(sender As Object, p As PolyGrid) As Boolean

        If p.CurrentCell Is Nothing Then Return False
        If p.CurrentCell.Row = 0 And sender Is TSPreviousRecord Then Return False
        If p.CurrentCell.Row = p.Bs.Count - 1 And sender Is TSNextRecord Then Return False
        Return True
    End Function


End Class
