' Maps pixel points and row/column pairs to PolyCell objects for a PolyGrid, and keeps its
' selection zones. It also creates blank rows, collects context rows, and applies sort and filter
' strings to Bs. A selection zone is a string "startRow,startCol,endRow,endCol,IsSelected,False"
' held in SelectedZones: BuildSelectedCells and AddSelectedZones write these strings and
' CellIsSelected reads them. Row index -2 is the filter row, -1 the column title row and -3 means
' no row was hit. Index Bs.Count is the slot after the last row, where a detached CurrentDr lives.
' In grid mode rows stack vertically from Vs.Value; otherwise each PolyCellStructure carries its
' own Top, Left and RowIndex.
Imports System.ComponentModel
Imports System.Net.WebRequestMethods
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Design
Imports System.Xml
Imports SQPZFunctions.General
Imports SQPZFunctions.Polymorphe
Imports SQPZFunctions.Traduction
Imports Sequoia_PX_NET.GlobalFunctions

Partial Public Module GlobalPolymorphe

#Region "Permet de detecter si une cellule est selectionner"
    ''' <summary>
    ''' Tests the zones in order and lets the first zone that decides give the answer; returns False
    ''' when there is no current cell or no zone matches.
    ''' </summary>
    Public Function CellIsSelected(P As PolyGrid, RowIndex As Integer, ColumnIndex As Integer) As Boolean

        If P.CurrentCell Is Nothing Then Return False
        For Each Z As String In P.SelectedZones

            Dim Splited() As String = Z.Split(CChar(","))

            ' In Create grid mode only the column span is checked. The first zone covering the
            ' column returns True when the current cell and the asked row are both the title row
            ' (-1) or both data rows, and returns False otherwise without looking at later zones.
            If P.Create And P.IsGrid Then
                If (CInt(Splited(1)) <= ColumnIndex) And (CInt(Splited(3)) >= ColumnIndex) Then
                    If (P.CurrentCell.Row = -1) And (RowIndex = -1) Then Return True
                    If (P.CurrentCell.Row > -1) And (RowIndex > -1) Then Return True
                    Return False
                End If
            End If

            ' Plain rectangle test: zone "2,1,4,3" covers row 3, column 2 but not row 5.
            If (CInt(Splited(0)) <= RowIndex) And (CInt(Splited(1)) <= ColumnIndex) And (CInt(Splited(2)) >= RowIndex) And (CInt(Splited(3)) >= ColumnIndex) Then Return True
            ' With RowSelect, any data row inside the zone's row range counts whatever its column.
            If (CInt(Splited(0)) <= RowIndex) And (CInt(Splited(2)) >= RowIndex) And P.SelectionMode = PolyGridSelectionMode.RowSelect And RowIndex >= 0 Then Return True
        Next
        Return False
    End Function
#End Region
#Region "  Permet de retourner une cellule sur son nom "
    ''' <summary>
    ''' Returns the first column whose FieldName equals the argument, or Nothing when none does.
    ''' </summary>
    Public Function GetPolyCellStructureByName(P As PolyGrid, FieldName As String) As PolyCellStructure

        For Each C As PolyCellStructure In P.Columns
            If C.FieldName = FieldName Then Return C
        Next

        Return Nothing
    End Function
#End Region
#Region "Retourne une cellule par rapport à sa position"
    ''' <summary>
    ''' Hit-tests a point into a PolyCell. Returns Nothing when no column is hit, when Hs.Value is
    ''' past the last column, or when any step throws.
    ''' </summary>
    Public Function GetCellByPosition(P As PolyGrid, x As Integer, y As Integer) As PolyCell
        Try
            If P.Columns.Count = 0 Then Return Nothing

            If P.Hs.Value >= P.Columns.Count Then Return Nothing
            Dim Rw As Integer = -3
            Dim Cl As Integer = -3
            Dim Left As Single
            Dim Width As Single
            Dim Top As Single
            Dim Height As Single
            Dim Dr As DataRow = Nothing


            ' Points over the row header map to column 0, while the row is still resolved from y
            ' below.
            If (P.ViewRowHeader And x <= DefaultRowHeaderWidth) Then
                Cl = 0
            Else
                Dim TmpX As Integer = x
                ' Moves x into column space by removing the header width and adding the Left of
                ' the column at index Hs.Value. With a 20 px header and that column at Left 150, x
                ' = 50 becomes 180.
                x = CInt(TmpX - If(P.ViewRowHeader = False, 0, DefaultRowHeaderWidth) + P.Columns(P.Hs.Value).Left)

                For i = 0 To P.Columns.Count - 1
                    If P.IsGrid = True Then
                        If (P.Columns(i).Left <= x) And (P.Columns(i).Left + P.Columns(i).Width >= x) Then
                            Cl = i
                            Left = P.Columns(i).Left
                            Width = P.Columns(i).Width
                            Exit For
                        End If
                    Else
                        With P.Columns(i)
                            ' In non-grid mode a structure matches when it spans x and starts at
                            ' or above y. Its bottom comes from GetRowHeight for its own RowIndex,
                            ' and its RowIndex becomes the row.
                            If (.Left <= x) And (.Left + .Width >= x) And (.Top <= y) Then
                                Dim rh As Integer = GetRowHeight(P, P.CurrentDr, DrawRowType.DrawCell, CShort(.RowIndex))
                                If (.Top + rh >= y) Then
                                    Cl = .ColumnIndex
                                    Rw = .RowIndex
                                    Left = .Left
                                    Width = .Width
                                    Top = .Top
                                    Height = .Height
                                    Exit For
                                End If
                            End If
                        End With
                    End If

                Next
            End If

            ' Grid bands are stacked from Top = 0: the filter row (-2), then the title row (-1),
            ' then data rows from Vs.Value. Each band that is not hit adds its height to Top, so
            ' Top ends as the hit band's top.
            If P.IsGrid Then
                If P.ViewFilter Then
                    Height = GetRowHeight(P, Nothing, DrawRowType.DrawFilter)
                    If Top <= y And Top + Height >= y Then
                        Rw = -2
                    Else
                        Top += Height
                    End If
                End If

                ' The Rw = -3 guard skips the title test once the filter row has been hit.
                If P.ViewColumnHeader And Rw = -3 Then
                    Height = GetRowHeight(P, Nothing, DrawRowType.DrawColumnTitle)
                    If Top <= y And Top + Height >= y Then
                        Rw = -1
                    Else
                        Top += Height
                    End If
                End If

                If Rw = -3 Then

                    ' A failure while reading rows ends the scan quietly, leaving Rw at -3 unless
                    ' a row was already matched.
                    Try
                        For Ro As Integer = P.Vs.Value To P.Bs.Count - 1

                            Dr = DirectCast(P.Bs(Ro), DataRowView).Row

                            Height = GetRowHeight(P, Dr, DrawRowType.DrawCell)
                            ' Gestion des decalages de ligne relative aux group des colonnes
                            If Dr.Table.Columns.Contains("____GROUP__DECAL") Then Height = CSng(Height + Isnull(Dr("____GROUP__DECAL"), 0))


                            If (Top <= y) And (Top + Height >= y) Then
                                Rw = Ro
                                Exit For
                            End If
                            Top += Height
                        Next
                    Catch
                    End Try


                    ' A point in the DefaultRowHeight * Zoom band below the last data row maps to
                    ' row Bs.Count, unless NotInsertedRow is set.
                    If Rw = -3 And Top <= y And Top + DefaultRowHeight * P.Zoom >= y And P.NotInsertedRow = False Then
                        Rw = P.Bs.Count
                    End If
                End If
            Else
                ' Non-grid layouts show a single row, which GetDrByRowIndex returns as CurrentDr.
                Dr = GetDrByRowIndex(P, 0)
            End If

            ' A cell needs a resolved row (filter, title or data) and a column index of 0 or more.
            If Rw > -3 And Cl > -1 Then
                Return New PolyCell(P, Rw, Cl, Dr, Left, Width, Top, Height)
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region
#Region "Retourne une cellule par rapport à sa position"
    ''' <summary>
    ''' Computes the pixel bounds of a known row and column, the reverse of GetCellByPosition.
    ''' Returns Nothing for a column past the last one or on any error.
    ''' </summary>
    Public Function GetCellByRowColum(P As PolyGrid, Row As Integer, Column As Integer) As PolyCell
        Try
            Dim Left As Single
            Dim CWidth As Single
            Dim Top As Single
            Dim Height As Single
            Dim Dr As DataRow

            If P.Columns.Count = 0 Then Return Nothing

            If P.Columns.Count - 1 < Column Then Return Nothing
            If P.IsGrid Then
                Dim i As Integer = 0
                ' Reading Bs.Count is retried when it throws. After 32 failures the loop gives up
                ' and continues without the check.
                Do
                    Try
                        If P.Bs.Count < Row Then Return Nothing
                        Exit Do
                    Catch ex As Exception
                        i += 1
                        If i = 32 Then Exit Do
                    End Try
                Loop
            End If

            If P.IsGrid Then
                Left = P.Columns(Column).Left
                CWidth = P.Columns(Column).Width
                ' The filter row sits at Top 0, and the title row sits below the filter row when
                ' it is shown.
                If Row = -2 Then
                    Top = 0
                    Height = GetRowHeight(P, Nothing, DrawRowType.DrawFilter)
                End If
                If Row = -1 Then
                    If P.ViewFilter Then Top += GetRowHeight(P, Nothing, DrawRowType.DrawFilter)

                    Height = GetRowHeight(P, Nothing, DrawRowType.DrawColumnTitle)
                End If
                If Row >= 0 Then
                    If P.ViewFilter Then Top += GetRowHeight(P, Nothing, DrawRowType.DrawFilter)
                    If P.ViewColumnHeader Then Top += GetRowHeight(P, Nothing, DrawRowType.DrawColumnTitle)
                    ' Row 0 keeps Top just below the header bands and takes the first row's
                    ' height.
                    If (Row = 0) And (P.Bs.Count > 0) Then
                        Height = GetRowHeight(P, DirectCast(P.Bs(0), DataRowView).Row, DrawRowType.DrawCell)
                    Else
                        ' For other rows, Top sums the heights of rows from Vs.Value to Row - 1.
                        ' Rows past the end count DefaultRowHeight, and the sum stops once it
                        ' passes the control height. If Row is below Vs.Value, nothing is added.
                        For y As Integer = P.Vs.Value To Row - 1
                            If P.Bs.Count > y Then
                                Height = GetRowHeight(P, DirectCast(P.Bs(y), DataRowView).Row, DrawRowType.DrawCell)
                                Top += Height
                            Else
                                Top += DefaultRowHeight
                            End If

                            If Top > P.Height Then Exit For
                        Next

                        ' The slot at index Bs.Count has no bound row, so it gets
                        ' DefaultRowHeight.
                        If P.Bs.Count = Row Then
                            Height = DefaultRowHeight
                        Else
                            Height = GetRowHeight(P, DirectCast(P.Bs(Row), DataRowView).Row, DrawRowType.DrawCell)
                        End If


                    End If
                End If
            Else
                ' In non-grid mode the bounds come from the structure whose RowIndex and
                ' ColumnIndex both match. If none matches, Left, Top and CWidth stay 0.
                For Each C As PolyCellStructure In P.Columns
                    If (C.RowIndex = Row) And (C.ColumnIndex = Column) Then
                        Row = C.RowIndex
                        Column = C.ColumnIndex
                        Left = C.Left
                        Top = C.Top
                        CWidth = C.Width
                        Height = C.Height
                        Exit For
                    End If
                Next
            End If

            ' A height still at zero, such as an unmatched non-grid cell, falls back to
            ' DefaultRowHeight.
            If (Height = 0) Then Height = DefaultRowHeight
            If Row > -3 And Column > -1 Then
                Dr = GetDrByRowIndex(P, Row)
                Return New PolyCell(P, Row, Column, Dr, Left, CWidth, Top, Height)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Without a Polymorphe, returns only the optional Dr when it is given, else an empty list.
    ''' </summary>
    Public Function GetRDatas(P As Polymorphe, Optional Dr As DataRow = Nothing) As List(Of DataRow)
        Dim List As New List(Of DataRow)

        If P Is Nothing Then
            If Dr IsNot Nothing Then List.Add(Dr)
            Return List
        End If

        LoadReplaceDatas(List, P)
        Return List

    End Function
    ''' <summary>
    ''' Appends Pol's rows and then recurses into ParentPolymorphe, so the list runs from the
    ''' innermost form out to the outermost. The walk stops at a Nothing parent.
    ''' </summary>
    Public Sub LoadReplaceDatas(rDatas As List(Of DataRow), Pol As Polymorphe)

        Try

            If Pol IsNot Nothing Then
                If Pol.CurrentPolyGrid IsNot Nothing Then
                    ' Nothing converts to False here. The multi-row path is used only when the
                    ' current grid is in grid mode and more than one row is selected by cell.
                    Dim Z As Boolean = If(Pol.CurrentPolyGrid?.SelectedRowsByCell?.Count > 1, True, Nothing)
                    Z = If(Pol.CurrentPolyGrid.IsGrid, Z, False)
                    If (Z = True) Then
                        For Each R As DataRow In Pol.CurrentPolyGrid.SelectedRowsByCell
                            rDatas.Add(R)
                        Next
                    Else
                        If Pol.CurrentDr IsNot Nothing Then rDatas.Add(Pol.CurrentDr)
                    End If
                ElseIf Pol.CurrentDr IsNot Nothing Then
                    rDatas.Add(Pol.CurrentDr)
                End If

                LoadReplaceDatas(rDatas, Pol.ParentPolymorphe)
            End If
        Catch ex As Exception
            ' On an error the current row is still added and the walk goes on to the parent.
            If Pol.CurrentDr IsNot Nothing Then rDatas.Add(Pol.CurrentDr)
            LoadReplaceDatas(rDatas, Pol.ParentPolymorphe)
        End Try

    End Sub
#Region "Creation d'une ligne vide"
    ''' <summary>
    ''' Enters new-row entry. It moves the current cell to the Bs.Count slot in grid mode, or to the
    ''' first cell otherwise. It then rebuilds the selection, sets a blank row as CurrentDr and
    ''' reloads the attached Polymorphe.
    ''' </summary>
    Public Sub InitNewDatarow(P As PolyGrid)

        ' A child form whose parent has no current row gets no new row.
        If Not P.Pol Is Nothing AndAlso Not P.Pol.ParentPolymorphe Is Nothing AndAlso P.Pol.ParentPolymorphe.CurrentDr Is Nothing Then Exit Sub
        ' Pour eviter que la premiere ligne soit selectionnée et preselectionner dans le cas des polycombobox
        If P.IsGrid Then
            ' StopRedraw stays set while the paint state and current cell are rebuilt, and is
            ' cleared before the later Refresh.
            P.StopRedraw = True
            P.Hs.Value = 0
            PolyGridInitPaint(P)
            P.CurrentCell = GetCellByRowColum(P, P.Bs.Count, 0)
            P.StopRedraw = False
        Else
            P.Vs.Value = 0
            P.CurrentCell = GetCellByRowColum(P, 0, 0)
            If P.CurrentCell.ReadOnly Then GotoCell(P, 0, 1, False)
        End If

        BuildSelectedZoneByCurrentCell(P)
        P.Refresh()
        P.CurrentDr = GetNewDatarow(P, Nothing)

        If Not (P.Pol Is Nothing) Then
            P.Pol.LoadDataAttachPolymorphe(Nothing)
            P.Pol.Refresh()
            P.Pol.RefreshCPmnu()
        End If
    End Sub
#End Region
#Region "Creation d'une nouvel ligne"

    ''' <summary>
    ''' Uses the first child of the owning Polymorphe's Xml when there is an owner, else the grid's
    ''' own Xml. It passes the parent's current row, Link and the GetRDatas context to
    ''' PolymorpheFunctions.GetNewDataRow.
    ''' </summary>
    Public Function GetNewDatarow(P As PolyGrid, Optional BaseCopy As DataRow = Nothing) As DataRow
        Dim Element As XmlElement = Nothing

        If Not P.Pol Is Nothing Then
            Element = DirectCast(P.Pol.Xml.ChildNodes(0), XmlElement)
        Else
            Element = P.Xml
        End If

        Return PolymorpheFunctions.GetNewDataRow(P.CurrentDt, Element, BaseCopy, P?.Pol?.ParentPolymorphe?.CurrentDr, P?.Pol?.Link, GetRDatas(P.Pol))
    End Function

#End Region

#Region "Retourne la GetDrByRowIndex d'une ligne"
    ''' <summary>
    ''' Negative indexes and indexes above Bs.Count give Nothing. Index Bs.Count gives CurrentDr
    ''' only while that row is Detached. Non-grid mode always gives CurrentDr.
    ''' </summary>
    Public Function GetDrByRowIndex(P As PolyGrid, RowIndex As Integer) As DataRow
        If P.IsGrid Then
            Dim i As Int16 = 1
            Do
                Try
                    If (RowIndex < 0) Or (RowIndex > P.Bs.Count) Then Return Nothing

                    If RowIndex = P.Bs.Count Then
                        If P.CurrentDr Is Nothing Then Return Nothing

                        If P.CurrentDr.RowState = DataRowState.Detached Then Return P.CurrentDr

                        Return Nothing
                    End If

                    Return DirectCast(P.Bs(RowIndex), DataRowView).Row
                Catch ex As Exception
                    ' Each failed read is retried, with 21 attempts in all before Nothing is
                    ' returned.
                    If i > 20 Then Return Nothing
                    i += CShort(1)
                End Try
            Loop
        Else
            Try
                Return P.CurrentDr
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function
#End Region
#Region "Retourne une cellule par rapport a sa position"
    ''' <summary>
    ''' Returns the layout structure of the cell under the point, or Nothing when no cell is hit.
    ''' </summary>
    Public Function GetPolyCellStructureByPosition(P As PolyGrid, x As Integer, y As Integer) As PolyCellStructure
        Dim Cell As PolyCell = GetCellByPosition(P, x, y)

        If Cell Is Nothing Then Return Nothing

        Return Cell.PolyStructure
    End Function
#End Region
#Region "Retourne la position Y du debut d'une ligne par rapport a sa position"
    ''' <summary>
    ''' Grid rows have no per-cell Top, so grid mode returns 0. Otherwise returns the Top of the
    ''' first structure whose vertical span holds y, or -1.
    ''' </summary>
    Public Function GetTopOfCell(P As PolyGrid, y As Integer) As Single
        If P.IsGrid Then Return 0

        For i As Integer = 0 To P.Columns.Count - 1
            If (P.Columns(i).Top <= y) And (P.Columns(i).Top + P.Columns(i).Height >= y) Then Return P.Columns(i).Top
        Next

        Return -1
    End Function
#End Region
#Region "Sélection des cellules"
    ''' <summary>
    ''' Builds a zone from StartRow/StartColumn to the current cell and merges it into
    ''' SelectedZones; Left is the click's x. Ctrl keeps the existing zones, and in grid mode Shift
    ''' keeps them too.
    ''' </summary>
    Public Sub BuildSelectedCells(P As PolyGrid, Left As Integer)
        Dim C As String
        Dim St As Integer
        Dim St1 As Integer
        Dim Ed As Integer
        Dim Ed1 As Integer
        Dim IsSelected As Boolean
        Dim OldRow As Integer


        ' Alt-clicks leave the selection untouched.
        If My.Computer.Keyboard.AltKeyDown Then Exit Sub

        ' Gestion du focus sur la grille
        If ((My.Computer.Keyboard.CtrlKeyDown Or My.Computer.Keyboard.ShiftKeyDown) And P.IsGrid) = False And My.Computer.Keyboard.CtrlKeyDown = False Then P.SelectedZones.Clear()

        ' Gestion du clic de souris
        C = ""
        IsSelected = False


        ' The old row is remembered so a row change can reload the attached Polymorphe at the end;
        ' -999 stands for no current cell.
        OldRow = If(P.CurrentCell Is Nothing, -999, P.CurrentCell.Row)

        ' Shift extends the selection from the start corner of the last zone.
        If My.Computer.Keyboard.ShiftKeyDown And P.SelectedZones.Count > 0 Then
            Dim S As String = P.SelectedZones(P.SelectedZones.Count - 1)
            P.StartRow = S.Split(CChar(","))(0)
            P.StartColumn = CInt(S.Split(CChar(","))(1))
        End If

        ' A row-header click while StartRow is the title row selects everything: rows 0 to
        ' Bs.Count - 1 and all columns.
        If (P.IsGrid) And (Left <= DefaultRowHeaderWidth) And (P.ViewRowHeader) And (P.StartRow = -1) Then
            C = "0,0," & (P.Bs.Count - 1).ToString & "," & (P.Columns.Count - 1).ToString & ",True,False"
        Else
            ' And binds tighter than Or here. Row-wide selection runs to the last column and sets
            ' the IsSelected flag. With StartRow 5, StartColumn 0, current row 2 and 4 columns,
            ' the zone is "2,0,5,3,True,False" after the swap below.
            If (P.IsGrid) And ((Left <= DefaultRowHeaderWidth) And (P.ViewRowHeader) Or (P.SelectionMode = PolyGridSelectionMode.RowSelect) And (P.StartRow >= 0) Or P.StartSelectedRow) Then
                St = CInt(P.StartRow)
                St1 = P.StartColumn
                Ed = If(P.CurrentCell Is Nothing, St, P.CurrentCell.Row)
                Ed1 = P.Columns.Count - 1
                IsSelected = True
            Else
                ' A StartRow below -2 leaves all four bounds at 0.
                If (P.StartRow >= -2) Then
                    St = CInt(P.StartRow)
                    St1 = P.StartColumn
                    Ed = If(P.CurrentCell Is Nothing, St, P.CurrentCell.Row)
                    Ed1 = If(P.CurrentCell Is Nothing, St1, P.CurrentCell.Column)
                End If
            End If
            ' Normalises the bounds so that start is less than or equal to end, making the zone
            ' tests in CellIsSelected and AddSelectedZones work for drags in any direction.
            If (Ed < St) Then
                Dim i As Integer = St
                St = Ed
                Ed = i
            End If

            If (Ed1 < St1) Then
                Dim i As Integer = St1
                St1 = Ed1
                Ed1 = i
            End If

            C = St.ToString & "," & St1.ToString & "," & Ed.ToString & "," & Ed1.ToString & "," & IsSelected.ToString & ",False"

        End If

        ' Removes zones that share both a row edge and a column edge with the anchor, so dragging
        ' again from the same anchor replaces the earlier zone instead of stacking.
        For i As Integer = P.SelectedZones.Count - 1 To 0 Step -1
            Dim S() As String = P.SelectedZones(i).Split(CChar(","))

            If (CInt(S(0)) = P.StartRow Or CInt(S(2)) = P.StartRow) And (CInt(S(1)) = P.StartColumn Or CInt(S(3)) = P.StartColumn) Then P.SelectedZones.RemoveAt(i)
        Next
        AddSelectedZones(P, C)

        ' When a non-Create grid moves to another row, the attached Polymorphe is reloaded.
        If P.IsGrid And Not Ed = OldRow And Not P.Pol Is Nothing And P.Create = False Then P.Pol.LoadDataAttachPolymorphe(Nothing)

        SendViewMessage(P, "")
    End Sub
    ''' <summary>
    ''' Skips a zone equal to an existing string, and skips one whose rectangle lies inside an
    ''' existing zone. For example, "1,1,2,2,..." is dropped when "0,0,5,5,..." exists.
    ''' </summary>
    Private Sub AddSelectedZones(P As PolyGrid, S As String)
        If P.SelectedZones.Contains(S) = False Then
            Dim ZSel() As String = S.Split(CChar(","))
            For Each Z As String In P.SelectedZones
                Dim ZSplit As String() = Z.Split(CChar(","))

                If CInt(ZSplit(0)) <= CInt(ZSel(0)) And CInt(ZSplit(1)) <= CInt(ZSel(1)) And CInt(ZSplit(2)) >= CInt(ZSel(2)) And CInt(ZSplit(3)) >= CInt(ZSel(3)) Then Exit Sub
            Next

            P.SelectedZones.Add(S)
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Sets display attributes on a column node from the DataTable column named by its field
    ''' attribute, with braces removed. Non-null columns become required. Numeric columns become
    ''' right-aligned with format N* and exit early, so the date rules never apply to them. Date
    ''' columns are centred with format dd/MM/yy.
    ''' </summary>
    Friend Sub PrototypeField(P As PolyGrid, N As XmlElement)
        Dim F As String = N.GetAttribute("field").Replace("{", "").Replace("}", "")
        If F = "" Then Exit Sub
        If P.CurrentDt Is Nothing Then Exit Sub

        If P.CurrentDt.Columns(F).AllowDBNull = False Then N.SetAttribute("required", "true")

        If ColumnIsNumeric(P.CurrentDt.Columns(F)) Then
            N.SetAttribute("text-align", "right")
            N.SetAttribute("format", "N*")
            Exit Sub
        End If

        If ColumnIsDate(P.CurrentDt.Columns(F)) Then
            N.SetAttribute("text-align", "center")
            N.SetAttribute("format", "dd/MM/yy")
        End If
    End Sub
#Region "Tri par Colonne"
    ''' <summary>
    ''' "NOTHING" clears the sort. Any other SortMode is appended to the clicked header's
    ''' DisplayWithoutAccodance, and without Ctrl it replaces the whole sort.
    ''' </summary>
    Friend Sub DgOrder(P As PolyGrid, SortMode As String)
        Dim OldCurrentColumnIndex As Int16
        Try
            If SortMode = "NOTHING" Then
                P.Bs.Sort = Nothing
            Else
                If My.Computer.Keyboard.CtrlKeyDown = False Then P.Bs.Sort = ""
                ' Holding Ctrl adds a sort key. Any earlier key on the same bracketed column is
                ' removed and the new key goes last. For example, "Nom ASC,Date DESC" plus Nom
                ' DESC becomes "Date DESC,Nom DESC". Mono's BindingSource takes no [brackets].
                Dim NewSort As String = P.ColumnHeaderClick.DisplayWithoutAccodance & " " & SortMode

                If Not My.Computer.Keyboard.CtrlKeyDown = True Or P.Bs.Sort = "" Then
                    P.Bs.Sort = NewSort
                Else
                    Dim Z As String
                    Dim FSort As String = ""
                    For Each Z In P.Bs.Sort.Split(CChar(","))
                        ' The prefix compared is NewSort up to and including its last space, which
                        ' is the column name plus a space.
                        If Not Z.StartsWith(NewSort.Substring(0, NewSort.LastIndexOf(" ") + 1)) Then FSort &= Z & ","
                    Next

                    If Not FSort = "" Then
                        FSort &= NewSort
                    Else
                        FSort = NewSort
                    End If

                    P.Bs.Sort = FSort
                End If

            End If

        Catch ex As Exception

        End Try
        ' Errors from the sort are swallowed, but this block still runs. It moves the current cell
        ' to row 0 in the same column and rebuilds the selection, because row positions change
        ' after a sort.
        If P.CurrentCell IsNot Nothing Then
            OldCurrentColumnIndex = CShort(P.CurrentCell.Column)
            P.CurrentCell = Nothing
            P.CurrentCell = GetCellByRowColum(P, 0, OldCurrentColumnIndex)
            BuildSelectedZoneByCurrentCell(P)
        End If

        P.Refresh()
    End Sub
#End Region
#Region "Affectation d'un filtre"
    ''' <summary>
    ''' Applies the filter and keeps CurrentDr valid. CurrentDr becomes Nothing when no row passes,
    ''' stays as it is when still visible, and otherwise becomes the first visible row. The attached
    ''' Polymorphe is reloaded whenever CurrentDr is replaced.
    ''' </summary>
    Public Sub SetFilter(P As PolyGrid, Filter As String)
        Try

            P.Bs.Filter = Filter

            Try
                If P.Bs.Count = 0 Then
                    P.CurrentDr = Nothing
                    If Not P.Pol Is Nothing Then P.Pol.LoadDataAttachPolymorphe(Nothing)
                Else
                    For Each R As DataRowView In P.Bs
                        ' When the current row survives the filter, GoTo skips both the
                        ' reassignment and the reload.
                        If R.Row Is P.CurrentDr Then GoTo 10
                    Next

                    P.CurrentDr = P.Bs(0).row

                    If Not P.Pol Is Nothing Then P.Pol.LoadDataAttachPolymorphe(Nothing)
                End If
10:
            Catch
            End Try
            ' The scroll range and totals are recomputed because the visible row count has
            ' changed.
            AdjustVerticalScrollBar(P)
            CalculatePolygridTotal(P)

            ' A combo-box parent list gets its first row selected after each filter.
            If Not P.ParentPolyList Is Nothing AndAlso P.ParentPolyList.IsComboBox Then P.SelectedRow(0)

            P.Refresh()

            If Not P.Pl Is Nothing Then P.Pl.Refresh()
            SendViewMessage(P, "")
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Module
