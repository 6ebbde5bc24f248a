' Implements the PolyGrid control's painting of the empty area below the rows, the column header
' context menu, row searches, quick filters and a few XML helpers. A column width is stored in one
' of two places: on the column's Xml "width" attribute when Id is empty, otherwise in the config
' under "polymorphe/<Id>/columnwidth/<field>". Every width change then goes through
' AfterResizeColumn, which rebuilds the layout, notifies listeners, repaints and fixes the
' horizontal scrollbar in that order. The search methods set StopRedraw while they move the
' current cell and scroll, then refresh once at the end.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.Appli

Partial Public Class PolyGrid
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Raised only from AfterResizeColumn, after row heights and paint data have been rebuilt, so
    ''' handlers already see the new widths.
    ''' </summary>
    Public Event ColumnHeaderResize As ColumnHeaderResizeEventHandler


    Private Sub PolyRows_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Nothing is painted while the current row is deleted, since its fields can no longer be
        ' read.
        If (Me.CurrentDr Is Nothing OrElse Me.CurrentDr.RowState <> DataRowState.Deleted) Then
            Dim RowsHeight As Integer = Convert.ToInt32(RefreshPolyGrid(Me, e.Graphics, False, 0, 0, 1, 1))
            ' RowsHeight is the bottom of the drawn rows; for example, 120 px of rows in a 300 px
            ' control fills the band from y=121 downwards, unless totals are shown.
            If RowsHeight < Me.Height And Not Me.ViewTotal Then
                Dim DefaultBackColorPolymorphe As Color = General.Isnull(Me.PDefaultBackColorPolymoprhe, GlobalFunctions.DefaultBackColorPolymorphe)
                ' The exact type is compared, so a control derived from PolyCombo keeps the
                ' default colour.
                If Me.Parent IsNot Nothing AndAlso Me.Parent.GetType = GetType(PolyCombo) Then
                    DefaultBackColorPolymorphe = BackColorComboPolyList
                End If
                Using BackBrush As New SolidBrush(DefaultBackColorPolymorphe)
                    e.Graphics.FillRectangle(BackBrush, 0, RowsHeight + 1, Me.Width, Me.Height)
                End Using

                ' In create mode the empty area shows a caption: the grid named "Gr" is described
                ' as the table part, and any other grid as the single-record form.
                If Me.Create Then
                    Dim Texte As String = If(Me.Name = "Gr", "Partie Haute", "Partie Basse")
                    Dim SizeText As SizeF = e.Graphics.MeasureString(Texte, DefaultFontCreateModeTitle, Me.Width)
                    e.Graphics.DrawString(Texte, DefaultFontCreateModeTitle, Brushes.DarkGray, New PointF(20, RowsHeight + 10))
                    Texte = If(Me.Name = "Gr", "Vos données seront présentées sous forme de tableau.", "Vos données seront présentées sous forme de formulaire d'enregistrement unique.")
                    e.Graphics.DrawString(Texte, DefaultFontCreateModeSubTitle, Brushes.DarkGray, New PointF(20, RowsHeight + 10 + SizeText.Height))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer is stopped during the toggle and repaint, so the next interval counts from after
    ''' the Refresh finishes.
    ''' </summary>
    Private Sub Flashing_Tick(sender As Object, e As EventArgs) Handles Flashing.Tick
        Me.Flashing.Stop()
        Me.Flash = Not Me.Flash
        Me.Refresh()
        Me.Flashing.Start()
    End Sub


    Private Sub Tp_Draw(sender As Object, e As DrawToolTipEventArgs) Handles Tp.Draw
    End Sub

    Private Sub CmnuColumnHeader_Opening(sender As Object, e As CancelEventArgs) Handles CmnuColumnHeader.Opening
        ' The column-chooser entry is hidden in GED mode.
        Me.TSParColumns.Visible = Not Me.Ged
    End Sub

    Private Sub TSOrderCresc_Click(sender As Object, e As EventArgs) Handles TSOrderCresc.Click
        DgOrder(Me, "ASC")
    End Sub

    Private Sub TSOrderDesc_Click(sender As Object, e As EventArgs) Handles TSOrderDesc.Click
        DgOrder(Me, "DESC")
    End Sub

    Private Sub TSReinit_Click(sender As Object, e As EventArgs) Handles TSReinit.Click
        ' "NOTHING" is passed as a literal mode string to DgOrder, not as Nothing.
        DgOrder(Me, "NOTHING")

    End Sub


    Private Sub TSSelectColumn_Click(sender As Object, e As EventArgs) Handles TSSelectColumn.Click
        ' Selects the clicked column over every row. For column 3 with 10 rows, the zone string is
        ' "0,3,9,3, False,False".
        Me.CurrentCell = GetCellByRowColum(Me, 0, Me.ColumnHeaderClick.ColumnIndex)
        Me.SelectedZones.Clear()
        Me.SelectedZones.Add("0," & Me.ColumnHeaderClick.ColumnIndex.ToString & "," & (Me.Bs.Count - 1).ToString & "," & Me.ColumnHeaderClick.ColumnIndex.ToString & ", False,False")
        SendViewMessage(Me, "")
        Me.Refresh()
    End Sub

    Private Sub TSAdjustCol_Click(sender As Object, e As EventArgs) Handles TSAdjustCol.Click
        ' AdjustCol's return value is not used here, and 0 is passed as the maximum width.
        AdjustCol(Me, ColumnHeaderClick, 0)
        AfterResizeColumn()
    End Sub

    Private Sub AfterResizeColumn()
        InitRowHeight(Me)
        PolyGridInitPaint(Me)
        RaiseEvent ColumnHeaderResize()
        Me.Refresh()

        ' The scrollbar is adjusted only after Refresh, once the new total width has been painted.
        AdjustHorizontalScrollBar(Me)

    End Sub

    Private Sub TSAdjustCols_Click(sender As Object, e As EventArgs) Handles TSAdjustCols.Click
        AdjustAllColumnsWidth(0)
    End Sub

    ''' <summary>
    ''' Left is recomputed cumulatively. Hidden columns keep their width and still advance Left. For
    ''' example, widths 50, 30 (hidden) and 80 give lefts 0, 50 and 80. In GED mode the ICONE column
    ''' keeps its width.
    ''' </summary>
    Sub AdjustAllColumnsWidth(MaxWidth As Integer)
        Dim Left As Integer = 0
        For Each Col In Columns
            Col.Left = Left
            If (Me.GED And Col.FieldNameWithoutAccodance <> "ICONE" Or Not Me.GED) AndAlso Not Col.Hidden Then
                Col.Width = AdjustCol(Me, Col, MaxWidth)
            End If
            Left += Col.Width
        Next
        AfterResizeColumn()
    End Sub
    Private Sub Ts_Size_Col_Click(sender As Object, e As EventArgs) Handles Ts_Size_Col.Click
        ' Any exception from the prompt or from storing the width is swallowed, and the layout is
        ' then not rebuilt.
        Try
            Dim Size As Integer = PolyInputBox("Largeur de la colonne", "Polymorphe 3.0", 100, "", False)
            If General.Isnull(Me.Id, "") = "" Then
                ColumnHeaderClick.Xml.SetAttribute("width", Size)
            Else
                SetConfigElement("polymorphe/" & Id & "/columnwidth/" & Me.ColumnHeaderClick.FieldNameWithoutAccodance, Size)
            End If

            AfterResizeColumn()
        Catch

        End Try
    End Sub

    Private Sub TS_Size_Cols_Click(sender As Object, e As EventArgs) Handles TS_Size_Cols.Click
        Try
            Dim Size As Integer = PolyInputBox("Largeur des colonnes", "Polymorphe 3.0", 100, "", False)
            ' Applies the same entered width to every visible column, using the same Id-based
            ' choice of storage as a single column.
            For Each C In Me.Columns
                If Not C.Hidden Then
                    If General.Isnull(Me.Id, "") = "" Then
                        C.Xml.SetAttribute("width", Size)
                    Else
                        SetConfigElement("polymorphe/" & Id & "/columnwidth/" & C.FieldNameWithoutAccodance, Size)
                    End If
                End If
            Next
            AfterResizeColumn()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Does the same as TS_Size_Cols_Click with a fixed 100 and no prompt.
    ''' </summary>
    Sub InitAllColWith100()
        For Each C In Me.Columns
            If Not C.Hidden Then
                If General.Isnull(Me.Id, "") = "" Then
                    C.Xml.SetAttribute("width", 100)
                Else
                    SetConfigElement("polymorphe/" & Id & "/columnwidth/" & C.FieldNameWithoutAccodance, 100)
                End If
            End If
        Next
        AfterResizeColumn()
    End Sub

    Private Sub TSParColumns_Click(sender As Object, e As EventArgs) Handles TSParColumns.Click

        ' The config key follows Pol.Idp when a Pol exists, otherwise the grid's own Id.
        Dim Module1 = If(Me.Pol Is Nothing, Me.Id, Me.Pol.Idp)
        Dim ConfigElement As String = "Polygrid_MyColumns\" & Module1

        Dim DlgColumns As New PolyColumns(Me, GetConfigElement(ConfigElement, ""))


        ' OK saves the dialog's result, Ignore resets the key to an empty string, and any other
        ' result leaves the config untouched. The grid is repainted in every case.
        Select Case DlgColumns.ShowDialog()
            Case DialogResult.OK

                SetConfigElement(ConfigElement, DlgColumns.Result)
            Case DialogResult.Ignore
                SetConfigElement(ConfigElement, "")

        End Select


        PolyGridInitPaint(Me)
        Me.Refresh()
    End Sub

    Public Sub SearchRowue(ColumnName As String, Value As String)
        Try
            ' Bs.Find returns -1 when no row matches, and then nothing changes. A matching row
            ' keeps the current column, and the view scrolls only if the row lies outside
            ' Vs.Value..LastVisibleRow.
            Dim row = Me.Bs.Find(ColumnName, Value)
            If row >= 0 Then
                Dim c As Integer = If(Me.CurrentCell Is Nothing, 0, Me.CurrentCell.Column)
                Me.StopRedraw = True
                Me.CurrentCell = GetCellByRowColum(Me, row, c)
                BuildSelectedZoneByCurrentCell(Me)
                If Me.VSVisible AndAlso (row > Me.LastVisibleRow Or row < Me.Vs.Value) Then
                    Me.Vs.Value = row
                End If
                Me.StopRedraw = False
                Me.Refresh()
            End If
        Catch ex As Exception
            PolyStatusInfos(ex.Message, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Walks from the row next to the current one towards the top (ToUp) or the bottom. For
    ''' example, current row 5 going up tests 4, 3, ... 0. CurrentCell must be set before the call.
    ''' Rows whose read throws are skipped.
    ''' </summary>
    Public Sub SearchRowue(ColumnName As String, Value As String, IgnoreCase As Boolean, ToUp As Boolean, EntireWord As Boolean)

        Dim Dr As DataRowView
        Dim I As Integer
        Dim Trouve As Boolean = False
        For I = Me.CurrentCell.Row + If(ToUp, -1, 1) To If(ToUp, 0, Me.Bs.Count - 1) Step If(ToUp, -1, 1)
            Try
                Dr = Me.Bs.Item(I)
                If EntireWord Then
                    ' EntireWord compares the whole cell value with Value. A null cell counts as
                    ' an empty string.
                    If String.Equals(Isnull(Dr(ColumnName), "").ToString, Value.ToString, If(IgnoreCase, StringComparison.InvariantCultureIgnoreCase, StringComparison.InvariantCulture)) Then
                        Trouve = True
                        Exit For
                    End If

                Else
                    If IgnoreCase Then
                        ' Case is ignored by lowering both the cell text and the search value
                        ' before the substring test.
                        If Isnull(Dr(ColumnName), "").ToString.ToLower.Contains(Value.ToLower) Then
                            Trouve = True
                            Exit For
                        End If
                    Else
                        If Isnull(Dr(ColumnName), "").ToString.Contains(Value) Then
                            Trouve = True
                            Exit For
                        End If

                    End If
                End If

            Catch
            End Try
        Next
        If Trouve Then
            If I >= 0 Then
                Dim c As Integer = If(Me.CurrentCell Is Nothing, 0, Me.CurrentCell.Column)
                Me.StopRedraw = True
                Me.CurrentCell = GetCellByRowColum(Me, I, c)
                BuildSelectedZoneByCurrentCell(Me)
                If Me.VSVisible AndAlso (I > Me.LastVisibleRow Or I < Me.Vs.Value) Then
                    Me.Vs.Value = I
                End If
                Me.StopRedraw = False
                Me.Refresh()
            End If
        End If
    End Sub


    Public Sub ApplyFilter(Filter As String, SearchFields As String)
        Try
            ' The filter replaces any existing CurrentFilter and is flagged as coming from the
            ' quick search.
            Me.CurrentFilter.Clear()
            Me.FilterFromPols = True

            ' "*" expands to every String column of CurrentDt, joined by ";".
            If SearchFields = "*" Then
                SearchFields = ""
                For Each C As DataColumn In Me.CurrentDt.Columns
                    If C.DataType Is GetType(String) Then
                        SearchFields &= C.ColumnName & ";"
                    End If
                Next
                If Not SearchFields = "" Then SearchFields = SearchFields.Substring(0, SearchFields.Length - 1)
            End If
            If Not Filter = "" Then
                SearchPattern = ""
                ' "ab*c" becomes "%ab%c", a leading wildcard plus each * turned into %.
                Filter = "%" & Filter.Replace("*", "%")
                Dim Cols() As String
                ' Commas and semicolons are both treated as field separators.
                Cols = SearchFields.Replace(",", ";").Replace(";", "|").Split("|")
                For Each Col In Cols
                    Col = Col.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                    If Me.CurrentDt.Columns.Contains(Col) Then
                        SearchPattern &= "(" & GetStringFilter(Filter, Col, Me.CurrentDt.Columns(Col).DataType) & ") OR "
                    End If
                Next
                ' If no listed field exists, the first column is used. A table without columns
                ' makes Columns(0) throw, which shows the message.
                If SearchPattern = "" Then
                    Try

                        SearchPattern &= "(" & GetStringFilter(Filter, Me.CurrentDt.Columns(0).ColumnName, Me.CurrentDt.Columns(0).DataType) & ") OR "
                        If SearchPattern = "" Then Return
                    Catch ex As Exception
                        SendViewMessage(Me, "Vous n'avez pas défini de critères de filtre sur votre recherche automatique")
                        Return
                    End Try
                End If
                ' Removes the trailing " OR " left by the last clause.
                SearchPattern = SearchPattern.Substring(0, SearchPattern.Length - 4)
            Else
                SearchPattern = ""
            End If
            SetFilter(Me, SearchPattern)
            Me.Refresh()
        Catch ex As Exception
            SendViewMessage(Me, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing without a Pol. Key is an XPath relative to the Pol document root, and the
    ''' element is created when missing. An empty Attribute writes Value as inner text instead.
    ''' </summary>
    Private Sub SetElement(Key As String, Attribute As String, Value As String)
        If Me.Pol Is Nothing Then Return
        Dim El As XmlElement = Me.Pol.Xml.DocumentElement.SelectSingleNode(Key)
        If El Is Nothing Then
            El = SQPZFunctions.Appli.App.CreateXmlElement(Key, Me.Pol.Xml.DocumentElement)
        End If
        If Not Attribute = "" Then
            El.SetAttribute(Attribute, Value)
        Else
            El.InnerText = Value
        End If

    End Sub


    Public Sub LoadCombo(SQL As String, Optional ListOnly As Boolean = False, Optional MultiSelect As Boolean = False, Optional FieldResult As String = Nothing, Optional Width As Short = -1, Optional Height As Short = -1)
        ' -1 for Width or Height means the control's current size.
        LoadComboList(Me, Nothing, SQL, ListOnly, MultiSelect, If(Width = -1, Me.Width, Width), If(Height = -1, Me.Height, Height), "")
        ' In VB a string compared with = Nothing is also equal to "", so an empty FieldResult sets
        ' no attribute either.
        If Not FieldResult = Nothing Then
            CType(Me.Xml.SelectSingleNode("row/cell/list"), XmlElement).SetAttribute("fieldresult", FieldResult)
        End If


    End Sub


    Public Sub ValidateDrUnder()
        ' When the row under the drag is the current row, DragDropRow is raised for that row with
        ' the row that follows it in CurrentDt, and DrUnder is cleared so the event fires once.
        If Me.DrUnder Is Me.CurrentDr Then
            RaiseEvent DragDropRow(New List(Of DataRow) From {Me.CurrentDr}, Me.CurrentDt.Rows(Me.CurrentDt.Rows.IndexOf(Me.CurrentDr) + 1), 1, True)
            Me.DrUnder = Nothing
        End If
    End Sub


    Sub OnStartEditCell()
        RaiseEvent StartEditCell()
    End Sub


    Public Sub DeleteSelectedElements()
        Dim Els As XmlElement() = SelectedXlmElements
        ' Elements are removed from last to first. Null entries and already detached ones are
        ' skipped. The current cell is then cleared, because it may point at a removed element.
        For i As Integer = Els.Count - 1 To 0 Step -1
            If Els(i) IsNot Nothing AndAlso Els(i).ParentNode IsNot Nothing Then
                Els(i).ParentNode.RemoveChild(Els(i))
            End If
        Next
        Me.CurrentCell = Nothing
        PolyGridInitPaint(Me)
        Me.Refresh()
    End Sub

End Class
