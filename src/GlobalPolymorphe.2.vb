' Handles cell navigation, mouse hovering and column resizing for the PolyGrid control, which
' draws either a scrolling grid or a single-record form. GotoCellGrid moves the current cell by a
' row and column offset, skips read-only columns and then adjusts the vertical (Vs) and horizontal
' (Hs) scrollbars. AjustHSOnLastColum then scrolls right until the current cell fits on screen.
' PolyGrid_MouseMove picks the cursor, drives drag selection and column resizing, and builds
' tooltips. Both paths use GetSizeString to measure text on a shared cached Graphics, and errors
' from either path go to WriteErrorInLog.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml
Imports SQPZFunctions.Db
Imports SQPZFunctions.Appli
Imports SQPZFunctions.General
Imports SQPZFunctions.General.MessageType
Imports Sequoia_PX_NET.GlobalFunctions
Imports Sequoia_PX_NET.GlobalPolymorphe.NavigantDansContexte
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Windows.Forms.AxHost
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Partial Public Module GlobalPolymorphe
#Region "PolyGrille Subs"



    ''' <summary>
    ''' Moves the current cell by RowAdd rows and ColumnAdd columns, wrapping past either end of a
    ''' row onto the neighbouring row. A RowAdd of 20 means one page down, not 20 rows. All
    ''' exceptions are swallowed, so a failed move leaves the grid as it was.
    ''' </summary>
    Private Sub GotoCellGrid(P As PolyGrid, RowAdd As Integer, ColumnAdd As Integer)
        Try
            ' Limits an upward move so it stops at row 0. For example, RowAdd -5 from row 3
            ' becomes -3.
            If RowAdd < 0 And Math.Abs(RowAdd) > P.CurrentCell.Row Then
                RowAdd = (0 - P.CurrentCell.Row)
            End If
            Dim GoPrev As Boolean = False
            Dim GoNext As Boolean = False
            Dim col As Integer = (P.CurrentCell.Column + ColumnAdd)
            ' Moving left from the first column wraps to the last column of the previous row.
            ' GoPrev makes the horizontal scroll code below treat this as a move to the right.
            If col < 0 Then
                col = P.Columns.Count - 1
                RowAdd = -1
                GoPrev = True
            End If
            If col > P.Columns.Count - 1 Then
                ' In Create mode, moving right from the last column does nothing rather than
                ' wrapping to a new row.
                If P.Create Then
                    Exit Sub
                End If
                col = 0
                RowAdd = 1
                GoNext = True
            End If
            ' Skips read-only columns in the direction of travel. Read-only is tested on row 0's
            ' cell for that column, so it applies per column, not per row. cpt counts wraps, and
            ' the loop gives up after a second wrap so it cannot spin forever on a row where every
            ' column is read-only.
            If Not P.Create AndAlso (ColumnAdd <> 0 And P.CurrentCell.Row >= 0) Then
                Dim cpt As Short = 0
                While (Is__ReadOnly__(P, P.CurrentDr, GetCellByRowColum(P, 0, col), True))
                    If cpt > 1 Then
                        Exit Sub
                    End If
                    col = col + ColumnAdd
                    If col > P.Columns.Count - 1 Then
                        col = 0
                        RowAdd = 1
                        GoNext = True
                        cpt += 1
                    End If
                    If col = -1 Then
                        col = P.Columns.Count - 1
                        RowAdd = -1
                        GoPrev = True
                        cpt += 1
                    End If
                End While
            End If
            ' Turns RowAdd into the target row. The value 20 moves by the number of visible rows,
            ' LastVisibleRow minus Vs.Value. For example, from row 5 with LastVisibleRow 14 and
            ' Vs.Value 3, the target is 5 + 11 = 16. Any other value moves by its own size,
            ' keeping its sign.
            Dim row As Integer = P.CurrentCell.Row + If(RowAdd = 0, 0, (If(RowAdd > 0, 1, -1) * If(RowAdd = 20, P.LastVisibleRow - P.Vs.Value, Math.Abs(RowAdd))))
            ' Outside Create mode, row -1 is raised to 0 and -3 to -2, so negative rows stay at
            ' -2. In Create mode, nothing goes below -1.
            If Not P.Create Then
                If row = -1 Then
                    row = 0
                End If
                If row = -3 Then
                    row = -2
                End If
            Else
                If row < -1 Then
                    row = -1
                End If
            End If
            ' Caps the row at the data count. Without NotInsertedRow, row equal to Bs.Count is
            ' allowed, which is one past the last record. For example, with 10 records, row 10
            ' stays 10 here but becomes 9 when NotInsertedRow is set.
            If P.Bs.Count = 0 And Not P.Create Then
                row = 0
            Else
                If row > 0 Then
                    If Not P.NotInsertedRow Then
                        If row > P.Bs.Count Then
                            row = P.Bs.Count - 1
                        End If
                    Else
                        If row > P.Bs.Count - 1 Then
                            row = P.Bs.Count - 1
                        End If
                    End If
                End If
            End If
            ' A one-row step scrolls Vs by at most one row at a time. The first check uses
            ' LastVisibleRow. The second runs after the cell is fetched and scrolls again if the
            ' cell's bottom still lies past the control. Vs is not pushed past Maximum - 1.
            If RowAdd = 1 Then
                If P.LastVisibleRow < row And P.VSVisible Then
                    P.Vs.Value += (If(P.Vs.Value <> P.Vs.Maximum - 1, 1, 0))
                End If
                P.CurrentCell = GetCellByRowColum(P, row, col)
                If (P.CurrentCell.Top + P.CurrentCell.Height) > P.Height Then
                    Try
                        P.Vs.Value += (If(P.Vs.Value <> P.Vs.Maximum - 1, 1, 0))
                    Catch
                    End Try
                End If
            ElseIf RowAdd = -1 Then
                If row < P.Vs.Value And P.Vs.Value > 0 Then
                    P.Vs.Value -= 1
                End If
            ElseIf RowAdd <> 0 Then
                P.Vs.Value = If(row < 0, 0, row)
            End If
            P.CurrentCell = GetCellByRowColum(P, row, col)
            ' After a move right or a wrap to the last column, DV is how far the cell's right edge
            ' runs past the visible width. Hs then moves forward one column for each column width
            ' needed to cover DV.
            If (ColumnAdd = 1 Or GoPrev) And P.HSVisible Then
                Dim DV As Single = ((P.CurrentCell.Left + P.CurrentCell.Width) - PolyWidth(P)) -
                P.Columns(P.Hs.Value).Left
                Dim NewColumnPosition As Integer = P.Hs.Value
                If DV > 0 Then
                    For i = P.Hs.Value To P.Hs.Maximum
                        If NewColumnPosition < P.Hs.Maximum Then
                            NewColumnPosition += 1
                        End If
                        DV -= P.Columns(i).Width
                        If DV < 0 Then
                            Exit For
                        End If
                    Next
                    P.Hs.Value = NewColumnPosition
                End If
            End If
            ' After a move left or a wrap to column 0, if the cell starts left of the first
            ' scrollable column after the frozen ones, Hs is set back so that column becomes
            ' visible. This is done by finding the column whose Left matches the cell's Left.
            If (ColumnAdd = -1 Or GoNext) AndAlso P.CurrentCell.Left < (P.Columns(P.Hs.Value +
              P.FreezeCount).Left) Then
                For i = P.Hs.Value + P.FreezeCount To 0 Step -1
                    If P.CurrentCell.Left = P.Columns(i).Left And (i - P.FreezeCount) >= 0 Then
                        P.Hs.Value = i - P.FreezeCount
                        Exit For
                    End If
                Next i
            End If
            ' Hs never starts after the current column, so the current cell cannot be scrolled out
            ' to the left.
            If P.HSVisible And Not P.CurrentCell Is Nothing AndAlso P.Hs.Value > P.CurrentCell.Column Then
                P.Hs.Value = P.CurrentCell.Column
            End If
            RecalcFreezeColumns(P)
            ' The cell is fetched again because RecalcFreezeColumns and the scroll changes can
            ' move cell positions.
            P.CurrentCell = GetCellByRowColum(P, row, col)
            AjustHSOnLastColum(P, row, col)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Scrolls right one column at a time until the current cell's right edge fits on screen. The
    ''' row header width and the vertical scrollbar width are counted in that fit. The cell is
    ''' fetched again after each step because its Left changes with Hs. The 200-pass cap ends the
    ''' loop when Hs reaches Maximum and the cell still does not fit.
    ''' </summary>
    Private Sub AjustHSOnLastColum(P As PolyGrid, Row As Integer, Column As Integer)
        If P.IsGrid AndAlso P.Hs.Visible Then
            Dim cpt As Integer = 0
            While True

                Dim DV As Single = ((P.CurrentCell.Left + P.CurrentCell.Width) - P.Columns(P.Hs.Value).Left)
                If DV + If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) + If(P.Vs.Visible, P.Vs.Width, 0) > P.Width Then
                    If P.Hs.Value < P.Hs.Maximum Then
                        P.Hs.Value += 1
                        P.CurrentCell = GetCellByRowColum(P, Row, Column)
                    End If
                Else
                    Exit While
                End If
                cpt += 1
                If cpt > 200 Then
                    Exit While
                End If
            End While
        End If
    End Sub

    Friend Sub PolyGrid_MouseMove(P As PolyGrid, e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Columns(Hs.Value) is used throughout as the scroll offset, so an out-of-range Hs
            ' ends the handler early.
            If P.Hs.Value >= P.Columns.Count Or P.Hs.Value < 0 Then
                Exit Sub
            End If
            Dim LFlag As Boolean = False
            Dim CellFromPosition As PolyCell = GetCellByPosition(P, e.X, e.Y)

            ' In the grid's header band, the cursor becomes a resize cursor when the mouse is
            ' within 5 px of a visible column's right edge (20 px on touch screens). For example,
            ' with an edge at 200 in scrolled coordinates, mouse X from 195 to 205 after
            ' subtracting the row header matches. LFlag records that some cursor was chosen.
            If P.IsGrid And e.Y >= GetTopOfColumnHeader(P) And e.Y <= GetTopOfFirstLine(P) Then
                For Each PS As PolyCellStructure In P.Columns
                    If PS.Hidden = True Then
                        Continue For
                    End If
                    If PS.Left - P.Columns(P.Hs.Value).Left + PS.Width - (5 + (If(Pols.Tactile, 15, 0))) <= e.X - If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) And PS.Left - P.Columns(P.Hs.Value).Left + PS.Width + 5 + (If(Pols.Tactile, 15, 0)) >= e.X - If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) Then
                        P.Cursor = Cursors.SizeWE
                        LFlag = True
                    End If
                Next
            End If
            ' Hypertext cells show a hand cursor only while the mouse is over the measured text,
            ' not over the empty part of the cell. In grid mode, X is shifted by the scroll offset
            ' and the row header. In form mode, raw X is compared with the cell.
            If Not CellFromPosition Is Nothing And Not P.Bs Is Nothing AndAlso (CellFromPosition.PolyStructure.IsHypertext And P.Cursor <> Cursors.SizeWE) Then
                Dim Size As SizeF
                If P.IsGrid Then
                    If CellFromPosition.Row >= 0 And P.Bs.Count > 0 And CellFromPosition.Row <= P.Bs.Count - 1 Then
                        Size = GetSizeString(Isnull((CType(P.Bs.Item(CellFromPosition.Row), DataRowView).Row.Item(CellFromPosition.FieldNameWithoutAccodance)), "").ToString(), CellFromPosition.Font, CellFromPosition.Width)
                        If e.X + P.Columns(P.Hs.Value).Left - If(P.ViewRowHeader, DefaultRowHeaderWidth, 0) < (CellFromPosition.Left + Size.Width) Then
                            P.Cursor = Cursors.Hand
                            LFlag = True
                        End If
                    End If
                Else
                    If Not P.CurrentDr Is Nothing AndAlso True Then
                        Size = GetSizeString(Isnull((P.CurrentDr.Item(CellFromPosition.FieldNameWithoutAccodance)), "").ToString(), CellFromPosition.Font, CellFromPosition.Width)
                        If e.X < (CellFromPosition.Left + Size.Width) Then
                            P.Cursor = Cursors.Hand
                            LFlag = True
                        End If
                    End If
                End If
            End If
            ' With the left button held and no resize in progress, a drag selection grows to the
            ' cell under the mouse. Vs scrolls one row when the mouse is within 5 px of the bottom
            ' edge (above Hs) or of the first data line.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If P.ColumnResize Is Nothing Then
                    If IsBuildSelectedCell Then
                        If e.Y >= (P.Height - (If(P.HSVisible, P.Hs.Height, 0)) - 5) And P.VSVisible Then
                            If P.Vs.Value < P.Vs.Maximum Then
                                P.Vs.Value += 1
                                P.Refresh()
                            End If
                        End If
                        If e.Y <= GetTopOfFirstLine(P) + 5 And P.VSVisible Then
                            If P.Vs.Value > 0 Then
                                P.Vs.Value -= 1
                                P.Refresh()
                            End If
                        End If
                        If Not CellFromPosition Is Nothing AndAlso (CellFromPosition.Row <> P.CurrentCell.Row Or CellFromPosition.Column <> P.CurrentCell.Column) Then
                            ' A selection that started on a data row is not extended onto header
                            ' or filter rows, which have negative row numbers.
                            If P.StartRow >= 0 And CellFromPosition.Row < 0 Then
                                Exit Sub
                            End If
                            P.CurrentCell = CellFromPosition
                            BuildSelectedCells(P, e.X)
                            P.Refresh()
                        End If
                    End If
                Else
                    ' During a resize, the new width is the mouse X minus the column's scrolled
                    ' Left and the row header width. For example, with Left 300, scroll offset 100
                    ' and X 350, L is 150 before the header is subtracted.
                    Dim L As Single = e.X - (P.ColumnResize.Left - P.Columns(P.Hs.Value).Left)
                    Dim Delta As Integer = L - (If(P.ViewRowHeader, DefaultRowHeaderWidth, 0))
                    ' Widths of 10 px or less are ignored. Boolean columns are kept at least 40 px
                    ' wide.
                    If Delta > 10 Then
                        If P.CurrentDt.Columns.Contains(P.ColumnResize.FieldNameWithoutAccodance) Then
                            If P.CurrentDt.Columns(P.ColumnResize.FieldNameWithoutAccodance).DataType.ToString() = "System.Boolean" And Delta < 40 Then
                                Delta = 40
                            End If
                            ' The width is divided by Zoom so it is stored at 100% scale. For
                            ' example, 120 px at zoom 1.5 stores 80. Without an Id it goes into
                            ' the column's XML; with an Id it goes into the application config
                            ' under polymorphe/Id/columnwidth/field. Rows and paint are then
                            ' rebuilt.
                            If Isnull(P.Id, "") = "" Then
                                P.ColumnResize.Xml.SetAttribute("width", Delta / P.Zoom)
                            Else
                                App.SetConfigElement("polymorphe/" & P.Id & "/columnwidth/" &
                            P.ColumnResize.FieldNameWithoutAccodance, Delta / P.Zoom)
                            End If
                            InitRowHeight(P)
                            PolyGridInitPaint(P)
                            P.EventColumnHeaderResize()
                            P.Refresh()
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' When the mouse is over no resize edge and no link, the cursor is reset and
            ' ColumnResize is cleared, so a resize cannot continue once the mouse leaves a border.
            If Not LFlag Then
                P.Cursor = Cursors.Default
                P.ColumnResize = Nothing
            End If


            '-------------------Affiche le toolTip pour le totalisateur-----------


            If P.IsGrid And P.ViewTotal Then
                ' In the totals band at the bottom, above Hs, the tooltip shows min, max and
                ' average for numeric columns whose total type is not "empty". The handler then
                ' returns, so the cell tooltip below is skipped. If anything fails, the tooltip is
                ' cleared and the handler goes on.
                If e.Y > P.Height - (DefaultRowHeight) - (If(P.HSVisible, P.Hs.Height, 0)
                    ) Then
                    Try
                        CellFromPosition = GetCellByPosition(P, e.X, 0)

                        If CellFromPosition?.PolyStructure.TotalColumn.ToLower() <> "empty" And PolyGridColumnIsNumeric(P, CellFromPosition?.PolyStructure) Then
                            P.Tp.SetToolTip(P, "Min : " & CellFromPosition.PolyStructure.TMin.ToString & vbCrLf & "Max : " & CellFromPosition.PolyStructure.TMax.ToString & vbCrLf & "Moyenne : " & CellFromPosition.PolyStructure.TAvg.ToString)
                        End If
                        Exit Sub
                    Catch
                        P.Tp.SetToolTip(P, "")
                    End Try
                End If
            End If
            '-------------------------------------------------------------------

            If Not CellFromPosition Is Nothing Then
                '----Affiche le tooltip pour le texte complet

                Dim drToolTipp As DataRow = GetDrByRowIndex(P, CellFromPosition.Row)
                ' sMsg gathers the tooltip lines. Companion columns named __BackColor__ or
                ' __ForeColor__ plus the field name can hold a value with a ";". The text after
                ' the first ";" becomes a line, so "abc;Overdue" adds "Overdue".
                Dim sMsg As String = ""
                Try
                    If Not drToolTipp Is Nothing Then
                        If drToolTipp.Table.Columns.Contains("__BackColor__" + CellFromPosition.FieldNameWithoutAccodance) Then
                            If Isnull(drToolTipp.Item("__BackColor__" + CellFromPosition.FieldNameWithoutAccodance), "").ToString().IndexOf(";") > 0 Then
                                sMsg = sMsg + drToolTipp.Item("__BackColor__" +
                          CellFromPosition.FieldNameWithoutAccodance).ToString().Split(";")(1) + vbLf
                            End If
                        End If
                        If drToolTipp.Table.Columns.Contains("__ForeColor__" + CellFromPosition.FieldNameWithoutAccodance) Then
                            If Isnull(drToolTipp.Item("__ForeColor__" + CellFromPosition.FieldNameWithoutAccodance), "").ToString().IndexOf(";") > 0 Then
                                sMsg = sMsg + drToolTipp.Item("__ForeColor__" +
                          CellFromPosition.FieldNameWithoutAccodance).ToString().Split(";")(1) + vbLf
                            End If
                        End If
                    End If

                    ' And binds tighter than Or here. Column help is added in the grid's header
                    ' band, below the filter row when it is shown and above the first data row. In
                    ' form mode, help is added anywhere except the filter-row strip.
                    If Not (P.IsGrid And e.Y >= (If(P.ViewFilter, 2, 1) * (DefaultRowHeight)) * P.Zoom Or e.Y < (If(P.ViewFilter, (DefaultRowHeight * P.Zoom), 0))) AndAlso CellFromPosition.PolyStructure.Help <> "" Then
                        sMsg = sMsg + RtfToText(CellFromPosition.PolyStructure.Help) & vbLf
                    End If
                Catch
                End Try
                Try


                    ' The cell's full text is added only for string columns, and only when its
                    ' wrapped height at the cell width is greater than the cell height, meaning
                    ' the cell shows it cut off. RTF is converted to plain text and cut to 2000
                    ' characters before measuring.
                    If Not drToolTipp Is Nothing And CellFromPosition.Height > 0 Then
                        Dim dc As DataColumn = P.CurrentDt.Columns.Item(CellFromPosition.FieldNameWithoutAccodance)
                        If Not dc Is Nothing AndAlso dc.DataType Is GetType(String) Then
                            Dim sT As String = Isnull(drToolTipp.Item(CellFromPosition.FieldNameWithoutAccodance), "").ToString()
                            If sT <> "" Then
                                sT = RtfToText(sT)
                                If sT.Length > 2000 Then
                                    sT = sT.Substring(0, 2000)
                                End If
                                Try
                                    Dim t As SizeF = GetSizeString(sT, CellFromPosition.Font, CellFromPosition.Width)
                                    If t.Height > CellFromPosition.Height Then
                                        sMsg = sMsg + If(sMsg = "", "", vbCrLf) + sT
                                    End If
                                Catch ex As Exception
                                    WriteErrorInLog(ex.Message & "(PolyGrid_MouseMove - 10)")
                                End Try
                            End If
                        End If
                    End If

                Catch
                End Try
                ' The whole message is also capped at 2000 characters, with "..." added when it is
                ' cut.
                If sMsg.Length > 2000 Then
                    sMsg = sMsg.Substring(0, 2000) + "..."
                End If


                ' The tooltip is reset only when its text or title changes. Otherwise every mouse
                ' move would hide and show it again.
                If P.Tp.GetToolTip(P) <> sMsg Or P.Tp.ToolTipTitle <> CellFromPosition.Title Then
                    P.Tp.Hide(P)
                    P.Tp.ToolTipTitle = CellFromPosition.Title
                    P.Tp.SetToolTip(P, sMsg)
                End If

            End If


        Catch ex As Exception
            WriteErrorInLog(ex.Message & "(PolyGrid_MouseMove)")
        End Try
    End Sub


    ''' <summary> ****Obtenir la largeur d'une chaine de caractere**** </summary>
    Public Function GetSizeString(S As String, F As Font, Optional width As Single = -1, Optional Ft As StringFormat = Nothing, Optional SizeBase As SizeF = Nothing) As SizeF
        ' Measures on one hidden Panel's Graphics, created on first use and then reused through
        ' Pnl and GPnl. An empty SizeBase counts as not given. A width of -1 measures without
        ' wrapping; any other width wraps at that width.
        Try
            If Pnl Is Nothing Then
                Pnl = New Panel
                GPnl = Pnl.CreateGraphics
            End If
            If SizeBase = Nothing Then
                If width = -1 Then
                    Return GPnl.MeasureString(S, F)
                Else
                    Return GPnl.MeasureString(S, F, CInt(width), Ft)

                End If
            Else
                Return GPnl.MeasureString(S, F, SizeBase, Ft)
            End If
        Catch ex As Exception
            WriteErrorInLog(ex.Message & "(GetSizeString)")
            ' On failure, returns the requested width by 30, so width -1 gives a negative width.
            Return New SizeF(width, 30)
        End Try
    End Function

    Public Sub WriteErrorInLog(Msg As String)
        Try
            ' Adds a timestamped line to Erreur.txt in the startup folder. Logging errors are
            ' swallowed so that callers inside Catch blocks cannot throw again.
            My.Computer.FileSystem.WriteAllText(Application.StartupPath + "\Erreur.txt", Now.ToString("dd/MM/yy HH:mm:ss:ffffff") & vbCrLf & Msg & vbCrLf, True)
        Catch
        End Try
    End Sub


#End Region

End Module
