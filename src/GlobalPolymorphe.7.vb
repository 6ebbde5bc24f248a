' Paints one cell of a PolyGrid for one of four row kinds: the filter bar, the column title, the
' totals row or a data row. It first picks the background colour and StringFormat for that row
' kind, then resolves the value to show into the variable c, formats it, and paints the background
' and border. The content is then drawn as a check box, an image from bytes, an image from a file,
' or text with an optional progress bar. After that come the overlays: required-field dots, the
' combo button, drag-and-drop icons, sort arrows, group frames and the multi-select box. Besides
' drawing, it writes P.CurrentCell.Top, P.IDragDrop and the module flag TestDrawRow, and it
' swallows any exception after printing it.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Design
Imports System.Xml
Imports Microsoft.VisualBasic.ApplicationServices
Imports SQPZFunctions

Partial Public Module GlobalPolymorphe

#Region "Methodes Génériques"
#Region "Methodes de dessin du PolyGrid"
    ''' <summary>
    ''' Top and Height give the vertical band of the row. The horizontal span comes from Pc.Left and
    ''' Pc.Width. RowIndex is matched against P.CurrentCell.Row and the binding-source position when
    ''' checking selection, merging and the combo.
    ''' </summary>
    Public Sub DrawCell(P As PolyGrid, g As Graphics, Pc As PolyCellStructure,
                        dr As DataRow, Top As Single, Height As Single,
                        DrawRowState As DrawRowType, RowIndex As Integer)
        ' DrawRowState : Définit si on écrit un titre de colonne ou du contenu
        'Création des variables nécessaires au dessin
        If P.CurrentDt Is Nothing Then Exit Sub
        If dr IsNot Nothing Then
            ' Deleted rows are not painted at all, so their cell area keeps whatever was drawn
            ' there before.
            If dr.RowState = DataRowState.Deleted Then Exit Sub
        End If

        ' Hidden columns are skipped unless P.Create is set, in which case they are painted like
        ' any other column.
        If Pc.Hidden And (Not P.Create) Then Exit Sub
        Try
            Dim c As Object = Nothing
            Dim R, R2 As Rectangle
            Dim S As StringFormat = Nothing
            Dim PuceFileDrop As Boolean = False
            ' FieldName is the key used below for the __ProgressBar__, __REQUIRED__ and filter
            ' lookups, and for row-based colours.
            Dim FieldName As String = Pc.FieldNameWithoutAccodance
            Dim gBackColor As Color
            'Détermination si la cellule est actuellement selectionnée
            Dim lCellIsSelected As Boolean = CellIsSelected(P, RowIndex, Pc.ColumnIndex)
            Dim RowCenter As Boolean = False
            ' Holds the 14-pixel indent reserved for the multi-select box, set below when the
            ' parent PolyCombo allows multi-select.
            Dim leftSpace As Int16 = 0
            ' C'est de la cochonnerie mais c'est le plus rapide pour le moment
            If Pc.Merge And DrawRowState = DrawRowType.DrawCell Then
                ' The row above is the one displayed above, in the grid's sort and filter order.
                Dim Index As Integer = RowIndex
                ' The comparison only runs below the first visible row (P.Vs.Value), so the top
                ' visible cell of a merged run always shows its text. For example, with Vs.Value 5
                ' and rows 5 and 6 both holding "Paris", row 6 gets RowCenter = True.
                If Index > P.Vs.Value Then
                    Try
                        ' Null values count as empty strings on both sides, so two nulls merge. A
                        ' failure to read either row leaves RowCenter False and the cell is drawn
                        ' normally.
                        RowCenter = SQPZFunctions.General.Isnull(dr(Pc.FieldNameWithoutAccodance), "").ToString() = SQPZFunctions.General.Isnull(CType(P.Bs(Index - 1), DataRowView).Row(Pc.FieldNameWithoutAccodance), "").ToString()
                    Catch
                    End Try
                End If
            End If
            If P.ParentPolyCombo IsNot Nothing Then
                If P.ParentPolyCombo.MultiSelect And (DrawRowState = DrawRowType.DrawColumnTitle Or DrawRowState = DrawRowType.DrawCell) Then
                    ' The indent only applies to title and data rows; later code uses it only in
                    ' the column whose Left is 0.
                    leftSpace = 14
                End If
            End If
            Select Case DrawRowState
                Case DrawRowType.DrawFilter
                    gBackColor = DefaultBackColorFilterBar
                    Try
                        ' In the filter and total branches, S is the column's own StFormat object,
                        ' so the Trimming set further down is applied to that shared format.
                        S = Pc.StFormat
                    Catch
                        S = New StringFormat() With {.LineAlignment = StringAlignment.Center}
                    End Try
                Case DrawRowType.DrawColumnTitle
                    If Not lCellIsSelected Then
                        ' A selected title cell leaves gBackColor unset here; the selection colour
                        ' is assigned further down.
                        gBackColor = SQPZFunctions.General.Isnull(P.PDefaultBackColorTitleColumn, GlobalFunctions.DefaultBackColorTitleColumn)
                    End If
                    c = Pc.Title
                    ' Column titles are always centred both ways, whatever format the column uses
                    ' for its data.
                    S = New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                Case DrawRowType.DrawTotal
                    gBackColor = DefaultBackColorFilterBar
                    S = Pc.StFormat
                Case DrawRowType.DrawCell
                    'Trouver la couleur de fond 
                    gBackColor = Pc.BackColor
                    If P.Parent IsNot Nothing Then
                        If P.Parent.GetType = GetType(PolyCombo) Then
                            ' Cells of a grid hosted in a PolyCombo ignore the column back colour
                            ' and use the combo list colour.
                            gBackColor = GlobalFunctions.BackColorComboPolyList
                        End If
                    End If

                    ' Without a row, a "{…}" placeholder has nothing to resolve against, so the
                    ' cell shows nothing.
                    If dr Is Nothing And Pc.Display.StartsWith("{") Then
                        c = ""
                    Else
                        c = Pc.Display
                    End If


                    ' For a bound "{…}" field, a Byte() column keeps the raw bytes in c so the
                    ' image branch further down can draw them. Any other type goes through
                    ' ReplaceAccodance against the row.
                    If P.CurrentDt.Columns.Contains(Pc.FieldNameWithoutAccodance) And Pc.FieldName.StartsWith("{") Then
                        If P.CurrentDt.Columns(Pc.FieldNameWithoutAccodance).DataType Is GetType(Byte()) And DrawRowState = DrawRowType.DrawCell Then
                            If dr Is Nothing Then
                                c = ""
                            Else
                                c = dr(Pc.FieldNameWithoutAccodance)
                            End If

                            '       Traduction de la variable
                        Else
                            c = ReplaceAccodance(Nothing, dr, c, False, False, Nothing, Nothing, False, False, False, Nothing)
                        End If
                    Else
                        If Not (c.ToString.Contains("{") Or c.ToString.Contains("}")) Then
                            ' Literal text is translated only when it holds no braces.
                            ' Placeholders are left for ReplaceAccodance to substitute.
                            c = Appli.App.Traduction(c)
                        End If
                        c = ReplaceAccodance(Nothing, dr, c, False, False, Nothing, Nothing, False, False, False, Nothing)
                    End If
                    ' The clone lets the LineAlignment and Trimming changes below affect this
                    ' drawing only, not the column's StFormat.
                    S = Pc.StFormat.Clone 'rajouté le 26/11/2024
                    If Pc.Format = "rtf" Or c.ToString.StartsWith("{\rtf1") Then
                        ' Text is converted from RTF when the column format is "rtf" or when the
                        ' value itself begins with an RTF header.
                        c = RtfToText(c)
                    End If

                    ' Row-driven background colours are skipped for columns whose width attribute
                    ' is "f".
                    If Pc.Xml.GetAttribute("width").ToLower <> "f" Then
                        gBackColor = GetBackForeColorFromDatarow(P, Pc, gBackColor, NameOf(Pc.BackColor), dr, FieldName, Pc.Group, Pc.Xml.GetAttribute("backcolor"), Pc.AlwaysActive, P.Flash)
                    End If

                    ' When the cell's bottom passes the visible height, minus the totals row if
                    ' shown, the text is anchored to the top so it stays visible. For example,
                    ' with P.Height 300, a total row height of 20, Top 270 and Height 20: 290 >
                    ' 280 gives Near alignment.
                    If Top + Height > P.Height - If(P.ViewTotal = False, 0, DefaultRowHeight) And P.IsComboBox = False Then
                        S.LineAlignment = StringAlignment.Near
                    End If
            End Select

            If P.IsComboBox Then
                ' In combo-box mode the background depends only on focus, overriding every colour
                ' chosen above, including the row colours.
                gBackColor = If(P.Focused, GlobalFunctions.CellSelectedBackColor, Color.White)
            Else
                'Si la cellule est selectionnée
                If (lCellIsSelected And Not GlobalPolymorphe.RefreshToPrint) Then
                    gBackColor = GlobalFunctions.CellSelectedBackColor
                End If
            End If

            'Gestion des cellules en cours de passage lors du DragAndDrop
            If P.PDragDrop.X <> 999999 Then
                'Test Si la cellule est concernée par le déplacement
                If P.IsGrid Then
                    ' In grid mode the highlight test uses only the X position, so every row in
                    ' the column under the pointer turns light yellow when P.Create is set.
                    If Pc.Left <= P.PDragDrop.X And Pc.Left + Pc.Width >= P.PDragDrop.X Then
                        If P.Create Then
                            gBackColor = Color.LightYellow
                        End If
                        ' The first operand repeats the enclosing X check, so in effect
                        ' PuceFileDrop depends on whether the pointer's Y falls within this row.
                        PuceFileDrop = ((Pc.Left + Pc.Width >= P.PDragDrop.X) And
                                               (Top <= P.PDragDrop.Y And Top + Height >= P.PDragDrop.Y))
                    End If
                Else
                    ' In non-grid mode both X and Y must fall inside this cell.
                    If Pc.Left <= P.PDragDrop.X And Pc.Left + Pc.Width >= P.PDragDrop.X And
                      Top <= P.PDragDrop.Y And Top + Height >= P.PDragDrop.Y Then
                        If P.Create Then
                            gBackColor = Color.LightYellow
                        End If
                        PuceFileDrop = True
                    End If
                End If
            End If
            Select Case DrawRowState
                Case DrawRowType.DrawFilter
                    'Màj de ma variable qui sera affichée : c
                    If P.CurrentFilter.Contains(Pc.DisplayWithoutAccodance) Then
                        If P.CurrentFilter(Pc.DisplayWithoutAccodance).GetType Is GetType(DataTable) Then
                            ' An advanced filter is stored as a DataTable rather than a value, so
                            ' it is shown as a gold label instead of its content.
                            c = "Filtre Avancé"
                            gBackColor = Color.Gold
                        Else
                            c = P.CurrentFilter(Pc.DisplayWithoutAccodance)
                        End If
                    Else
                        c = ""
                    End If

                Case DrawRowType.DrawColumnTitle
                    c = ReplaceAccodance(P.Pol, dr, c, False, False, Nothing, Nothing, False, False, False, Nothing)
                Case DrawRowType.DrawCell
                    If P.VisibilityFieldName And P.Create Then
                        ' With VisibilityFieldName on in P.Create mode, data cells show the bound
                        ' field name instead of the value.
                        c = Pc.FieldName
                    End If
                Case DrawRowType.DrawTotal
                    ' A total is shown only for numeric columns, and a TotalColumn of "empty"
                    ' hides it even then.
                    If PolyGridColumnIsNumeric(P, Pc) And Pc.TotalColumn.ToLower <> "empty" Then
                        c = Pc.TSum
                    Else
                        c = ""
                    End If
            End Select


            'Traitement des valus de type Date
            If DrawRowState = DrawRowType.DrawCell Or DrawRowState = DrawRowType.DrawTotal Then
                c = GetFormattingValue(c, Pc, P, dr)
            ElseIf DrawRowState = DrawRowType.DrawFilter Then
                Try
                    ' Both operands test the same Date type. A column missing from the table
                    ' yields Nothing through ?., so the value is still formatted. Errors leave c
                    ' unformatted.
                    If Not (P.CurrentDt.Columns(Pc.FieldNameWithoutAccodance)?.DataType Is GetType(Date) Or
                       P.CurrentDt.Columns(Pc.FieldNameWithoutAccodance)?.DataType Is GetType(Date)) Then
                        c = GetFormattingValue(c, Pc, P, dr)
                    End If
                Catch ex As Exception

                End Try
            End If
            Dim fnt As Font
            If DrawRowState = DrawRowType.DrawColumnTitle Then
                ' Titles use the grid-wide header font; other rows may get a per-row font from
                ' GetFont.
                fnt = GetHeaderFont(P)
            Else
                fnt = GetFont(Pc, dr)
            End If
            'Construction des cellules
            R = New Rectangle(Pc.Left, Top, Pc.Width, Height)

            'Affichage des cellules
            'Mettre le BackColor de l'origine de la copie en jaune.
            If Not SQPZFunctions.General.DtCopy Is Nothing And DrawRowState = DrawRowType.DrawCell Then
                ' A pending cut marks each source row light yellow: a row is marked when its
                ' __DR__ORIGINE entry refers to this very DataRow, a reference comparison.
                If CBool(SQPZFunctions.General.DtCopy.ExtendedProperties("Cut")) Then
                    ' Il faut vérifier si cette Dr est dans la liste à Copy/Cut
                    For Each lDr As DataRow In SQPZFunctions.General.DtCopy.Rows
                        If lDr.Item("__DR__ORIGINE") Is dr Then
                            gBackColor = Color.LightYellow
                            Exit For
                        End If
                    Next

                End If
            End If
            ' The background is filled before the border and content, so everything later is drawn
            ' on top of it.
            g.FillRectangle(New SolidBrush(gBackColor), R)
            'Si c'est une cellule suivante d'un merge
            If RowCenter Then
                ' A merged continuation cell gets only its left and right edges, so no line
                ' separates it from the cell above.
                g.DrawLine(Pens.Black, R.Location, New Point(R.Left, R.Top + R.Height))
                g.DrawLine(Pens.Black, New Point(R.Left + R.Width, R.Top), New Point(R.Left + R.Width, R.Top + R.Height))
            Else
                'Encadré de cellule de la grille
                If DrawRowState <> DrawRowType.DrawColumnTitle Then
                    ' The grid's own border colour wins when set; Isnull falls back to the global
                    ' default.
                    g.DrawRectangle(New Pen(CType(SQPZFunctions.General.Isnull(P.PDefaultBorderLineColorCell, GlobalFunctions.DefaultBorderLineColorCell), Color)), R)
                Else
                    g.DrawRectangle(New Pen(CType(SQPZFunctions.General.Isnull(P.PDefaultBorderLineColorTitle, GlobalFunctions.DefaultBorderLineColorTitle), Color)), R)
                End If
            End If
            Dim lForeColor As Color = Pc.ForeColor

            ' Contrôle des couleurs de texte spécifiques
            If DrawRowState = DrawRowType.DrawTotal Then
                lForeColor = Color.Black
            Else
                ' Totals are always black. Every other row kind may get a row-driven colour from
                ' the forecolor attribute.
                lForeColor = GetBackForeColorFromDatarow(P, Pc, lForeColor, NameOf(Pc.ForeColor), dr, FieldName, Pc.Group, Pc.Xml.GetAttribute("forecolor"), False, False)
            End If

            If Not dr Is Nothing Then
                If dr.Table.Columns.Contains("INACTIF") Then
                    ' Rows whose INACTIF column is true show their bound fields in grey.
                    ' Literal-text columns keep their colour.
                    If Pc.FieldName.StartsWith("{") And SQPZFunctions.General.Isnull(dr("INACTIF"), False) Then
                        lForeColor = Color.Gray
                    End If
                End If
            End If
            ' Columns whose names start with polydata_cumul_ show negative numeric values in red.
            If Pc.FieldNameWithoutAccodance.ToLower.StartsWith("polydata_cumul_") = True And IsNumeric(c) Then
                If SQPZFunctions.General.Isnull(c, 0) < 0 Then
                    lForeColor = Color.Red
                End If
            End If
            Dim CellCombo As Image = Nothing
            If Not DrawRowState = DrawRowType.DrawColumnTitle And Not RefreshToPrint And P.CurrentCell IsNot Nothing Then
                If P.IsGrid And RowIndex = P.CurrentCell.Row Or
                  (Not P.IsGrid And RowIndex = P.CurrentCell.Row) Then
                    ' Drawing the current row stores its on-screen Top into P.CurrentCell, a side
                    ' effect that code outside this method can read.
                    P.CurrentCell.Top = R.Top
                    CellCombo = GetDrawComboImage(P, dr, Pc, RowIndex)
                End If
            End If
            'Ajout de l'arboView
            Dim shiftValue As Single = 0
            ' DrawArboView draws the tree part of the cell and returns how far the content must
            ' shift right.
            If DrawRowState = DrawRowType.DrawCell Then shiftValue = DrawArboView(P, dr, g, R, RowIndex)

            ' R2 is the content area: R minus the tree shift on the left, and minus the combo
            ' button width below when a combo is shown.
            R2 = New Rectangle(R.Left + shiftValue, R.Top, R.Width - shiftValue, R.Height)
            'Gestion du Combo Standart ==> En mode IsGrid, on crée le combo s'il y a une Dr courante c'est à dire P.CurrentDr
            If (CellCombo IsNot Nothing Or (Pc.Hidden3D = False And P.No3D = False And GetNo3D(P.CurrentDr, Pc.FieldNameWithoutAccodance) = False)) AndAlso
                (P.IsGrid = False Or (P.IsGrid = True And dr Is P.CurrentDr)) Then
                ' The combo button space is kept only for the current row in grid mode, or for
                ' every cell outside grid mode.
                R2.Width -= DefaultWidthComboButton * P.Zoom
            End If
            If CellIsBoolean(dr, Pc) And P.Create = False And P.VisibilityFieldName = False And
                Not DrawRowState = DrawRowType.DrawColumnTitle And
                  Not DrawRowState = DrawRowType.DrawTotal Then
                ' The box is centred in R. For example, with R at X=100 and Width 80 and bSize 10,
                ' the box starts at X 135.
                Dim bSize As Single = (DefaultRowHeight - 15) * P.Zoom
                Dim BoolR As Rectangle = New Rectangle(R.X + R.Width / 2 - bSize / 2, R.Y + R.Height / 2 - bSize / 2, bSize, bSize)
                Dim StBool As New StringFormat()
                StBool.Alignment = StringAlignment.Center
                StBool.LineAlignment = StringAlignment.Center

                If DrawRowState = DrawRowType.DrawFilter Then
                    If P.CurrentFilter.Contains(FieldName) Then
                        Try
                            Dim valFilter As Object = P.CurrentFilter(FieldName)
                            ' The filter value is compared as a string: "1", "0", "empty", "all"
                            ' and "0only" each get a distinct glyph. Any other value draws
                            ' nothing, and a failed comparison falls back to drawing the text.
                            If valFilter = "1" Then
                                g.DrawRectangle(Pens.Black, BoolR)
                                g.DrawLine(Pens.Black, BoolR.X, BoolR.Y, BoolR.X + BoolR.Width, BoolR.Y + BoolR.Height)
                                g.DrawLine(Pens.Black, BoolR.X, BoolR.Y + BoolR.Height, BoolR.X + BoolR.Width, BoolR.Y)
                            ElseIf valFilter = "0" Then
                                Dim myPath As New System.Drawing.Drawing2D.GraphicsPath()
                                myPath.AddLine(BoolR.Left, BoolR.Bottom, BoolR.Left + BoolR.Width, BoolR.Top)

                                myPath.AddLine(BoolR.Left + BoolR.Width, BoolR.Top, BoolR.Left + BoolR.Width, BoolR.Bottom)
                                myPath.AddLine(BoolR.Left + BoolR.Width, BoolR.Bottom, BoolR.Left, BoolR.Bottom)

                                g.FillPath(New SolidBrush(Color.YellowGreen), myPath)
                                ' The label strings "0N" and "N" are drawn as written.
                                g.DrawString("0N", New Font("Arial", 6), New SolidBrush(Color.DarkBlue), BoolR, StBool)
                                g.DrawRectangle(Pens.Black, BoolR)
                            ElseIf valFilter = "empty" Then
                                g.FillRectangle(New SolidBrush(Color.YellowGreen), BoolR)
                                g.DrawString("N", New Font("Arial", 6), New SolidBrush(Color.DarkBlue), BoolR, StBool)
                                g.DrawRectangle(Pens.Black, BoolR)
                            ElseIf valFilter = "all" Then
                                g.DrawRectangle(Pens.Black, BoolR)
                                g.FillRectangle(New SolidBrush(lForeColor), New Rectangle(BoolR.X + 4,
                                                                           BoolR.Y + 4,
                                                                           BoolR.Width - 8,
                                                                           BoolR.Height - 8))
                            ElseIf valFilter = "0only" Then
                                g.DrawRectangle(Pens.Black, BoolR)
                            End If
                        Catch
                            g.DrawString(c, fnt, New SolidBrush(lForeColor), R2, S)
                        End Try
                    Else
                        ' With no filter on a boolean column, the box shows a filled inner square,
                        ' the same as the "all" state.
                        g.DrawRectangle(Pens.Black, BoolR)
                        g.FillRectangle(New SolidBrush(lForeColor), New Rectangle(BoolR.X + 4,
                                                                       BoolR.Y + 4,
                                                                       BoolR.Width - 8,
                                                                       BoolR.Height - 8))
                    End If

                ElseIf c.ToLower = "true" Then
                    ' A data value of "True" (any case) draws a cross in the row fore colour; an
                    ' empty value draws a blue box; anything else draws an empty black box.
                    g.DrawRectangle(Pens.Black, BoolR)
                    g.DrawLine(New Pen(lForeColor), BoolR.X, BoolR.Y, BoolR.X + BoolR.Width, BoolR.Y + BoolR.Height)
                    g.DrawLine(New Pen(lForeColor), BoolR.X, BoolR.Y + BoolR.Height, BoolR.X + BoolR.Width, BoolR.Y)
                ElseIf c = "" Then
                    g.DrawRectangle(Pens.Blue, New Rectangle(BoolR.X, BoolR.Y, BoolR.Width, BoolR.Height))
                Else
                    g.DrawRectangle(Pens.Black, BoolR)
                End If
            ElseIf c.GetType.ToString = "System.Byte[]" And Pc.FieldName.StartsWith("{") And Pc.FieldName.EndsWith("}") Then
                'Affichage d'une image
                If Not IsDBNull(c) Then
                    If c.GetType.ToString = "System.Byte[]" Then
                        Dim img As Image = GetImageFromBytes(c)
                        If img IsNot Nothing Then
                            ' The thumbnail is scaled so its height is Height − 4, keeping the
                            ' aspect ratio. For example, a 200×100 image in a 24-pixel row gives
                            ' tR 5 and a 40×20 thumbnail at a 2-pixel inset.
                            Dim tR As Single = img.Height / (Height - 4)
                            g.DrawImage(img.GetThumbnailImage(img.Width / tR, img.Height / tR, Nothing, System.IntPtr.Zero), R.Left + 2, R.Top + 2)
                        End If
                    End If
                End If
            Else
                'Affichage du texte des cellules
                If Not c Is Nothing And RowCenter = False Then
                    ' Colour cells paint the whole inner area with the colour named by the value,
                    ' falling back to white, and draw no text. Outside this branch, P.Create mode
                    ' shows the value as text.
                    If Pc.IsColorCell = True And DrawRowState = DrawRowType.DrawCell And P.Create = False Then
                        If c <> "" Then
                            g.FillRectangle(New SolidBrush(GlobalFunctions.GetColor(c, Color.White)), New RectangleF(R.Left + 1, R.Top + 1, R.Width - 1, R.Height - 1))
                        End If
                    Else
                        If c.GetType Is GetType(String) AndAlso c.ToString.Length > MaxLengthValue Then
                            ' Long strings are cut to MaxLengthValue characters and suffixed with
                            ' "...".
                            c = c.Substring(0, MaxLengthValue) + "..."
                        End If
                        'Dessin Gestion Barre de Progression ICI
                        If dr IsNot Nothing Then
                            If dr.Table.Columns.Contains("__ProgressBar__" & FieldName) Then
                                ' Commas are turned into semicolons before splitting, so the value
                                ' may look like "1,Blue" or "1;Blue". Either gives progress 1 and
                                ' colour Blue.
                                Dim lProgressbarVal() As String = SQPZFunctions.General.Isnull(dr("__ProgressBar__" & FieldName), "").ToString.Replace(",", ";").Split(";")
                                Dim lValProgress As Single
                                Dim lColor As Color = Color.YellowGreen
                                Try
                                    ' A value that cannot convert to a number gives an empty bar
                                    ' instead of an exception.
                                    lValProgress = lProgressbarVal(0)
                                Catch ex As Exception
                                    lValProgress = 0
                                End Try
                                ' The fraction is clamped to 0..1. For example, "3" fills the
                                ' whole width, R2.Width − 1 pixels.
                                If lValProgress > 1 Then
                                    lValProgress = 1
                                End If
                                If lValProgress <= 0 Then
                                    lValProgress = 0
                                End If
                                If lProgressbarVal.Length > 1 Then
                                    lColor = GlobalFunctions.GetColor(lProgressbarVal(1), lColor)
                                End If

                                ' The bar is drawn before the text, so the text appears on top of
                                ' it, inset 3 pixels top and bottom.
                                g.FillRectangle(New SolidBrush(lColor), New Rectangle(R2.X + 1, R2.Y + 3, R2.Width * lValProgress - 1, R2.Height - 6))
                            End If
                        End If
                        S.Trimming = StringTrimming.EllipsisCharacter
                        If Not Pc.Pivot Is Nothing And DrawRowState = DrawRowType.DrawColumnTitle Then
                            ' For pivot column titles the text moves to the lower half of the
                            ' cell.
                            R2 = New Rectangle(R2.Left, R2.Top + (R2.Height / 2), R2.Width, R2.Height / 2)
                        End If
                        If leftSpace > 0 And Pc.Left = 0 Then
                            ' Only the first column (Left = 0) makes room for the multi-select box
                            ' drawn at the end.
                            R2 = New Rectangle(R2.Left + leftSpace, R2.Top, R2.Width - leftSpace, R2.Height)
                        End If
                        ' Image-from-file columns are drawn as images only in data rows. Filter,
                        ' title and total rows show their text.
                        If Not Pc.FieldNameWithoutAccodance.ToLower.StartsWith("__imagefromfile__") Or DrawRowState = DrawRowType.DrawFilter Or
                          DrawRowState = DrawRowType.DrawColumnTitle Or DrawRowState = DrawRowType.DrawTotal Then
                            Try
                                ' 17 is the length of the "__imagefromfile__" prefix, which is
                                ' removed before the value is shown as text.
                                If c.ToString.ToLower.StartsWith("__imagefromfile__") Then c = c.ToString.Substring(17)
                                ' With MagicFont, GetMagicSizeFont picks a font size to fit the
                                ' text in R2. Title text uses the grid's title colour or the
                                ' global default.
                                g.DrawString(SQPZFunctions.General.Isnull(c, ""), If(Pc.MagicFont = True, GetMagicSizeFont(SQPZFunctions.General.Isnull(c, ""), fnt, R2.Size, 6), fnt),
                                    New SolidBrush(If(DrawRowState <> DrawRowType.DrawColumnTitle, lForeColor, SQPZFunctions.General.Isnull(P.PDefaultFontColorTitleColumn, GlobalFunctions.DefaultFontColorTitleColumn))), R2, S)
                            Catch ex As Exception
                                ' If drawing the value throws, a fixed "Valeur non valide" message
                                ' is shown in its place.
                                g.DrawString("Valeur non valide", fnt, New SolidBrush(If(DrawRowState <> DrawRowType.DrawColumnTitle, lForeColor, SQPZFunctions.General.Isnull(P.PDefaultFontColorTitleColumn, GlobalFunctions.DefaultFontColorTitleColumn))), R2, S)
                            End Try
                        Else
                            'Affichage d'une image dans une cellule
                            Try
                                ' The value is used as a file path. Both images are disposed after
                                ' drawing, and a missing or unreadable file just leaves the cell
                                ' blank.
                                Using myDrawImage As Image = Image.FromFile(c), Thumbnail As Image = myDrawImage.GetThumbnailImage(R2.Width, R2.Height, Nothing, System.IntPtr.Zero)
                                    g.DrawImage(Thumbnail, R2)
                                End Using
                            Catch
                            End Try
                        End If
                    End If
                End If
            End If

            'Traitement des cellules obligatoires
            If c.ToString = "" And Pc.Required = True And DrawRowState = DrawRowType.DrawCell Or (P.Create = True And Pc.Required = True And DrawRowState = DrawRowType.DrawColumnTitle) Then
                ' A 10-pixel red dot in the top-right corner marks an empty required data cell. In
                ' P.Create mode, the titles of required columns get the dot too.
                g.FillEllipse(New SolidBrush(Color.Red), New RectangleF(R2.Left + R2.Width - 12, R2.Top + 2, 10, 10))
            End If
            'Traitement des cellules obligatoires via la __REQUIRED__
            If Not dr Is Nothing Then
                ' A per-row __REQUIRED__ column can demand a value even when the column itself is
                ' not marked required.
                If dr.Table.Columns.Contains("__REQUIRED__" & FieldName) Then
                    If SQPZFunctions.General.Isnull(dr("__REQUIRED__" & FieldName), False) And
                        SQPZFunctions.General.Isnull(c, "") = "" Then
                        g.FillEllipse(New SolidBrush(Color.Red), New RectangleF(R2.Left + R2.Width - 12, R2.Top + 2, 10, 10))
                    End If
                End If
            End If

            If P.CurrentCell IsNot Nothing And DrawRowState = DrawRowType.DrawCell Then
                ' In grid mode only the current row gets a combo; outside grid mode every cell is
                ' passed to DrawCombo.
                If (P.CurrentCell.Row = RowIndex And P.IsGrid) Or Not P.IsGrid Then
                    DrawCombo(P, g, R, CellCombo, Pc.Hidden3D, DrawRowState, Pc.FieldNameWithoutAccodance)
                End If
            ElseIf P.CurrentCell IsNot Nothing And DrawRowState = DrawRowType.DrawFilter Then
                ' In the filter row the combo is drawn only when CurrentCell.Row is -2 and its
                ' column matches this one.
                If P.CurrentCell.Row = -2 And P.CurrentCell.Column = Pc.ColumnIndex Then
                    DrawCombo(P, g, R, CellCombo, Pc.Hidden3D, DrawRowState, Pc.FieldNameWithoutAccodance)
                End If
            End If

            'Traitement du PDragDrop (Lors du mode création de grille)
            If PuceFileDrop And P.Name <> "PgPolymorphes" Then
                If P.IsGrid Then
                    If P.Create Then
                        ' In grid P.Create mode the drop side is left (0) or right (2), chosen by
                        ' which half of the cell the pointer is over.
                        If P.PDragDrop.X <= Pc.Left + Pc.Width / 2 Then
                            P.IDragDrop = 0
                        Else
                            P.IDragDrop = 2
                        End If
                    Else
                        ' For grid data rows the side is top (1) or bottom (3) by half-height. In
                        ' a tree view, the outer thirds of the width override this with left (0)
                        ' or right (2).
                        If P.PDragDrop.Y <= Top + Height / 2 Then
                            P.IDragDrop = 1
                        Else
                            P.IDragDrop = 3
                        End If
                        If P.CurrentDt.Columns.Contains("__ArboView") Then
                            If P.PDragDrop.X <= Pc.Left + Pc.Width / 3 Then
                                P.IDragDrop = 0
                            End If
                            If P.PDragDrop.X >= Pc.Left + (Pc.Width / 3) * 2 Then
                                P.IDragDrop = 2
                            End If
                        End If

                    End If
                Else


                    ' Outside grid mode the cell is split into thirds. For example, in a 90×30
                    ' cell at the origin with the pointer at (50,15), X is past the left third and
                    ' Y ≤ 20, so IDragDrop becomes 2.
                    If P.PDragDrop.X <= Pc.Left + Pc.Width / 3 Then
                        If P.PDragDrop.Y <= Top + Height / 3 Then
                            P.IDragDrop = 1
                        ElseIf P.PDragDrop.Y <= Top + (Height / 3) * 2 Then
                            P.IDragDrop = 0
                        Else
                            P.IDragDrop = 3
                        End If
                    Else
                        If P.PDragDrop.Y <= Top + Height / 3 Then
                            P.IDragDrop = 1
                        ElseIf P.PDragDrop.Y <= Top + (Height / 3) * 2 Then
                            P.IDragDrop = 2
                        Else
                            P.IDragDrop = 3
                        End If
                    End If
                End If

                Dim DragDropCell As Point
                Dim PuceInteraction As Image = Nothing

                ' P.IDragDrop is set even when NoDragDropCells suppresses the icon, so drop
                ' handling can still read it.
                If Not P.NoDragDropCells Then
                    'Gestion des cellules pour encadrer la cellule
                    'Dessiner un cadre
                    Select Case P.IDragDrop
                        Case 0
                            DragDropCell = New Point(Pc.Left + 1, Top + Height / 2 - 16)
                            ' DragDropICon decides between the direction icon and the refusal
                            ' icon.
                            PuceInteraction = If(DragDropICon(P, dr), My.Resources.OnLeft, My.Resources.No)
                        Case 1
                            DragDropCell = New Point(Pc.Left + Pc.Width / 2 - 16, Top + 1)
                            PuceInteraction = If(DragDropICon(P, dr), My.Resources.OnTop, My.Resources.No)
                        Case 2
                            ' The icon is placed at the edge matching the drop side: left, top,
                            ' right or bottom, centred along that edge.
                            DragDropCell = New Point(Pc.Left + Pc.Width - 33, Top + Height / 2 - 16)
                            PuceInteraction = If(DragDropICon(P, dr), My.Resources.OnRight, My.Resources.No)
                        Case 3
                            DragDropCell = New Point(Pc.Left + Pc.Width / 2 - 16, Top + Height - 33)
                            PuceInteraction = If(DragDropICon(P, dr), My.Resources.OnBottom, My.Resources.No)
                    End Select

                    g.DrawImage(PuceInteraction, DragDropCell)
                End If
            End If

            'Dessin du flèche de Tri
            If DrawRowState = DrawRowType.DrawColumnTitle And P.Bs.Sort <> "" Then
                ' A quick Contains check avoids splitting the sort string for columns that are not
                ' sorted.
                If P.Bs.Sort.Contains(Pc.FieldNameWithoutAccodance & " ") Then

                    ' The sort is split on commas, and its position gives the sort rank. For
                    ' example, with "NAME DESC,CITY ASC", the CITY title gets the AZ arrow and the
                    ' number "2".
                    Dim Sort() As String = P.Bs.Sort.Split(",")
                    Dim SortDefinition As String
                    For i As Int16 = 0 To Sort.Length - 1
                        SortDefinition = Sort(i)
                        If SortDefinition.StartsWith(Pc.FieldNameWithoutAccodance & " ") Then
                            SortDefinition = SortDefinition.Substring(Pc.FieldNameWithoutAccodance.Length).Trim
                            g.DrawImage(If(SortDefinition = "ASC", My.Resources.AZ, My.Resources.ZA), New Point(Pc.Left + Pc.Width - 12, Top + 2))
                            g.DrawString((i + 1).ToString, fnt, New SolidBrush(Color.Maroon), New PointF(Pc.Left + Pc.Width - 24, Top + 2))

                            Exit For
                        End If
                    Next

                End If
            End If

            ' In P.Create mode, grouped columns get thick blue top and bottom lines. Only the
            ' first and last columns of the group add side lines, so the group reads as one frame.
            If P.Create Then
                If Pc.GroupID > 0 Then
                    Dim MyPen As New Pen(Color.Blue, 5)
                    g.DrawLine(MyPen, R.X, R.Y, R.X + R.Width, R.Y)
                    g.DrawLine(MyPen, R.X, R.Y + R.Height, R.X + R.Width, R.Y + R.Height)
                    If Pc.FirstInGroup Then
                        g.DrawLine(MyPen, R.X, R.Y, R.X, R.Y + R.Height)
                    End If
                    If Pc.LastInGroup Then
                        g.DrawLine(MyPen, R.X + R.Width, R.Y, R.X + R.Width, R.Y + R.Height)
                    End If
                End If
            End If
            If leftSpace > 0 And Pc.Left = 0 Then
                g.DrawRectangle(New Pen(Color.DarkGray), New Rectangle(Pc.Left + 2, Top + 2, 10, 10))
                ' A green cross in the box marks rows held in P.BoxSelectedDatarow.
                If P.BoxSelectedDatarow.Contains(dr) Then
                    g.DrawLine(New Pen(Color.Green, 2), Pc.Left + 2, Top + 2, Pc.Left + 12, Top + 12)
                    g.DrawLine(New Pen(Color.Green, 2), Pc.Left + 12, Top + 2, Pc.Left + 2, Top + 12)
                End If
            End If
            ' This flag is set only when drawing reached the end without an exception.
            TestDrawRow = True
        Catch ex As Exception
            ' Any failure stops the drawing of this cell only. What was already painted stays, and
            ' the message is printed with the row index.
            Debug.Print(RowIndex.ToString & " - " & ex.Message)
        End Try
    End Sub
#End Region


#End Region
End Module
