' Stands in for SQL Server: catalog views (sysobjects, sys.*, INFORMATION_SCHEMA.*) computed from the SQLite schema.
Imports System.IO

''' <summary>
''' Answers SQL Server catalog queries such as sysobjects, sys.* and INFORMATION_SCHEMA.* from a
''' SQLite database. Resolve maps a dotted name to a catalog key. Build computes that view's rows
''' from the SQLite schema, the helper tables __modules, __users, __schemas and __rolemembers, and
''' master's __logins and __databases. Materialize then writes the rows into a temporary table named
''' by TableName, inside a savepoint. Unlike SQL Server, which assigns object ids, every id here is
''' Functions.Hash of the object's name, and every user object is placed in schema dbo with schema
''' id 1.
''' </summary>
Friend Class ObjInfo
    Public Name As String
    Public XType As String
    Public Parent As String
    Public Created As String
    Public Modified As String
    Public Definition As String
End Class

Friend Module Catalog

    Private ReadOnly Names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "sysobjects", "syscolumns", "sysusers", "sysindexes", "syscomments", "sysdatabases", "syslogins", "sysmembers",
        "sys.sysobjects", "sys.syscolumns", "sys.sysusers", "sys.sysindexes", "sys.syscomments", "sys.sysdatabases", "sys.syslogins",
        "sys.tables", "sys.columns", "sys.objects", "sys.all_objects", "sys.procedures", "sys.views", "sys.triggers", "sys.parameters", "sys.sql_modules",
        "sys.schemas", "sys.identity_columns", "sys.indexes", "sys.index_columns", "sys.default_constraints", "sys.foreign_keys",
        "sys.foreign_key_columns", "sys.key_constraints", "sys.check_constraints", "sys.dm_db_partition_stats", "sys.partitions",
        "sys.database_files", "sys.databases", "sys.types", "sys.database_principals", "sys.database_role_members",
        "sys.server_principals", "sys.sql_logins",
        "information_schema.columns", "information_schema.tables", "information_schema.views", "information_schema.routines",
        "information_schema.parameters", "information_schema.table_constraints", "information_schema.key_column_usage"}

    ''' <summary>Catalog key of a dotted name (e.g. "sys.tables"), or Nothing.</summary>
    Function Resolve(Parts As List(Of String)) As String
        If Parts.Count = 0 Then Return Nothing
        Dim Last = Parts.Last()
        If Parts.Count >= 2 Then
            Dim Sch = Parts(Parts.Count - 2)
            If Sch.Equals("sys", StringComparison.OrdinalIgnoreCase) OrElse Sch.Equals("INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) Then
                Dim K = Sch.ToLowerInvariant() & "." & Last.ToLowerInvariant()
                If K.StartsWith("sys.sys") Then K = K.Substring(4)
                If Names.Contains(K) Then Return If(K = "syslogins", "sys.syslogins", K)
                Return Nothing
            End If
        End If
        Dim L = Last.ToLowerInvariant()
        If L.StartsWith("sys") AndAlso Names.Contains(L) Then Return If(L = "syslogins", "sys.syslogins", L)
        Return Nothing
    End Function

    Function TableName(Key As String) As String
        Return "__cat_" & Key.Replace(".", "_")
    End Function

    ''' <summary>
    ''' Unknown types map to 98, the sql_variant id. For sysname the code below also reuses 231 as
    ''' user_type_id, whereas SQL Server reports user_type_id 256 for sysname.
    ''' </summary>
    Function TypeId(Decl As String) As Integer
        Select Case TypeMap.BaseName(Decl)
            Case "int", "integer" : Return 56
            Case "bigint" : Return 127
            Case "smallint" : Return 52
            Case "tinyint" : Return 48
            Case "bit" : Return 104
            Case "decimal" : Return 106
            Case "numeric" : Return 108
            Case "money" : Return 60
            Case "smallmoney" : Return 122
            Case "float" : Return 62
            Case "real" : Return 59
            Case "datetime" : Return 61
            Case "datetime2" : Return 42
            Case "date" : Return 40
            Case "time" : Return 41
            Case "smalldatetime" : Return 58
            Case "datetimeoffset" : Return 43
            Case "uniqueidentifier" : Return 36
            Case "nvarchar" : Return 231
            Case "varchar" : Return 167
            Case "nchar" : Return 239
            Case "char" : Return 175
            Case "ntext" : Return 99
            Case "text" : Return 35
            Case "image" : Return 34
            Case "varbinary" : Return 165
            Case "binary" : Return 173
            Case "xml" : Return 241
            Case "sysname" : Return 231
        End Select
        Return 98
    End Function

    Function DataType(Decl As String) As String
        Dim B = TypeMap.BaseName(Decl)
        If B = "integer" Then Return "int"
        If B = "" Then Return "sql_variant"
        Return B
    End Function

    ''' <summary>max_length in bytes as sys.columns reports it (-1 for MAX).</summary>
    Function MaxLength(Decl As String) As Integer
        ' datetimeoffset is not listed, so it falls through to 8016. SQL Server reports 10 for it.
        Dim Sz = TypeMap.Sizes(Decl)
        Select Case TypeMap.BaseName(Decl)
            Case "nvarchar", "nchar" : Return If(Sz(0) = -1, -1, If(Sz(0) = 0, 2, Sz(0) * 2))
            Case "varchar", "char", "varbinary", "binary" : Return If(Sz(0) = 0, 1, Sz(0))
            Case "sysname" : Return 256
            Case "int", "integer", "real", "smalldatetime", "smallmoney" : Return 4
            Case "bigint", "float", "datetime", "money", "datetime2" : Return 8
            Case "smallint" : Return 2
            Case "tinyint", "bit" : Return 1
            Case "date" : Return 3
            Case "time" : Return 5
            Case "uniqueidentifier", "ntext", "text", "image" : Return 16
            Case "decimal", "numeric"
                Dim P = If(Sz(1) > 0, Sz(1), 18)
                Return If(P <= 9, 5, If(P <= 19, 9, If(P <= 28, 13, 17)))
            Case "xml" : Return -1
        End Select
        Return 8016
    End Function

    ''' <summary>
    ''' Returns 0 for datetime2, time, smalldatetime, smallmoney and datetimeoffset. SQL Server
    ''' gives these nonzero precisions, for example 27 for datetime2.
    ''' </summary>
    Function Precision(Decl As String) As Integer
        Dim Sz = TypeMap.Sizes(Decl)
        Select Case TypeMap.BaseName(Decl)
            Case "int", "integer" : Return 10
            Case "bigint" : Return 19
            Case "smallint" : Return 5
            Case "tinyint" : Return 3
            Case "bit" : Return 1
            Case "decimal", "numeric" : Return If(Sz(1) > 0, Sz(1), 18)
            Case "money" : Return 19
            Case "float" : Return 53
            Case "real" : Return 24
            Case "datetime" : Return 23
            Case "date" : Return 10
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Returns 0 for datetime2 and time, which SQL Server reports with a default scale of 7. It
    ''' also returns 0 for smallmoney, which SQL Server reports with scale 4.
    ''' </summary>
    Function Scale(Decl As String) As Integer
        Select Case TypeMap.BaseName(Decl)
            Case "decimal", "numeric" : Return TypeMap.Sizes(Decl)(2)
            Case "money" : Return 4
            Case "datetime" : Return 3
        End Select
        Return 0
    End Function

    Function LastIdentity(S As Session, D As TableDef) As Object
        Dim V = S.Scalar("SELECT MAX(" & Quote(D.IdentityCol.Name) & ") FROM " & Quote(D.Name), Nothing)
        If D.IdentityIsRowId Then
            Dim Sq = S.Query("SELECT seq FROM sqlite_sequence WHERE name = @p0", D.Name)
            If Sq.Rows.Count > 0 Then V = Sq.Rows(0)(0)
        End If
        Return V
    End Function

    Function UserTables(S As Session) As List(Of String)
        Return S.Query("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE '\_\_%' ESCAPE '\' AND name NOT LIKE 'sqlite\_%' ESCAPE '\' ORDER BY name").Rows.Cast(Of DataRow)().Select(Function(R) CStr(R(0))).ToList()
    End Function

    Function Views(S As Session) As List(Of String)
        Return S.Query("SELECT name FROM sqlite_master WHERE type = 'view' ORDER BY name").Rows.Cast(Of DataRow)().Select(Function(R) CStr(R(0))).ToList()
    End Function

    ''' <summary>
    ''' Every table, constraint and default, and any view without a __modules row, gets this single
    ''' file creation time as both create and modify date. SQL Server keeps a date for each object.
    ''' </summary>
    Function FileDate(S As Session) As String
        Try
            Return TypeMap.DateText(File.GetCreationTime(Path.Combine(S.Folder, Storage.FileName(S.DatabaseName))))
        Catch
            Return TypeMap.DateText(Now)
        End Try
    End Function

    ''' <summary>Every object of the database: tables, views, modules and constraints.</summary>
    Function AllObjects(S As Session) As List(Of ObjInfo)
        Dim L As New List(Of ObjInfo)
        Dim Fd = FileDate(S)
        Dim Mods = S.Query("SELECT name, type, definition, parent, createdate, modifydate FROM __modules")
        Dim ModDates As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
        For Each R As DataRow In Mods.Rows
            ModDates(CStr(R(0))) = R
        Next
        For Each T In UserTables(S)
            L.Add(New ObjInfo With {.Name = T, .XType = "U", .Created = Fd, .Modified = Fd})
            Dim D = S.LoadTable(T)
            If D Is Nothing Then Continue For
            D.NameConstraints()
            For Each C In D.Constraints
                L.Add(New ObjInfo With {.Name = C.Name, .XType = If(C.Kind = "UQ", "UQ", If(C.Kind = "PK", "PK", If(C.Kind = "F", "F", "C"))), .Parent = T, .Created = Fd, .Modified = Fd, .Definition = If(C.Expr Is Nothing, Nothing, "(" & C.Expr & ")")})
            Next
            For Each C In D.Columns
                If C.DefExpr IsNot Nothing Then L.Add(New ObjInfo With {.Name = C.DefName, .XType = "D", .Parent = T, .Created = Fd, .Modified = Fd, .Definition = C.DefExpr})
            Next
        Next
        For Each V In Views(S)
            Dim R As DataRow = Nothing
            ModDates.TryGetValue(V, R)
            L.Add(New ObjInfo With {.Name = V, .XType = "V", .Created = If(R Is Nothing, Fd, CStr(R(4))), .Modified = If(R Is Nothing, Fd, CStr(R(5))), .Definition = If(R Is Nothing, Nothing, CStr(R(2)))})
        Next
        For Each R As DataRow In Mods.Rows
            Dim Ty = CStr(R(1))
            If Ty = "V" Then Continue For
            L.Add(New ObjInfo With {.Name = CStr(R(0)), .XType = Ty, .Parent = If(TypeOf R(3) Is DBNull, Nothing, CStr(R(3))), .Created = CStr(R(4)), .Modified = CStr(R(5)), .Definition = CStr(R(2))})
        Next
        Return L
    End Function

    Function FindObject(S As Session, Name As String) As KeyValuePair(Of String, String)?
        If Name.StartsWith("#") Then
            Dim Tm = S.Query("SELECT name FROM sqlite_temp_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", Name)
            If Tm.Rows.Count > 0 Then Return New KeyValuePair(Of String, String)(CStr(Tm.Rows(0)(0)), "U")
            Return Nothing
        End If
        For Each O In AllObjects(S)
            If O.Name.Equals(Name, StringComparison.OrdinalIgnoreCase) Then Return New KeyValuePair(Of String, String)(O.Name, O.XType)
        Next
        Return Nothing
    End Function

    Function TypeDesc(X As String) As String
        Select Case X
            Case "U" : Return "USER_TABLE"
            Case "V" : Return "VIEW"
            Case "P" : Return "SQL_STORED_PROCEDURE"
            Case "FN" : Return "SQL_SCALAR_FUNCTION"
            Case "IF" : Return "SQL_INLINE_TABLE_VALUED_FUNCTION"
            Case "TF" : Return "SQL_TABLE_VALUED_FUNCTION"
            Case "TR" : Return "SQL_TRIGGER"
            Case "PK" : Return "PRIMARY_KEY_CONSTRAINT"
            Case "UQ" : Return "UNIQUE_CONSTRAINT"
            Case "F" : Return "FOREIGN_KEY_CONSTRAINT"
            Case "C" : Return "CHECK_CONSTRAINT"
            Case "D" : Return "DEFAULT_CONSTRAINT"
        End Select
        Return X
    End Function

    Private Class CatTable
        Public Cols As New List(Of String())
        Public Rows As New List(Of Object())
        Sub Col(Name As String, Decl As String)
            Cols.Add({Name, Decl})
        End Sub
        Sub Add(ParamArray V As Object())
            Rows.Add(V.Select(Function(X) If(X, DBNull.Value)).ToArray())
        End Sub
    End Class

    Private Function Def(ParamArray Spec As String()) As CatTable
        Dim T As New CatTable()
        For Each S In Spec
            Dim P = S.IndexOf(" "c)
            T.Col(S.Substring(0, P), S.Substring(P + 1))
        Next
        Return T
    End Function

    Private Function H(N As String) As Long
        Return Functions.Hash(N)
    End Function

    Private Function B(V As Boolean) As Long
        Return If(V, 1L, 0L)
    End Function

    ''' <summary>Logins of the server, read from master.</summary>
    Private Function Logins(S As Session) As DataTable
        Using M = S.MasterConnection()
            Return Session.QueryOn(M, "SELECT name, default_db, is_windows, disabled, sysadmin, createdate FROM __logins ORDER BY name")
        End Using
    End Function

    Private Function Databases(S As Session) As DataTable
        Using M = S.MasterConnection()
            Return Session.QueryOn(M, "SELECT name, file, owner, createdate FROM __databases ORDER BY CASE WHEN name = 'master' THEN 0 ELSE 1 END, createdate")
        End Using
    End Function

    Private Function Principals(S As Session) As List(Of Object())
        ' name, id, type, default schema, created
        Dim L As New List(Of Object()) From {
            New Object() {"public", 0L, "R", Nothing, Nothing}, New Object() {"dbo", 1L, "S", "dbo", Nothing}, New Object() {"guest", 2L, "S", "guest", Nothing},
            New Object() {"INFORMATION_SCHEMA", 3L, "S", Nothing, Nothing}, New Object() {"sys", 4L, "S", Nothing, Nothing},
            New Object() {"db_owner", 16384L, "R", Nothing, Nothing}, New Object() {"db_datareader", 16390L, "R", Nothing, Nothing}, New Object() {"db_datawriter", 16391L, "R", Nothing, Nothing}}
        For Each R As DataRow In S.Query("SELECT name, issqlrole, default_schema, createdate, login FROM __users ORDER BY name").Rows
            Dim IsRole = Convert.ToInt64(R(1)) <> 0
            Dim Win = Not IsRole AndAlso Not TypeOf R(4) Is DBNull AndAlso CStr(R(4)).Contains("\")
            L.Add(New Object() {CStr(R(0)), H(CStr(R(0))), If(IsRole, "R", If(Win, "U", "S")), If(TypeOf R(2) Is DBNull, Nothing, R(2)), R(3)})
        Next
        Return L
    End Function

    ''' <summary>(Re)creates the temporary table that answers catalog view Key for this connection.</summary>
    Sub Build(S As Session, Key As String)
        Dim Db = S.DatabaseName
        Dim T As CatTable
        Dim Fd = FileDate(S)
        Select Case Key
            Case "sysobjects"
                T = Def("name NVARCHAR(128)", "id INT", "xtype NCHAR(2)", "uid SMALLINT", "info SMALLINT", "status INT", "base_schema_ver INT", "replinfo INT", "parent_obj INT", "crdate DATETIME", "ftcatid SMALLINT", "schema_ver INT", "stats_schema_ver INT", "type NCHAR(2)", "userstat SMALLINT", "sysstat SMALLINT", "indexdel SMALLINT", "refdate DATETIME", "version INT", "deltrig INT", "instrig INT", "updtrig INT", "seltrig INT", "category INT", "cache SMALLINT")
                For Each O In AllObjects(S)
                    ' uid is fixed at 1 and refdate repeats crdate for every row. SQL Server fills
                    ' these per object.
                    T.Add(O.Name, H(O.Name), O.XType.PadRight(2), 1, 0, 0, 0, 0, If(O.Parent Is Nothing, 0L, H(O.Parent)), O.Created, 0, 0, 0, O.XType.PadRight(2), 0, 0, 0, O.Created, 0, 0, 0, 0, 0, 0, 0)
                Next
            Case "sys.objects", "sys.all_objects", "sys.tables", "sys.views", "sys.procedures"
                T = Def("name NVARCHAR(128)", "object_id INT", "principal_id INT", "schema_id INT", "parent_object_id INT", "type NCHAR(2)", "type_desc NVARCHAR(60)", "create_date DATETIME", "modify_date DATETIME", "is_ms_shipped BIT", "is_published BIT", "is_schema_published BIT")
                If Key = "sys.tables" Then
                    T.Col("lob_data_space_id", "INT") : T.Col("is_replicated", "BIT") : T.Col("is_memory_optimized", "BIT") : T.Col("temporal_type", "TINYINT") : T.Col("is_external", "BIT")
                End If
                For Each O In AllObjects(S)
                    If Key = "sys.tables" AndAlso O.XType <> "U" Then Continue For
                    If Key = "sys.views" AndAlso O.XType <> "V" Then Continue For
                    If Key = "sys.procedures" AndAlso O.XType <> "P" Then Continue For
                    Dim Row As New List(Of Object) From {O.Name, H(O.Name), Nothing, 1, If(O.Parent Is Nothing, 0L, H(O.Parent)), O.XType, TypeDesc(O.XType), O.Created, O.Modified, 0, 0, 0}
                    If Key = "sys.tables" Then Row.AddRange({0, 0, 0, 0, 0})
                    T.Add(Row.ToArray())
                Next
            Case "sys.triggers"
                T = Def("name NVARCHAR(128)", "object_id INT", "parent_class TINYINT", "parent_id INT", "type NCHAR(2)", "type_desc NVARCHAR(60)", "create_date DATETIME", "modify_date DATETIME", "is_ms_shipped BIT", "is_disabled BIT", "is_instead_of_trigger BIT")
                For Each O In AllObjects(S).Where(Function(X) X.XType = "TR")
                    ' is_disabled and is_instead_of_trigger are always 0 here, whatever the
                    ' trigger actually is. SQL Server reports the real state.
                    T.Add(O.Name, H(O.Name), 1, If(O.Parent Is Nothing, 0L, H(O.Parent)), "TR", "SQL_TRIGGER", O.Created, O.Modified, 0, 0, 0)
                Next
            Case "sys.sql_modules", "syscomments"
                If Key = "syscomments" Then
                    T = Def("id INT", "number SMALLINT", "colid SMALLINT", "status SMALLINT", "ctext VARBINARY(8000)", "texttype SMALLINT", "language SMALLINT", "encrypted BIT", "compressed BIT", "text NVARCHAR(4000)")
                Else
                    T = Def("object_id INT", "definition NVARCHAR(MAX)", "uses_ansi_nulls BIT", "uses_quoted_identifier BIT", "is_schema_bound BIT", "uses_database_collation BIT", "is_recompiled BIT", "null_on_null_input BIT", "execute_as_principal_id INT")
                End If
                For Each O In AllObjects(S).Where(Function(X) X.Definition IsNot Nothing AndAlso {"V", "P", "FN", "IF", "TF", "TR"}.Contains(X.XType))
                    If Key = "syscomments" Then
                        Dim Txt = O.Definition
                        Dim Colid = 1
                        Do
                            Dim Part = If(Txt.Length > 4000, Txt.Substring(0, 4000), Txt)
                            T.Add(H(O.Name), 1, Colid, 0, Nothing, 2, 0, 0, 0, Part)
                            Txt = Txt.Substring(Part.Length)
                            Colid += 1
                        Loop While Txt.Length > 0
                    Else
                        T.Add(H(O.Name), O.Definition, 1, 1, 0, 1, 0, 0, Nothing)
                    End If
                Next
            Case "syscolumns", "sys.columns", "information_schema.columns", "sys.identity_columns"
                Select Case Key
                    Case "syscolumns"
                        T = Def("name NVARCHAR(128)", "id INT", "xtype TINYINT", "typestat TINYINT", "xusertype SMALLINT", "length SMALLINT", "xprec TINYINT", "xscale TINYINT", "colid SMALLINT", "colorder SMALLINT", "cdefault INT", "domain INT", "number SMALLINT", "status TINYINT", "type TINYINT", "usertype SMALLINT", "prec SMALLINT", "scale INT", "iscomputed INT", "isoutparam INT", "isnullable INT", "collation NVARCHAR(128)")
                    Case "sys.columns"
                        T = Def("object_id INT", "name NVARCHAR(128)", "column_id INT", "system_type_id TINYINT", "user_type_id INT", "max_length SMALLINT", "precision TINYINT", "scale TINYINT", "collation_name NVARCHAR(128)", "is_nullable BIT", "is_ansi_padded BIT", "is_rowguidcol BIT", "is_identity BIT", "is_computed BIT", "is_filestream BIT", "is_replicated BIT", "default_object_id INT", "rule_object_id INT", "is_sparse BIT", "is_column_set BIT", "generated_always_type TINYINT")
                    Case "sys.identity_columns"
                        T = Def("object_id INT", "name NVARCHAR(128)", "column_id INT", "system_type_id TINYINT", "user_type_id INT", "max_length SMALLINT", "precision TINYINT", "scale TINYINT", "is_nullable BIT", "is_identity BIT", "seed_value SQL_VARIANT", "increment_value SQL_VARIANT", "last_value SQL_VARIANT", "is_not_for_replication BIT")
                    Case Else
                        T = Def("TABLE_CATALOG NVARCHAR(128)", "TABLE_SCHEMA NVARCHAR(128)", "TABLE_NAME NVARCHAR(128)", "COLUMN_NAME NVARCHAR(128)", "ORDINAL_POSITION INT", "COLUMN_DEFAULT NVARCHAR(4000)", "IS_NULLABLE VARCHAR(3)", "DATA_TYPE NVARCHAR(128)", "CHARACTER_MAXIMUM_LENGTH INT", "CHARACTER_OCTET_LENGTH INT", "NUMERIC_PRECISION TINYINT", "NUMERIC_PRECISION_RADIX SMALLINT", "NUMERIC_SCALE INT", "DATETIME_PRECISION SMALLINT", "CHARACTER_SET_CATALOG NVARCHAR(128)", "CHARACTER_SET_SCHEMA NVARCHAR(128)", "CHARACTER_SET_NAME NVARCHAR(128)", "COLLATION_CATALOG NVARCHAR(128)", "COLLATION_SCHEMA NVARCHAR(128)", "COLLATION_NAME NVARCHAR(128)", "DOMAIN_CATALOG NVARCHAR(128)", "DOMAIN_SCHEMA NVARCHAR(128)", "DOMAIN_NAME NVARCHAR(128)")
                End Select
                Dim Entries As New List(Of Tuple(Of String, List(Of ColDef)))
                For Each Tn In UserTables(S)
                    Dim D = S.LoadTable(Tn)
                    If D IsNot Nothing Then
                        D.NameConstraints()
                        Entries.Add(Tuple.Create(Tn, D.Columns))
                    End If
                Next
                If Key <> "sys.identity_columns" Then
                    For Each V In Views(S)
                        Dim Cols As New List(Of ColDef)
                        Try
                            For Each R As DataRow In S.Query("SELECT name, type FROM pragma_table_info(@p0)", V).Rows
                                Cols.Add(New ColDef With {.Name = CStr(R(0)), .TypeDecl = If(TypeOf R(1) Is DBNull OrElse CStr(R(1)) = "", "NVARCHAR(MAX)", CStr(R(1)).Replace("(-1)", "(MAX)"))})
                            Next
                        Catch
                        End Try
                        Entries.Add(Tuple.Create(V, Cols))
                    Next
                End If
                For Each En In Entries
                    Dim Id = H(En.Item1)
                    Dim Ix = 0
                    For Each C In En.Item2
                        Ix += 1
                        Dim Ty = C.TypeDecl
                        Dim Tid = TypeId(Ty)
                        Dim IsTxt = TypeMap.IsText(Ty)
                        Dim Dflt = If(C.DefName Is Nothing, 0L, H(C.DefName))
                        Select Case Key
                            Case "syscolumns"
                                ' Every text column reports the fixed collation French_CI_AS,
                                ' whatever collation the database or column would have in SQL
                                ' Server.
                                T.Add(C.Name, Id, Tid, 0, Tid, MaxLength(Ty), Precision(Ty), Scale(Ty), Ix, Ix, Dflt, 0, 0, If(C.NotNull, 0, 8), Tid, Tid, Precision(Ty), Scale(Ty), 0, 0, If(C.NotNull, 0, 1), If(IsTxt, "French_CI_AS", Nothing))
                            Case "sys.columns"
                                T.Add(Id, C.Name, Ix, Tid, Tid, MaxLength(Ty), Precision(Ty), Scale(Ty), If(IsTxt, "French_CI_AS", Nothing), B(Not C.NotNull), 1, 0, B(C.Identity), 0, 0, 0, Dflt, 0, 0, 0, 0)
                            Case "sys.identity_columns"
                                If C.Identity Then
                                    Dim D = S.LoadTable(En.Item1)
                                    T.Add(Id, C.Name, Ix, Tid, Tid, MaxLength(Ty), Precision(Ty), Scale(Ty), 0, 1, C.Seed, C.Incr, LastIdentity(S, D), 0)
                                End If
                            Case Else
                                Dim Sz = TypeMap.Sizes(Ty)
                                Dim Chars As Object = Nothing, Octets As Object = Nothing
                                If IsTxt OrElse {"varbinary", "binary", "image"}.Contains(TypeMap.BaseName(Ty)) Then
                                    Chars = If(Sz(0) = 0, If({"ntext", "text", "image", "xml"}.Contains(TypeMap.BaseName(Ty)), 1073741823, 1), Sz(0))
                                    Octets = If(CInt(Chars) = -1, -1, MaxLength(Ty))
                                End If
                                Dim Bn = TypeMap.BaseName(Ty)
                                Dim IsNum = {"int", "integer", "bigint", "smallint", "tinyint", "decimal", "numeric", "money", "smallmoney", "float", "real"}.Contains(Bn)
                                ' DATETIME_PRECISION is 3 for datetime2 and time. SQL Server
                                ' reports their declared fractional-second scale, which is 7 by
                                ' default.
                                T.Add(Db, "dbo", En.Item1, C.Name, Ix, C.DefExpr, If(C.NotNull, "NO", "YES"), DataType(Ty), Chars, Octets,
                                      If(IsNum, CObj(Precision(Ty)), Nothing), If(IsNum, CObj(If(Bn = "float" OrElse Bn = "real", 2, 10)), Nothing), If(IsNum AndAlso Bn <> "float" AndAlso Bn <> "real", CObj(Scale(Ty)), Nothing),
                                      If({"datetime", "datetime2", "smalldatetime", "date", "time"}.Contains(Bn), CObj(If(Bn = "date", 0, If(Bn = "smalldatetime", 0, 3))), Nothing),
                                      Nothing, Nothing, If(IsTxt, "UNICODE", Nothing), Nothing, Nothing, If(IsTxt, "French_CI_AS", Nothing), Nothing, Nothing, Nothing)
                        End Select
                    Next
                Next
            Case "information_schema.tables", "information_schema.views"
                If Key = "information_schema.tables" Then
                    T = Def("TABLE_CATALOG NVARCHAR(128)", "TABLE_SCHEMA NVARCHAR(128)", "TABLE_NAME NVARCHAR(128)", "TABLE_TYPE VARCHAR(10)")
                    For Each Tn In UserTables(S)
                        T.Add(Db, "dbo", Tn, "BASE TABLE")
                    Next
                    For Each V In Views(S)
                        T.Add(Db, "dbo", V, "VIEW")
                    Next
                Else
                    T = Def("TABLE_CATALOG NVARCHAR(128)", "TABLE_SCHEMA NVARCHAR(128)", "TABLE_NAME NVARCHAR(128)", "VIEW_DEFINITION NVARCHAR(4000)", "CHECK_OPTION VARCHAR(7)", "IS_UPDATABLE VARCHAR(2)")
                    For Each O In AllObjects(S).Where(Function(X) X.XType = "V")
                        T.Add(Db, "dbo", O.Name, O.Definition, "NONE", "NO")
                    Next
                End If
            Case "information_schema.routines"
                T = Def("SPECIFIC_CATALOG NVARCHAR(128)", "SPECIFIC_SCHEMA NVARCHAR(128)", "SPECIFIC_NAME NVARCHAR(128)", "ROUTINE_CATALOG NVARCHAR(128)", "ROUTINE_SCHEMA NVARCHAR(128)", "ROUTINE_NAME NVARCHAR(128)", "ROUTINE_TYPE NVARCHAR(20)", "DATA_TYPE NVARCHAR(128)", "ROUTINE_BODY NVARCHAR(30)", "ROUTINE_DEFINITION NVARCHAR(4000)", "CREATED DATETIME", "LAST_ALTERED DATETIME")
                For Each O In AllObjects(S).Where(Function(X) {"P", "FN", "IF", "TF"}.Contains(X.XType))
                    Dim M = S.GetModule(O.Name)
                    T.Add(Db, "dbo", O.Name, Db, "dbo", O.Name, If(O.XType = "P", "PROCEDURE", "FUNCTION"), If(M Is Nothing OrElse M.ReturnsType Is Nothing, Nothing, If(O.XType = "FN", DataType(M.ReturnsType), "TABLE")), "SQL", If(O.Definition.Length > 4000, O.Definition.Substring(0, 4000), O.Definition), O.Created, O.Modified)
                Next
            Case "information_schema.parameters", "sys.parameters"
                If Key = "sys.parameters" Then
                    T = Def("object_id INT", "name NVARCHAR(128)", "parameter_id INT", "system_type_id TINYINT", "user_type_id INT", "max_length SMALLINT", "precision TINYINT", "scale TINYINT", "is_output BIT", "is_cursor_ref BIT", "has_default_value BIT", "is_xml_document BIT", "default_value SQL_VARIANT", "is_readonly BIT", "is_nullable BIT")
                Else
                    T = Def("SPECIFIC_CATALOG NVARCHAR(128)", "SPECIFIC_SCHEMA NVARCHAR(128)", "SPECIFIC_NAME NVARCHAR(128)", "ORDINAL_POSITION INT", "PARAMETER_MODE NVARCHAR(10)", "IS_RESULT NVARCHAR(10)", "AS_LOCATOR NVARCHAR(10)", "PARAMETER_NAME NVARCHAR(128)", "DATA_TYPE NVARCHAR(128)", "CHARACTER_MAXIMUM_LENGTH INT", "CHARACTER_OCTET_LENGTH INT", "NUMERIC_PRECISION TINYINT", "NUMERIC_PRECISION_RADIX SMALLINT", "NUMERIC_SCALE INT", "DATETIME_PRECISION SMALLINT")
                End If
                For Each O In AllObjects(S).Where(Function(X) {"P", "FN", "IF", "TF"}.Contains(X.XType))
                    Dim M = S.GetModule(O.Name)
                    If M Is Nothing Then Continue For
                    Dim Id = H(O.Name)
                    If O.XType = "FN" AndAlso M.ReturnsType IsNot Nothing Then
                        Dim Rt = M.ReturnsType
                        If Key = "sys.parameters" Then
                            T.Add(Id, "", 0, TypeId(Rt), TypeId(Rt), MaxLength(Rt), Precision(Rt), Scale(Rt), 1, 0, 0, 0, Nothing, 0, 1)
                        Else
                            T.Add(Db, "dbo", O.Name, 0, "OUT", "YES", "NO", "", DataType(Rt), If(TypeMap.IsText(Rt), CObj(TypeMap.Sizes(Rt)(0)), Nothing), If(TypeMap.IsText(Rt), CObj(MaxLength(Rt)), Nothing), If(TypeMap.IsText(Rt), Nothing, CObj(Precision(Rt))), Nothing, If(TypeMap.IsText(Rt), Nothing, CObj(Scale(Rt))), Nothing)
                        End If
                    End If
                    Dim Ix = 0
                    For Each P In M.Params
                        Ix += 1
                        Dim Ty = P.TypeDecl
                        If Key = "sys.parameters" Then
                            T.Add(Id, "@" & P.Name, Ix, TypeId(Ty), TypeId(Ty), MaxLength(Ty), Precision(Ty), Scale(Ty), B(P.IsOutput), 0, B(P.DefStart >= 0), 0, Nothing, 0, 1)
                        Else
                            T.Add(Db, "dbo", O.Name, Ix, If(P.IsOutput, "INOUT", "IN"), "NO", "NO", "@" & P.Name, DataType(Ty), If(TypeMap.IsText(Ty), CObj(TypeMap.Sizes(Ty)(0)), Nothing), If(TypeMap.IsText(Ty), CObj(MaxLength(Ty)), Nothing), If(TypeMap.IsText(Ty), Nothing, CObj(Precision(Ty))), Nothing, If(TypeMap.IsText(Ty), Nothing, CObj(Scale(Ty))), Nothing)
                        End If
                    Next
                Next
            Case "sys.schemas"
                T = Def("name NVARCHAR(128)", "schema_id INT", "principal_id INT")
                ' Only dbo, guest, INFORMATION_SCHEMA and sys are fixed here, followed by the rows
                ' of __schemas. SQL Server also lists the fixed database role schemas such as
                ' db_owner.
                T.Add("dbo", 1, 1) : T.Add("guest", 2, 2) : T.Add("INFORMATION_SCHEMA", 3, 3) : T.Add("sys", 4, 4)
                For Each R As DataRow In S.Query("SELECT name, owner FROM __schemas ORDER BY name").Rows
                    Dim Ow = If(TypeOf R(1) Is DBNull, "dbo", CStr(R(1)))
                    T.Add(CStr(R(0)), H(CStr(R(0))), If(Ow.Equals("dbo", StringComparison.OrdinalIgnoreCase), 1L, H(Ow)))
                Next
            Case "sysusers", "sys.database_principals"
                If Key = "sysusers" Then
                    T = Def("uid SMALLINT", "status SMALLINT", "name NVARCHAR(128)", "sid VARBINARY(85)", "roles VARBINARY(2048)", "createdate DATETIME", "updatedate DATETIME", "altuid SMALLINT", "password VARBINARY(256)", "gid SMALLINT", "environ VARCHAR(255)", "hasdbaccess INT", "islogin INT", "isntname INT", "isntgroup INT", "isntuser INT", "issqluser INT", "isaliased INT", "issqlrole INT", "isapprole INT")
                Else
                    T = Def("name NVARCHAR(128)", "principal_id INT", "type CHAR(1)", "type_desc NVARCHAR(60)", "default_schema_name NVARCHAR(128)", "create_date DATETIME", "modify_date DATETIME", "owning_principal_id INT", "is_fixed_role BIT", "authentication_type INT")
                End If
                For Each P In Principals(S)
                    Dim Id = CLng(P(1))
                    Dim IsRole = CStr(P(2)) = "R"
                    Dim Created = If(P(4), Fd)
                    If Key = "sysusers" Then
                        If Id = 3 OrElse Id = 4 Then Continue For
                        T.Add(Id, If(IsRole, 0, 2), P(0), Nothing, Nothing, Created, Created, 0, Nothing, If(IsRole, Id, 0L), Nothing, B(Not IsRole AndAlso Id <> 2), B(Not IsRole), B(CStr(P(2)) = "U"), 0, B(CStr(P(2)) = "U"), B(CStr(P(2)) = "S"), 0, B(IsRole), 0)
                    Else
                        T.Add(P(0), Id, P(2), If(IsRole, "DATABASE_ROLE", If(CStr(P(2)) = "U", "WINDOWS_USER", "SQL_USER")), P(3), Created, Created, If(IsRole, CObj(1L), Nothing), B(Id >= 16384), If(IsRole, 0, 1))
                    End If
                Next
            Case "sys.database_role_members", "sysmembers"
                T = Def(If(Key = "sysmembers", "memberuid SMALLINT", "role_principal_id INT"), If(Key = "sysmembers", "groupuid SMALLINT", "member_principal_id INT"))
                For Each R As DataRow In S.Query("SELECT role, member FROM __rolemembers").Rows
                    If Key = "sysmembers" Then T.Add(H(CStr(R(1))), H(CStr(R(0)))) Else T.Add(H(CStr(R(0))), H(CStr(R(1))))
                Next
            Case "sysindexes", "sys.indexes", "sys.index_columns", "sys.dm_db_partition_stats", "sys.partitions", "sys.key_constraints"
                Select Case Key
                    Case "sysindexes" : T = Def("id INT", "status INT", "first BINARY(6)", "indid SMALLINT", "root BINARY(6)", "minlen SMALLINT", "keycnt SMALLINT", "groupid SMALLINT", "dpages INT", "reserved INT", "used INT", "rowcnt BIGINT", "rowmodctr INT", "xmaxlen SMALLINT", "maxirow SMALLINT", "OrigFillFactor TINYINT", "StatVersion TINYINT", "impid SMALLINT", "lockflags SMALLINT", "pgmodctr INT", "keys VARBINARY(816)", "name NVARCHAR(128)", "statblob IMAGE", "maxlen INT", "rows INT")
                    Case "sys.indexes" : T = Def("object_id INT", "name NVARCHAR(128)", "index_id INT", "type TINYINT", "type_desc NVARCHAR(60)", "is_unique BIT", "data_space_id INT", "ignore_dup_key BIT", "is_primary_key BIT", "is_unique_constraint BIT", "fill_factor TINYINT", "is_padded BIT", "is_disabled BIT", "is_hypothetical BIT", "allow_row_locks BIT", "allow_page_locks BIT", "has_filter BIT", "filter_definition NVARCHAR(MAX)")
                    Case "sys.index_columns" : T = Def("object_id INT", "index_id INT", "index_column_id INT", "column_id INT", "key_ordinal TINYINT", "partition_ordinal TINYINT", "is_descending_key BIT", "is_included_column BIT")
                    Case "sys.dm_db_partition_stats" : T = Def("partition_id BIGINT", "object_id INT", "index_id INT", "partition_number INT", "in_row_data_page_count BIGINT", "in_row_used_page_count BIGINT", "in_row_reserved_page_count BIGINT", "lob_used_page_count BIGINT", "lob_reserved_page_count BIGINT", "row_overflow_used_page_count BIGINT", "row_overflow_reserved_page_count BIGINT", "used_page_count BIGINT", "reserved_page_count BIGINT", "row_count BIGINT")
                    Case "sys.partitions" : T = Def("partition_id BIGINT", "object_id INT", "index_id INT", "partition_number INT", "hobt_id BIGINT", "rows BIGINT", "data_compression TINYINT", "data_compression_desc NVARCHAR(60)")
                    Case Else : T = Def("name NVARCHAR(128)", "object_id INT", "principal_id INT", "schema_id INT", "parent_object_id INT", "type CHAR(2)", "type_desc NVARCHAR(60)", "create_date DATETIME", "modify_date DATETIME", "is_ms_shipped BIT", "unique_index_id INT", "is_system_named BIT")
                End Select
                For Each Tn In UserTables(S)
                    Dim D = S.LoadTable(Tn)
                    If D Is Nothing Then Continue For
                    D.NameConstraints()
                    Dim Id = H(Tn)
                    Dim Rows = Convert.ToInt64(S.Scalar("SELECT COUNT(*) FROM " & Quote(Tn), Nothing))
                    ' Pages are estimated at one per 50 rows, with a minimum of 1: 120 rows gives
                    ' 2 pages and 10 rows gives 1. SQL Server counts real pages.
                    Dim Pages = Math.Max(1L, Rows \ 50)
                    ' (index id, name, type, unique, pk, uq, columns, descending)
                    Dim Ixs As New List(Of Object())
                    Dim Pk = D.Pk
                    ' A primary key is always reported as clustered index 1. Without one, the
                    ' table gets a heap row with index id 0. Unique constraints and SQLite indexes
                    ' are numbered from 2 and are always nonclustered.
                    Ixs.Add(New Object() {If(Pk Is Nothing, 0, 1), If(Pk Is Nothing, Nothing, Pk.Name), If(Pk Is Nothing, 0, 1), Pk IsNot Nothing, Pk IsNot Nothing, False, If(Pk Is Nothing, New List(Of String), Pk.Cols)})
                    Dim N = 2
                    For Each Uq In D.Constraints.Where(Function(X) X.Kind = "UQ")
                        Ixs.Add(New Object() {N, Uq.Name, 2, True, False, True, Uq.Cols})
                        N += 1
                    Next
                    For Each R As DataRow In S.Query("SELECT name FROM sqlite_master WHERE type = 'index' AND tbl_name = @p0 AND sql IS NOT NULL ORDER BY name", Tn).Rows
                        Dim Nm = CStr(R(0))
                        Dim Uniq = False
                        For Each Il As DataRow In S.Query("SELECT name, `unique` FROM pragma_index_list(@p0)", Tn).Rows
                            If CStr(Il(0)) = Nm Then Uniq = Convert.ToInt64(Il(1)) <> 0
                        Next
                        Dim Cols = S.Query("SELECT name FROM pragma_index_info(@p0) ORDER BY seqno", Nm).Rows.Cast(Of DataRow)().Select(Function(X) If(TypeOf X(0) Is DBNull, "", CStr(X(0)))).ToList()
                        Ixs.Add(New Object() {N, Nm, 2, Uniq, False, False, Cols})
                        N += 1
                    Next
                    For Each Ix In Ixs
                        Dim IxId = CInt(Ix(0))
                        Dim Cols = CType(Ix(6), List(Of String))
                        Select Case Key
                            Case "sysindexes"
                                T.Add(Id, 0, Nothing, IxId, Nothing, 0, Cols.Count, 1, Pages, Pages, Pages, Rows, 0, 0, 0, 0, 0, 0, 0, 0, Nothing, Ix(1), Nothing, 8000, Rows)
                            Case "sys.indexes"
                                T.Add(Id, Ix(1), IxId, Ix(2), If(CInt(Ix(2)) = 0, "HEAP", If(CInt(Ix(2)) = 1, "CLUSTERED", "NONCLUSTERED")), B(CBool(Ix(3))), 1, 0, B(CBool(Ix(4))), B(CBool(Ix(5))), 0, 0, 0, 0, 1, 1, 0, Nothing)
                            Case "sys.index_columns"
                                Dim Ord = 0
                                For Each Cn In Cols
                                    Ord += 1
                                    Dim Ci = D.Columns.FindIndex(Function(X) X.Name.Equals(Cn, StringComparison.OrdinalIgnoreCase)) + 1
                                    T.Add(Id, IxId, Ord, Ci, Ord, 0, 0, 0)
                                Next
                            Case "sys.dm_db_partition_stats"
                                T.Add(Id * 65536L + IxId, Id, IxId, 1, Pages, Pages, Pages, 0, 0, 0, 0, Pages, Pages, If(IxId <= 1, Rows, Rows))
                            Case "sys.partitions"
                                T.Add(Id * 65536L + IxId, Id, IxId, 1, Id * 65536L + IxId, Rows, 0, "NONE")
                            Case Else
                                If CBool(Ix(4)) OrElse CBool(Ix(5)) Then T.Add(Ix(1), H(CStr(Ix(1))), Nothing, 1, Id, If(CBool(Ix(4)), "PK", "UQ"), If(CBool(Ix(4)), "PRIMARY_KEY_CONSTRAINT", "UNIQUE_CONSTRAINT"), Fd, Fd, 0, IxId, 0)
                        End Select
                    Next
                Next
            Case "sys.default_constraints", "sys.check_constraints"
                T = Def("name NVARCHAR(128)", "object_id INT", "principal_id INT", "schema_id INT", "parent_object_id INT", "type CHAR(2)", "type_desc NVARCHAR(60)", "create_date DATETIME", "modify_date DATETIME", "is_ms_shipped BIT", "parent_column_id INT", "definition NVARCHAR(MAX)", "is_system_named BIT", "is_disabled BIT")
                For Each Tn In UserTables(S)
                    Dim D = S.LoadTable(Tn)
                    If D Is Nothing Then Continue For
                    D.NameConstraints()
                    If Key = "sys.default_constraints" Then
                        For Q = 0 To D.Columns.Count - 1
                            Dim C = D.Columns(Q)
                            If C.DefExpr Is Nothing Then Continue For
                            T.Add(C.DefName, H(C.DefName), Nothing, 1, H(Tn), "D", "DEFAULT_CONSTRAINT", Fd, Fd, 0, Q + 1, C.DefExpr, B(C.DefName.StartsWith("DF__")), 0)
                        Next
                    Else
                        For Each C In D.Constraints.Where(Function(X) X.Kind = "C")
                            T.Add(C.Name, H(C.Name), Nothing, 1, H(Tn), "C", "CHECK_CONSTRAINT", Fd, Fd, 0, 0, "(" & C.Expr & ")", B(C.Name.StartsWith("CK__")), 0)
                        Next
                    End If
                Next
            Case "sys.foreign_keys", "sys.foreign_key_columns"
                If Key = "sys.foreign_keys" Then
                    T = Def("name NVARCHAR(128)", "object_id INT", "principal_id INT", "schema_id INT", "parent_object_id INT", "type CHAR(2)", "type_desc NVARCHAR(60)", "create_date DATETIME", "modify_date DATETIME", "is_ms_shipped BIT", "referenced_object_id INT", "key_index_id INT", "is_disabled BIT", "is_not_for_replication BIT", "is_not_trusted BIT", "delete_referential_action TINYINT", "delete_referential_action_desc NVARCHAR(60)", "update_referential_action TINYINT", "update_referential_action_desc NVARCHAR(60)", "is_system_named BIT")
                Else
                    T = Def("constraint_object_id INT", "constraint_column_id INT", "parent_object_id INT", "parent_column_id INT", "referenced_object_id INT", "referenced_column_id INT")
                End If
                For Each Tn In UserTables(S)
                    Dim D = S.LoadTable(Tn)
                    If D Is Nothing Then Continue For
                    D.NameConstraints()
                    For Each F In D.Constraints.Where(Function(X) X.Kind = "F")
                        If Key = "sys.foreign_keys" Then
                            Dim Act = Function(A As String) As Integer
                                          Select Case If(A, "")
                                              Case "CASCADE" : Return 1
                                              Case "SET NULL" : Return 2
                                              Case "SET DEFAULT" : Return 3
                                          End Select
                                          Return 0
                                      End Function
                            Dim Desc = Function(A As Integer) {"NO_ACTION", "CASCADE", "SET_NULL", "SET_DEFAULT"}(A)
                            ' key_index_id is fixed at 1, and is_disabled and is_not_trusted are
                            ' fixed at 0. SQL Server reports the actual referenced index and
                            ' state.
                            T.Add(F.Name, H(F.Name), Nothing, 1, H(Tn), "F", "FOREIGN_KEY_CONSTRAINT", Fd, Fd, 0, H(F.RefTable), 1, 0, 0, 0, Act(F.OnDelete), Desc(Act(F.OnDelete)), Act(F.OnUpdate), Desc(Act(F.OnUpdate)), B(F.Name.StartsWith("FK__")))
                        Else
                            Dim Rd = S.LoadTable(F.RefTable)
                            For Q = 0 To F.Cols.Count - 1
                                Dim Pc = D.Columns.FindIndex(Function(X) X.Name.Equals(F.Cols(Q), StringComparison.OrdinalIgnoreCase)) + 1
                                Dim Rc = 0
                                If Rd IsNot Nothing AndAlso Q < F.RefCols.Count Then Rc = Rd.Columns.FindIndex(Function(X) X.Name.Equals(F.RefCols(Q), StringComparison.OrdinalIgnoreCase)) + 1
                                T.Add(H(F.Name), Q + 1, H(Tn), Pc, H(F.RefTable), Rc)
                            Next
                        End If
                    Next
                Next
            Case "information_schema.table_constraints", "information_schema.key_column_usage"
                If Key = "information_schema.table_constraints" Then
                    T = Def("CONSTRAINT_CATALOG NVARCHAR(128)", "CONSTRAINT_SCHEMA NVARCHAR(128)", "CONSTRAINT_NAME NVARCHAR(128)", "TABLE_CATALOG NVARCHAR(128)", "TABLE_SCHEMA NVARCHAR(128)", "TABLE_NAME NVARCHAR(128)", "CONSTRAINT_TYPE VARCHAR(11)", "IS_DEFERRABLE VARCHAR(2)", "INITIALLY_DEFERRED VARCHAR(2)")
                Else
                    T = Def("CONSTRAINT_CATALOG NVARCHAR(128)", "CONSTRAINT_SCHEMA NVARCHAR(128)", "CONSTRAINT_NAME NVARCHAR(128)", "TABLE_CATALOG NVARCHAR(128)", "TABLE_SCHEMA NVARCHAR(128)", "TABLE_NAME NVARCHAR(128)", "COLUMN_NAME NVARCHAR(128)", "ORDINAL_POSITION INT")
                End If
                For Each Tn In UserTables(S)
                    Dim D = S.LoadTable(Tn)
                    If D Is Nothing Then Continue For
                    D.NameConstraints()
                    For Each C In D.Constraints
                        If Key = "information_schema.table_constraints" Then
                            T.Add(Db, "dbo", C.Name, Db, "dbo", Tn, If(C.Kind = "PK", "PRIMARY KEY", If(C.Kind = "UQ", "UNIQUE", If(C.Kind = "F", "FOREIGN KEY", "CHECK"))), "NO", "NO")
                        ElseIf C.Kind <> "C" Then
                            For Q = 0 To C.Cols.Count - 1
                                T.Add(Db, "dbo", C.Name, Db, "dbo", Tn, C.Cols(Q), Q + 1)
                            Next
                        End If
                    Next
                Next
            Case "sys.database_files"
                T = Def("file_id INT", "file_guid UNIQUEIDENTIFIER", "type TINYINT", "type_desc NVARCHAR(60)", "data_space_id INT", "name NVARCHAR(128)", "physical_name NVARCHAR(260)", "state TINYINT", "state_desc NVARCHAR(60)", "size INT", "max_size INT", "growth INT", "is_media_read_only BIT", "is_read_only BIT", "is_percent_growth BIT")
                Dim Fp = Path.Combine(S.Folder, Storage.FileName(Db))
                Dim Sz = If(File.Exists(Fp), New FileInfo(Fp).Length, 0L)
                Dim Wal = If(File.Exists(Fp & "-wal"), New FileInfo(Fp & "-wal").Length, 0L)
                ' Sizes come from the SQLite file and its -wal file, in 8 KB pages with a minimum
                ' of 1. A file of 20000 bytes gives 2 pages.
                T.Add(1, Nothing, 0, "ROWS", 1, Db, Fp, 0, "ONLINE", CInt(Math.Max(1, Sz \ 8192)), -1, 8192, 0, 0, 0)
                T.Add(2, Nothing, 1, "LOG", 0, Db & "_log", Fp & "-wal", 0, "ONLINE", CInt(Math.Max(1, Wal \ 8192)), 268435456, 8192, 0, 0, 0)
            Case "sysdatabases", "sys.databases"
                If Key = "sysdatabases" Then
                    T = Def("name NVARCHAR(128)", "dbid SMALLINT", "sid VARBINARY(85)", "mode SMALLINT", "status INT", "status2 INT", "crdate DATETIME", "reserved DATETIME", "category INT", "cmptlevel TINYINT", "filename NVARCHAR(260)", "version SMALLINT")
                Else
                    T = Def("name NVARCHAR(128)", "database_id INT", "source_database_id INT", "owner_sid VARBINARY(85)", "create_date DATETIME", "compatibility_level TINYINT", "collation_name NVARCHAR(128)", "user_access TINYINT", "user_access_desc NVARCHAR(60)", "is_read_only BIT", "state TINYINT", "state_desc NVARCHAR(60)", "recovery_model_desc NVARCHAR(60)")
                End If
                Dim Ix = 0
                For Each R As DataRow In Databases(S).Rows
                    Ix += 1
                    If Key = "sysdatabases" Then
                        ' The compatibility level is fixed at 150, and sys.databases reports the
                        ' collation as French_CI_AS for every database.
                        T.Add(R(0), Ix, Nothing, 0, 65536, 0, R(3), R(3), 0, 150, Path.Combine(S.Folder, CStr(R(1))), 904)
                    Else
                        T.Add(R(0), Ix, Nothing, Nothing, R(3), 150, "French_CI_AS", 0, "MULTI_USER", 0, 0, "ONLINE", "SIMPLE")
                    End If
                Next
            Case "sys.syslogins", "sys.server_principals", "sys.sql_logins"
                If Key = "sys.syslogins" Then
                    T = Def("sid VARBINARY(85)", "status SMALLINT", "createdate DATETIME", "updatedate DATETIME", "accdate DATETIME", "totcpu INT", "totio INT", "spacelimit INT", "timelimit INT", "resultlimit INT", "name NVARCHAR(128)", "dbname NVARCHAR(128)", "password NVARCHAR(128)", "language NVARCHAR(128)", "denylogin INT", "hasaccess INT", "isntname INT", "isntgroup INT", "isntuser INT", "sysadmin INT", "securityadmin INT", "serveradmin INT", "setupadmin INT", "processadmin INT", "diskadmin INT", "dbcreator INT", "bulkadmin INT", "loginname NVARCHAR(128)")
                Else
                    T = Def("name NVARCHAR(128)", "principal_id INT", "sid VARBINARY(85)", "type CHAR(1)", "type_desc NVARCHAR(60)", "is_disabled BIT", "create_date DATETIME", "modify_date DATETIME", "default_database_name NVARCHAR(128)", "default_language_name NVARCHAR(128)", "is_policy_checked BIT", "is_expiration_checked BIT")
                End If
                For Each R As DataRow In Logins(S).Rows
                    Dim Nm = CStr(R(0))
                    Dim Win = Convert.ToInt64(R(2)) <> 0
                    Dim Adm = Convert.ToInt64(R(4)) <> 0
                    If Key = "sys.sql_logins" AndAlso Win Then Continue For
                    If Key = "sys.syslogins" Then
                        ' The language is fixed as Français and sid is left null. SQL Server
                        ' stores each login's own language and security id.
                        T.Add(Nothing, 9, R(5), R(5), R(5), 0, 0, 0, 0, 0, Nm, R(1), Nothing, "Français", B(Convert.ToInt64(R(3)) <> 0), 1, B(Win), 0, B(Win), B(Adm), 0, 0, 0, 0, 0, 0, 0, Nm)
                    Else
                        T.Add(Nm, If(Nm.Equals("sa", StringComparison.OrdinalIgnoreCase), 1L, H(Nm)), Nothing, If(Win, "U", "S"), If(Win, "WINDOWS_LOGIN", "SQL_LOGIN"), B(Convert.ToInt64(R(3)) <> 0), R(5), R(5), R(1), "Français", 0, 0)
                    End If
                Next
            Case "sys.types"
                T = Def("name NVARCHAR(128)", "system_type_id TINYINT", "user_type_id INT", "schema_id INT", "max_length SMALLINT", "precision TINYINT", "scale TINYINT", "collation_name NVARCHAR(128)", "is_nullable BIT", "is_user_defined BIT", "is_assembly_type BIT")
                ' Only these type names are listed. SQL Server's sys.types also includes
                ' smallmoney, datetimeoffset, sysname and others.
                For Each Tn In {"int", "bigint", "smallint", "tinyint", "bit", "decimal", "numeric", "money", "float", "real", "datetime", "datetime2", "date", "time", "smalldatetime", "uniqueidentifier", "nvarchar", "varchar", "nchar", "char", "ntext", "text", "image", "varbinary", "binary", "xml", "sql_variant"}
                    T.Add(Tn, TypeId(Tn), TypeId(Tn), 4, MaxLength(Tn), Precision(Tn), Scale(Tn), If(TypeMap.IsText(Tn), "French_CI_AS", Nothing), 1, 0, 0)
                Next
            Case Else
                Throw New SqlException("Invalid object name '" & Key & "'.", 208)
        End Select
        Materialize(S, TableName(Key), T)
    End Sub

    Private Sub Materialize(S As Session, Name As String, T As CatTable)
        S.NonQuery("SAVEPOINT __cat")
        Try
            S.NonQuery("DROP TABLE IF EXISTS temp." & Quote(Name))
            S.NonQuery("CREATE TEMP TABLE " & Quote(Name) & " (" & String.Join(", ", T.Cols.Select(Function(C) Quote(C(0)) & " " & C(1).Replace("(MAX)", "(-1)") & If(TypeMap.IsText(C(1)), " COLLATE TSQL_CI", ""))) & ")")
            Dim Ins = "INSERT INTO temp." & Quote(Name) & " VALUES (" & String.Join(", ", Enumerable.Range(0, T.Cols.Count).Select(Function(I) "@p" & I)) & ")"
            Using Cmd As New SqliteCommand(Ins, S.Sq)
                Dim Ps = Enumerable.Range(0, T.Cols.Count).Select(Function(I) Cmd.Parameters.Add("@p" & I, DbType.Object)).ToList()
                For Each R In T.Rows
                    For I = 0 To T.Cols.Count - 1
                        Ps(I).Value = TypeMap.ToStorage(If(I < R.Length, R(I), DBNull.Value))
                    Next
                    Cmd.ExecuteNonQuery()
                Next
            End Using
            S.NonQuery("RELEASE __cat")
        Catch
            S.NonQuery("ROLLBACK TO __cat")
            S.NonQuery("RELEASE __cat")
            Throw
        End Try
    End Sub
End Module
