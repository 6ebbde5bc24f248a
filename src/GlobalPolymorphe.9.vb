' Grid geometry and editing helpers for the PolyGrid control. They measure column widths from the
' bound rows, size the scroll bars and reorder columns around frozen ones. They also open an
' inline TextBox editor, or a touch keyboard, over the current cell. AdjustHorizontalScrollBar
' reads VSVisible through PolyWidth, and AdjustVerticalScrollBar reads HSVisible, so each scroll
' bar's result depends on the state the other one left. TactileKeyValueValidate is shared state
' that lets the touch-keyboard path call back into navigation and validation without reopening
' itself.
Imports System.IO
Imports System.Xml
Imports SQPZFunctions

Partial Public Module GlobalPolymorphe

    ''' <summary>
    ''' Returns the first data row's top: the column header's top plus one header row height when
    ''' ViewColumnHeader is on. For example, a header top of 20 and a title row of 22 give 42, or 20
    ''' when headers are hidden.
    ''' </summary>
    Friend Function GetTopOfFirstLine(ByVal P As PolyGrid) As Int16
        Dim TopHeader As Int16 = GetTopOfColumnHeader(P)
        Return TopHeader + If(P.ViewColumnHeader, 1, 0) * GetRowHeight(P, Nothing, DrawRowType.DrawColumnTitle, -1)
    End Function


    ''' <summary>
    ''' A "width" attribute of "f", compared case-insensitively, forces the read-only font colour.
    ''' Otherwise the "color" attribute is parsed, with black as the fallback.
    ''' </summary>
    Public Function GetFontColor(ByVal N As XmlElement) As Color
        If N.GetAttribute("width").ToLower = "f" Then
            Return DefaultFontColorReadOnlyCell
        Else
            Return GetColor(N.GetAttribute("color"), Color.Black)
        End If
    End Function

    ''' <summary>
    ''' Retourne la largeur que doit avoir la colonne fournie en parametre
    ''' </summary>
    Public Function GetColumnWidth(ByVal P As PolyGrid, ByVal Column As PolyCellStructure, ByVal WithHeader As Boolean) As Integer
        ' Every failure path returns 100, whether it is a missing table, a missing column or an
        ' exception that gets logged. The caller always receives a usable width.
        Try
            If P.CurrentDt Is Nothing Then
                Return 100
            End If
            If Column Is Nothing Then
                Return 100
            End If
            ' W holds the widest measured text so far, rounded up. A title of 57.3 pixels and a
            ' widest value of 80.2 pixels give 81.
            Dim W As Single = 0
            If WithHeader Then
                Dim SizeS As SizeF = GetSizeString(Column.Title, Column.Font, -1.0F, Nothing, Nothing)
                If SizeS.Width > W Then
                    W = CSng(Math.Ceiling(SizeS.Width))
                End If
            End If

            Dim CurrentValue As Object
            For Each CurrentDR As DataRow In P.CurrentDt.Rows
                If P.CurrentDt.Columns.Contains(Column.FieldNameWithoutAccodance) Then
                    CurrentValue = CurrentDR(Column.FieldNameWithoutAccodance)
                    If CurrentValue IsNot DBNull.Value Then
                        ' Values are measured as they are displayed. A numeric or date value is
                        ' first formatted with the column's format, and a value that cannot be
                        ' formatted keeps its raw form.
                        If Column.Format <> "" Then
                            If IsNumeric(CurrentValue) Then
                                Try
                                    CurrentValue = (CDec(CurrentValue)).ToString(Column.Format)
                                Catch
                                End Try
                            End If
                            If IsDate(CurrentValue) Then
                                Try
                                    CurrentValue = CDate(CurrentValue).ToString(Column.Format)
                                Catch
                                End Try
                            End If
                        End If

                        Try
                            Dim SizeS As SizeF = GetSizeString(CurrentValue.ToString, Column.Font, -1.0F, Nothing, Nothing)
                            ' Each measurement is capped at the grid's width, so one very long
                            ' value cannot make the column wider than the grid.
                            If SizeS.Width > P.Width Then
                                SizeS.Width = P.Width
                            End If
                            If SizeS.Width > W Then
                                W = CSng(Math.Ceiling(SizeS.Width))
                            End If
                        Catch
                        End Try
                    End If
                End If
            Next

            ' Total-row handling: when totals are shown and the column has a non-zero sum, the
            ' formatted total takes part in the maximum.
            If P.ViewTotal And Column.TSum <> 0 Then
                CurrentValue = Column.TSum
                If Column.Format <> "" Then
                    If IsNumeric(CurrentValue) Then
                        Try
                            CurrentValue = (CDec(CurrentValue)).ToString(Column.Format)
                        Catch
                        End Try
                    End If
                End If
                Dim SizeS As SizeF = GetSizeString(CurrentValue.ToString, Column.Font, -1.0F, Nothing, Nothing)
                If SizeS.Width > P.Width Then
                    SizeS.Width = P.Width
                End If
                If SizeS.Width > W Then
                    W = CSng(Math.Ceiling(SizeS.Width))
                End If
            End If
            ' Only the first row is checked for a combo image. Its button width, scaled by Zoom,
            ' is added once to the whole column. At a zoom of 1.5 this adds 1.5 times
            ' (DefaultWidthComboButton + 1).
            If P.CurrentDt.Rows.Count > 0 Then
                If GetDrawComboImage(P, P.CurrentDt.Rows(0), Column, 0) IsNot Nothing Then
                    W += (DefaultWidthComboButton + 1) * P.Zoom
                End If
            End If
            ' A column whose title and values all measure zero falls back to 100, the same as the
            ' error path.
            If W = 0 Then
                W = 100
            End If
            Return CType(W, Integer)
        Catch ex As Exception
            WriteErrorInLog(ex.Message & "(GetColumnWidth)")
        End Try
        Return 100
    End Function

    ''' <summary>
    '''Enabled ou disabled l'ascenseur horizontal
    ''' </summary>
    Public Sub AdjustHorizontalScrollBar(ByVal P As PolyGrid)
        Dim CW As Integer
        If P IsNot Nothing Then
            ' Without data, or while PRBCreate is set, the bar is hidden outright. A resize in
            ' progress or a non-grid view leaves the bar as it is.
            If P.CurrentDt Is Nothing Or P.PRBCreate IsNot Nothing Then
                P.HSVisible = False
                Exit Sub
            End If
            Try
                If P.ColumnResize IsNot Nothing Then
                    Exit Sub
                End If
                If P.IsGrid = False Then
                    Exit Sub
                End If
                CW = 0
                'Calcul de la largeur complete
                Dim NoHiddenColumn As Integer = -1
                ' CW adds up the width of every column, hidden ones included. NoHiddenColumn
                ' starts at -1, so after the loop it holds the index of the last visible column.
                For Each PC As PolyCellStructure In P.Columns
                    CW += PC.Width
                    If PC.Hidden = False Then
                        NoHiddenColumn += 1
                    End If
                Next
                ' Frozen columns never scroll, so they are taken off the scroll range. With 8
                ' visible columns and 2 frozen, -1 + 8 - 2 = 5 becomes Maximum, and LargeChange is
                ' then 5.
                NoHiddenColumn -= P.FreezeCount
                If NoHiddenColumn = -1 Then
                    NoHiddenColumn = 0
                End If


                If P.Hs.Maximum <> NoHiddenColumn Then
                    P.Hs.Maximum = NoHiddenColumn
                End If
                ' Small ranges page one column at a time, and ranges of 5 or more page five
                ' columns at a time.
                If 5 > P.Hs.Maximum Then
                    P.Hs.LargeChange = 1
                Else
                    P.Hs.LargeChange = 5
                End If

                ' The bar is needed only when the total column width exceeds the drawable width
                ' from PolyWidth. Hiding it also resets Value to 0, so no columns stay scrolled
                ' off to the left.
                If CW > PolyWidth(P) Then
                    If Not P.HSVisible Then
                        P.HSVisible = True
                    End If
                Else
                    If P.HSVisible Then
                        P.HSVisible = False
                        P.Hs.Value = 0
                    End If
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    '''Enabled ou disabled l'ascenseur vertical
    ''' </summary>
    Public Sub AdjustVerticalScrollBar(ByVal P As PolyGrid)
        If P IsNot Nothing Then
            If P.CurrentDt Is Nothing Or P.PRBCreate IsNot Nothing Then
                P.VSVisible = False
                Exit Sub
            End If
            Try
                If P.IsGrid Then
                    ' The vertical range is one step per row of the binding source. A position
                    ' beyond the new row count is reset to 0 before Maximum shrinks.
                    If P.Vs.Value > P.Bs.Count Then
                        P.Vs.Value = 0
                    End If
                    P.Vs.Maximum = P.Bs.Count
                    If 5 > P.Vs.Maximum Then
                        P.Vs.LargeChange = 1
                    Else
                        P.Vs.LargeChange = 5
                    End If

                    ' CH adds up the content height: the filter row (DefaultRowHeight) when shown,
                    ' then the column title row.
                    Dim CH As Integer = If(P.ViewFilter, DefaultRowHeight, 0)
                    If P.ViewColumnHeader Then
                        CH += GetRowHeight(P, Nothing, DrawRowType.DrawColumnTitle, -1)
                    End If
                    ' A "____GROUP__DECAL" column, when present, adds each row's extra offset to
                    ' its height. A null offset counts as 0.
                    Dim GrHd As Boolean = P.CurrentDt.Columns.Contains("____GROUP__DECAL")

                    For J As Integer = 0 To P.Bs.Count - 1
                        'Calcul avec l'eventuelle bande jaune (regroupement des lignes sur un champs commun)
                        CH += GetRowHeight(P, CType(P.Bs(J), DataRowView).Row, DrawRowType.DrawCell, 0)
                        If GrHd Then
                            CH += General.Isnull(P.Bs(J)("____GROUP__DECAL"), 0)
                        End If
                        ' Measuring stops as soon as the height passes the grid height. That is
                        ' enough to know the bar is needed, so large row sets are not fully
                        ' measured.
                        If CH > P.Height Then
                            Exit For
                        End If
                    Next
                    ' Unless NotInsertedRow is set, the trailing insertion row adds one
                    ' DefaultRowHeight. The horizontal bar, when visible, takes its own height
                    ' from the space.
                    If Not P.NotInsertedRow Then
                        CH += DefaultRowHeight
                    End If
                    If P.HSVisible Then
                        CH += P.Hs.Height
                    End If

                    ' A 10-pixel margin is added before comparing. With a height of 300, a
                    ' 22-pixel header and 10 rows of 25, CH is 272 and 282 fits. An insertion row
                    ' brings it to 297, and 307 shows the bar.
                    P.VSVisible = ((CH + 10) > P.Height)
                    If Not P.VSVisible Then
                        P.Vs.Value = 0
                    End If
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Drawable width for columns: the control width minus the row header and the vertical bar when
    ''' each is shown.
    ''' </summary>
    Public Function PolyWidth(ByVal P As PolyGrid) As Integer
        Return P.Width - If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) - If(P.VSVisible, P.Vs.Width, 0)
    End Function

    ''' <summary>
    ''' Rebuilds Columns from FreezeColumns, whose first FreezeCount entries are the frozen ones.
    ''' Nothing happens in Create mode or when no column is frozen.
    ''' </summary>
    Public Sub RecalcFreezeColumns(ByVal P As PolyGrid)
        Dim L As Integer
        Dim N As Integer
        If P.IsGrid And P.FreezeCount <> 0 Then
            If P.Create = True Then
                Exit Sub
            End If
            P.Columns.Clear()
            ' The new order is: the Hs.Value columns scrolled past, then the frozen columns, then
            ' the rest. With FreezeCount 2, Hs.Value 3 and 8 columns, the order is
            ' 2,3,4,0,1,5,6,7.
            For I As Integer = P.FreezeCount To (P.Hs.Value + P.FreezeCount) - 1
                P.Columns.Add(P.FreezeColumns(I))
            Next
            For I As Integer = 0 To P.FreezeCount - 1
                P.Columns.Add(P.FreezeColumns(I))
            Next
            For I As Integer = (P.Hs.Value + P.FreezeCount) To P.FreezeColumns.Count - 1
                P.Columns.Add(P.FreezeColumns(I))
            Next

            ' Left and ColumnIndex are recomputed from the new order. Widths of 50 and 60 give
            ' Left values of 0, 50 and 110.
            L = 0
            N = 0
            For Each PC As PolyCellStructure In P.Columns
                PC.Left = L
                PC.ColumnIndex = N
                L += PC.Width
                N += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens an inline TextBox editor over the current cell. Value is text already typed by the
    ''' user; when it is empty, the cell's stored content is loaded instead. A series of early exits
    ''' leaves the cell unedited whenever it is not a plain editable field.
    ''' </summary>
    Public Sub EditCell(ByVal P As PolyGrid, Optional ByVal Value As String = "")
        If P.CurrentCell Is Nothing Then
            Exit Sub
        End If
        If P.CurrentCell.PolyStructure Is Nothing Then
            Exit Sub
        End If
        If P.CurrentCell.IsBoolean Then
            Exit Sub
        End If
        'Cellule de filter
        P.OnStartEditCell()
        ' F marks the filter row of a grid, which uses row index -2. Filter cells skip the
        ' data-row checks and edit the current filter value.
        Dim F As Boolean = P.IsGrid And P.CurrentCell.Row = -2


        If P.Create = False Then
            If F = False Then
                ' The cell is not edited when there is no current row, or the row belongs to
                ' another table. The same applies when the cell is not a field or is boolean, or
                ' when a touch-keyboard path has already handled it.
                If P.CurrentDr Is Nothing OrElse P.CurrentDr.Table IsNot P.CurrentDt OrElse CellIsField(P, P.CurrentCell) = False OrElse CellIsBoolean(P.CurrentDr, P.CurrentCell.PolyStructure) OrElse TestTactileAuto(P) OrElse TestCellIsTactileKey(P, P.CurrentCell.PolyStructure) Then
                    Exit Sub
                End If
                If CellIsField(P, P.CurrentCell) Then
                    ' Some cells open their button action instead of inline text: read-only "text"
                    ' cells, and "rtf"/"html" cells that already hold a value when nothing was
                    ' typed.
                    If P.CurrentCell.PolyStructure.Format = "text" Then
                        If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) Then
                            ClicButton(P, P.CurrentCell.PolyStructure)
                            Exit Sub
                        End If
                    ElseIf {"rtf", "html"}.Contains(P.CurrentCell.PolyStructure.Format) And Not IsDBNull(P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance)) And Value = "" Then
                        ClicButton(P, P.CurrentCell.PolyStructure)
                        Exit Sub
                    End If
                End If
                ' A list marked to open in an independent window is edited there, not inline.
                Dim XList As XmlElement = CType(P.CurrentCell.Xml.SelectSingleNode("list"), XmlElement)
                If XList IsNot Nothing Then
                    If XList.GetAttribute("independantwindow") = "True" Then
                        Exit Sub
                    End If
                End If
                ' Byte array columns cannot be shown as text, so their button action is used
                ' instead.
                If P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).Datatype.ToString = "System.Byte[]" Then
                    ClicButton(P, P.CurrentCell.PolyStructure)
                    Exit Sub
                End If
            Else
                ' On the filter row only the touch-keyboard check applies. A True result means
                ' that path has taken over.
                If TestCellIsTactileKey(P, P.CurrentCell.PolyStructure) = True Then
                    Exit Sub
                End If
            End If

            'Edition
            If P.CurrentCell.PolyStructure Is Nothing Then
                Exit Sub
            End If
            If P.Create = False And P.CurrentDr Is Nothing And F = False Then
                Exit Sub
            End If
            With P.CurrentCell.PolyStructure

                ' In a child view, editing waits for the parent view to have a current row.
                ' Read-only cells are refused outside Create mode.
                If P.Pol IsNot Nothing And F = False Then
                    If P.Pol.ParentPolymorphe IsNot Nothing Then
                        If P.Pol.ParentPolymorphe.CurrentDr Is Nothing Then
                            Exit Sub
                        End If
                    End If
                    If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) And P.Create = False Then
                        Exit Sub
                    End If
                End If

                If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) And F = False Then
                    ' Read-only cells can still be edited on the filter row, in Create mode, or on
                    ' a grid with a filter bar when the cell is at Top 0.
                    If (P.IsGrid And P.ViewFilter And P.CurrentCell.Top > 0 And P.Create = False) Or (Not P.IsGrid And P.Create = False) Or (P.IsGrid And Not P.ViewFilter And P.Create = False) Then
                        Exit Sub
                    End If
                End If
            End With
            If Not TestSecureCell(P) Then
                Exit Sub
            End If
        End If

        'Vérification de la signature existente:
        If P.CurrentCell.PolyStructure.FieldName = "" And P.Create = False Then
            Exit Sub
        End If
        ' Outside Create mode, the field name must be non-empty and contain "{" for the cell to be
        ' editable.
        If P.CurrentCell.PolyStructure.FieldName.Contains("{") = False And P.Create = False Then
            Exit Sub
        End If
        If P.CurrentDt.Columns.Contains(P.CurrentCell.FieldName) Then
            If CellIsBoolean(P.CurrentDr, P.CurrentCell.PolyStructure) Then
                If P.Create = False Then
                    Exit Sub
                End If
            End If
        End If


        ' A fresh TextBox is built for every edit. In Create mode a "password" format does not
        ' mask input and no MaxLength is applied.
        If P.Txt IsNot Nothing Then
            P.Txt = Nothing
        End If
        P.Txt = New TextBox
        If P.CurrentCell.Format.ToLower = "password" And P.Create = False Then
            P.Txt.PasswordChar = PassWordChar
        End If
        If P.CurrentDt.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) Then
            Dim D As DataColumn = P.CurrentDt.Columns(P.CurrentCell.FieldNameWithoutAccodance)
            If P.Create = False Then
                If D.DataType Is GetType(String) Then
                    ' A string column's positive MaxLength limits the editor. A MaxLength of 0 or
                    ' less, or a non-string column, leaves the TextBox default.
                    If D.MaxLength > 0 Then
                        P.Txt.MaxLength = D.MaxLength
                    End If
                End If
            End If
        End If

        P.Txt.ContextMenuStrip = P.CmnuText
        ' The refresh menu item is shown only for cells that carry a list definition.
        P.TSRefreshText.Visible = P.CurrentCell.Xml.SelectSingleNode("list") IsNot Nothing

        AddHandler P.Txt.TextChanged, AddressOf Txt_TextChanged
        AddHandler P.Txt.KeyDown, AddressOf Txt_KeyDown
        AddHandler P.Txt.KeyUp, AddressOf Txt_KeyUp
        AddHandler P.Txt.Validating, AddressOf Txt_Validating

        ' The editor's alignment follows the cell's drawing alignment: Far maps to Right, Center
        ' to Center, and any other value to Left.
        Select Case P.CurrentCell.PolyStructure.StFormat.Alignment
            Case StringAlignment.Far
                P.Txt.TextAlign = HorizontalAlignment.Right
            Case StringAlignment.Center
                P.Txt.TextAlign = HorizontalAlignment.Center
            Case Else
                P.Txt.TextAlign = HorizontalAlignment.Left
        End Select

        ' Folder cells get single-line file-system autocompletion. All other cells become
        ' multiline.
        If P.CurrentCell.Format.ToLower = "folder" Or P.CurrentCell.Format.ToLower = "imgfolder" Then
            P.Txt.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            P.Txt.AutoCompleteSource = AutoCompleteSource.FileSystem
        Else
            P.Txt.Multiline = True
        End If

        If F Then
            ' On the filter row, an empty Value is taken from the current filter for this field. A
            ' filter entry that holds a DataTable is not shown as text.
            If Value = "" And P.CurrentFilter.Contains(P.CurrentCell.FieldNameWithoutAccodance) Then
                If P.CurrentFilter.Item(P.CurrentCell.FieldNameWithoutAccodance).GetType IsNot GetType(DataTable) Then
                    Value = CStr(P.CurrentFilter.Item(P.CurrentCell.FieldNameWithoutAccodance))
                End If
            End If
            P.Txt.Text = Value
        Else
            If P.Create = False Then
                If P.CurrentCell.FieldName.Contains("{") = False OrElse ((P.CurrentDt.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) = False Or P.CurrentCell.FieldName = "") And F = False) Then
                    Exit Sub
                End If
                If Value = "" Then
                    ' Guid columns are shown through ToString and any error is ignored. Other
                    ' columns show null as "", and "aes-256…" formats are decrypted before
                    ' display.
                    If P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).DataType.ToString = "System.Guid" Then
                        Try
                            P.Txt.Text = CStr(P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance).ToString)
                        Catch
                        End Try
                    Else
                        P.Txt.Text = CStr(General.Isnull(P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance), ""))
                        If P.CurrentCell.Format.ToLower.StartsWith("aes-256") Then
                            P.Txt.Text = General.Decrypt(P.Txt.Text, "")
                        End If
                    End If
                Else
                    If My.Computer.Keyboard.ShiftKeyDown = False And My.Computer.Keyboard.CapsLock = False Then
                        P.Txt.Text = Value
                    Else
                        P.Txt.Text = Value
                    End If
                End If
            Else
                ' In Create mode the editor shows the field definition itself. The header row (-1)
                ' shows the title, then the field name, and other rows show the field name.
                If P.CurrentCell.Row = -1 Then
                    P.Txt.Text = If(Value = "", P.CurrentCell.Title, Value)
                    If P.Txt.Text = "" Then
                        P.Txt.Text = P.CurrentCell.FieldName
                    End If
                Else
                    P.Txt.Text = If(Value <> "", Value, P.CurrentCell.FieldName)
                End If
            End If
        End If
        P.Txt.Font = P.CurrentCell.Font
        PositioningTxt(P)
        P.Txt.BorderStyle = BorderStyle.None

        P.Txt.Visible = True
        P.Controls.Add(P.Txt)

        P.Pcb = Nothing
        ' Without typed text, the loaded content is fully selected and the combo list opens for
        ' non-filter cells. With typed text, the caret goes to the end and Txt_KeyUp is called as
        ' if A had been released, so the after-typing handling runs on that text.
        If Value = "" Then
            P.Txt.SelectAll()
            If F = False Then
                ViewPolyCombobox(P, P.Txt.Text, Value = "")
            End If
        Else
            P.Txt.SelectionStart = P.Txt.Text.Length
            If F = False Then
                Txt_KeyUp(P.Txt, New KeyEventArgs(Keys.A))
            End If
        End If
        If P.Txt IsNot Nothing Then
            P.Txt.Focus()
        End If
        P.Refresh()
    End Sub


    ''' <summary>
    ''' Returns True when a touch keyboard took over or the cell is read-only, and False when normal
    ''' editing may continue. EditCell stops on True.
    ''' </summary>
    Public Function TestCellIsTactileKey(ByVal P As PolyGrid, ByVal Pc As PolyCellStructure) As Boolean
        If Pols Is Nothing Then
            Return False
        End If
        ' TactileKeyValueValidate is set around GotoCell and ValueValidate below. Calls that come
        ' back into this function during those steps return True at once instead of opening a
        ' second keyboard.
        If TactileKeyValueValidate Then
            Return True
        End If

        'Recuperation de la chaine
        Dim Chaine As String = Pc.Xml.GetAttribute("tactilekey")
        ' The "tactilekey" attribute is split on ";". Part 0 is the key list, parts 1 and 2 are
        ' the column and line counts, and part 3 "True" starts from an empty value. Fewer than
        ' four parts makes the indexing throw. The filter bar never uses it.
        Dim FiltreBar As Boolean = P.IsGrid And P.CurrentCell.Top = 0 And P.ViewFilter
        If Chaine <> "" And FiltreBar = False Then
            If Is__ReadOnly__(P, P.CurrentDr, P.CurrentCell, False) Then
                Return True
            End If

            TactileKeyValueValidate = True
            P.SelectedZones.Clear()
            GotoCell(P, 0, 0, False)
            TactileKeyValueValidate = False
            Using Clc As New PolyKeyboard With {
             .Pol = P
            }
            Dim PTcK As String() = Chaine.Split(";")
            Clc.Text = "Edition de la cellule " & Pc.Title
            Clc.Pnl1.Visible = False
            Clc.Pnl1.Height = 0
            Dim Value As String = ""
            If PTcK(3) <> "True" Then
                Value = General.Isnull(P.CurrentDr(Pc.FieldNameWithoutAccodance), "").ToString
            End If
            Clc.LoadData(PTcK(0), CType(PTcK(1), Int16), CType(PTcK(2), Int16), CStr(GetFormattingValue(Value, P.CurrentCell.PolyStructure, P, P.CurrentDr)))
            ' Saved keyboard bounds are read from configuration as "left;top;width;height" under
            ' the grid id and field. Unparsable values leave the default bounds.
            Dim KeyBoardDim As String = Appli.App.GetConfigElement(("polymorphe/" & P.Id & "/tactilekey/dim/") + P.CurrentCell.FieldNameWithoutAccodance, "")
            If KeyBoardDim <> "" Then
                Dim KyD As String() = KeyBoardDim.Split(";")
                Try
                    Clc.SetBounds(CInt(KyD(0)), CInt(KyD(1)), CInt(KyD(2)), CInt(KyD(3)))
                Catch
                End Try
            End If
            ' On OK the typed text is validated with the re-entry flag set. Enter is then sent to
            ' move on. If that changed the current cell, TestTactileAuto may open the next
            ' keyboard. A cancel returns False.
            If Clc.ShowDialog(P) = DialogResult.OK Then
                TactileKeyValueValidate = True
                ValueValidate(P, Clc.Lbl.Text)
                TactileKeyValueValidate = False
                PolyGrid_MouseUp(P)
                Dim OC As PolyCell = P.CurrentCell
                P.SendKey(New KeyEventArgs(Keys.Enter))

                If Not (OC.Row = P.CurrentCell.Row And OC.Column = P.CurrentCell.Column) Then
                    TestTactileAuto(P)
                End If
            Else
                Return False
            End If
            Return True
            End Using
        Else

            ' Without a tactilekey attribute, the Windows on-screen keyboard (osk.exe in system32)
            ' is launched when TactileKeyboard is enabled. The result stays False, so inline
            ' editing still opens.
            If Pols.TactileKeyboard Then
                FollowHyperLink(Environment.GetFolderPath(Environment.SpecialFolder.Windows) & "\system32\osk.exe")
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Shows a standalone touch keyboard of the given size and returns its text on OK. A cancel
    ''' returns "", so a cancel cannot be told apart from an empty entry.
    ''' </summary>
    Public Function ShowTactileKey(ByVal Title As String, ByVal List As String, ByVal ColQty As Int16, ByVal LineQty As Int16, ByVal StartValue As String, ByVal Width As Int16, ByVal Height As Int16) As String

        Using Clc As New PolyKeyboard With {
            .Text = Title
        }
        Clc.Pnl1.Visible = False
        Clc.Pnl1.Height = 0

        Clc.Width = Width
        Clc.Height = Height
        Clc.LoadData(List, ColQty, LineQty, StartValue)

        If Clc.ShowDialog() = DialogResult.OK Then
            Return Clc.Lbl.Text
        Else
            Return ""
        End If
        End Using
    End Function

End Module
