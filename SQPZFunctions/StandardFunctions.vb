' Shared helpers for moving and deleting files, printing listed files, scripting flash procedures
' and importing XML or JSON into a database table, with failures reported through General.ShowMsg.
' XmlToTable and JsonToTable both build an in-memory DataTable and hand it to SaveTable, which
' recreates the table through General.Pold and saves it row by row. GetFlashProcedure reads
' SYS_LISTE once and writes GO-separated batches for each name, with SqlLiteral turning cell
' values into T-SQL literals. No method keeps state between calls.
Imports System.Xml
Imports Newtonsoft.Json.Linq

Namespace Appli

    ''' <summary>
    ''' Library side of the program's standard functions; errors are told through General.ShowMsg when Alert.
    ''' </summary>
    Public Class StandardFunctions

        ''' <summary>
        ''' Moves a folder; Destination "ToClipBoard" puts the folder on the clipboard instead.
        ''' </summary>
        Public Shared Sub MoveDirectory(Source As String, Destination As String, Alert As Boolean)
            Try
                ' Any casing of "toclipboard" puts Source on the clipboard as a file drop list and
                ' nothing is moved; a Nothing Destination throws and lands in the Catch.
                If Destination.ToLower = "toclipboard" Then
                    Clipboard.SetFileDropList(New Specialized.StringCollection From {Source})
                    Exit Sub
                End If
                ' Trailing separators are trimmed so GetDirectoryName gives the parent of the
                ' target folder itself, e.g. "C:\Archive\Lot\" gives "C:\Archive"; creating that
                ' parent first leaves Move to create only the last level.
                Dim Parent As String = IO.Path.GetDirectoryName(Destination.TrimEnd("\"c, "/"c))
                If Parent <> "" Then IO.Directory.CreateDirectory(Parent)
                IO.Directory.Move(Source, Destination)
            Catch ex As Exception
                If Alert Then General.ShowMsg("Déplacement du dossier " & Source & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes a file, or the files matching a name with * or ?.
        ''' </summary>
        Public Shared Sub DeleteFile(Source As String, Alert As Boolean)
            Try
                Dim Name As String = IO.Path.GetFileName(Source)
                ' Wildcards count only in the file-name part: a bare "*.tmp" is searched in the
                ' current directory, and a pattern with no match deletes nothing and shows
                ' nothing.
                If Name.IndexOfAny({"*"c, "?"c}) >= 0 Then
                    Dim Dir As String = IO.Path.GetDirectoryName(Source)
                    For Each F In IO.Directory.GetFiles(If(Dir = "", ".", Dir), Name)
                        IO.File.Delete(F)
                    Next
                ElseIf IO.File.Exists(Source) Then
                    IO.File.Delete(Source)
                ElseIf Alert Then
                    General.ShowMsg("Le fichier " & Source & " n'existe pas.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                End If
            Catch ex As Exception
                If Alert Then General.ShowMsg("Suppression de " & Source & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
            End Try
        End Sub

        ''' <summary>
        ''' Prints on the default printer, with the system's "print" verb (CUPS' lp on Unix), each file named in the first column of the query's rows.
        ''' </summary>
        Public Shared Sub PrintDocFromSQLString(Pold As PolyData, Sql As String)
            Dim Dt As DataTable = Pold.GetDataQuery(Sql)
            If Dt Is Nothing Then Exit Sub
            For Each Dr As DataRow In Dt.Rows
                Dim F As String = General.Isnull(Dr(0), "").ToString
                If Not IO.File.Exists(F) Then
                    General.ShowMsg("Le fichier " & F & " n'existe pas, vous ne pouvez l'imprimer.", General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                    Continue For
                End If
                Try
                    ' On Unix lp gets the quoted path directly, without a shell; elsewhere the
                    ' associated application's print verb is used. Process.Start does not wait, so
                    ' the loop moves on before printing ends.
                    Process.Start(If(Environment.OSVersion.Platform = PlatformID.Unix, New ProcessStartInfo("lp", """" & F & """") With {.UseShellExecute = False}, New ProcessStartInfo(F) With {.Verb = "print", .UseShellExecute = True, .CreateNoWindow = True}))
                Catch ex As Exception
                    General.ShowMsg("Impression de " & F & vbCrLf & ex.Message, General.TypeMessage.Warning, Nothing, "Séquoia Px-Pz", 0, "", False)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Script re-creating the flash procedures named (SYS_LISTE_ET values): the procedure text, its
        ''' SYS_LISTE_ET row and its SYS_LISTE rows, batches separated by GO (replayed by PolyData.ExecuteQueries).
        ''' </summary>
        Public Shared Function GetFlashProcedure(Pold As PolyData, Names As String()) As String
            Dim Sb As New Text.StringBuilder
            Dim Liste As DataTable = Pold.GetDataQuery("SELECT * FROM SYS_LISTE")
            For Each N In Names
                ' Spaces and surrounding single quotes are stripped, so pieces of a quoted,
                ' comma-separated list such as " 'ABC' " give "ABC"; empty pieces and lone commas
                ' are skipped.
                Dim Name As String = If(N, "").Trim.Trim("'"c).Trim
                If Name = "" OrElse Name = "," Then Continue For
                Dim Q As String = "'" & Name.Replace("'", "''") & "'"
                Dim Proc As String = General.Isnull(Pold.GetContentObject(Name), "").ToString
                If Proc <> "" Then
                    ' The DROP and the procedure text each end with GO, since CREATE PROCEDURE
                    ' must open its own batch.
                    Sb.AppendLine("IF OBJECT_ID(" & Q & ") IS NOT NULL DROP PROCEDURE [" & Name & "]").AppendLine("GO")
                    Sb.AppendLine(Proc.Trim).AppendLine("GO")
                End If
                ' The insert is guarded, so replaying the script does not duplicate the
                ' SYS_LISTE_ET row.
                Sb.AppendLine("IF NOT EXISTS (SELECT 1 FROM SYS_LISTE_ET WHERE SYS_LISTE_ET = " & Q & ") INSERT INTO SYS_LISTE_ET (SYS_LISTE_ET) VALUES (" & Q & ")").AppendLine("GO")
                If Liste Is Nothing Then Continue For
                Dim Rows = Liste.Rows.Cast(Of DataRow).Where(Function(r) r("SYS_LISTE").ToString = Name).ToList
                ' The DELETE is written even when the name has no SYS_LISTE rows, so a replay
                ' leaves exactly the rows read here; GO follows the inserts only when there are
                ' some.
                Sb.AppendLine("DELETE FROM SYS_LISTE WHERE SYS_LISTE = " & Q).AppendLine("GO")
                ' Columns marked AutoIncrement are left out of both the column list and the value
                ' list.
                Dim Cols = Liste.Columns.Cast(Of DataColumn).Where(Function(c) Not c.AutoIncrement).ToList
                For Each Dr As DataRow In Rows
                    Sb.AppendLine("INSERT INTO SYS_LISTE (" & String.Join(", ", Cols.Select(Function(c) "[" & c.ColumnName & "]")) & ") VALUES (" & String.Join(", ", Cols.Select(Function(c) SqlLiteral(Dr(c)))) & ")")
                Next
                If Rows.Count > 0 Then Sb.AppendLine("GO")
            Next
            Return Sb.ToString
        End Function

        ''' <summary>
        ''' Turns one cell into a T-SQL literal: True gives 1, a Byte() {1, 171} gives 0x01AB, 12.5D
        ''' gives 12.5 whatever the current culture, a date keeps seconds but drops fractions, and
        ''' text l'été gives N'l''été'.
        ''' </summary>
        Private Shared Function SqlLiteral(V As Object) As String
            If V Is Nothing OrElse IsDBNull(V) Then Return "NULL"
            If TypeOf V Is Boolean Then Return If(CBool(V), "1", "0")
            If TypeOf V Is Date Then Return "'" & CDate(V).ToString("yyyy-MM-ddTHH:mm:ss") & "'"
            If TypeOf V Is Byte() Then Return "0x" & BitConverter.ToString(CType(V, Byte())).Replace("-", "")
            If TypeOf V Is Decimal OrElse TypeOf V Is Double OrElse TypeOf V Is Single OrElse TypeOf V Is Integer OrElse TypeOf V Is Long OrElse TypeOf V Is Short OrElse TypeOf V Is Byte Then Return Convert.ToString(V, Globalization.CultureInfo.InvariantCulture)
            Return "N'" & V.ToString.Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' Creates (replaces) table TableName from an XML file or text: the rows of its first table.
        ''' </summary>
        Public Shared Sub XmlToTable(FilenameOrContent As String, TableName As String)
            Dim Ds As New DataSet
            ' The argument is read as a path only when that file exists; any other string is
            ' parsed as XML content.
            If IO.File.Exists(FilenameOrContent) Then
                Ds.ReadXml(FilenameOrContent)
            Else
                Using R As New IO.StringReader(FilenameOrContent)
                    Ds.ReadXml(R)
                End Using
            End If
            If Ds.Tables.Count = 0 Then Exit Sub
            ' The table with the most rows is used; the sort is stable, so on a tie the earliest
            ' table in the set wins.
            Dim Src As DataTable = Ds.Tables.Cast(Of DataTable).OrderByDescending(Function(t) t.Rows.Count).First
            Dim Dt As New DataTable(TableName)
            For Each C As DataColumn In Src.Columns
                ' Columns ReadXml maps as Hidden, such as the keys it adds to link nested
                ' elements, are skipped; the kept columns are created as String.
                If Not C.ColumnMapping = MappingType.Hidden Then Dt.Columns.Add(C.ColumnName)
            Next
            For Each Dr As DataRow In Src.Rows
                Dt.Rows.Add(Dt.Columns.Cast(Of DataColumn).Select(Function(c) Dr(c.ColumnName)).ToArray)
            Next
            SaveTable(Dt)
        End Sub

        ''' <summary>
        ''' Creates (replaces) table TableName from a JSON file or text: an array of objects, or an object
        ''' whose first array holds them.
        ''' </summary>
        Public Shared Sub JsonToTable(FilenameOrContent As String, TableName As String)
            Dim Text As String = If(IO.File.Exists(FilenameOrContent), IO.File.ReadAllText(FilenameOrContent), FilenameOrContent)
            Dim Tk As JToken = JToken.Parse(Text)
            If Tk.Type = JTokenType.Object Then
                ' Descendants run in document order, so the first array at any depth is taken:
                ' {"data":[{...},{...}]} gives two rows, and an object with no array becomes a
                ' one-row table.
                Dim A = CType(Tk, JObject).Descendants.OfType(Of JArray).FirstOrDefault
                Tk = If(A, New JArray(Tk))
            End If
            Dim Dt As New DataTable(TableName)
            ' Children(Of JObject) skips items that are not objects, so an array of numbers gives
            ' a table with no rows. Columns are added as first met, so earlier rows stay DBNull in
            ' columns a later object brings.
            For Each O In Tk.Children(Of JObject)
                Dim Dr As DataRow = Dt.NewRow
                For Each P In O.Properties
                    If Not Dt.Columns.Contains(P.Name) Then Dt.Columns.Add(P.Name)
                    ' Nested objects and arrays are stored as compact JSON text; a JSON null
                    ' leaves the cell DBNull.
                    If P.Value.Type <> JTokenType.Null Then Dr(P.Name) = If(P.Value.Type = JTokenType.Object OrElse P.Value.Type = JTokenType.Array, P.Value.ToString(Newtonsoft.Json.Formatting.None), P.Value.ToString)
                Next
                Dt.Rows.Add(Dr)
            Next
            SaveTable(Dt)
        End Sub

        ''' <summary>
        ''' Drops and creates the table (text columns) through General.Pold and saves the rows.
        ''' </summary>
        Private Shared Sub SaveTable(Dt As DataTable)
            Dim Pold As PolyData = General.Pold
            Dim T As String = Dt.TableName.Replace("]", "")
            Dim Tables As DataTable = Pold.GetDataQuery("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES", "", False, False, True)
            ' The DROP runs only when a table of that name, case ignored, is listed, so a first
            ' import does not fail on it.
            If Tables IsNot Nothing AndAlso Tables.Rows.Cast(Of DataRow).Any(Function(r) String.Equals(r(0).ToString, T, StringComparison.OrdinalIgnoreCase)) Then Pold.ExecuteQuery("DROP TABLE [" & T & "]")
            Pold.ExecuteQuery("CREATE TABLE [" & T & "] (" & String.Join(", ", Dt.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName.Replace("]", "") & "] NVARCHAR(4000) NULL")) & ")")
            Dim Target As DataTable = Pold.GetDataQuery("SELECT * FROM [" & T & "] WHERE 1 = 0", T, True)
            For Each Dr As DataRow In Dt.Rows
                Dim N As DataRow = Target.NewRow
                For Each C As DataColumn In Dt.Columns
                    N(C.ColumnName) = Dr(C)
                Next
                Target.Rows.Add(N)
                ' Each row is saved as soon as it is added, one SaveDataRow call per row.
                Pold.SaveDataRow(N, True)
            Next
        End Sub

    End Class

End Namespace
