' Implements the PolyGrid user control's event delegates, its menu-click relays, and the
' properties that turn selection zones into values, cells, rows and XML. A selection zone is a
' comma string laid out as first row, first column, last row, last column, then two flags. The
' first flag marks a whole-line selection. Many properties keep their state locally when Pol is
' Nothing and go through Pol otherwise. Setting CurrentCell is the central path. It closes any
' open editor, moves CurrentDr to the bound row or to a new detached row, scrolls, reloads
' dependent data when the row changes, and finally raises EnterCell.
Option Explicit On
Imports SQP = SQPZFunctions.General
Imports APP = SQPZFunctions.Appli
Imports SQPZFunctions


Partial Public Class PolyGrid
    Inherits UserControl

    'FIELDS & PROPERTIES***************************************************************************************************************
    'EVENTS******************************************************************************************************************
    ''' <summary>
    ''' Vérifie si la valeur en cours de saisie satisfait aux conditions de l'appelant
    ''' </summary>
    ''' <param name="NewValue"></param>
    Public Delegate Sub BeforeValueValidateEventHandler(ByVal P As PolyGrid, ByRef NewValue As Object)
    ''' <summary>
    ''' Vérifie si la valeur satisfait au traitement de l'appelant
    ''' </summary>
    ''' <param name="NewValue"></param>
    Public Delegate Sub ValueValidateEventHandler(ByVal P As PolyGrid, ByVal NewValue As Object)

    Public Delegate Sub ColumnHeaderResizeEventHandler()
    Public Delegate Sub DeleteDatarowEventHandler(ByVal P As PolyGrid, ByVal Dr As DataRow)
    ''' <summary>
    ''' DontRefreshCurrentcell is passed ByRef, so a handler can change the raising code's flag.
    ''' </summary>
    Public Delegate Sub DragDropRowEventHandler(ByVal MoveDatarows As List(Of DataRow), ByVal TargetDatarow As DataRow, ByVal TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
    Public Delegate Sub EnterCellEventHandler(ByVal P As PolyGrid, ByVal Pc As PolyCell)
    Public Delegate Sub PolyDoubleClickEventHandler()
    Public Delegate Sub StartEditCellEventHandler()

    ''' <summary>
    ''' The GED delegates carry no arguments, so subscribers have to read state such as CurrentCell
    ''' or CurrentDr themselves; only the rename delegate passes a value.
    ''' </summary>
    Public Delegate Sub GedCopyEventHandler()
    Public Delegate Sub GedPasteEventHandler()
    Public Delegate Sub GedRefreshEventHandler()
    Public Delegate Sub GedCreateDirEventHandler()
    Public Delegate Sub GedOpenExplorerEventHandler()
    Public Delegate Sub GedDeleteEventHandler()
    Public Delegate Sub GedFollowHyperLinkEventHandler()
    Public Delegate Sub GedRenameEventHandler(ByVal NewValue As String)

    'CONTROLS**************************************************************************************************************

#Region "Evènements Controle "
    ''' <summary>
    ''' Each GED menu handler only raises its matching event; the file operations happen in
    ''' subscribers.
    ''' </summary>
    Private Sub TsGED_Copy_Click(sender As Object, e As System.EventArgs) Handles TsGED_Copy.Click
        RaiseEvent GedCopy()
    End Sub
    Private Sub TsGED_Paste_Click(sender As Object, e As EventArgs) Handles TsGED_Paste.Click
        RaiseEvent GedPaste()
    End Sub
    Private Sub TsGED_Refresh_Click(sender As Object, e As EventArgs) Handles TsGED_Refresh.Click
        RaiseEvent GedRefresh()
    End Sub
    Private Sub TSGED_CreateDir_Click(sender As Object, e As EventArgs) Handles TSGED_CreateDir.Click
        RaiseEvent GedCreateDir()
    End Sub
    Private Sub TGED_OpenExplorer_Click(sender As Object, e As EventArgs) Handles TGED_OpenExplorer.Click
        RaiseEvent GedOpenExplorer()
    End Sub
    Private Sub TSCancelText_Click(sender As Object, e As EventArgs) Handles TSCancelText.Click
        ' Cancel hands the editor to DestroyTxt instead of acting on its text here.
        DestroyTxt(Me)
    End Sub
    Private Sub TSCutText_Click(sender As Object, e As EventArgs) Handles TSCutText.Click
        ' Cut, Copy, Paste and Select All act on Txt directly, so they need an edit in progress
        ' (Txt set).
        Txt.Cut()
    End Sub
    Private Sub TSCopyText_Click(sender As Object, e As EventArgs) Handles TSCopyText.Click
        Txt.Copy()
    End Sub
    Private Sub TSPasteText_Click(sender As Object, e As EventArgs) Handles TSPasteText.Click
        Txt.Paste()
        ' The filter is re-run right after pasting, so pasted text in a filter cell applies at
        ' once.
        FilterRefresh()
    End Sub
    Private Sub TSDeleteText_Click(sender As Object, e As EventArgs) Handles TSDeleteText.Click
        Txt.Text = ""
        ' Clearing the text also re-runs the filter with the now-empty text for this column.
        FilterRefresh()
    End Sub
    ''' <summary>
    ''' Acts only when the current cell's row index is -2 or lower. It then records the editor text
    ''' as the criterion for that cell's field and reapplies the whole filter rebuilt by GetFilter.
    ''' </summary>
    Private Sub FilterRefresh()
        If CurrentCell.Row <= -2 Then
            AddFilterElement(Me, CurrentCell.FieldNameWithoutAccodance, Txt.Text)
            SetFilter(Me, GetFilter(Me))
        End If
    End Sub
    Private Sub TSSelectAllText_Click(sender As Object, e As EventArgs) Handles TSSelectAllText.Click
        Txt.SelectAll()
    End Sub
    Private Sub TSRefreshText_Click(sender As Object, e As EventArgs) Handles TSRefreshText.Click
        ' Reuses the main refresh handler with Nothing arguments, so that handler must not rely on
        ' sender or e.
        TSRefresh_Click(Nothing, Nothing)
    End Sub
#End Region

    ''' <summary>
    ''' Without Pol, the locally stored element is returned. With Pol, the "polygrid" or "polyrows"
    ''' child of Pol's document element is returned, chosen by IsGrid, and the result is Nothing
    ''' when Pol has no document.
    ''' </summary>
    Public Property Xml As Xml.XmlElement
        Get
            If Pol Is Nothing Then Return _Xml
            If Pol.Xml Is Nothing Then Return Nothing
            Return Pol.Xml.DocumentElement.SelectSingleNode(If(IsGrid, "polygrid", "polyrows"))
        End Get
        Set(value As Xml.XmlElement)
            If Pol Is Nothing Then
                _Xml = value
                Exit Property
            End If
            If Pol.Xml Is Nothing Then Exit Property
            Dim xmlParent As Xml.XmlElement = Pol.Xml.DocumentElement.SelectSingleNode(If(IsGrid, "polygrid", "polyrows"))
            ' With Pol, the node is swapped inside Pol's document instead of being stored.
            ' XmlNode.ReplaceChild therefore needs the new element to come from that same
            ' document.
            xmlParent.ParentNode.ReplaceChild(value, xmlParent)
        End Set
    End Property

    Public Property SQLString As String
        Get
            Return _SQLString
        End Get
        Set(value As String)
            _SQLString = value
        End Set
    End Property

    Public Property VisibilityFieldName As Boolean
        Get
            Return _VisibilityFieldName
        End Get
        Set(value As Boolean)
            _VisibilityFieldName = value
            ' Changing field-name visibility redraws the control immediately.
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Gathers the bound values of every selected cell. For each zone, the column indices are
    ''' mapped to field names through the row-0 cell of each column. Fields missing from the
    ''' DataTable are dropped and repeats are removed. Values are then read row by row.
    ''' </summary>
    Public Property SelectedValues As Object()
        Get
            If Bs Is Nothing Then Return Nothing
            If Bs.DataSource Is Nothing Then Return Nothing
            If SelectedZones.Count = 0 Then Return Nothing
            Dim myList As New List(Of Object)
            Dim ColumnList As New List(Of String)
            Dim CellRowList As New List(Of String)
            Try
                For Each z As String In SelectedZones
                    If z <> "" Then
                        Dim tZone() As String = z.Split(",")
                        Dim X, X2, Y, Y2 As Integer
                        X = tZone(0)
                        Y = tZone(1)
                        X2 = tZone(2)
                        Y2 = tZone(3)
                        ColumnList.Clear()
                        For I As Integer = Y To Y2
                            Dim s1 As String = GetCellByRowColum(Me, 0, I)?.FieldNameWithoutAccodance
                            ' ColumnList is rebuilt for each zone, while CellRowList below spans
                            ' all zones. This keeps a cell that lies in overlapping zones from
                            ' being returned twice.
                            If Not ColumnList.Contains(s1) AndAlso CType(Bs.DataSource, DataTable).Columns.Contains(s1) Then
                                ColumnList.Add(s1)
                            End If
                        Next
                        For I As Integer = X To X2
                            If I >= 0 Then
                                For J As Integer = 0 To ColumnList.Count - 1
                                    If Not CellRowList.Contains(I & "-" & ColumnList.Item(J)) Then
                                        Try
                                            ' In non-grid mode, every row index reads Bs item 0.
                                            ' Example: zone "2,1,3,2", with columns 1 and 2 bound
                                            ' to A and B, yields A(2), B(2), A(3), B(3).
                                            myList.Add(Bs.Item(If(IsGrid, I, 0))(ColumnList.Item(J)))
                                            CellRowList.Add(I & "-" & ColumnList.Item(J))
                                        Catch ex As Exception
                                            ' A failed read adds Nothing in that position instead
                                            ' of dropping it.
                                            myList.Add(Nothing)
                                        End Try
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
            ' The outer Catch returns whatever was collected before an error occurred.
            Return myList.ToArray()
        End Get
        Set(value As Object())
            If Bs Is Nothing Then Exit Property
            If Bs.DataSource Is Nothing Then Exit Property
            ' Nothing leaves the selection untouched, whereas an empty array clears it.
            If value Is Nothing Then Exit Property
            SelectedZones.Clear()
            For Each Element As String In value
                For P As Integer = 0 To Bs.Count - 1
                    ' Each element is compared with the first column of the rows in Bs. Only the
                    ' first matching row counts, and unmatched elements are ignored.
                    If Bs.Item(P)(0) = Element Then
                        ' Each match becomes a single-cell zone at column 0 with both flags False.
                        ' CurrentCell moves there, so it ends on the row matched by the last
                        ' element.
                        SelectedZones.Add(P & ",0," & P & ",0,False,False")
                        CurrentCell = GetCellByRowColum(Me, P, 0)
                        Exit For
                    End If
                Next
            Next
            Refresh()
        End Set
    End Property
    Public Property SelectedValue As Object
        Get
            If CurrentDr Is Nothing Then Return Nothing
            ' SelectedValue reads and writes column 0 of the current row. The setter does nothing
            ' when there is no current row.
            Return CurrentDr.Item(0)
        End Get
        Set(value As Object)
            If Not CurrentDr Is Nothing Then
                CurrentDr.Item(0) = value
            End If
        End Set
    End Property
    Public ReadOnly Property SelectedCells As List(Of PolyCell)
        Get
            If Bs Is Nothing Then Return Nothing
            If Bs.DataSource Is Nothing Then Return Nothing
            If SelectedZones.Count = 0 Then Return Nothing

            Dim myList As New List(Of PolyCell)

            For Each z As String In SelectedZones
                Dim tZone() As String = z.Split(",")
                Dim X, X2, Y, Y2 As Integer
                X = tZone(0)
                Y = tZone(1)
                X2 = tZone(2)
                Y2 = tZone(3)

                ' A whole-line zone is widened to start at column 0. The flag test is
                ' case-insensitive here, unlike in SelectedRows.
                If tZone.Length > 4 AndAlso (tZone(4).ToUpper = "TRUE") Then
                    'Ligne Entière
                    Y = 0
                End If

                For I As Integer = X To X2
                    ' The test is on the zone's first row X, not on I, so a zone starting at a
                    ' negative row contributes no cells. Overlapping zones are not deduplicated.
                    If X >= 0 Then
                        For J As Integer = Y To Y2
                            myList.Add(GetCellByRowColum(Me, I, J))
                        Next
                    End If
                Next
            Next

            Return myList
        End Get
    End Property

    Public ReadOnly Property SelectedXlmElements As Xml.XmlElement()
        Get
            Dim XmlList As New ArrayList()
            For Each Z As String In SelectedZones
                ' Despite the variable names, the loops run rows over fields 0 to 2 and columns
                ' over fields 1 to 3, the same zone layout used elsewhere.
                Dim X As Integer = Z.Split(",")(0)
                Dim X2 As Integer = Z.Split(",")(1)
                Dim Y As Integer = Z.Split(",")(2)
                Dim Y2 As Integer = Z.Split(",")(3)
                For I As Integer = X To Y
                    For J As Integer = X2 To Y2
                        Try
                            XmlList.Add(GetCellByRowColum(Me, I, J).Xml)
                        Catch
                        End Try
                    Next
                Next
            Next
            ' The untyped ArrayList is converted to a typed XmlElement array for callers.
            Return XmlList.ToArray(GetType(Xml.XmlElement))
        End Get
    End Property
    Public Property ParentPolyList As PolyList
        Get
            Return _ParentPolyList
        End Get
        Set(value As PolyList)
            _ParentPolyList = value
            If Not _ParentPolyList Is Nothing Then
                ' IsGrid is set before ViewRowHeader because IsGrid's setter turns the row header
                ' on, and the next line must override it.
                IsGrid = True
                ViewRowHeader = False
                SelectionMode = PolyGridSelectionMode.RowSelect
                IsReadOnly = True
                NotInsertedRow = True
                NotDeletedRow = True
                ' Assigning Nothing leaves the list-style settings in place; they are applied only
                ' when a parent list is set.
                Me.ContextMenuStrip = Nothing
            End If
        End Set
    End Property
    Public Property ParentPolyCombo As PolyCombo
        Get
            Return _ParentPolyCombo
        End Get
        Set(value As PolyCombo)
            _ParentPolyCombo = value
        End Set
    End Property

    Public Property IsActionQuery As Boolean
        Get
            Return _IsActionQuery
        End Get
        Set(value As Boolean)
            _IsActionQuery = value
        End Set
    End Property

    Public Property IsComboBox As Boolean
        Get
            Return _IsComboBox
        End Get
        Set(value As Boolean)
            _IsComboBox = value
            ' The menu removal, colour, IsGrid and XML reset only run when True is assigned.
            If value = True Then
                Me.ContextMenuStrip = Nothing
                Me.BackColor = Color.FromKnownColor(KnownColor.Window)
                ' Through IsGrid's setter, this also hides the row header, filter row and column
                ' header.
                IsGrid = False
                ' When Pol exists, the Xml setter swaps this combo template into Pol's document
                ' instead of storing it locally.
                Xml = SQP.GetXmlElementFromXElement(APP.App.Xelt("xComboBox"))
            End If
        End Set
    End Property

    <ComponentModel.Category("Appearance")>
    <ComponentModel.Description("Grille de données ou Simple")>
    Public Overridable Property IsGrid As Boolean
        Get
            Return _Isgrid
        End Get
        Set(value As Boolean)
            ' The three header and filter flags follow IsGrid, so any individual View setting must
            ' be assigned after IsGrid.
            _Isgrid = value
            ViewRowHeader = value
            ViewFilter = value
            ViewColumnHeader = value
        End Set
    End Property

    Public Property CurrentDr As DataRow
        Get
            ' The current row is held locally only when Pol is Nothing; otherwise it is read from
            ' and written to Pol.
            If Pol Is Nothing Then Return _CurrentDr
            Return Pol.CurrentDr
        End Get
        Set(value As DataRow)
            If Pol Is Nothing Then
                _CurrentDr = value
            Else
                Pol.CurrentDr = value
            End If
        End Set
    End Property
    Public ReadOnly Property CurrentRowIndex As Integer
        Get
            ' Returns -1 when no cell is current. Header or filter cells give their own negative
            ' row values.
            If CurrentCell Is Nothing Then Return -1
            Return CurrentCell.Row
        End Get
    End Property

    Public ReadOnly Property SelectedRows As List(Of DataRow)
        Get
            ' A non-empty BoxSelectedDatarow takes precedence and is returned as the same list
            ' object, not a copy.
            If BoxSelectedDatarow.Count > 0 Then Return BoxSelectedDatarow
            Dim myList As New List(Of DataRow)
            For Each z As String In SelectedZones
                Dim tZone() As String = z.Split(",")
                Dim J As Short = 0
                ' Only whole-line zones contribute. The flag must be exactly "True", and rows
                ' beyond Bs.Count are skipped.
                If tZone(4) = "True" Then
                    'Ligne Entière
                    Dim X As Integer = tZone(0)
                    Dim X2 As Integer = tZone(2)
                    For I As Integer = X To X2
Retry:
                        Try
                            If Bs.Count > I Then myList.Add(CType(Bs.Item(I), DataRowView).Row)
                        Catch ex As Exception
                            J += 1
                            ' J counts failures for the whole zone, not per row. After four
                            ' retries in total, any row that fails is skipped.
                            If J < 5 Then GoTo Retry
                        End Try
                    Next
                End If
            Next
            Return myList
        End Get
    End Property
    Public ReadOnly Property SelectedRowsByCell As List(Of DataRow)
        Get
            ' Rows are collected for any zone, whatever its columns or flags, and duplicates are
            ' removed. Negative or failing indices are swallowed by the Catch.
            Dim myList As New List(Of DataRow)
            For Each z As String In SelectedZones
                Dim tZone() As String = z.Split(",")
                Dim X, X2 As Integer
                X = tZone(0)
                X2 = tZone(2)
                Dim d As DataRow
                For I As Integer = X To X2
                    Try
                        If Bs.Count > I Then
                            d = CType(Bs.Item(I), DataRowView).Row
                            If Not myList.Contains(d) Then myList.Add(d)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
            Return myList
        End Get
    End Property
    Public Property CurrentCell As PolyCell
        Get
            Return _CurrentCell
        End Get
        Set(value As PolyCell)
            ' Moving to a different cell discards an open editor first.
            If value IsNot CurrentCell AndAlso Txt IsNot Nothing Then DestroyTxt(Me)
            ' The status alert is cleared only when the row actually changes and the current
            ' cell's P has a Pol.
            If CurrentCell IsNot Nothing Then If CurrentCell.P IsNot Nothing Then If CurrentCell.P.Pol IsNot Nothing AndAlso (CurrentCell IsNot Nothing And value IsNot Nothing) AndAlso value.Row <> CurrentCell.Row Then PolyStatusAlert("")
            Dim LoadData As Boolean = False
            ' LoadData is decided before _CurrentCell changes. It is True for the first cell
            ' assigned, or in grid mode for a change of row. In single mode, a new row never
            ' triggers a reload.
            If Pol IsNot Nothing And value IsNot Nothing Then
                If _CurrentCell Is Nothing Then
                    LoadData = True
                ElseIf IsGrid And CurrentCell.Row <> value.Row Then
                    LoadData = True
                End If
            End If
            If IsGrid And value IsNot Nothing Then
                If value.Row >= 0 Then
                    Dim J As Short = 1
Retry:
                    Try
                        ' A row equal to Bs.Count is the new-row line after the last bound row. An
                        ' existing Detached CurrentDr is reused, so returning to this line keeps
                        ' its pending values; otherwise GetNewDatarow creates one.
                        If Bs.Count = value.Row Then 'NewRow
                            If CurrentDr Is Nothing OrElse
                             CurrentDr.RowState <> DataRowState.Detached Then
                                CurrentDr = GetNewDatarow(Me, Nothing)
                            End If
                            If VSVisible Then
                                ' The header heights and the heights of the rows from Vs.Value
                                ' onward are summed. Example: with DefaultRowHeight 20, both
                                ' headers shown, rows of 20, no Hs and a Height of 200, an eighth
                                ' row gives 40+160+20 = 220 > 200. The view then scrolls to the
                                ' end and the cell is placed under the headers.
                                Dim TotalHeight As Integer = If(ViewFilter, DefaultRowHeight, 0) + If(ViewColumnHeader, DefaultRowHeight, 0)
                                For I As Integer = Vs.Value To Bs.Count - 1
                                    TotalHeight += GetRowHeight(Me, CType(Bs.Item(I), DataRowView).Row, GlobalPolymorphe.DrawRowType.DrawCell, -1)

                                    If TotalHeight + If(HSVisible, Hs.Height, 0) + DefaultRowHeight > Me.Height Then
                                        Vs.Value = Vs.Maximum
                                        value.Top = If(ViewFilter, DefaultRowHeight, 0) + If(ViewColumnHeader, DefaultRowHeight, 0)
                                        Exit For
                                    End If
                                Next
                            End If
                            ' Scrolls left when the target column lies before the first visible
                            ' column.
                            If HSVisible AndAlso Hs.Value > value.Column Then Hs.Value = value.Column
                        Else
                            ' Out-of-range rows are clamped to the last bound row. A failed lookup
                            ' leaves CurrentDr as Nothing.
                            If value.Row > Bs.Count - 1 Then value.Row = Bs.Count - 1
                            Try
                                CurrentDr = CType(Bs.Item(value.Row), DataRowView).Row
                            Catch ex As Exception
                                CurrentDr = Nothing
                            End Try
                        End If
                    Catch ex As Exception
                        ' Exceptions from the block above are retried up to 20 times before the
                        ' step is abandoned.
                        If J > 20 Then Exit Try
                        J += 1
                        GoTo Retry
                    End Try
                    If Pl IsNot Nothing Then Pl.Pp.SelectCurrentTask(CurrentDr)
                End If
            Else
                ' Outside grid mode, or when the value is Nothing, the first bound row becomes
                ' current if none is. In grid mode, a negative row leaves CurrentDr unchanged.
                If CurrentDr Is Nothing And Bs IsNot Nothing AndAlso Bs.Count > 0 Then CurrentDr = CType(Bs.Item(0), DataRowView).Row
            End If
            _CurrentCell = value
            ' Clearing the current cell also clears the selection.
            If CurrentCell Is Nothing Then SelectedZones.Clear()
            ' After a row change, the attached data and menu are reloaded. ElNav is loaded only
            ' for the two named tables, using ID or ID_ET. Every detached child is then refreshed.
            If LoadData Then
                Pol.LoadDataAttachPolymorphe(Nothing)
                Pol.RefreshCPmnu()
                If ElNav IsNot Nothing And CurrentDr IsNot Nothing Then
                    If {"ET_GLOBAL", "LG_GLOBALE"}.Contains(Pol.TableMain) Then
                        ElNav.LoadData(CurrentDr(If(Pol.TableMain = "ET_GLOBAL", "ID", "ID_ET")))
                    End If
                End If
                If Pol.ChildDetachPolymorphe IsNot Nothing Then
                    For Each C As Polymorphe In Pol.ChildDetachPolymorphe
                        C.RefreshDatas()
                    Next
                End If

            End If
            ' The shared GED view reloads on every assignment, unless this grid is itself a GED
            ' grid.
            If GlobalFunctions._GED IsNot Nothing And Not GED Then GlobalFunctions._GED.LoadData(True)
            If _GED2 IsNot Nothing And Pol IsNot Nothing Then
                _GED2.LoadUrl(GetPathGEDAndCreateDirectory(Me, False), False)
            End If
            ' EnterCell is raised last, after all reloads, even when the cell is unchanged or
            ' Nothing.
            RaiseEvent EnterCell(Me, _CurrentCell)
        End Set
    End Property

    Private Sub TSPrint_Click(sender As Object, e As EventArgs) Handles TSPrint.Click
        If PDoc Is Nothing Then PDoc = New Printing.PrintDocument
        PDoc.DefaultPageSettings.Landscape = True
        ' The dock is released so the size below sticks. The control is sized to the landscape
        ' page, whose width is the paper height, less 40. Fill is restored afterwards whatever the
        ' previous dock was.
        Me.Dock = DockStyle.None
        Me.Width = PDoc.DefaultPageSettings.PaperSize.Height - 40
        Me.Height = PDoc.DefaultPageSettings.PaperSize.Width
        Dim prB As New PrintDialog With {.Document = PDoc}
        If prB.ShowDialog() = DialogResult.OK Then
            PDoc.Print()
        End If
        prB.Dispose()
        Me.Dock = DockStyle.Fill
    End Sub

    Private Sub PDoc_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        ' The grid is drawn 20 right and 40 down, leaving room for the title. The transform is
        ' reset first so the title is drawn at page coordinates 20,20. HasMorePages is never set,
        ' so one page prints.
        e.Graphics.TranslateTransform(20, 40)
        RefreshPolyGrid(Me, e.Graphics, True, 0F, 0F, 1F, 1F)
        e.Graphics.ResetTransform()
        Using f As New Font("Arial", 12, FontStyle.Bold), b As New SolidBrush(Color.Black)
            e.Graphics.DrawString(APP.App.Traduction("Edition de ") + Id + ", le " & Now.ToString("dd/MM/yy HH:mm") & ", par " + SQP.Pold.Username,
                                  f, b, New PointF(20, 20))
        End Using
    End Sub

    Public ReadOnly Property IsEdit As Boolean
        Get
            ' Editing is in progress exactly when the Txt editor exists.
            Return Not Txt Is Nothing
        End Get
    End Property

    Public Property SimpleMenu As Boolean
        Get
            Return _SimpleMenu
        End Get
        Set(value As Boolean)
            _SimpleMenu = value
            ' The nine record and edit items are hidden when True and shown again when False.
            TSNew.Visible = Not value
            TSDelete.Visible = Not value
            TSCopyBas.Visible = Not value
            TSUndo.Visible = Not value
            TSRedo.Visible = Not value
            TSPreviousRecord.Visible = Not value
            TSNextRecord.Visible = Not value
            TSTab.Visible = Not value
            TS_Traduction.Visible = Not value
        End Set
    End Property

    Public Property HSVisible As Boolean
        Get
            Return _HsVisible
        End Get
        Set(value As Boolean)
            ' The flag is kept beside the bar's own Visible state. CurrentCell's scroll logic
            ' reads the flag.
            _HsVisible = value
            Hs.Visible = value
        End Set
    End Property

    Public Property VSVisible As Boolean
        Get
            Return _VsVisible
        End Get
        Set(value As Boolean)
            _VsVisible = value
            Vs.Visible = value
        End Set
    End Property

    Public Property FixedHeightLine As Single
        Get
            ' Returns -1 when there is no Pol or the XML value is missing or not numeric. Callers
            ' treat a negative value as unset.
            If Pol Is Nothing Then Return -1
            Dim STm As String = Pol.GetElement("polygrid/head/fixedheightline", "")
            If IsNumeric(STm) Then
                Return STm
            Else
                Return -1
            End If
        End Get
        Set(value As Single)
            ' The setter writes through SetElement without checking Pol.
            SetElement("polygrid/head/fixedheightline", "", value)
        End Set
    End Property

    Public Property MaxHeightLine As Single
        Get
            ' Uses the same -1 convention as FixedHeightLine, read from the maxheightline node.
            If Pol Is Nothing Then Return -1
            Dim STm As String = Pol.GetElement("polygrid/head/maxheightline", "")
            If IsNumeric(STm) Then
                Return STm
            Else
                Return -1
            End If
        End Get
        Set(value As Single)
            SetElement("polygrid/head/maxheightline", "", value)
        End Set
    End Property

    Public Property GED As Boolean
        Get
            Return _Ged
        End Get
        Set(value As Boolean)
            _Ged = value
            ' Setting True switches to the GED context menu. Setting False does not restore the
            ' previous menu.
            If _Ged Then

                Me.ContextMenuStrip = Cmnu_GED
            End If
        End Set
    End Property

End Class
