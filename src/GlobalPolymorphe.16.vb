' Turns grid key presses and selections into edits, filters, totals, status text and plain-text
' exports for a PolyGrid. SpaceInBooleanCell is the entry point for the space key on a boolean
' cell. On a filtered grid's header row it cycles that column's filter, then reapplies it,
' recalculates totals through CalculatePolygridTotal and refreshes the status bar through
' SendViewMessage. Elsewhere it asks Is__ReadOnly__, which consults IsSolde on the row and its
' parent Polymorphe chain, before flipping the value through ValueValidate. GetStringPolygridValue
' and GetStringWithDatatable flatten grid zones or whole tables into separator-delimited strings.
Imports System.Text
Imports SQPZFunctions
Imports SQPZFunctions.General

Partial Public Module GlobalPolymorphe

    ''' <summary>
    ''' Does nothing while the grid is in create mode, when there is no current row, or when the
    ''' cell's field is not a boolean column of the current table.
    ''' </summary>
    Public Sub SpaceInBooleanCell(P As PolyGrid)
        If P.Create Then
            Exit Sub
        End If
        If P.CurrentDr Is Nothing Then
            Exit Sub
        End If
        Try
            Dim CC As PolyCell = P.CurrentCell
            If Not P.CurrentDt.Columns.Contains(CC.FieldNameWithoutAccodance) Then
                Exit Sub
            End If
            If Not CellIsBoolean(P.CurrentDr, P.CurrentCell.PolyStructure) Then
                Exit Sub
            End If
            P.StartRow = -3
            ' A header cell (Top = 0) of a grid showing its filter row cycles that column's filter
            ' instead of editing data. The cycle is "0" → "1" → "empty" → "0only" → "all" → "0",
            ' and a column with no entry yet starts at "0". The And operators are not
            ' short-circuit, so all three conditions are evaluated.
            If P.IsGrid And CC.Top = 0 And P.ViewFilter Then
                If P.CurrentFilter.Contains(CC.FieldNameWithoutAccodance) Then
                    Dim V As Object = P.CurrentFilter(CC.FieldNameWithoutAccodance)
                    If V = "0" Then
                        P.CurrentFilter(CC.FieldNameWithoutAccodance) = "1"
                    ElseIf V = "1" Then
                        P.CurrentFilter(CC.FieldNameWithoutAccodance) = "empty"
                    ElseIf V = "empty" Then
                        P.CurrentFilter(CC.FieldNameWithoutAccodance) = "0only"
                    ElseIf V = "0only" Then
                        P.CurrentFilter(CC.FieldNameWithoutAccodance) = "all"
                    ElseIf V = "all" Then
                        P.CurrentFilter(CC.FieldNameWithoutAccodance) = "0"
                    End If
                    ' Changing an existing filter resets the view to the first cell and the top of
                    ' the scroll range. A newly added entry keeps the current position.
                    AdjustVerticalScrollBar(P)
                    GotoCell(P, 0, 0, False)
                    P.Vs.Value = 0
                Else
                    P.CurrentFilter.Add(CC.FieldNameWithoutAccodance, "0")
                End If
                ' The BindingSource filter is rebuilt from every CurrentFilter entry, so scroll
                ' range, totals and status text are recomputed afterwards.
                P.Bs.Filter = GetFilter(P)
                AdjustVerticalScrollBar(P)
                CalculatePolygridTotal(P)
                P.Refresh()
                SendViewMessage(P, "")
                Exit Sub
            End If
            ' Passing False keeps the grid-wide IsReadOnly flag in force for keyboard edits.
            If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) Then
                Exit Sub
            End If
            If Not TestSecureCell(P) Then
                Exit Sub
            End If
            ' Non-Boolean columns store the text "True"/"False". Null counts as "False", so the
            ' first press gives "True". Any value other than "False", for example "1", becomes
            ' "False".
            If P.CurrentDt.Columns.Item(CC.FieldNameWithoutAccodance).DataType.ToString <> "System.Boolean" Then
                Dim VB As String = Isnull(P.CurrentDr.Item(CC.FieldNameWithoutAccodance), "False")
                If VB = "False" Then
                    VB = "True"
                Else
                    VB = "False"
                End If
                ValueValidate(P, VB)
            Else
                ' With Threestate the value cycles null → False → True → null. Without it, null
                ' and False both become True and True becomes False. Any other text leaves VB at
                ' False.
                Dim VB As Object = False
                Dim MyValue As String = Isnull(P.CurrentDr.Item(CC.FieldNameWithoutAccodance), "").ToString
                Select Case MyValue
                    Case ""
                        VB = IIf(P.CurrentCell.PolyStructure.Threestate, False, True)
                    Case "False"
                        VB = True
                    Case "True"
                        VB = IIf(P.CurrentCell.PolyStructure.Threestate, DBNull.Value, False)
                End Select
                ValueValidate(P, VB)
            End If
            CC = Nothing
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Pc may be a Polymorphe (its current cell is used), a PolyCell (its structure is used) or a
    ''' PolyCellStructure. Any other type, or a Nothing at any step, gives False. Precedence runs as
    ''' follows: AlwaysActive clears everything, then grid IsReadOnly (unless bypassed), then the
    ''' IsSolde chain, then per-row "__ReadOnly__" columns, then the structure's own ReadOnly.
    ''' </summary>
    Public Function Is__ReadOnly__(P As PolyGrid, Dr As DataRow, Pc As Object, Optional Without_Polygrid_IsReadOnly As Boolean = False) As Boolean
        If P Is Nothing Then Return False
        If Dr Is Nothing Then Return False
        If Pc Is Nothing Then Return False
        If Pc.GetType Is GetType(Polymorphe) Then
            Pc = Pc.CurrentCell
        End If
        If Pc Is Nothing Then Return False
        If Pc.GetType Is GetType(PolyCell) Then
            Pc = Pc.PolyStructure
        End If
        If Pc.GetType IsNot GetType(PolyCellStructure) Then Return False
        If CBool(Pc.AlwaysActive) Then Return False
        If P.IsReadOnly And Without_Polygrid_IsReadOnly = False Then Return True
        If Dr Is Nothing Then Return False
        If IsSolde(P, Dr, P) Then Return True
        ' In inverse mode only the first existing column among field, group and "__ReadOnly__All"
        ' decides. Its null falls back to Pc.ReadOnly, so a row value of False can make a ReadOnly
        ' structure editable.
        If UseReadonlyInverse Then
            If Dr.Table.Columns.Contains("__ReadOnly__" + Pc.FieldNameWithoutAccodance) Then
                Return General.Isnull(Dr.Item("__ReadOnly__" + Pc.FieldNameWithoutAccodance), Pc.ReadOnly)
            ElseIf Dr.Table.Columns.Contains("__ReadOnly__Group__" + Pc.Group) Then
                Return General.Isnull(Dr.Item("__ReadOnly__Group__" + Pc.Group), Pc.ReadOnly)
            Else
                If Dr.Table.Columns.Contains("__ReadOnly__All") Then
                    Return General.Isnull(Dr.Item("__ReadOnly__All"), Pc.ReadOnly)
                End If
            End If
        Else
            ' In normal mode row columns can only add protection. A True in any of the three
            ' returns True, while False or null falls through to the structure's ReadOnly.
            If Dr.Table.Columns.Contains("__ReadOnly__" + Pc.FieldNameWithoutAccodance) Then
                If General.Isnull(Dr.Item("__ReadOnly__" + Pc.FieldNameWithoutAccodance), False) Then
                    Return True
                End If
            End If
            If Dr.Table.Columns.Contains("__ReadOnly__Group__" + Pc.Group) Then
                If General.Isnull(Dr.Item("__ReadOnly__Group__" + Pc.Group), False) Then
                    Return True
                End If
            End If
            If Dr.Table.Columns.Contains("__ReadOnly__All") Then
                If General.Isnull(Dr.Item("__ReadOnly__All"), False) Then
                    Return True
                End If
            End If
        End If
        Return General.Isnull(Pc.ReadOnly, False)
    End Function

    ''' <summary>
    ''' "SOLDE" is checked first; "__SOLDE" is consulted only when "SOLDE" is absent or not true. A
    ''' flag on the starting grid always returns True. A flag found on an ancestor returns True
    ''' unless StartP.NotCascadeLock, in which case the answer is False at once, without looking
    ''' further up. Columns come from P.CurrentDt but values from Dr.
    ''' </summary>
    Public Function IsSolde(P As PolyGrid, Dr As DataRow, StartP As PolyGrid) As Boolean
        If P Is Nothing Then Return False
        If P.CurrentDt Is Nothing Then Return False
        If Dr Is Nothing Then Return False
        If P.CurrentDt.Columns.Contains("SOLDE") AndAlso General.Isnull(Dr.Item("SOLDE"), False) Then
            If P Is StartP Then
                Return True
            Else
                If StartP.NotCascadeLock Then
                    Return False
                Else
                    Return True
                End If
            End If
        ElseIf P.CurrentDt.Columns.Contains("__SOLDE") AndAlso General.Isnull(Dr.Item("__SOLDE"), False) Then
            If P Is StartP Then
                Return True
            Else
                If StartP.NotCascadeLock Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If
        ' With no flag, the search climbs to the parent Polymorphe's current grid and current row,
        ' keeping StartP so the cascade rule is judged against the original grid.
        If P.Pol IsNot Nothing Then
            If P.Pol.ParentPolymorphe IsNot Nothing Then
                Return IsSolde(P.Pol.ParentPolymorphe.CurrentPolyGrid, P.Pol.ParentPolymorphe.CurrentDr, StartP)
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same rule as the PolyGrid overload, but always reads each Polymorphe's own current row while
    ''' climbing ParentPolymorphe.
    ''' </summary>
    Public Function IsSolde(P As Polymorphe, StartP As Polymorphe) As Boolean
        If P Is Nothing Then Return False
        If P.CurrentDt Is Nothing Then Return False
        If P.CurrentDr Is Nothing Then Return False
        If P.CurrentDt.Columns.Contains("SOLDE") AndAlso General.Isnull(P.CurrentDr.Item("SOLDE"), False) Then
            If P Is StartP Then
                Return True
            Else
                If StartP.NotCascadeLock Then
                    Return False
                Else
                    Return True
                End If
            End If
        ElseIf P.CurrentDt.Columns.Contains("__SOLDE") AndAlso General.Isnull(P.CurrentDr.Item("__SOLDE"), False) Then
            If P Is StartP Then
                Return True
            Else
                If StartP.NotCascadeLock Then
                    Return False
                Else
                    Return True
                End If
            End If
        End If
        If P.ParentPolymorphe IsNot Nothing Then
            Return IsSolde(P.ParentPolymorphe, StartP)
        End If
        Return False
    End Function

    ''' <summary>
    ''' An empty Message is replaced by a generated position text; a non-empty one is shown as given
    ''' with an empty operations text. Exits silently when no status target exists or no cell is
    ''' current.
    ''' </summary>
    Public Sub SendViewMessage(P As PolyGrid, Message As String)
        If StInfos Is Nothing Then Exit Sub
        Dim Mess As String = ""
        If Message = "" Then
            Try
                If P.CurrentCell Is Nothing Then
                    Exit Sub
                End If
                If P.IsGrid Then
                    ' A row index equal to Bs.Count is the slot past the last bound row. For
                    ' example, row 4 of 10 shows "Enr N° 5/10", and row 10 shows "Nouvel
                    ' enregistrement".
                    If P.CurrentCell.Row <> P.Bs.Count Then
                        Message = "Enr N° " & (P.CurrentCell.Row + 1).ToString & "/" & P.Bs.Count.ToString
                    Else
                        Message = "Nouvel enregistrement"
                    End If
                End If
                If P.Pol IsNot Nothing And CellIsField(P, P.CurrentCell) Then
                    ' The table and field name are appended only when Pold.Username is "dbo".
                    Message += (If(P.IsGrid, "-", "") & P.CurrentCell.Title) + If(Pold.Username = "dbo", (" (" & If(P.Pol Is Nothing, "", P.Pol.TableMain & ".")) + P.CurrentCell.FieldNameWithoutAccodance + ")", "")
                End If
                Dim MySelectedValues = P.SelectedValues
                If MySelectedValues IsNot Nothing AndAlso MySelectedValues.Count > 0 Then
                    ' Cpt counts every selected value, while Num, Min and Max use only numeric
                    ' ones. Example: 2, "x", 4 gives Somme 6, Nb 3, Moy 3, Min 2, Max 4. When the
                    ' sum is zero, including when nothing is numeric, only the count is shown,
                    ' which avoids dividing by a zero Num. Values are summed as Single, so large
                    ' or precise figures are rounded.
                    Dim Sum As Single = 0
                    Dim Cpt As Integer = 0
                    Dim Num As Integer = 0
                    Dim Min As Single = 9999999
                    Dim Max As Single = -9999999
                    For Each o As Object In MySelectedValues
                        If IsNumeric(o) Then
                            Sum += CSng(o)
                            If Min > CSng(o) Then
                                Min = CSng(o)
                            End If
                            If Max < CSng(o) Then
                                Max = CSng(o)
                            End If
                            Num += 1
                        End If
                        Cpt += 1
                    Next
                    If Sum <> 0 Then
                        Mess = "Somme : " & Sum.ToString & ",Nb : " & Cpt.ToString & ", Moy : " & Math.Round((Sum / Num), 3).ToString & ", Min : " & Min.ToString & ", Max : " & Max.ToString
                    Else
                        Mess = "Nb : " & Cpt.ToString
                    End If
                End If
            Catch
            End Try
        End If
        ' Each status call has its own Try, so a failure in one does not stop the other.
        Try
            PolyStatusInfos(Message, Nothing)
        Catch

        End Try
        Try
            PolyStatusOperations(Mess)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Runs only when totals are shown on a grid. Columns whose TotalColumn is "empty" (any case)
    ''' are skipped and keep their previous totals. Rows are read from the BindingSource, so only
    ''' rows passing the current filter count. Nulls count as 0. Example: 3, null, 5 gives Sum 8,
    ''' Count 3, Min 0, Max 5, Avg 2.667.
    ''' </summary>
    Public Sub CalculatePolygridTotal(P As PolyGrid)
        If Not P.ViewTotal Or Not P.IsGrid Then Exit Sub
        If P.CurrentDt Is Nothing Then Exit Sub
        For Each C As PolyCellStructure In P.Columns
            If P.CurrentDt.Columns.Contains(C.FieldNameWithoutAccodance) Then
                If PolyGridColumnIsNumeric(P, C) Then
                    If C.TotalColumn.ToLower = "empty" Then Continue For
                    C.TSum = 0
                    C.TCount = 0
                    C.TMax = -999999
                    C.TMin = +999999
                    For Each Dr As DataRowView In P.Bs
                        Dim Number As Decimal = General.Isnull(Dr.Item(C.FieldNameWithoutAccodance), 0)
                        C.TSum += Number
                        If C.TMax < Number Then
                            C.TMax = Number
                        End If
                        If C.TMin > Number Then
                            C.TMin = Number
                        End If
                        C.TCount += 1
                    Next
                    If C.TCount > 0 Then
                        C.TAvg = Math.Round(C.TSum / C.TCount, 3)
                    Else
                        C.TAvg = 0
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' A field missing from the table yields a Nothing column from Columns.Item, which
    ''' ColumnIsNumeric reports as non-numeric.
    ''' </summary>
    Public Function PolyGridColumnIsNumeric(P As PolyGrid, Pc As PolyCellStructure) As Boolean
        If P.CurrentDt Is Nothing Or Pc Is Nothing Then Return False
        Return ColumnIsNumeric(P.CurrentDt.Columns.Item(Pc.FieldNameWithoutAccodance))
    End Function

    Public Function ColumnIsNumeric(DC As DataColumn) As Boolean
        If DC Is Nothing Then Return False
        ' Matches full type names. Types not listed count as non-numeric.
        If {"System.Int32", "System.Int16", "System.Int64", "System.Decimal", "System.Double", "System.Single", "System.Byte"}.Contains(DC.DataType.ToString) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each zone is "firstRow,firstCol,lastRow,lastCol" in BindingSource rows and grid column
    ''' indexes. AllCells builds one zone covering every row and column. Rows beyond Bs.Count and
    ''' deleted or detached rows are skipped, and columns absent from the table contribute no text.
    ''' </summary>
    Public Function GetStringPolygridValue(P As PolyGrid, SepLine As String, SepColumn As String, AllCells As Boolean) As String
        If P.Bs Is Nothing Then Return ""
        If P.Bs.Count = 0 Then Return ""
        Dim ListZones As List(Of String)
        If AllCells Then
            Dim BoundSelectionZone As String = "0,0," & (P.Bs.Count - 1).ToString & "," & (P.Columns.Count - 1).ToString
            ListZones = New List(Of String) From {BoundSelectionZone}
        Else
            ListZones = P.SelectedZones
        End If
        If ListZones.Count = 0 Then Return ""
        Dim SB As New StringBuilder
        Dim FR, SR, FC, SC As Integer
        For Each SZ As String In ListZones
            ' The four bounds are parsed before SZ is reused below as the cell text. For example,
            ' "2,1,3,4" exports rows 2–3 and columns 1–4.
            FR = SZ.Split(",")(0)
            FC = SZ.Split(",")(1)
            SR = SZ.Split(",")(2)
            SC = SZ.Split(",")(3)
            For R As Integer = FR To SR
                If R < P.Bs.Count Then
                    Dim Dr As DataRow = P.Bs.Item(R).row
                    If Dr.RowState = DataRowState.Deleted Or Dr.RowState = DataRowState.Detached Then Continue For
                    For C As Integer = FC To SC
                        Dim Col As String = P.Columns.Item(C).FieldNameWithoutAccodance
                        If P.CurrentDt.Columns.Contains(Col) Then
                            SZ = Isnull(Dr.Item(Col), "").ToString
                            ' When a separator is a line break or a tab, the same characters
                            ' inside cell text become spaces so a cell cannot split a row or
                            ' column.
                            If SepLine = vbCr Or SepLine = vbLf Or SepLine = vbCrLf Then
                                SZ = SZ.Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbCrLf, " ")
                            End If
                            If SepColumn = vbTab Then
                                SZ = SZ.Replace(vbTab, " ")
                            End If
                            SB.Append(SZ)
                            If C < SC Then
                                SB.Append(SepColumn)
                            End If
                        End If
                    Next
                    SB.Append(SepLine)
                End If
            Next
        Next
        ' Removes the last character appended, which belongs to the separator that ends the final
        ' row.
        If SB.Length > 0 Then
            SB.Remove(SB.Length - 1, 1)
        End If
        Return SB.ToString
    End Function


#Region "String Datatable"

    ''' <summary>
    ''' Exports every row and column of Dt except "__system__rowheight". Non-null byte arrays go
    ''' through GetStringFromBytes, and nulls become empty strings. Rows end with SepLine and
    ''' columns are joined by SepColumn, which default to "¦" and "¶".
    ''' </summary>
    Public Function GetStringWithDatatable(Dt As DataTable, Optional SepLine As String = "¦", Optional SepColumn As String = "¶") As String
        Dim SB As New StringBuilder
        Dim R As String
        For Each Dr As DataRow In Dt.Rows
            For Each Dc As DataColumn In Dt.Columns
                If Dc.ColumnName = "__system__rowheight" Then Continue For
                If Dc.DataType Is GetType(Byte()) And Not IsDBNull(Dr(Dc.ColumnName)) Then
                    R = GetStringFromBytes(Dr(Dc.ColumnName))
                Else
                    R = Isnull(Dr(Dc.ColumnName), "").ToString
                End If
                If SepLine = vbCr Or SepLine = vbLf Or SepLine = vbCrLf Then
                    R = R.Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbCrLf, " ")
                End If
                If SepColumn = vbTab Then
                    R = R.Replace(vbTab, " ")
                End If
                SB.Append(R)
                ' The column separator is placed by Ordinal, so it is omitted after the table's
                ' last column.
                If Dc.Ordinal < Dt.Columns.Count - 1 Then
                    SB.Append(SepColumn)
                End If
            Next
            SB.Append(SepLine)
        Next
        If SB.Length > 0 Then
            SB.Remove(SB.Length - 1, 1)
        End If
        Return SB.ToString
    End Function
#End Region

End Module
