' Helpers for the polymorphe grid. They load delimited strings into DataTables, build XML cell,
' column and row elements, clean user and property tables, pick fonts and colors per row, restore
' saved filters and push one edited value to several rows. CreateNewCell, GetNewColumn and
' GetNewRow each take a field's model XML, rename its root tag, and import it into the grid's own
' document; if there is no model or it fails, they build a default element and pass it to
' PrototypeField. GlobalChanged sets DuringGlobalChanged around its update loop, and the flag
' makes nested calls return at once.
Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.General
Imports SQPZFunctions.Polymorphe
Imports SQPZFunctions.XmlUtilities
Imports SQPZFunctions.Appli
Imports Sequoia_PX_NET.GlobalFunctions


Partial Public Module GlobalPolymorphe

    ''' <summary>
    ''' Splits Datas into lines on SepLine and each line into values on SepColumn, filling columns
    ''' by position. Lines without SepColumn are skipped, so a one-value line never becomes a row.
    ''' Empty values, and values past the table's last column, leave that column at its default. A
    ''' conversion error is swallowed per cell, so the row is still added. Example: "A¶1¦B¶2" on a
    ''' two-column table adds two rows. Byte() columns take hex text.
    ''' </summary>
    Public Sub LoadDatatableWithStringValue(Dt As DataTable, Datas As String, Optional SepLine As String = "¦", Optional SepColumn As String = "¶")
        ' VB string comparison treats Nothing and "" as equal, so both return without adding rows.
        If Datas = Nothing Then Return
        Dim Dr As DataRow
        Dim Cols As String()
        For Each Line In Datas.Split(SepLine)
            If Line.Contains(SepColumn) Then
                Dr = Dt.NewRow
                Cols = Line.Split(SepColumn)
                For i = 0 To Cols.Length - 1
                    If Cols(i) <> "" And Dr.Table.Columns.Count - 1 >= i Then
                        Try
                            If Dr.Table.Columns(i).DataType Is GetType(Byte()) Then
                                If Not IsDBNull(Cols(i)) Then
                                    Dr(i) = GetBytesFromHexString(Cols(i))
                                End If
                            Else
                                Dr(i) = Cols(i)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Dt.Rows.Add(Dr)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records are separated by "¥" and columns by "Ð". Example: "xÐyÐz¥pÐq" with NLine 1 and
    ''' NColumn 1 returns "q". An index past the end throws instead of returning a default.
    ''' </summary>
    Public Function GetInfoWithParameters(Parameter As String, NLine As Integer, Optional NColumn As Integer = 0) As String
        Return Parameter.Split("¥")(NLine).Split("Ð")(NColumn)
    End Function

    ''' <summary>
    ''' Cells come out in Fields order in every placement mode. When appending, each goes last. When
    ''' inserting before, each goes right before the same anchor. When inserting after, the anchor
    ''' moves to each new cell.
    ''' </summary>
    Friend Sub CreateNewCell(P As PolyGrid, ParentElement As XmlElement, Fields As String(), AttachElement As XmlElement, Before As Boolean)
        For Each Field As String In Fields
            Dim NewCell As XmlElement = Nothing
            Dim Model As String = PolymorpheFunctions.GetXmlColumnCellModel(Field, P.Pol?.TableMain)
            If Model IsNot Nothing Then
                Try
                    ' Renaming the column tags lets a column model serve as a cell. The parsed
                    ' node must be imported, because nodes from another XmlDocument cannot be
                    ' inserted directly. If FirstChild is not an element, the cast throws and the
                    ' catch falls back to a default cell.
                    Model = Model.Replace("<column", "<cell").Replace("</column", "</cell")
                    Dim Doc As New XmlDocument
                    Doc.LoadXml(Model)
                    NewCell = DirectCast(P.Xml.OwnerDocument.ImportNode(Doc.FirstChild, True), XmlElement)
                Catch ex As Exception
                    ' Clearing Model sends this field into the default-cell branch below.
                    Model = Nothing
                End Try
            End If
            If Model Is Nothing Then
                NewCell = P.Xml.OwnerDocument.CreateElement("cell")
                NewCell.SetAttribute("height", CStr(DefaultRowHeight))
                ' Fields that are columns of the current table get braces. Other names are stored
                ' as given.
                If P.CurrentDt.Columns.Contains(Field) Then Field = "{" & Field & "}"
                NewCell.SetAttribute("field", Field)
                ' Example: "DATE_SPECIF_LIVRAISON" becomes "DATE  LIVRAISON", and after the next
                ' step "Date  livraison".
                Dim Title As String = Field.Replace("_", " ").Replace("SPECIF", "").Replace("{", "").Replace("}", "").Trim()
                Try
                    ' An empty title, such as from a field named "SPECIF", makes Substring throw.
                    ' The catch then leaves the title empty.
                    Title = Title.Substring(0, 1).ToUpper() & Title.Substring(1).ToLower()
                Catch ex As Exception
                End Try
                NewCell.SetAttribute("title", Title)
                PrototypeField(P, NewCell)
            End If
            If AttachElement Is Nothing Then
                ParentElement.AppendChild(NewCell)
            ElseIf Before Then
                ParentElement.InsertBefore(NewCell, AttachElement)
            Else
                ParentElement.InsertAfter(NewCell, AttachElement)
                ' Advancing the anchor keeps later fields after this one.
                AttachElement = NewCell
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the first child of P.Xml as the parent. If P.Xml has no child, an XmlNodeList index out
    ''' of range yields Nothing, so a "column" (grid) or "row" parent is created and appended. Each
    ''' field's column is built from its model or as a default and attached there. Returns the
    ''' parent, not the new columns.
    ''' </summary>
    Friend Function GetNewColumn(P As PolyGrid, Fields As String(), AttachElement As XmlElement, Before As Boolean) As XmlElement
        Dim NewColumn As XmlElement
        Dim Parent As XmlElement = DirectCast(P.Xml.ChildNodes(0), XmlElement)
        If Parent Is Nothing Then
            NewColumn = P.Xml.OwnerDocument.CreateElement(If(P.IsGrid, "column", "row"))
            Parent = DirectCast(P.Xml.AppendChild(NewColumn), XmlElement)
        End If
        For Each Field As String In Fields
            NewColumn = Nothing
            Dim Model As String = PolymorpheFunctions.GetXmlColumnCellModel(Field, P.Pol?.TableMain)
            If Model IsNot Nothing Then
                Try
                    ' This is the reverse rename of CreateNewCell: a cell model becomes a column.
                    Model = Model.Replace("<cell", "<column").Replace("</cell", "</column")
                    Dim Doc As New XmlDocument
                    Doc.LoadXml(Model)
                    NewColumn = DirectCast(P.Xml.OwnerDocument.ImportNode(Doc.FirstChild, True), XmlElement)
                    ' A model with a missing or zero height gets DefaultRowHeight.
                    If (New String() {"", "0"}).Contains(NewColumn.GetAttribute("height")) Then
                        NewColumn.SetAttribute("height", CStr(DefaultRowHeight))
                    End If
                Catch ex As Exception
                    Model = Nothing
                End Try
            End If
            If Model Is Nothing Then
                NewColumn = P.Xml.OwnerDocument.CreateElement("column")
                ' Unlike CreateNewCell, the field is always wrapped in braces here. The title is
                ' not trimmed, so "CODE_CLIENT" gives "Code client".
                NewColumn.SetAttribute("field", "{" & Field & "}")
                Dim Title As String = Field.Replace("_", " ").Replace("SPECIF", "")
                Try
                    Title = Title.Substring(0, 1).ToUpper() & Title.Substring(1).ToLower()
                Catch ex As Exception
                End Try
                NewColumn.SetAttribute("title", If(Model <> "", Model, Title))
                NewColumn.SetAttribute("height", CStr(DefaultRowHeight))
                PrototypeField(P, NewColumn)
            End If
            ' If the anchor is not a child of Parent, InsertBefore or InsertAfter throws. The
            ' error is swallowed and that column stays unattached.
            If AttachElement Is Nothing And Parent IsNot Nothing Then
                Parent.AppendChild(NewColumn)
            Else
                Try
                    If Before Then
                        Parent.InsertBefore(NewColumn, AttachElement)
                    Else
                        Parent.InsertAfter(NewColumn, AttachElement)
                    End If
                    ' The anchor advances only for after-insertion, which keeps Fields order, as
                    ' in CreateNewCell.
                    If Not Before Then AttachElement = NewColumn
                Catch ex As Exception
                End Try
            End If
        Next
        Return Parent
    End Function

    ''' <summary>
    ''' The empty-titled row is placed first. Its cells are then appended in Fields order. With
    ''' Fields Nothing, the row stays empty.
    ''' </summary>
    Friend Function GetNewRow(P As PolyGrid, ParentElement As XmlElement, Fields As String(), AttachElement As XmlElement, Before As Boolean) As XmlElement
        Dim NewRow As XmlElement = P.Xml.OwnerDocument.CreateElement("row")
        NewRow.SetAttribute("title", "")
        If AttachElement Is Nothing Then
            ParentElement.AppendChild(NewRow)
        ElseIf Before Then
            ParentElement.InsertBefore(NewRow, AttachElement)
        Else
            ParentElement.InsertAfter(NewRow, AttachElement)
        End If
        If Fields IsNot Nothing Then CreateNewCell(P, NewRow, Fields, Nothing, False)
        Return NewRow
    End Function

#Disable Warning BC42105 ' La fonction ne retourne pas une valeur sur tous les chemins de code
#Disable Warning BC42105 ' La fonction ne retourne pas une valeur sur tous les chemins de code
    ''' <summary>
    ''' Collects the rows the binding source currently exposes, in its view order. It passes them to
    ''' PolymorpheFunctions.GetDedoubleValue and adds a Boolean SELECTED column to the returned
    ''' table. An empty source returns Nothing.
    ''' </summary>
    Public Function GetDedoubleValue(Bs As BindingSource, FieldName As String) As System.Data.DataTable
        If Bs.Count = 0 Then Return Nothing
        Dim Ld As New List(Of DataRow)
        For Each Dv As DataRowView In Bs
            Ld.Add(Dv.Row)
        Next

        ' Assigning to the function name sets the return value. The next line changes that same
        ' table before it is returned.
        GetDedoubleValue = PolymorpheFunctions.GetDedoubleValue(Ld, FieldName)
        GetDedoubleValue.Columns.Add("SELECTED", GetType(Boolean))
    End Function

    ''' <summary>
    ''' Starts from the GetActionParams table. It merges the actions/params node of every POLYMENU3
    ''' XML into that one table, so rows from all menus build up together.
    ''' </summary>
    Public Function GetActionImage() As DataTable

        Dim DtRet As DataTable = TablesDefinition.GetActionParams()
        Dim DtImageAction As DataTable = Pold.GetDataQuery("SELECT XML FROM POLYMENU3", "", False, False, False, Nothing, 30000, False, False)
        For Each Dr As DataRow In DtImageAction.Rows
            FillDataTableWithXml(GetXmlElementFromString(CStr(Dr(0))).SelectSingleNode("actions/params"), DtRet)
        Next
        Return DtRet
    End Function

    ''' <summary>
    ''' Iterates backwards so RemoveAt never shifts rows still to be visited. A row is removed if
    ''' UTILISATEUR is empty. It is also removed if the value is not "dbo" and matches none of
    ''' these: a Sequoia user in TIERS, a user group in TIERS, or a user-group value in SYS_LISTE.
    ''' Quotes are doubled to keep the name inside the SQL literal.
    ''' </summary>
    Public Sub WashDtUser(Dt As DataTable)
        If Dt Is Nothing Then Return
        For i = Dt.Rows.Count - 1 To 0 Step -1

            If Isnull(Dt.Rows(i).Item("UTILISATEUR"), "") = "" Then
                Dt.Rows.RemoveAt(i)
            Else
                Dim l As String = Dt.Rows(i).Item("UTILISATEUR").ToString

                Dim Del As Boolean = False
                ' "And" does not short-circuit, so the first TIERS query runs even for "dbo". The
                ' two later queries run only while every earlier check found nothing.
                If l <> "dbo" And Pold.GetDataScalar("SELECT DESIGNATION FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND DESIGNATION = '" & l.Replace("'", "''") & "'", False, False, 30000) = Nothing _
                    AndAlso Pold.GetDataScalar("SELECT DESIGNATION FROM TIERS WHERE TYPE = 'Groupe Utilisateur' AND DESIGNATION = '" & l.Replace("'", "''") & "'", False, False, 30000) = Nothing _
                    AndAlso Pold.GetDataScalar("SELECT VALEUR FROM SYS_LISTE WHERE SYS_LISTE = 'Groupe Utilisateur' AND VALEUR = '" & l.Replace("'", "''") & "'", False, False, 30000) = Nothing _
                Then Del = True

                If Del Then
                    Dt.Rows.RemoveAt(i)
                End If
            End If
        Next

    End Sub
#Enable Warning BC42105 ' La fonction ne retourne pas une valeur sur tous les chemins de code
#Enable Warning BC42105 ' La fonction ne retourne pas une valeur sur tous les chemins de code

    ''' <summary>
    ''' Removes every row where Isnull(NON_VISIBLE, False) is not true. Only rows flagged
    ''' NON_VISIBLE remain. Backward iteration keeps RemoveAt indexes valid.
    ''' </summary>
    Public Sub ClearDtNonVisible(Dt As DataTable)
        For i = Dt.Rows.Count - 1 To 0 Step -1
            If Not Isnull(Dt.Rows(i).Item("NON_VISIBLE"), False) Then
                Dt.Rows.RemoveAt(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Drops rows that set none of the four property columns. A row with any one of them non-null
    ''' is kept. All four columns must exist, or Item throws.
    ''' </summary>
    Public Sub ClearDtUSerProperty(Dt As DataTable)
        For i = Dt.Rows.Count - 1 To 0 Step -1
            If IsDBNull(Dt.Rows(i).Item("NON_VISIBLE")) And IsDBNull(Dt.Rows(i).Item("LECTURE_SEULE")) And
                IsDBNull(Dt.Rows(i).Item("TOUJOURS_ACTIF")) And IsDBNull(Dt.Rows(i).Item("VALEUR_DEFAUT")) Then
                Dt.Rows.RemoveAt(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shrinks the font 0.2 points at a time until the text, wrapped at Sz.Width, fits Sz.Height.
    ''' Measuring uses a height of 5000 so wrapping is never cut short. It stops once size minus 0.8
    ''' would be below MinimumSizeFont. Example: start 10 with minimum 8 gives 9.8, and so on, down
    ''' to 8.6, where 7.8 &lt; 8 ends the loop. Zero width or empty text returns F unchanged.
    ''' </summary>
    Public Function GetMagicSizeFont(Text As String, F As Font, Sz As SizeF, MinimumSizeFont As Single) As Font

        If Sz.Width = 0 Then Return F
        If Text = "" Then Return F
        Dim Sza As SizeF = New SizeF(Sz.Width, 5000)
        Dim OriginalF As Font = F


        Dim Szr As SizeF = GetSizeString(Text, F, -1, Nothing, Sza)
        Do While Szr.Height > Sz.Height
            If F.Size - 0.8 < MinimumSizeFont Then Exit Do
            Dim NewF As New Font(F.FontFamily, CSng(F.Size - 0.2), F.Style)
            ' Intermediate fonts are disposed, but the caller's font never is. If a smaller font
            ' is returned, the caller owns it.
            If F IsNot OriginalF Then F.Dispose()
            F = NewF

            Szr = GetSizeString(Text, F, -1, Nothing, Sza)
        Loop
        Return F
    End Function

    Public Function GetBackForeColorFromDatarow(P As PolyGrid, Pc As PolyCellStructure, C As Color, Type As String, Dr As DataRow, Field As String, Optional Group As String = "", Optional BackForeColorAttribute As String = "", Optional AlwaysActive As Boolean = False, Optional Flash As Boolean = False) As Color
        If Dr Is Nothing Then Return C
        ' Override priority is field column, then group column, then "All" column. For example,
        ' Type "BackColor" and Field "PRIX" give "__BackColor__PRIX". Only the first existing
        ' column is read; if it is DBNull, lower-priority columns are not consulted.
        If Dr.Table.Columns.Contains("__" & Type & "__" & Field) Then
            If Not IsDBNull(Dr("__" & Type & "__" & Field)) Then
                C = GetColor(Dr("__" & Type & "__" & Field), C)
            End If
        ElseIf Dr.Table.Columns.Contains("__" & Type & "__Group__" & Group) Then
            If Not IsDBNull(Dr("__" & Type & "__Group__" & Group)) Then
                C = GetColor(Dr("__" & Type & "__Group__" & Group), C)
            End If
        ElseIf Dr.Table.Columns.Contains("__" & Type & "__All") Then
            If Not IsDBNull(Dr("__" & Type & "__All")) Then
                C = GetColor(Dr("__" & Type & "__All"), C)
            End If
        End If
        ' Fore colors stop here; the steps below apply to back colors only.
        If Type = "ForeColor" Then Return C

        If BackForeColorAttribute.StartsWith("{") Then
            ' An attribute starting with "{" is resolved against the row by ReplaceAccodance
            ' before being turned into a color.
            C = GetColor(ReplaceAccodance(Nothing, Dr, BackForeColorAttribute, False, False, Nothing, Nothing, False, False, False, Nothing), C)
        End If

        ' The read-only shade replaces only the default back color, so explicit overrides win. It
        ' is skipped for action queries and grids under a combo or list.
        If Not P.IsActionQuery And P.ParentPolyCombo Is Nothing And P.ParentPolyList Is Nothing And Is__ReadOnly__(P, Dr, Pc, True) And C = CellDefaultBackColor Then
            C = CellReadOnlyBackColor
        End If

        If Flash Then
            If Dr.Table.Columns.Contains("__Flashing__All") Then
                If Not IsDBNull(Dr("__Flashing__All")) Then
                    C = GetColor(Dr("__Flashing__All"), C)
                End If
            End If
            ' Applied after the "All" flash, so a field-specific flash color wins when both are
            ' set.
            If Dr.Table.Columns.Contains("__Flashing__" & Field) Then
                If Not IsDBNull(Dr("__Flashing__" & Field)) Then
                    C = GetColor(Dr("__Flashing__" & Field), C)
                End If
            End If
        End If
        Return C

    End Function


    ''' <summary>
    ''' Recurses up ParentPolymorphe and returns the top polymorphe, which has no parent.
    ''' </summary>
    Public Function GetMainPolymorphe(P As Polymorphe) As Polymorphe
        If P.ParentPolymorphe Is Nothing Then Return P
        Return GetMainPolymorphe(P.ParentPolymorphe)
    End Function

    ''' <summary>
    ''' Saved holds entries separated by "¥", each as "key Ð value". A value starting with
    ''' "&lt;NewDataSet" is read as a DataTable; any other value is kept as text. The filter is
    ''' cleared first. An exception, such as an entry without "Ð", ends restoration silently, and
    ''' the final SetFilter is then skipped.
    ''' </summary>
    Public Sub RestoreFilterSaved(P As PolyGrid, Saved As String)
        P.CurrentFilter.Clear()
        If Saved = Nothing Then Return
        Try

            For Each S In Saved.Split("¥")
                If S <> "" Then
                    Dim st As String = S.Split("Ð")(1)
                    If st.StartsWith("<NewDataSet") Then
                        Dim Str As System.IO.Stream
                        ' The XML is encoded with the system default code page. The stream is
                        ' rewound to position 0 so ReadXml reads from the start.
                        Dim bytes = System.Text.Encoding.Default.GetBytes(S.Split("Ð")(1))
                        Str = New System.IO.MemoryStream()
                        Str.Write(bytes, 0, bytes.Length)
                        Str.Position = 0
                        Dim Do2 As New DataTable
                        Do2.ReadXml(Str)
                        P.CurrentFilter.Add(S.Split("Ð")(0), Do2)
                    Else
                        P.CurrentFilter.Add(S.Split("Ð")(0), st)
                    End If

                End If
            Next
            ' Rebuilds the filter from the restored entries and applies it to the grid.
            SetFilter(P, GetFilter(P))
        Catch
        End Try


    End Sub

    ''' <summary>
    ''' Acts only when the current table is SYS_COULEUR. It reloads colors and refreshes every entry
    ''' of LPols. The tab height is adjusted only if the table has a NotViewTab column.
    ''' </summary>
    Public Sub VerifySysCouleur(P As Polymorphe)
        If P Is Nothing OrElse P.CurrentDt Is Nothing OrElse P.CurrentDt.TableName <> "SYS_COULEUR" Then Return
        LoadColor()
        For Each L In LPols
            L.Refresh()
        Next
        If P.CurrentDt.Columns.Contains("NotViewTab") Then Pols.PTab.AdjustHeight()
    End Sub

    ''' <summary>
    ''' The list's "map" attribute holds pairs separated by "¦", each "sourceColumn¶targetColumn",
    ''' for example "CODE¶CODE_CLIENT¦NOM¶NOM_CLIENT". Pairs with fewer than two parts, or whose
    ''' columns are missing, are skipped. A DBNull NewValue clears every mapped target instead of
    ''' copying.
    ''' </summary>
    Private Sub Mappage(P As PolyGrid, Dr As DataRow, ListDr As DataRow, NewValue As Object)
        Dim LXml As XmlElement = DirectCast(P.CurrentCell.Xml.SelectSingleNode("list"), XmlElement)
        Dim IsDbNullValue As Boolean = NewValue.GetType() Is GetType(DBNull)
        If LXml Is Nothing = False And ListDr Is Nothing = False AndAlso LXml.GetAttribute("map") <> "" Then
            For Each S In LXml.GetAttribute("map").Split("¦")
                Dim Li = S.Split("¶")
                If Li.Length >= 2 Then
                    If P.CurrentDt.Columns.Contains(Li(1)) And ListDr.Table.Columns.Contains(Li(0)) Then

                        Dr.Item(Li(1)) = If(IsDbNullValue, DBNull.Value, ListDr.Item(Li(0)))
                    End If
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Returns True at the first non-nullable TableMain column that is DBNull in the row, and
    ''' reports that column. The four audit columns are exempt. Otherwise it clears the status alert
    ''' and returns False.
    ''' </summary>
    Private Function TestDbNull(P As PolyGrid, Dr As DataRow) As Boolean
        If P.CurrentDt.ExtendedProperties.Contains("TableMain") Then
            Dim Dtxml As DataTable = DirectCast(P.CurrentDt.ExtendedProperties("TableMain"), DataTable)
            For Each Dc As DataColumn In Dtxml.Columns
                If Dr.Table.Columns.Contains(Dc.ColumnName) AndAlso (Not Dc.AllowDBNull _
                    And IsDBNull(Dr(Dc.ColumnName)) _
                    And Dc.ColumnName <> "DATE_CREATION" And Dc.ColumnName <> "CREATEUR" _
                    And Dc.ColumnName <> "DATE_MODIFICATION" And Dc.ColumnName <> "CREATEUR_MODIFICATION") Then
                    PolyStatusAlert("Valeur non renseignée pour le champ " & Dc.ColumnName)
                    Return True
                End If
            Next
        End If
        PolyStatusAlert("")
        Return False
    End Function
    ''' <summary>
    ''' Returns early when a global change is already running, the view is not a grid, or nothing is
    ''' selected. It also returns early for a single zone whose first and last row are equal. Parts
    ''' 0 and 2 of a zone string are the first and last row indexes.
    ''' </summary>
    Private Sub GlobalChanged(P As PolyGrid, NewValue As Object)
        If DuringGlobalChanged Then Return
        If P.IsGrid = False Then Return
        If P.SelectedZones.Count = 0 Then Return
        If P.SelectedZones.Count = 1 AndAlso P.SelectedZones(0).Split(",")(0) = P.SelectedZones(0).Split(",")(2) Then Return


        ' The default button is No, so pressing Enter leaves the other rows unchanged.
        If PolyMessage("Voulez-vous modifier la valeur de la colonne " & P.CurrentCell.Title & vbCrLf & "Pour l'ensemble des cellules sélectionnées.", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

            Dim LDr As New List(Of DataRow)
            For Each SelectedZone In P.SelectedZones
                ' Example: zone "2,0,5,3" covers rows 2 to 5. Rows past the end of Bs are skipped,
                ' and overlapping zones add a row twice.
                Dim t1 As Integer = CInt(SelectedZone.Split(",")(0))
                Dim t2 As Integer = CInt(SelectedZone.Split(",")(2))

                Dim i As Integer = t1
                Do While i <= t2
                    If i <= P.Bs.Count - 1 Then
                        Dim Dr2 As DataRow = DirectCast(P.Bs(i), DataRowView).Row
                        LDr.Add(Dr2)
                    End If
                    i += 1
                Loop
            Next
            Dim j As Integer = 1
            Dim DrOld As DataRow = P.CurrentDr
            ' While the flag is set, every GlobalChanged call reached from ValueValidate returns
            ' at the first check.
            DuringGlobalChanged = True
            For Each Dr In LDr
                P.CurrentDr = Dr
                ValueValidate(P, NewValue)
                PolyStatusInfos("Maj du champ " & P.CurrentCell.Title & " : " & j.ToString & "/" & LDr.Count.ToString, Nothing)
                j += 1
            Next
            DuringGlobalChanged = False
            P.CurrentDr = DrOld
            If P.Pol IsNot Nothing Then P.Pol.RefreshDatas()
        End If
        ' Runs whether or not the user confirmed the change.
        If P.Pol IsNot Nothing Then P.Pol.RefreshCurrentData(Nothing)

    End Sub

    ''' <summary>
    ''' Removes the DrUnder row from the current table when both exist. It then clears the reference
    ''' and repaints. With no current table, the reference is cleared without removal.
    ''' </summary>
    Public Sub WashDrUnder(P As PolyGrid)

        If P.DrUnder IsNot Nothing Then
            If P.CurrentDt IsNot Nothing Then P.CurrentDt.Rows.Remove(P.DrUnder)
            P.DrUnder = Nothing
            P.Refresh()
        End If
    End Sub

End Module
