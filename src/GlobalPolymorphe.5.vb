' Builds and maintains the column layout of a PolyGrid from its XML definition, and handles the
' grid's double-click, mouse-up and wheel events. PolyGridInitPaint is the rebuild entry point:
' GetMyXml applies the user's saved column order to a copy of the definition, DoWhileXml turns it
' into PolyCellStructure cells and rows, and the scrollbars, title font and totals follow. Column
' widths and zoom are stored divided out of or keyed by the zoom, through the application config
' when the grid has an Id. ArboViewPrepare separately marks tree rows in the current DataTable.
Imports System.Xml
Imports SQPZFunctions

Partial Public Module GlobalPolymorphe

    ''' <summary>
    ''' Parses "name,size[,style]" case-insensitively, so the font name is lowercased; only one
    ''' style word is recognised. A non-numeric size gives 10. Input with no comma fails on C(1) and
    ''' ends in the catch, returning Nothing as for an empty string.
    ''' </summary>
    Public Function GetFontFromString(ByVal S As String) As Font
        If S = "" Then
            Return Nothing
        End If
        Try
            Dim F As FontStyle = New FontStyle()
            Dim C() As String = S.ToLower.Split(",")
            If C.Length >= 3 Then
                Select Case C(2)
                    Case "bold"
                        F = FontStyle.Bold
                    Case "italic"
                        F = FontStyle.Italic
                    Case "underline"
                        F = FontStyle.Underline
                End Select
            End If
            Return New Font(C(0), If(IsNumeric(C(1)), CSng(C(1)), 10), F)
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A double-click while ColumnResize is set auto-fits that column with no width cap. Otherwise
    ''' it opens the editor, except on a Boolean column.
    ''' </summary>
    Friend Sub PolyGrid_MouseDoubleClick(P As PolyGrid)

        If Not P.ColumnResize Is Nothing Then
            AdjustCol(P, P.ColumnResize, 0)
            PolyGridInitPaint(P)
            P.Refresh()
            AdjustHorizontalScrollBar(P)
            Return
        End If

        If Not P.CurrentCell Is Nothing Then
            If Not P.CurrentDt Is Nothing Then
                If P.CurrentDt.Columns.Contains(P.CurrentCell.FieldNameWithoutAccodance) Then
                    If P.CurrentDt.Columns(P.CurrentCell.FieldNameWithoutAccodance).DataType Is GetType(Boolean) Then
                        Exit Sub
                    End If
                End If
            End If
        End If

        EditCell(P, "")
    End Sub

    ''' <summary>
    ''' Takes the width GetColumnWidth measures and caps it only when MaxWidth is positive; 0 means
    ''' no cap. The stored value is unzoomed: 150 pixels at zoom 1.5 is saved as 100, while the
    ''' zoomed 150 is returned.
    ''' </summary>
    Friend Function AdjustCol(ByVal P As PolyGrid, ByVal Pc As PolyCellStructure, ByVal MaxWidth As Integer) As Integer
        Dim Size As Integer = GetColumnWidth(P, Pc, True)
        If Size > MaxWidth And MaxWidth > 0 Then
            Size = MaxWidth
        End If

        ' Without an Id the width goes into the column XML; with one it goes into the user's
        ' settings. Both are stored at zoom 1.
        If General.Isnull(P.Id, "") = "" Then
            Pc.Xml.SetAttribute("width", CInt(Size / P.Zoom))
        Else
            Appli.App.SetConfigElement("polymorphe/" & P.Id & "/columnwidth/" & Pc.FieldNameWithoutAccodance, CStr(Size / P.Zoom))
        End If
        Return Size
    End Function

    ''' <summary>
    ''' Ends any column drag and recalculates the horizontal scrollbar, since the dragged width can
    ''' change the total.
    ''' </summary>
    Friend Sub PolyGrid_MouseUp(P As PolyGrid)
        IsBuildSelectedCell = False
        If Not P.ColumnResize Is Nothing Then
            P.ColumnResize = Nothing
            AdjustHorizontalScrollBar(P)
        End If
        P.StartRow = -3
    End Sub
    ''' <summary>
    ''' Exceptions here are swallowed, so a failing scroll or zoom leaves the grid as it was.
    ''' </summary>
    Friend Sub PolyGrid_MouseWheel(P As PolyGrid, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Each notch scales the zoom by 1.03 and the result is clamped to 0.25..6. It is saved
            ' per Id, per grid or row mode ("gr"/"un") and per GetScreenDim value.
            If My.Computer.Keyboard.CtrlKeyDown Then
                If e.Delta > 0 Then
                    P.Zoom *= 1.03
                Else
                    P.Zoom /= 1.03
                End If
                If P.Zoom < 0.25 Then P.Zoom = 0.25
                If P.Zoom > 6 Then P.Zoom = 6
                InitRowHeight(P)
                If General.Isnull(P.Id, "") <> "" Then
                    Appli.App.SetConfigElement("polymorphe/" & P.Id & "/" & If(P.IsGrid, "gr", "un") & "/zoom/" & GetScreenDim(), P.Zoom)
                End If
                AdjustVerticalScrollBar(P)
                AdjustHorizontalScrollBar(P)
                PolyGridInitPaint(P)
                P.Refresh()
            Else
                ' Without Ctrl each notch moves the vertical scrollbar by one step, kept within
                ' 0..Maximum.
                If P.VSVisible Then
                    If e.Delta < 0 Then
                        If P.Vs.Value < P.Vs.Maximum Then
                            P.Vs.Value += 1
                        End If
                    Else
                        If P.Vs.Value > 0 Then
                            P.Vs.Value -= 1
                        End If
                    End If
                End If
            End If
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' A grid without Xml is left untouched. Columns and FreezeCount are reset before DoWhileXml
    ''' rebuilds them, because that code only appends to them.
    ''' </summary>
    Public Sub PolyGridInitPaint(ByVal P As PolyGrid)
        If P Is Nothing Then Exit Sub
        If P.Xml Is Nothing Then Exit Sub
        P.Columns.Clear()
        P.FreezeCount = 0
        If P.Xml Is Nothing Then
            Dim XD As New XmlDocument
            P.Xml = XD.CreateElement(If(P.IsGrid, "polygrid", "polyrows"))
            XD.AppendChild(P.Xml)
            If P.IsGrid Then
                P.Xml.AppendChild(XD.CreateElement("columns"))
            End If
        End If
        DoWhileXml(P, GetMyXml(P, P.Xml))
        AdjustVerticalScrollBar(P)
        AdjustHorizontalScrollBar(P)
        ' The title font size follows the zoom, so it is rebuilt on every layout pass.
        P.FontTitle = New Font(DefaultFontTitleColumn, DefaultFontSizeTitleColumn * P.Zoom)
        CalculatePolygridTotal(P)
    End Sub
    ''' <summary>
    ''' Only applies when the table has an __ArboView column; the __ArboViewSign column is added on
    ''' first use with default -1. Any error is swallowed.
    ''' </summary>
    Friend Sub ArboViewPrepare(ByVal P As PolyGrid)
        Try
            If Not P.CurrentDt.Columns.Contains("__ArboView") Then
                Return
            End If
            If Not P.CurrentDt.Columns.Contains("__ArboViewSign") Then
                P.CurrentDt.Columns.Add("__ArboViewSign", GetType(Int16)).DefaultValue = -1
            End If

            ' Rows are sorted by the __ArboView key, and each row is compared with the next by key
            ' length only. For keys "01", "0101", "02": "01" gets 1 (or 0 if it is in
            ' ArboViewFilter), "0101" gets -1 because "02" is shorter, and the last row always
            ' gets -1.
            Dim R() As DataRow = P.CurrentDt.Select("", "__ArboView")
            For i = 0 To R.Length - 1
                With R(i)
                    If i = R.Count - 1 Then
                        .Item("__ArboViewSign") = -1
                    Else
                        If .Item("__ArboView").ToString.Length < R(i + 1)("__ArboView").ToString.Length Then
                            If P.ArboViewFilter Is Nothing Then
                                .Item("__ArboViewSign") = 1
                            Else
                                If P.ArboViewFilter.Contains(.Item("__ArboView")) Then
                                    .Item("__ArboViewSign") = 0
                                Else
                                    .Item("__ArboViewSign") = 1
                                End If
                            End If
                        Else
                            .Item("__ArboViewSign") = -1
                        End If
                    End If

                End With
            Next
        Catch
        End Try
    End Sub
    '--------------------------------------------------------------------------------------------------
    Private Function GetMyXml(ByVal P As PolyGrid, ByVal Xml As XmlElement) As XmlElement
        ' The user's saved layout is skipped in Create mode and for grids with no Pol.Idp or Id. A
        ' missing or empty setting returns the unchanged clone.
        If P.Create Then Return Xml
        Dim Oxml As XmlElement = Xml.Clone
        Dim MyColumns As String
        Try

            If Not P.Pol Is Nothing Then
                If P.Pol.Idp <> Nothing Then
                    MyColumns = Appli.App.GetConfigElement("Polygrid_MyColumns\" & If(P.Pol Is Nothing, P.Id, P.Pol.Idp), "")
                Else
                    Return Xml
                End If
            Else
                If Not P.IsGrid Or P.Create Or P.Id = Nothing Then Return Xml
                MyColumns = Appli.App.GetConfigElement("Polygrid_MyColumns\" & If(P.Pol Is Nothing, P.Id, P.Pol.Idp), "")
            End If

            If MyColumns = "" Then Return Oxml

            ' The setting holds vbCr-separated "field;flag" entries. Flag 0 keeps the column, and
            ' the first pass adds flag 0 entries in their saved order, matching columns whose
            ' field attribute is "{name}".
            Dim Coll() As String = MyColumns.Split(vbCr)
            Dim Xd As New XmlDocument
            Dim CntMyColumns As Short = 0
            ' The new document nests polygrid/polygrid/columns; the inner polygrid is returned, so
            ' DoWhileXml sees one "columns" child. Other children of the definition, such as
            ' pivots, are not carried over.
            Dim Xe As XmlElement = Xd.CreateElement("polygrid")
            Dim XC As XmlElement
            Xd.AppendChild(Xe)
            Xe = Xe.AppendChild(Xd.CreateElement("polygrid"))
            Xe = Xe.AppendChild(Xd.CreateElement("columns"))
            For Each S As String In Coll
                If S <> "" And S.Contains(";") Then
                    If S.Split(";")(1).ToLower = "0" Then
                        XC = Xml.SelectSingleNode("columns/column[@field='{" & S.Split(";")(0) & "}']")
                        If Not XC Is Nothing Then
                            Xe.InnerXml &= XC.OuterXml
                            CntMyColumns += 1
                        End If
                    End If
                End If
            Next
            ' Braced columns absent from the setting are appended after the saved ones. Columns
            ' saved with flag 1 are dropped, as are fields without braces. Example: setting "A;0,
            ' C;0, B;1" over {A},{B},{C},{D} gives A, C, D.
            For Each X As XmlElement In Xml.SelectNodes("columns/column")
                MyColumns = X.GetAttribute("field")
                If MyColumns.StartsWith("{") Then
                    If MyColumns.EndsWith("}") Then
                        MyColumns = MyColumns.Replace("{", "").Replace("}", "")
                        If Not Coll.Contains(MyColumns & ";0") And Not Coll.Contains(MyColumns & ";1") Then
                            Xe.InnerXml &= X.OuterXml
                            CntMyColumns += 1
                        End If
                    End If
                End If
            Next
            ' If nothing matched, the unchanged clone is used rather than an empty grid.
            If CntMyColumns = 0 Then
                Return Oxml
            End If
            Return Xe.ParentNode
        Catch ex As Exception
            Return Oxml
        End Try
    End Function
    Private Sub DoWhileXml(ByVal P As PolyGrid, ByVal N As Xml.XmlElement)
        Dim Left As Single, CntColsName As Short
        If N Is Nothing Then Exit Sub
        Dim CntRowIndex As Integer, CntColumnIndex As Integer
        CntColsName = 0
        Dim Lr As New List(Of PolyRow)
        ' Each "row" or "columns" element becomes one PolyRow in Lr. CntRowIndex counts only those
        ' with child nodes.
        For Each Xr As XmlElement In N.ChildNodes
            If Xr.Name.ToLower = "row" Or Xr.Name.ToLower = "columns" Then
                Left = 0
                CntColumnIndex = 0
                Lr.Add(New PolyRow)
                Dim R As PolyRow = Lr.Item(Lr.Count - 1)
                For Each Xc As XmlElement In Xr.ChildNodes
                    ' A group with children becomes a nested PolyRow with its own GroupID. Its
                    ' cells start at Left 0 and do not advance Left. First and last flags are set
                    ' by XML position before hidden cells are skipped.
                    If Xc.Name.ToLower = "group" And Xc.HasChildNodes Then
                        CntColsName += 1
                        R.PGroups.Add(New PolyRow)
                        Dim RP As PolyRow = R.PGroups.Item(R.PGroups.Count - 1)
                        Dim XR1 As XmlElement
                        For i As Int16 = 0 To Xc.ChildNodes.Count - 1
                            XR1 = Xc.ChildNodes.Item(i)
                            Dim Pc As New PolyCellStructure(P, XR1, 0, CntRowIndex, CntColumnIndex)
                            Pc.GroupID = CntColsName
                            If i = 0 Then Pc.FirstInGroup = True
                            If i = Xc.ChildNodes.Count - 1 Then Pc.LastInGroup = True
                            If Pc.Hidden Then Continue For
                            If Not P.TemporaryHidden Is Nothing Then
                                If P.TemporaryHidden.Contains(Pc.FieldNameWithoutAccodance) Then Continue For
                            End If
                            P.Columns.Add(Pc)
                            CntColumnIndex += 1
                            RP.PCells.Add(Pc)
                            ' A width of -1 marks a cell that shares the leftover width. Other
                            ' widths add to the fixed total used by AdjustWidthColMinusOne.
                            If Pc.Width = -1 Then
                                RP.Divide += 1
                            Else
                                RP.WidthLess += Pc.Width
                            End If
                        Next
                    Else
                        ' In grid mode every cell is placed in row 0; in row mode it uses the row
                        ' counter.
                        Dim Pc As New PolyCellStructure(P, Xc, Left, If(P.IsGrid, 0, CntRowIndex), CntColumnIndex)
                        ' FreezeCount ends as one past the ColumnIndex of the last frozen visible
                        ' cell in document order.
                        If Pc.Freeze And Not Pc.Hidden Then
                            P.FreezeCount = Pc.ColumnIndex + 1
                        End If
                        If Not Pc.Hidden Then
                            If P.TemporaryHidden Is Nothing OrElse Not P.TemporaryHidden.Contains(Pc.FieldNameWithoutAccodance) Then
                                P.Columns.Add(Pc)
                                ' Left only grows for positive widths, so -1 cells take no space
                                ' here; row mode recomputes Left after the widths are resolved.
                                If Pc.Width > 0 Then Left += Pc.Width
                                CntColumnIndex += 1
                                R.PCells.Add(Pc)
                                If Pc.Width = -1 Then
                                    R.Divide += 1
                                Else
                                    R.WidthLess += Pc.Width
                                End If
                            End If
                        End If
                        ' Pivot definitions are looked up in P.Xml under "pivots", not in N, and
                        ' only when the current table has that column.
                        If Xc.GetAttribute("pivot") <> "" Then
                            If Not P.Create Then
                                If P.CurrentDt.Columns.Contains(Xc.GetAttribute("pivot")) Then
                                    Pc.Pivot = CType(P.Xml.SelectSingleNode("pivots/" & Xc.GetAttribute("pivot")), XmlElement)
                                End If
                            End If
                        End If
                    End If
                Next
                If Xr.ChildNodes.Count > 0 Then
                    CntRowIndex += 1
                End If
            End If
        Next
        If P.FreezeCount > 0 Then

            ' FreezeColumns is rebuilt from every entry of P.Columns, in order, whenever any
            ' column is frozen.
            P.FreezeColumns = New List(Of PolyCellStructure)
            For Each Pc As PolyCellStructure In P.Columns
                P.FreezeColumns.Add(Pc)
            Next
        End If
        ' In row mode the -1 widths are resolved per row, then each cell's Left is laid out again
        ' from 0, restarting whenever RowIndex changes.
        If Not P.IsGrid And P.Columns.Count > 0 Then
            For Each Pr As PolyRow In Lr
                AdjustWidthColMinusOne(Pr, PolyWidth(P))
            Next
            Dim Left1 As Integer = 0
            Dim CntRowIndex1 As Integer = 0
            For Each Pc As PolyCellStructure In P.Columns
                If CntRowIndex1 <> Pc.RowIndex Then
                    Left1 = 0
                    CntRowIndex1 = Pc.RowIndex
                End If
                Pc.Left = Left1
                Left1 += Pc.Width
            Next
        End If
    End Sub
    ''' <summary>
    ''' The width left after fixed cells is split equally between the -1 cells and the groups, and
    ''' each group splits its share again. With 600 available, 200 fixed, two -1 cells and one
    ''' group, each gets 133.3. A row with no -1 cells and no groups never uses the quotient.
    ''' </summary>
    Private Sub AdjustWidthColMinusOne(R As PolyRow, Width As Single)
        Width = (Width - R.WidthLess) / (R.Divide + R.PGroups.Count)
        For Each Pc As PolyCellStructure In R.PCells
            If Pc.Width = -1 Then
                Pc.Width = Width
            End If
        Next
        For Each G As PolyRow In R.PGroups
            AdjustWidthColMinusOne(G, Width)
        Next
    End Sub
End Module
