' Stands in for SQL Server: turns SQLite rows into typed result sets (T-SQL column types, key and identity columns).
Imports System.Text.RegularExpressions

Partial Friend Class Session

    Private Shared ReadOnly DateLike As New Regex("^\d{4}-\d{2}-\d{2}( \d{2}:\d{2}(:\d{2}(\.\d+)?)?)?$")

    Function Materialize(R As SqliteDataReader, Hints As List(Of ColHint), KeyInfo As Boolean) As DataTable
        Dim N = R.FieldCount
        If N = 0 Then Return Nothing
        Dim Rows As New List(Of Object())
        While R.Read()
            CheckCancel()
            Dim V(N - 1) As Object
            For I = 0 To N - 1
                V(I) = RawValue(R, I)
            Next
            Rows.Add(V)
        End While
        Dim Schema As DataTable = Nothing
        If KeyInfo Then
            Try
                Schema = R.GetSchemaTable()
            Catch
            End Try
        End If
        Dim Dt As New DataTable()
        Dim Types(N - 1) As Type
        Dim Decls(N - 1) As String
        For I = 0 To N - 1
            Dim Decl As String = ""
            Try
                Decl = R.GetDataTypeName(I)
            Catch
            End Try
            Dim H = If(Hints IsNot Nothing AndAlso I < Hints.Count, Hints(I), Nothing)
            Dim Ty As Type = Nothing
            If Decl <> "" Then
                Dim Bn = TypeMap.BaseName(Decl).Split(" "c)(0)
                Ty = TypeMap.NetType(Bn)
                Decls(I) = Decl
            End If
            If H IsNot Nothing AndAlso H.Type IsNot Nothing AndAlso Decl = "" Then Ty = H.Type
            If Ty Is Nothing Then Ty = Infer(Rows, I)
            Types(I) = Ty
        Next
        ' Convert values; a column whose values do not convert becomes text.
        For I = 0 To N - 1
            Dim Ok = True
            For Each Rw In Rows
                Dim Cv = TypeMap.FromStorage(Rw(I), Types(I))
                If Cv Is Nothing Then
                    Ok = False
                    Exit For
                End If
            Next
            ' SQL Server gives a result column one declared type for all its rows and never
            ' changes that type because of the values in them.
            If Not Ok Then Types(I) = GetType(String)
            For Each Rw In Rows
                Dim Cv = TypeMap.FromStorage(Rw(I), Types(I))
                Rw(I) = If(Cv, DBNull.Value)
            Next
        Next
        For I = 0 To N - 1
            Dim Name = R.GetName(I)
            Dim H = If(Hints IsNot Nothing AndAlso I < Hints.Count, Hints(I), Nothing)
            If H IsNot Nothing AndAlso H.Name IsNot Nothing Then Name = H.Name
            Dim Unique = If(Name = "", "Column" & (I + 1), Name)
            Dim Q = 1
            While Dt.Columns.Contains(Unique)
                Unique = If(Name = "", "Column", Name) & Q
                Q += 1
            End While
            Dim Col = Dt.Columns.Add(Unique, Types(I))
            Col.ExtendedProperties("Name") = Name
            If Decls(I) IsNot Nothing Then Col.ExtendedProperties("TypeName") = Decls(I)
        Next
        If Schema IsNot Nothing Then AddKeyInfo(Dt, Schema)
        Dt.BeginLoadData()
        For Each Rw In Rows
            Dt.LoadDataRow(Rw, True)
        Next
        Dt.EndLoadData()
        Return Dt
    End Function

    ''' <summary>
    ''' Unlike SQL Server, where an expression's type never depends on the row values, a column with
    ''' no declared type gets its type from its values here: strings that all look like dates come
    ''' out as Date, although SQL Server returns a string literal as varchar, and a column holding
    ''' only NULLs comes out as String.
    ''' </summary>
    Private Shared Function Infer(Rows As List(Of Object()), I As Integer) As Type
        Dim Seen As Type = Nothing
        Dim AllInt32 = True
        Dim AllDates = True
        For Each Rw In Rows
            Dim V = Rw(I)
            If TypeOf V Is DBNull Then Continue For
            Dim T = V.GetType()
            If T Is GetType(Long) Then
                Dim L = CLng(V)
                If L > Integer.MaxValue OrElse L < Integer.MinValue Then AllInt32 = False
            End If
            If T Is GetType(String) Then
                If Not DateLike.IsMatch(CStr(V)) Then AllDates = False
            Else
                AllDates = False
            End If
            If Seen Is Nothing Then
                Seen = T
            ElseIf Seen IsNot T Then
                If (Seen Is GetType(Long) AndAlso T Is GetType(Double)) OrElse (Seen Is GetType(Double) AndAlso T Is GetType(Long)) Then
                    Seen = GetType(Double)
                Else
                    Return GetType(String)
                End If
            End If
        Next
        If Seen Is Nothing Then Return GetType(String)
        If Seen Is GetType(Long) Then Return If(AllInt32, GetType(Integer), GetType(Long))
        If Seen Is GetType(String) AndAlso AllDates Then Return GetType(Date)
        If Seen Is GetType(Double) OrElse Seen Is GetType(Byte()) OrElse Seen Is GetType(String) Then Return Seen
        If Seen Is GetType(Date) OrElse Seen Is GetType(Boolean) OrElse Seen Is GetType(Guid) OrElse Seen Is GetType(Decimal) OrElse Seen Is GetType(Integer) Then Return Seen
        Return GetType(String)
    End Function

    ''' <summary>Marks base table, key, identity, length and nullability of the columns from the real table schema.</summary>
    Private Sub AddKeyInfo(Dt As DataTable, Schema As DataTable)
        Dim Tables As New Dictionary(Of String, TableDef)(StringComparer.OrdinalIgnoreCase)
        For I = 0 To Math.Min(Dt.Columns.Count, Schema.Rows.Count) - 1
            Dim Sr = Schema.Rows(I)
            Dim Bt = If(Schema.Columns.Contains("BaseTableName"), TryCast(Sr("BaseTableName"), String), Nothing)
            Dim Bc = If(Schema.Columns.Contains("BaseColumnName"), TryCast(Sr("BaseColumnName"), String), Nothing)
            If String.IsNullOrEmpty(Bt) OrElse String.IsNullOrEmpty(Bc) Then Continue For
            Dim D As TableDef = Nothing
            If Not Tables.TryGetValue(Bt, D) Then
                D = LoadTable(Bt)
                Tables(Bt) = D
            End If
            If D Is Nothing Then Continue For
            Dim Cd = D.Col(Bc)
            If Cd Is Nothing Then Continue For
            Dim Col = Dt.Columns(I)
            Col.ExtendedProperties("BaseTableName") = D.Name
            Col.ExtendedProperties("BaseColumnName") = Cd.Name
            Col.ExtendedProperties("TypeName") = Cd.TypeDecl
            Col.ExtendedProperties("AllowDBNull") = Not Cd.NotNull
            Col.ExtendedProperties("AutoIncrement") = Cd.Identity
            Dim Sz = TypeMap.Sizes(Cd.TypeDecl)
            If Col.DataType Is GetType(String) AndAlso Sz(0) <> 0 Then Col.ExtendedProperties("MaxLength") = Sz(0)
            If Col.DataType Is GetType(Decimal) AndAlso Sz(1) > 0 Then
                Col.ExtendedProperties("Precision") = Sz(1)
                Col.ExtendedProperties("Scale") = Sz(2)
            End If
        Next
        ' Primary key: when every key column of one base table is in the result.
        If Tables.Count = 1 Then
            Dim D = Tables.Values.First()
            If D IsNot Nothing AndAlso D.Pk IsNot Nothing Then
                Dim Keys As New List(Of DataColumn)
                For Each K In D.Pk.Cols
                    Dim Found = Dt.Columns.Cast(Of DataColumn)().FirstOrDefault(Function(C) String.Equals(TryCast(C.ExtendedProperties("BaseColumnName"), String), K, StringComparison.OrdinalIgnoreCase))
                    If Found Is Nothing Then
                        Keys.Clear()
                        Exit For
                    End If
                    Keys.Add(Found)
                Next
                For Each K In Keys
                    K.ExtendedProperties("IsKey") = True
                Next
            End If
        End If
    End Sub
End Class
