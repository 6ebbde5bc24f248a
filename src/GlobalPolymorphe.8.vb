' Helpers that decide how each cell of a PolyGrid is shown: whether a row may be dragged, the text
' shown for a value, which edit button or tree connector to draw, and how tall a row must be. Many
' of them read optional hidden columns on the row's DataTable, named with prefixes such as
' "__Format__", "__Boolean__", "__font__", "__LIST__", "__ArboView" and "__system__rowheight"
' followed by the field name; when present these override the column's PolyCellStructure settings
' for that row. GetRowHeight stores its measured height in "__system__rowheight" and returns that
' stored value on later calls in grid mode, so heights are measured again only after InitRowHeight
' empties the column. DrawArboView relies on ArboIsLast scanning the rows after the current one in
' P.Bs, and DrawCombo draws the image chosen by GetDrawComboImage.
Imports System.Drawing.Text
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32
Imports SQPZFunctions

Partial Public Module GlobalPolymorphe

    ''' <summary>
    ''' Returns whether row Dr may take part in drag-drop. It is True when there is no Pol or Pol is
    ''' in creation mode; otherwise the mode P.IDragDrop and the main table name decide. For
    ''' example, mode 0 with TableMain "Besoin" becomes "BESOIN" and returns False.
    ''' </summary>
    Public Function DragDropICon(ByVal P As PolyGrid, ByVal Dr As DataRow) As Boolean
        If P.Pol Is Nothing Then
            Return True
        End If
        If P.Pol.Create Then
            Return True
        End If
        ' Upper-casing makes the comparisons with the upper-case literals below independent of how
        ' TableMain is spelled.
        Dim TableName As String = P.Pol.TableMain.ToUpper
        Select Case P.IDragDrop
            Case 0
                Select Case TableName
                    Case "NOMENCLATURE", "BESOIN", "LG_GLOBALE"
                        Return False
                End Select
            ' Modes 1 and 3 share one rule: BESOIN rows whose CLE is "000" are refused. The column
            ' check guards the Dr("CLE") read through AndAlso, and a null CLE becomes "", so it
            ' passes.
            Case 1
                ' no pit 
                If TableName = "BESOIN" And P.CurrentDt.Columns.Contains("CLE") _
                AndAlso Isnull(Dr("CLE"), "") = "000" Then
                    Return False
                End If
            ' Mode 2 refuses NOMENCLATURE or BESOIN rows whose COMPOSANT article has a type whose
            ' AUTORISER_NOMENCLATURE is null or 0. Single quotes in the article code are doubled
            ' so it fits inside the SQL literal. LG_GLOBALE is always refused in this mode.
            Case 2
                ' no externe article 
                If (TableName = "NOMENCLATURE" Or TableName = "BESOIN") _
                    And P.CurrentDt.Columns.Contains("COMPOSANT") _
                    AndAlso Not Pold.GetDataScalar("SELECT ISNULL(AT.AUTORISER_NOMENCLATURE, 0) FROM ARTICLE A INNER JOIN ARTICLE_TYPE AT ON A.TYPE = AT.ARTICLE_TYPE WHERE A.ARTICLE = '" + Dr("COMPOSANT").ToString.Replace("'", "''") + "'", False, False, 30000) Then
                    Return False
                End If
                ' no création dans les tables signifiantes 
                If TableName = "LG_GLOBALE" Then
                    Return False
                End If


            ' Same check as mode 1.
            Case 3
                ' no pit 
                If TableName = "BESOIN" And P.CurrentDt.Columns.Contains("CLE") _
                AndAlso Isnull(Dr("CLE"), "") = "000" Then
                    Return False
                End If

            ' Any other mode value allows the drag.
            Case Else
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Retourne la valeur final qui sera afficher dans la cellule du grid
    ''' Ne fonctionne plus avec les colonnes fiches
    ''' </summary>
    Public Function GetFormattingValue(Value As Object, ByVal Pc As PolyCellStructure, ByVal P As PolyGrid, ByVal Dr As DataRow) As Object
        'Remarque RowIndex (Grid.ItemIndex) n'est pas toujours égal à celui du datarow
        Dim Frmt As String
        ' Without a column structure the raw value is returned unformatted.
        If Pc Is Nothing Then
            Return Value
        End If
        Frmt = Pc.Format
        ' modifier récemment le 04/09/2013
        If Not Dr Is Nothing Then
            ' A non-null value in the per-row "__Format__<field>" column replaces Pc.Format for
            ' this row only.
            If Dr.Table.Columns.Contains("__Format__" + Pc.FieldNameWithoutAccodance) Then
                Frmt = CStr(Isnull(Dr.Item("__Format__" + Pc.FieldNameWithoutAccodance), Frmt))
            End If
        End If

        ' Formats that contain one of these editor keywords are matched by substring, so they skip
        ' all value formatting below.
        If Not Frmt = "" And Not Frmt.Contains("rtf") And Not Frmt.Contains("query") And Not Frmt.Contains("text") And Not Frmt.Contains("xml") And Not Frmt.Contains("externe") And Not Frmt.Contains("imgfolder") And Not Frmt.Contains("ortho") Then
            ' format = password
            If {"password", "aes-256*", "aes-256"}.Contains(Frmt.ToLower) And Not P.Create And Not Value.ToString = "" Then
                ' "password" and "aes-256*" always show five mask characters. Plain "aes-256" is
                ' decrypted for display, and a null result shows as "". Neither applies in
                ' creation mode or to empty values.
                If {"password", "aes-256*"}.Contains(Frmt.ToLower) Then Return PassWordChar & PassWordChar & PassWordChar & PassWordChar & PassWordChar
                Return Isnull(Decrypt(CStr(Value), ""), "")
            ElseIf IsNumeric(Value) Then
                ' Mise en ordre format numeric car diffait 
                If Frmt = "N*" Then
                    ' "N*" removes trailing zeros from a value written with a dot. For example,
                    ' "12.500" becomes "12.5", and "3.000" becomes "3." and then "3". Values
                    ' without a dot are left as they are.
                    If Value.ToString.Contains(".") Then
                        Try
                            Do While Value.ToString.EndsWith("0")
                                Value = Value.ToString.Substring(0, Value.ToString.Length - 1)
                            Loop
                            If Value.ToString.EndsWith(".") Then
                                Value = Value.ToString.Substring(0, Value.ToString.Length - 1)
                            End If
                        Catch

                        End Try

                    End If
                Else
                    Try
                        ' Any other format is passed to Decimal.ToString; if the format or
                        ' conversion fails, the value stays unchanged.
                        Value = CDec(Value).ToString(Frmt)
                    Catch

                    End Try
                End If
            ElseIf IsDate(Value) Then
                Try
                    ' Date values are formatted with the same format string; failures leave the
                    ' value untouched.
                    Value = CDate(Value).ToString(Frmt)
                Catch

                End Try
            End If
        End If
        ' format vide on affiche .ToShortDateString 
        Try
            ' With no format, values of a DateTime column whose time part is zero are shown as a
            ' short date, so no midnight time appears. Values that carry a time keep their default
            ' text.
            If Frmt = "" And Isnull(Value, "") <> "" And P.CurrentDt.Columns.Contains(Pc.FieldNameWithoutAccodance) _
                 AndAlso (P.CurrentDt.Columns(Pc.FieldNameWithoutAccodance).DataType Is GetType(System.DateTime) _
                 Or P.CurrentDt.Columns(Pc.FieldNameWithoutAccodance).DataType Is GetType(System.DateTime)) _
            Then
                If CDate(Value).Date = CDate(Value) Then
                    Try
                        Value = CDate(Value).ToShortDateString
                    Catch

                    End Try

                End If
            End If
        Catch

        End Try
        Return Value
    End Function

    ''' <summary>
    ''' Un champs boolean se présente par dafaut en CheckBox.image
    ''' 
    ''' </summary>
    Public Function CellIsBoolean(ByVal Dr As Data.DataRow, ByVal Pc As PolyCellStructure) As Boolean
        ' The per-row "__Boolean__<field>" column, when present, overrides Pc.IsBoolean; a null
        ' there counts as 0, that is False. Errors are shown in a message box and give False.
        Try
            If Not Dr Is Nothing AndAlso Dr.Table.Columns.Contains("__Boolean__" + Pc.FieldNameWithoutAccodance) Then
                Return CBool(Isnull(Dr.Item("__Boolean__" + Pc.FieldNameWithoutAccodance), 0))
            Else
                Return Pc.IsBoolean
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' A cell is a bound field only when its FieldName is wrapped in braces and the name without
    ''' them is a column of CurrentDt. With no table it is never a field.
    ''' </summary>
    Public Function CellIsField(ByVal P As PolyGrid, ByVal C As PolyCell) As Boolean
        If P.CurrentDt Is Nothing Then Return False
        If C.FieldName.StartsWith("{") And C.FieldName.EndsWith("}") And P.CurrentDt.Columns.Contains(C.FieldNameWithoutAccodance) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' A new Font, scaled by the grid zoom, is built on every call.
    ''' </summary>
    Public Function GetHeaderFont(ByVal P As PolyGrid) As Font
        Return New Font(DefaultFontHeader, DefaultFontSizeHeader * P.Zoom)
    End Function

    ''' <summary>
    ''' Draws tree connector lines in the first column for rows that have an "__ArboView" key. Each
    ''' three characters of the key are one level. It returns the width used, so the caller can
    ''' shift the cell content; for example, a 9-character key gives 3 levels and returns 3 *
    ''' DefaultWidthArboView * Zoom.
    ''' </summary>
    Private Function DrawArboView(ByVal P As PolyGrid, ByVal Dr As DataRow, ByVal g As Graphics, ByVal r As RectangleF, ByVal RowIndex As Integer) As Single
        If Dr Is Nothing Then Return 0
        Select Case Dr.RowState
            Case DataRowState.Detached
                Return 0
        End Select
        ' A RowIndex equal to Bs.Count is past the bound rows, so no tree is drawn.
        If RowIndex = P.Bs.Count Then
            Return 0
        End If
        ' Only the cell whose rectangle starts at x = 0, the first column, gets connectors.
        If r.Left > 0 Then 'premier colonne
            Return 0
        End If
        If Not Dr.Table.Columns.Contains("__ArboView") Then
            Return 0
        End If
        Dim Key As String = CStr(Isnull(Dr.Item("__ArboView"), ""))
        If Key = "" Then
            Return 0
        End If
        ' Integer assignment of Key.Length / 3 rounds the quotient. For example, lengths 9 and 4
        ' give 3 and 1.
        Dim KeyLength As Short = Key.Length / 3
        ' "__ArboViewSign" chooses the box: below 0 draws none, 0 draws a plus on green, 1 draws a
        ' minus on red. The column is read directly, so it must exist whenever "__ArboView" does.
        Dim ArboViewSign As Short = Dr.Item("__ArboViewSign")
        Dim PColor As New Pen(DefaultColorArboView, 1)
        Dim PCross As New Pen(Color.Black, 2)
        For i As Integer = 0 To -1 + KeyLength
            ' xc is the horizontal centre of the indent slot for level i.
            Dim xc As Single = r.Left + (i * P.Zoom * DefaultWidthArboView) + ((DefaultWidthArboView * P.Zoom) / 2)
            Dim C As Color
            ' A full-height vertical line continues this level when a later sibling exists at the
            ' same depth.
            If Not ArboIsLast(P, (i + 1) * 3, RowIndex) Then
                g.DrawLine(PColor, xc, r.Top, xc, r.Top + r.Height)
            End If
            ' On the row's own level, a half line from the top plus a stub to the right form an
            ' elbow toward the content.
            If i = KeyLength - 1 Then
                g.DrawLine(PColor, xc, r.Top, xc, r.Top + r.Height / 2)
                g.DrawLine(PColor, xc, r.Top + (r.Height / 2), xc + (DefaultWidthArboView * P.Zoom / 2), r.Top + (r.Height / 2))
                If ArboViewSign > -1 Then
                    ' The sign box is centred on xc at mid-height, inset 2 pixels on every side.
                    Dim r2 = New RectangleF(xc - (DefaultWidthArboView * P.Zoom / 2) + 2, r.Top + (r.Height / 2) - (DefaultWidthArboView * P.Zoom / 2) + 2, (DefaultWidthArboView * P.Zoom) - 4, (DefaultWidthArboView * P.Zoom) - 4)
                    C = If(ArboViewSign = 1, Color.IndianRed, Color.YellowGreen)
                    Using B As New SolidBrush(C)
                        g.FillRectangle(B, r2)
                    End Using
                    g.DrawRectangle(PColor, r2.Left, r2.Top, r2.Width, r2.Height)
                    g.DrawLine(PCross, r2.Left + 2 * P.Zoom, r2.Top + r2.Height / 2, r2.Left + r2.Width - 2 * P.Zoom, r2.Top + r2.Height / 2)
                    If ArboViewSign = 0 Then
                        g.DrawLine(PCross, r2.Left + r2.Width / 2, r2.Top + 2 * P.Zoom, r2.Left + r2.Width / 2, r2.Top + r2.Height - 2 * P.Zoom)
                    End If
                End If

            End If
        Next
        PColor.Dispose()
        PCross.Dispose()
        Return KeyLength * DefaultWidthArboView * P.Zoom
    End Function
    ''' <summary>
    ''' KeyLength is a key length in characters (level * 3). Rows after RowIndex are scanned: deeper
    ''' rows are skipped, an equal length means a sibling follows (False), and a shorter one means
    ''' the branch ended (True). Reaching the end also gives True. For example, at length 6 with
    ''' following lengths 9, 9, 6, it returns False.
    ''' </summary>
    Private Function ArboIsLast(ByVal P As PolyGrid, ByVal KeyLength As Short, ByVal RowIndex As Integer) As Boolean
        For i As Integer = RowIndex + 1 To P.Bs.Count - 1
            If Isnull(P.Bs(i)("__ArboView"), "").ToString.Length = KeyLength Then
                Return False
            ElseIf Isnull(P.Bs(i)("__ArboView"), "").ToString.Length < KeyLength Then
                Return True
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Picks the button image for a cell, or Nothing for no button; RowIndexDraw -2 is the creation
    ''' row.
    ''' </summary>
    Private Function GetDrawComboImage(ByVal P As PolyGrid, ByVal Dr As DataRow, ByVal Pc As PolyCellStructure, ByVal RowIndexDraw As Integer) As Image
        If RowIndexDraw = -2 Then 'creation
            If CellIsBoolean(P.CurrentDr, Pc) Then
                If RowIndexDraw = -2 Then Return My.Resources.Resources.Ld_Ed ' simplement édition 
                Return Nothing
            End If
            Try
                ' Byte-array columns get no button on the creation row; a missing column also
                ' gives Nothing through the Catch.
                If P.CurrentDt.Columns.Item(Pc.FieldNameWithoutAccodance).DataType Is GetType(Byte()) Then
                    ' n'arrive jamais avec image 
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try

            Return My.Resources.Resources.Ld_Ed
        ElseIf Is__ReadOnly__(P, Dr, Pc, False) Then
            If {"rtf", "text", "html"}.Contains(Pc.Format) Then
                Return My.Resources.Resources.EditCell
            End If
            Return Nothing
        End If

        If P.CurrentDt Is Nothing Then Return Nothing
        ' Boolean cells of bound columns never get a button.
        If P.CurrentDt.Columns.Contains(Pc.FieldNameWithoutAccodance) AndAlso CellIsBoolean(P.CurrentDr, Pc) Then Return Nothing
        ' Cherche s'il est dans une zone sélectiononnée
        If P.IsGrid Then
            Dim Ts As Boolean = False
            For Each S As String In P.SelectedZones
                Dim tb() As String = S.Split(",")
                If CInt(tb(0)) <= RowIndexDraw And CInt(tb(2)) >= RowIndexDraw Then

                    Ts = True
                    Exit For
                End If
            Next
            If Not Ts Then
                Return Nothing
            End If
        End If

        ' si list ajjout 03/08/2012
        If Pc.Xml.SelectSingleNode("list") IsNot Nothing Then
            If Pc.Format.Contains(";"c) Or {"externe", "query", "rtf", "text", "ortho", "externe", "xml", "font"}.Contains(Pc.Format) Then
                Return My.Resources.Resources.List_Point
            End If
            Return My.Resources.Resources.List
        ElseIf Not P.CurrentDr Is Nothing AndAlso P.CurrentDt.Columns.Contains("__LIST__" + Pc.FieldNameWithoutAccodance) _
        AndAlso Isnull(P.CurrentDr.Item("__LIST__" + Pc.FieldNameWithoutAccodance), "") <> "" Then
            Return My.Resources.Resources.List
        ElseIf Pc.Format.Contains(";") Or {"externe", "query", "rtf", "html", "text", "ortho", "externe", "xml", "font"}.Contains(Pc.Format) Then
            Return My.Resources.Resources.EditCell
        ElseIf Pc.IsHypertext AndAlso Pc.Format.ToLower = "folder" Then
            Return My.Resources.Resources.EditCell
        ElseIf Pc.IsColorCell Then
            Return My.Resources.Resources.EditCell
        ElseIf Pc.IsHypertext Then
            Return My.Resources.Resources.EditCell
        ElseIf Pc.IsField Then
            ' Date fields get an edit button except with the time-only formats "t" and "HH:mm";
            ' byte arrays always get one.
            Select Case P.CurrentDt.Columns.Item(Pc.FieldNameWithoutAccodance).DataType.ToString
                Case "System.DateTime"
                    If {"t", "HH:mm"}.Contains(Pc.Format) Then
                        Return Nothing
                    Else
                        Return My.Resources.Resources.EditCell
                    End If
                Case "System.Byte[]"
                    Return My.Resources.Resources.EditCell
                Case Else

            End Select
            Return Nothing
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Draws the button frame at the right edge of r, DefaultWidthComboButton * Zoom wide. It
    ''' returns early when there is no image and 3D is hidden or disabled, or when the grid has a
    ''' ParentPolyList and the row state is not 0.
    ''' </summary>
    Friend Sub DrawCombo(ByVal P As PolyGrid, ByVal g As Graphics, ByVal r As RectangleF, ByVal Img As Image, ByVal Hidden3D As Boolean,
                         ByVal DrawRowState As DrawRowType, ByVal FieldName As String)
        Dim L As Single
        Dim ff As Font
        Dim sf As StringFormat
        Dim r_Frame As Rectangle

        ' The per-row 3D setting is combined with the grid-level P.No3D below.
        Dim No3d = GetNo3D(P.CurrentDr, FieldName)
        If Img Is Nothing And Hidden3D Then Exit Sub
        If Img Is Nothing And (P.No3D Or No3d) Then Exit Sub
        If Not P.ParentPolyList Is Nothing And Not DrawRowState = 0 Then Exit Sub

        L = DefaultWidthComboButton * P.Zoom

        ff = New Font(DefaultFont3D.FontFamily, DefaultFont3D.Size * P.Zoom)
        sf = New StringFormat
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' The frame keeps 1 pixel free on the right, top and bottom of the cell.
        r_Frame = New Rectangle(r.Left + r.Width - L - 1, r.Top + 1, L, r.Height - 2)
        g.FillRectangle(Brushes.AntiqueWhite, r_Frame)
        ' Row state 0 draws "..." in the top half (except for Boolean columns), a divider line and
        ' "V" in the bottom half.
        If DrawRowState = 0 Then
            'Exemple cas field serveur
            If Not P.CurrentDt?.Columns(FieldName).DataType.ToString = "System.Boolean" Then
                g.DrawString("...", ff, Brushes.Black, New Rectangle(r_Frame.Left, r_Frame.Top, r_Frame.Width, r_Frame.Height / 2), sf)
            End If

            g.DrawLine(Pens.DarkGray, New Point(r_Frame.Left + 2, r_Frame.Top + r_Frame.Height / 2), New Point(r_Frame.Left + r_Frame.Width - 4, r_Frame.Top + r_Frame.Height / 2))
            g.DrawString("V", ff, Brushes.Black, New Rectangle(r_Frame.Left, r_Frame.Top + r_Frame.Height / 2, r_Frame.Width, r_Frame.Height / 2), sf)
        Else
            ' Otherwise a red "3D" label fills the top half when 3D is allowed. The image's left
            ' edge is placed 7 pixels left of the frame centre, in the bottom half.
            If Not Hidden3D And Not P.No3D And Not No3d Then
                g.DrawString("3D", ff, Brushes.Red, New Rectangle(r_Frame.Left, r_Frame.Top, r_Frame.Width, r_Frame.Height / 2), sf)
                g.DrawLine(Pens.DarkGray, New Point(r_Frame.Left + 2, r_Frame.Top + r_Frame.Height / 2), New Point(r_Frame.Left + r_Frame.Width - 4, r_Frame.Top + r_Frame.Height / 2))
                If Not Img Is Nothing Then g.DrawImage(Img, New Point(r_Frame.Left + r_Frame.Width / 2 - 7, r_Frame.Top + r_Frame.Height / 2))
            Else
                If Not Img Is Nothing Then g.DrawImage(Img, New Point(r_Frame.Left + r_Frame.Width / 2 - 7, r_Frame.Top + r_Frame.Height / 2))
            End If
        End If
        ff.Dispose()
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' Dropping and re-adding the column resets every cached row height to DBNull, so GetRowHeight
    ''' measures again. It only runs in grid mode when the column already exists.
    ''' </summary>
    Friend Sub InitRowHeight(ByVal P As PolyGrid)
        If Not P.CurrentDt Is Nothing AndAlso P.IsGrid And P.CurrentDt.Columns.Contains("__system__rowheight") Then
            P.CurrentDt.Columns.Remove(P.CurrentDt.Columns("__system__rowheight"))
            P.CurrentDt.Columns.Add("__system__rowheight", GetType(System.Decimal))
        End If
    End Sub

    ''' <summary>
    ''' Early exits come first, in this order: no auto-resize or filter/title rows give the default
    ''' height, then a fixed height, the combo control height, creation mode, and no current row or
    ''' table. Grid rows then reuse a cached height. Otherwise the tallest cell among visible,
    ''' non-colour columns is measured; with JustRow, only columns where Pc.RowIndex equals it are
    ''' measured.
    ''' </summary>
    Friend Function GetRowHeight(ByVal P As PolyGrid, ByVal Dr As Data.DataRow, ByVal DrawRowState As DrawRowType, Optional ByVal JustRow As Short = -1) As Single

        Try
            If Not P.AutoResizeRow Or DrawRowState = DrawRowType.DrawFilter Or DrawRowState = DrawRowType.DrawColumnTitle Then
                Return DefaultRowHeight * P.Zoom
            End If
            If P.FixedRowHeight > 0 Then
                Return CSng(P.FixedRowHeight * P.Zoom)
            End If
            If P.IsComboBox Then
                Return CInt(P.Height)
            End If
            If P.Create Then
                Return DefaultRowHeight * P.Zoom
            End If
            If P.CurrentDr Is Nothing Or P.CurrentDt Is Nothing Then
                Return DefaultRowHeight * P.Zoom
            End If
            If Not Dr Is Nothing And P.IsGrid Then
                'on garde en mémoire la hauteur il faut initialiser estimation lors chargement RowsAttributes
                If Dr.Table.Columns.Contains("__system__rowheight") AndAlso Not IsDBNull(Dr.Item("__system__rowheight")) Then
                    Return Dr.Item("__system__rowheight")
                End If
            End If
            Dim Hauteur As Single = 0
            Dim ds As String = " "
            Dim size As SizeF
            Dim f As Font
            f = Nothing
            If DrawRowState = DrawRowType.DrawColumnTitle Then
                f = GetHeaderFont(P)
            End If

            For Each Pc As PolyCellStructure In P.Columns
                If (Pc.RowIndex = JustRow Or JustRow = -1) And Not Pc.IsColorCell AndAlso (Not Pc.Hidden Or P.Create) Then
                    ' Columns with an explicit Height use it, scaled by zoom, instead of measuring
                    ' text.
                    If Pc.Height = 0 Or DrawRowState = DrawRowType.DrawColumnTitle Then
                        If DrawRowState = DrawRowType.DrawColumnTitle Then
                            ds = Pc.Title
                        Else
                            ' Braced fields measure the row value; deleted or detached rows
                            ' measure "". With VisibilityFieldName in creation mode, the field
                            ' name itself is measured. Unbraced names are literal text.
                            If Not Dr Is Nothing And P.CurrentDt.Columns.Contains(Pc.FieldNameWithoutAccodance) And Pc.FieldName.StartsWith("{") And Pc.FieldName.EndsWith("}") Then
                                If P.VisibilityFieldName And P.Create Then
                                    ds = Pc.FieldName
                                ElseIf Dr.RowState = DataRowState.Deleted Or Dr.RowState = DataRowState.Detached Then
                                    ds = ""
                                Else
                                    ds = Dr.Item(Pc.FieldNameWithoutAccodance).ToString
                                End If
                            ElseIf Not Pc.FieldName.Contains("{") Then
                                ' voir si col existe dans datable 
                                ds = Pc.FieldName
                            End If
                            If DrawRowState = DrawRowType.DrawColumnTitle Then
                                ds = Pc.Title
                            End If
                        End If
                        If Pc.Format <> "" Then
                            If IsNumeric(ds) Then
                                Try
                                    ds = CDec(ds).ToString(Pc.Format)
                                Catch

                                End Try
                            ElseIf IsDate(ds) Then
                                Try
                                    ds = CDate(ds).ToString(Pc.Format)
                                Catch

                                End Try
                            End If
                        End If
                        ' Blank text becomes "." so that one line of the font still gets measured.
                        If ds.Trim = "" Then
                            ds = "."
                        End If

                        If Pc.Format = "rtf" Then
                            ds = GlobalFunctions.RtfToText(ds)
                        End If
                        ' Measurement uses at most MaxLengthValue characters plus "...".
                        If ds.Length > MaxLengthValue Then
                            ds = ds.Substring(0, MaxLengthValue) & "..."
                        End If
                        ' GetSizeString receives Pc.Width, so the measured height follows the
                        ' column width.
                        size = GetSizeString(ds, If(DrawRowState = DrawRowType.DrawColumnTitle, f, GetFont(Pc, Dr)), Pc.Width, Nothing, Nothing)
                        If Pc.Height > size.Height And DrawRowState = DrawRowType.DrawCell Then
                            size.Height = Pc.Height
                        End If

                        If size.Height > Hauteur Then
                            Hauteur = size.Height
                        End If
                    Else
                        If Pc.Height > Hauteur Then Hauteur = Pc.Height * P.Zoom
                    End If
                End If

            Next

            ' Short rows are raised to the default height unless printing; otherwise 2 pixels of
            ' padding are added. For example, with a default of 20 and zoom 1, a measured 15 gives
            ' 20 and 34 gives 36; when printing, 15 gives 17.
            If Hauteur < DefaultRowHeight * P.Zoom And Not RefreshToPrint Then
                Hauteur = DefaultRowHeight * P.Zoom
            Else
                Hauteur += 2
            End If
            ' The result is stored on the row, so later calls in grid mode return it directly
            ' until InitRowHeight clears it.
            If Not Dr Is Nothing Then Dr.Item("__system__rowheight") = Hauteur
            Return Hauteur

        Catch ex As Exception
            WriteErrorInLog(ex.Message & "(GetRowHeight)")
        End Try

        ' After a logged error, a fixed 30 is returned, not scaled by zoom.
        Return 30

    End Function

    ''' <summary>
    ''' "__font__all" applies to every cell of the row and wins over the per-field
    ''' "__font__&lt;field&gt;" column. An empty or unparsed font string, or any error, falls back
    ''' to Pc.Font.
    ''' </summary>
    Private Function GetFont(ByVal Pc As PolyCellStructure, ByVal Dr As DataRow) As Font
        If Dr Is Nothing Then
            Return Pc.Font
        End If
        Try
            Dim FontString As String = ""
            Dim F As Font = Nothing
            If Dr.Table.Columns.Contains("__font__all") Then
                FontString = CStr(Isnull(Dr.Item("__font__all"), ""))
            End If
            If FontString = "" And Dr.Table.Columns.Contains("__font__" + Pc.FieldNameWithoutAccodance) Then
                FontString = CStr(Isnull(Dr.Item("__font__" + Pc.FieldNameWithoutAccodance), ""))
            End If
            If FontString <> "" Then
                F = GetFontFromString(FontString)
            End If
            If F Is Nothing Then F = Pc.Font
            Return F

        Catch

        End Try
        Return Pc.Font

    End Function
    ''' <summary>
    ''' The column header starts one zoomed row height down when the filter row is shown, otherwise
    ''' at 0; the result is narrowed to Short.
    ''' </summary>
    Friend Function GetTopOfColumnHeader(ByVal P As PolyGrid) As Short
        Return If(P.ViewFilter, 1, 0) * DefaultRowHeight * P.Zoom
    End Function


End Module
