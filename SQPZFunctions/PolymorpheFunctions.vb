Imports System.Xml
Imports System.Text

Namespace Polymorphe

    ''' <summary>
    ''' One selected grid cell as CopyDatas sees it: its row, its field and the column title used
    ''' for the title line.
    ''' </summary>
    Public Class PolyGridCopyCell
        Public Property PairLine As Boolean
        Public Property Dr As DataRow
        Public Property FieldName As String
        Public Property Title As String
        Public Sub New(PairLine As Boolean, Dr As DataRow, FieldName As String, Title As String)
            Me.PairLine = PairLine
            Me.Dr = Dr
            Me.FieldName = FieldName
            Me.Title = Title
        End Sub
    End Class

    ''' <summary>
    ''' A grid column as the exports see it: field, title, width, format and visibility from its XML.
    ''' </summary>
    Public Class PolyColumn
        Public Property FieldName As String = ""
        Public Property Title As String = ""
        Public Property Width As Integer = 100
        Public Property Format As String = ""
        Public Property Visible As Boolean = True
        Public Property DataType As Type = GetType(String)
        ''' <summary>
        ''' With no XML the column keeps its defaults: empty field name, width 100, visible.
        ''' </summary>
        Public Sub New(ColumnXml As XmlElement, Dt As DataTable)
            If ColumnXml Is Nothing Then Exit Sub
            ' Braces are stripped, so field="{CODE}" gives CODE, the name used to look the column
            ' up in the table.
            FieldName = ColumnXml.GetAttribute("field").Replace("{", "").Replace("}", "")
            If FieldName = "" Then FieldName = ColumnXml.GetAttribute("fieldname")
            Title = If(ColumnXml.GetAttribute("title") <> "", ColumnXml.GetAttribute("title"), FieldName)
            Dim W As Integer
            ' Width stays 100 unless the attribute parses as an integer.
            If Integer.TryParse(ColumnXml.GetAttribute("width"), W) Then Width = W
            Format = ColumnXml.GetAttribute("format")
            ' The column is hidden when "hidden" is true in any case, or when the width is zero or
            ' negative, e.g. width="0".
            Visible = ColumnXml.GetAttribute("hidden").ToLower <> "true" AndAlso Width > 0
            ' A field the table lacks keeps the String type and is always hidden, whatever the XML
            ' says.
            If Dt IsNot Nothing AndAlso Dt.Columns.Contains(FieldName) Then
                DataType = Dt.Columns(FieldName).DataType
            Else
                Visible = False
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Shared grid helpers: cell validation, default values, {FIELD} token replacement, type
    ''' conversion, copy and paste, distinct values and document folders.
    ''' </summary>
    Public Module PolymorpheFunctions

        ''' <summary>
        ''' Tests the value with the cell's "testvalue" formula, applies it to the row, re-applies the
        ''' dependent default values and saves the row through General.Pold when there is one.
        ''' </summary>
        Public Sub ValueValidate(NewValue As Object, Idp As String, Dr As DataRow, FieldName As String, CellXml As XmlElement, RDatas As List(Of DataRow), p7 As Object, p8 As Object)
            ' Nothing happens for a missing or deleted row or a field the table lacks.
            If Dr Is Nothing OrElse Dr.RowState = DataRowState.Deleted OrElse Not Dr.Table.Columns.Contains(FieldName) Then Exit Sub
            Dim Col As DataColumn = Dr.Table.Columns(FieldName)
            ' Empty text becomes DBNull, so the test and the conversion are skipped and the column
            ' is cleared.
            If NewValue Is Nothing OrElse NewValue.ToString = "" Then NewValue = DBNull.Value
            Dim Test As String = If(CellXml Is Nothing, "", CellXml.GetAttribute("testvalue"))
            If Test <> "" AndAlso Not IsDBNull(NewValue) Then
                ' Single quotes in the typed value are doubled before {NEWVALUE} is substituted,
                ' e.g. l'été becomes l''été; the other {FIELD} tokens then come from Dr, else from
                ' RDatas.
                Dim Sql As String = ReplaceFields(Test.Replace("{NEWVALUE}", NewValue.ToString.Replace("'", "''")), Dr, RDatas)
                ' A formula written without SELECT is prefixed with it, so a bare expression runs
                ' as a scalar query.
                If Not Sql.ToUpper.StartsWith("SELECT ") Then Sql = "SELECT " & Sql
                Dim R As String = ""
                ' Without General.Pold, R stays empty and the test passes.
                If General.Pold IsNot Nothing Then R = General.Isnull(General.Pold.GetDataScalar(Sql, True, False, 30000), "").ToString
                ' Any non-empty result other than 0, FALSE or FAUX is the rejection text shown to
                ' the user, and the row is left unchanged; e.g. "0" passes and "Code inconnu"
                ' blocks.
                If R <> "" AndAlso Not {"0", "FALSE", "FAUX"}.Contains(R.ToUpper) Then
                    General.ShowMsg("La donnée ne peut pas être validée." & vbCrLf & R, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                    Exit Sub
                End If
            End If
            If Not IsDBNull(NewValue) Then
                Try
                    ' A value that cannot be converted to the column's type shows a message and
                    ' leaves the row unchanged.
                    NewValue = ConvertValue(NewValue, Col.DataType)
                Catch ex As Exception
                    General.ShowMsg("Valeur incorrecte pour " & FieldName & " : " & NewValue.ToString, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                    Exit Sub
                End Try
                ' Upper-casing applies only when the converted value is still a String.
                If CellXml IsNot Nothing AndAlso CellXml.GetAttribute("uppercase").ToLower = "true" AndAlso TypeOf NewValue Is String Then NewValue = CStr(NewValue).ToUpper
            End If
            ' A read-only column is not written, but EndEdit, the dependent defaults and the save
            ' still run.
            If Not Col.ReadOnly Then Dr(FieldName) = NewValue
            ' The edit is committed before the dependent defaults read the row's new value.
            Dr.EndEdit()
            ' The whole owner document is searched, so defaults on any cell of the polymorphe can
            ' depend on this field.
            If CellXml IsNot Nothing Then ControlDefaultValueAfterValidate(CellXml.OwnerDocument, Dr, FieldName, RDatas)
            ' A detached row, not yet added to its table, is not saved; the edited field name is
            ' passed to the save.
            If General.Pold IsNot Nothing AndAlso Dr.RowState <> DataRowState.Detached Then General.Pold.SaveDataRow(Dr, True, FieldName)
        End Sub

        ''' <summary>
        ''' Re-evaluates the "defaultvalue" of the other columns whose formula names {ColumnName}.
        ''' </summary>
        Public Sub ControlDefaultValueAfterValidate(PolXml As XmlDocument, Dr As DataRow, ColumnName As String, RDatas As List(Of DataRow))
            If PolXml Is Nothing OrElse Dr Is Nothing Then Exit Sub
            ' Every element of the document carrying a defaultvalue is a candidate, in document
            ' order.
            For Each Elt As XmlElement In PolXml.SelectNodes("descendant::*[@defaultvalue]")
                Dim Field As String = GetField(Elt)
                Dim Def As String = Elt.GetAttribute("defaultvalue")
                ' The edited column itself is skipped so the value just entered is not
                ' overwritten, as are fields the row lacks.
                If Field = "" OrElse Field.ToUpper = ColumnName.ToUpper OrElse Not Dr.Table.Columns.Contains(Field) Then Continue For
                ' Only formulas naming the edited column are re-run, case ignored; e.g. "SELECT
                ' {QTE}*{PRIX}" is recomputed after QTE changes.
                If Def.IndexOf("{" & ColumnName & "}", StringComparison.OrdinalIgnoreCase) = -1 Then Continue For
                If Dr.Table.Columns(Field).ReadOnly Then Continue For
                ' Unlike GetNewDataRow, an exception from evaluating or converting the default
                ' reaches the caller.
                Dr(Field) = GetDefaultValue(Def, Dr, RDatas, Dr.Table.Columns(Field).DataType)
            Next
        End Sub

        ''' <summary>
        ''' Clipboard content of the cells: tab/CRLF text (titles first when WithTitles), Nothing when empty.
        ''' Cut empties the cells.
        ''' </summary>
        Public Function CopyDatas(Cells As List(Of PolyGridCopyCell), WithTitles As Boolean, RowsSelected As Boolean, Cut As Boolean) As Object
            ' No cells means no clipboard content at all, not an empty string.
            If Cells Is Nothing OrElse Cells.Count = 0 Then Return Nothing
            Dim Fields As New List(Of String)
            For Each C In Cells
                ' Column order is the order in which each field first appears among the cells.
                If Not Fields.Contains(C.FieldName) Then Fields.Add(C.FieldName)
            Next
            Dim Sb As New StringBuilder
            ' Each title comes from the first cell of its field; GroupBy keeps first-appearance
            ' order, so titles line up with Fields.
            If WithTitles Then Sb.Append(String.Join(vbTab, Cells.GroupBy(Function(c) c.FieldName).Select(Function(g) g.First.Title))).Append(vbCrLf)
            ' One text line per distinct DataRow, in order of first appearance; a field not
            ' selected in a row gives an empty cell, so columns stay aligned.
            For Each Row In Cells.GroupBy(Function(c) c.Dr)
                ' A single cell holding RTF text is copied raw so its formatting survives; Exit
                ' For ends the only group.
                If Cells.Count = 1 AndAlso Row.First.Dr.Table.Columns.Contains(Row.First.FieldName) Then
                    Dim V As Object = Row.First.Dr(Row.First.FieldName)
                    If TypeOf V Is String AndAlso CStr(V).StartsWith("{\rtf1") Then Sb.Append(V) : Exit For
                End If
                Sb.Append(String.Join(vbTab, Fields.Select(Function(f) CellText(Row.FirstOrDefault(Function(c) c.FieldName = f))))).Append(vbCrLf)
            Next
            ' Cells are cleared after the text is built, so the clipboard keeps the old values;
            ' read-only and non-nullable columns are left as they are.
            If Cut Then
                For Each C In Cells
                    If C.Dr.Table.Columns.Contains(C.FieldName) AndAlso Not C.Dr.Table.Columns(C.FieldName).ReadOnly AndAlso C.Dr.Table.Columns(C.FieldName).AllowDBNull Then C.Dr(C.FieldName) = DBNull.Value
                Next
            End If
            Dim S As String = Sb.ToString
            ' RTF is returned untouched; otherwise the final line break is trimmed, e.g. "A" &
            ' vbTab & "B" & vbCrLf gives "A" & vbTab & "B".
            If S.StartsWith("{\rtf1") Then Return S
            Return S.TrimEnd(vbCr, vbLf)
        End Function

        ''' <summary>
        ''' A missing cell or DBNull gives "", and line breaks and tabs become spaces so a value
        ''' cannot split the grid.
        ''' </summary>
        Private Function CellText(C As PolyGridCopyCell) As String
            If C Is Nothing OrElse Not C.Dr.Table.Columns.Contains(C.FieldName) Then Return ""
            Return General.Isnull(C.Dr(C.FieldName), "").ToString.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, " ")
        End Function

        ''' <summary>
        ''' Inserts the rows of General.DtCopy into Dt as new rows (defaults, parent link); False when nothing was pasted.
        ''' </summary>
        Public Function PasteDatasFromDtCopy(Dt As DataTable, PolElement As XmlElement, ParentDr As DataRow, Link As String, RDatas As List(Of DataRow)) As Boolean
            ' Each row of General.DtCopy becomes a new row of Dt and is saved before the next one
            ' is built.
            If Dt Is Nothing OrElse General.DtCopy Is Nothing OrElse General.DtCopy.Rows.Count = 0 Then Return False
            For Each Src As DataRow In General.DtCopy.Rows
                Dim Dr As DataRow = GetNewDataRow(Dt, PolElement, Src, ParentDr, Link, RDatas)
                Try
                    Dt.Rows.Add(Dr)
                Catch ex As Exception
                    General.ShowMsg(ex.Message, General.TypeMessage.Err_Message, Nothing, "Séquoia Px-Pz", 0, "", False)
                    Return False
                End Try
                ' Any save answer other than Save stops the paste with False; earlier rows remain
                ' added and saved.
                If General.Pold IsNot Nothing AndAlso General.Pold.SaveDataRow(Dr, True) <> PolyData.SaveResponse.Save Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' True when the text is a grid (at least two lines), as a paste of several rows.
        ''' </summary>
        Public Function DataIsTable(Text As String) As Boolean
            If String.IsNullOrEmpty(Text) Then Return False
            ' Empty lines are dropped first, so "a" & vbCrLf counts as one line and is not a
            ' table, while "a" & vbLf & "b" is.
            Return Text.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries).Length >= 2
        End Function

        ''' <summary>
        ''' Returns the distinct values of a field over the rows, sorted, in a one-column table
        ''' typed like the source column.
        ''' </summary>
        Public Function GetDedoubleValue(Rows As List(Of DataRow), FieldName As String) As DataTable
            Dim Dt As New DataTable(FieldName)
            ' With no rows or an unknown field, the result is an empty table with one String
            ' column.
            If Rows Is Nothing OrElse Rows.Count = 0 OrElse Not Rows(0).Table.Columns.Contains(FieldName) Then
                Dt.Columns.Add(FieldName)
                Return Dt
            End If
            Dt.Columns.Add(FieldName, Rows(0).Table.Columns(FieldName).DataType)
            ' The set compares boxed values with Equals, so repeated values, and DBNull, appear
            ' once.
            Dim Seen As New HashSet(Of Object)
            For Each Dr In Rows
                If Dr.RowState = DataRowState.Deleted Then Continue For
                If Seen.Add(Dr(FieldName)) Then Dt.Rows.Add(Dr(FieldName))
            Next
            Dt.DefaultView.Sort = FieldName
            ' ToTable returns a sorted copy; the unsorted table is discarded.
            Return Dt.DefaultView.ToTable
        End Function

        ''' <summary>
        ''' New detached row: default values of the polymorphe XML, values of BaseCopy, link columns of ParentDr
        ''' (Link = "parentcol¶childcol" pairs, ";"-separated, or one shared column name).
        ''' </summary>
        Public Function GetNewDataRow(Dt As DataTable, PolElement As XmlElement, BaseCopy As DataRow, ParentDr As DataRow, Link As String, RDatas As List(Of DataRow)) As DataRow
            ' Values are layered: XML defaults first, then values from BaseCopy, then parent link
            ' columns, each later step overriding the earlier ones.
            Dim Dr As DataRow = Dt.NewRow
            If PolElement IsNot Nothing Then
                ' descendant-or-self also counts a defaultvalue on PolElement itself.
                For Each Elt As XmlElement In PolElement.SelectNodes("descendant-or-self::*[@defaultvalue]")
                    Dim Field As String = GetField(Elt)
                    If Field = "" OrElse Not Dt.Columns.Contains(Field) OrElse Dt.Columns(Field).ReadOnly Then Continue For
                    Try
                        ' Tokens in a default see fields already set by earlier defaults, else
                        ' RDatas; a failing default is ignored and the column keeps its table
                        ' default.
                        Dr(Field) = GetDefaultValue(Elt.GetAttribute("defaultvalue"), Dr, RDatas, Dt.Columns(Field).DataType)
                    Catch
                    End Try
                Next
            End If
            If BaseCopy IsNot Nothing Then
                For Each Col As DataColumn In Dt.Columns
                    ' Auto-increment and read-only columns keep the values NewRow gave them.
                    If Col.AutoIncrement OrElse Col.ReadOnly OrElse Not BaseCopy.Table.Columns.Contains(Col.ColumnName) Then Continue For
                    ' Copying within the same table would duplicate the key, so key columns are
                    ' not copied.
                    If Dt.PrimaryKey.Contains(Col) AndAlso BaseCopy.Table.TableName = Dt.TableName Then
                        ' The key of a copy within the table is left to the server, but a Guid key gets its new value here.
                        If Col.DataType Is GetType(Guid) Then Dr(Col) = Guid.NewGuid
                        Continue For
                    End If
                    ' DBNull values in the source do not erase defaults already set.
                    If Not IsDBNull(BaseCopy(Col.ColumnName)) Then Dr(Col) = BaseCopy(Col.ColumnName)
                Next
            End If
            If ParentDr IsNot Nothing AndAlso Not String.IsNullOrEmpty(Link) Then
                For Each Pair In Link.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim P() As String = Pair.Split("¶"c)
                    ' "IDPARENT¶IDCLIENT;SOC" sets child IDCLIENT from parent IDPARENT and child
                    ' SOC from parent SOC; a pair without a child name uses the same name on both
                    ' sides.
                    Dim PCol As String = P(0).Trim, CCol As String = If(P.Length > 1 AndAlso P(1).Trim <> "", P(1).Trim, P(0).Trim)
                    ' A pair whose parent or child column does not exist is skipped.
                    If ParentDr.Table.Columns.Contains(PCol) AndAlso Dt.Columns.Contains(CCol) Then Dr(CCol) = ParentDr(PCol)
                Next
            End If
            ' The row is still detached; PasteDatasFromDtCopy adds it and saves it.
            Return Dr
        End Function

        ''' <summary>
        ''' XML text of the default cell model of a field (SYS_PARAMETRE "Modele_Cellule_TABLE.FIELD" or
        ''' "Modele_Cellule_FIELD"), Nothing when there is none.
        ''' </summary>
        Public Function GetXmlColumnCellModel(Field As String, TableMain As String) As String
            If General.Pold Is Nothing OrElse String.IsNullOrEmpty(Field) Then Return Nothing
            Dim S As String = ""
            ' The table-specific parameter wins; the field-only one is tried when it is empty or
            ' there is no table.
            If Not String.IsNullOrEmpty(TableMain) Then S = General.Pold.GetParameter("Modele_Cellule_" & TableMain & "." & Field, "")
            If S = "" Then S = General.Pold.GetParameter("Modele_Cellule_" & Field, "")
            Return If(S = "", Nothing, S)
        End Function

        ''' <summary>
        ''' Document folder of the current record: parameter "Chemin_GED" (else StartupPath\GED), then the
        ''' polymorphe's "ged" attribute (else its table) with {FIELD} tokens taken from RDatas.
        ''' </summary>
        Public Function GetPathGedAndCreateDirectory(PolXml As XmlDocument, Create As Boolean, RDatas As List(Of DataRow)) As String
            Dim Root As String = ""
            If General.Pold IsNot Nothing Then Root = General.Pold.GetParameter("Chemin_GED", "")
            If Root = "" Then Root = IO.Path.Combine(Application.StartupPath, "GED")
            Dim SubDir As String = ""
            If PolXml IsNot Nothing AndAlso PolXml.DocumentElement IsNot Nothing Then
                Dim Elt As XmlElement = PolXml.DocumentElement
                SubDir = Elt.GetAttribute("ged")
                ' When the root lacks "ged", the attribute of its first child element is used.
                If SubDir = "" AndAlso Elt.FirstChild IsNot Nothing AndAlso TypeOf Elt.FirstChild Is XmlElement Then SubDir = CType(Elt.FirstChild, XmlElement).GetAttribute("ged")
            End If
            If SubDir = "" AndAlso RDatas IsNot Nothing AndAlso RDatas.Count > 0 Then
                Dim Dr As DataRow = RDatas(0)
                ' Fallback sub-folder is the table name plus {ID}, or else {first key column};
                ' e.g. a CLIENT row with ID 42 gives CLIENT\42.
                SubDir = Dr.Table.TableName & If(Dr.Table.Columns.Contains("ID"), "\{ID}", If(Dr.Table.PrimaryKey.Length > 0, "\{" & Dr.Table.PrimaryKey(0).ColumnName & "}", ""))
            End If
            ' Tokens are resolved from RDatas only; a date token gives dd/MM/yyyy, whose slashes
            ' become folder separators below.
            SubDir = ReplaceFields(SubDir, Nothing, RDatas)
            ' Invalid path characters and wildcard, quote, angle and pipe characters become "-".
            For Each C In IO.Path.GetInvalidPathChars.Concat({"*"c, "?"c, """"c, "<"c, ">"c, "|"c})
                SubDir = SubDir.Replace(C, "-"c)
            Next
            ' Leading separators are trimmed so Path.Combine does not treat the sub-folder as
            ' rooted and drop Root.
            Dim Path As String = If(SubDir = "", Root, IO.Path.Combine(Root, SubDir.Replace("/", "\").Trim("\"c).Replace("\", IO.Path.DirectorySeparatorChar)))
            ' The folder is created only when asked; the path is returned either way.
            If Create AndAlso Not IO.Directory.Exists(Path) Then IO.Directory.CreateDirectory(Path)
            Return Path
        End Function

        ''' <summary>
        ''' Maintenance conversion of a stored polymorphe definition: nothing to convert here.
        ''' </summary>
        Public Sub SetPolymorphePZ(Id As String, Xml As XmlDocument)
        End Sub

        Public Sub SetPolyMenuPZ(Id As String, Xml As XmlDocument)
        End Sub

        ''' <summary>
        ''' Reads "field", else "fieldname", with braces removed from either.
        ''' </summary>
        Private Function GetField(Elt As XmlElement) As String
            Dim F As String = Elt.GetAttribute("field")
            If F = "" Then F = Elt.GetAttribute("fieldname")
            Return F.Replace("{", "").Replace("}", "")
        End Function

        ''' <summary>
        ''' Default value of a column: {FIELD} tokens replaced, then "SELECT …" run through General.Pold,
        ''' GETDATE()/NOW the current date, other text taken as it is.
        ''' </summary>
        Friend Function GetDefaultValue(Def As String, Dr As DataRow, RDatas As List(Of DataRow), Type As Type) As Object
            ' Tokens are replaced first, so "SELECT NOM FROM T WHERE ID={ID}" runs with the row's
            ' value.
            Dim S As String = ReplaceFields(Def, Dr, RDatas)
            Dim V As Object = S
            If S.TrimStart.ToUpper.StartsWith("SELECT ") Then
                ' Without General.Pold, a SELECT default gives DBNull.
                If General.Pold Is Nothing Then Return DBNull.Value
                V = General.Pold.GetDataScalar(S, True, False, 30000)
            ElseIf {"GETDATE()", "NOW", "NOW()"}.Contains(S.Trim.ToUpper) Then
                ' A Date column gets the current date and time; other types get its text before
                ' conversion.
                V = If(Type Is GetType(Date), Now, CObj(Now.ToString))
            ElseIf S.ToUpper = "NEWID()" Then
                V = Guid.NewGuid.ToString
            End If
            ' A default that ends up empty gives DBNull, so an empty string is never written.
            If V Is Nothing OrElse IsDBNull(V) OrElse V.ToString = "" Then Return DBNull.Value
            Return ConvertValue(V, Type)
        End Function

        ''' <summary>
        ''' Converts text or objects to a column type; unparsable input throws, and callers show a
        ''' message or ignore the error.
        ''' </summary>
        Private Function ConvertValue(V As Object, Type As Type) As Object
            If Type Is GetType(Boolean) Then
                ' Boolean is true only for these words in any case; anything else, e.g. "non",
                ' gives False.
                Return {"TRUE", "1", "VRAI", "OUI"}.Contains(V.ToString.ToUpper)
            ElseIf Type Is GetType(Guid) Then
                Return New Guid(V.ToString)
            ElseIf Type Is GetType(Date) AndAlso TypeOf V Is String Then
                ' Date text is parsed in the current culture.
                Return Date.Parse(CStr(V), Globalization.CultureInfo.CurrentCulture)
            ElseIf (Type Is GetType(Decimal) OrElse Type Is GetType(Double) OrElse Type Is GetType(Single)) AndAlso TypeOf V Is String Then
                ' "." is turned into the culture's decimal separator, so "3.5" still parses where
                ' the separator is a comma; the Decimal is then changed to the target type.
                Return Convert.ChangeType(Decimal.Parse(CStr(V).Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)), Type)
            End If
            Return Convert.ChangeType(V, Type)
        End Function

        ''' <summary>
        ''' Replaces {FIELD} by the value of FIELD in Dr, else in the first row of RDatas that has it.
        ''' </summary>
        Friend Function ReplaceFields(Text As String, Dr As DataRow, RDatas As List(Of DataRow)) As String
            If String.IsNullOrEmpty(Text) Then Return ""
            Dim Rows As New List(Of DataRow)
            ' Dr is searched before RDatas, so its values win when both have the field.
            If Dr IsNot Nothing Then Rows.Add(Dr)
            If RDatas IsNot Nothing Then Rows.AddRange(RDatas)
            Return Text.ReplaceTokens(Rows)
        End Function

        <Runtime.CompilerServices.Extension>
        Friend Function ReplaceTokens(Text As String, Rows As IEnumerable(Of DataRow)) As String
            ' Matches braces holding no other braces, so only the innermost {FIELD} is replaced.
            Return RegularExpressions.Regex.Replace(Text, "\{([^{}]+)\}",
                Function(m)
                    For Each R In Rows
                        ' The first row that is not deleted and has the column supplies the value.
                        If R IsNot Nothing AndAlso R.RowState <> DataRowState.Deleted AndAlso R.Table.Columns.Contains(m.Groups(1).Value) Then
                            Dim V As Object = R(m.Groups(1).Value)
                            ' A date at midnight gives only dd/MM/yyyy; otherwise the time is
                            ' appended as HH:mm:ss.
                            If TypeOf V Is Date Then Return CDate(V).ToString("dd/MM/yyyy" & If(CDate(V).TimeOfDay.Ticks = 0, "", " HH:mm:ss"))
                            Return General.Isnull(V, "").ToString
                        End If
                    Next
                    ' A token no row can resolve stays as written, e.g. {X} remains {X}.
                    Return m.Value
                End Function)
        End Function

    End Module

End Namespace
