' Stands in for SQL Server: where the stand-in keeps its servers (one folder each) and databases (one SQLite file each).
Imports System.IO

Friend Module Storage

    ''' <summary>Data folder: environment variable SQLSTANDIN_DATA, else "SqlServerStandIn" under the local application data.</summary>
    Function DataFolder() As String
        Dim F = Environment.GetEnvironmentVariable("SQLSTANDIN_DATA")
        If String.IsNullOrWhiteSpace(F) Then F = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SqlServerStandIn")
        Return F
    End Function

    ''' <summary>Folder name of a server: "HOST" or "HOST$INSTANCE"; the local names all give LOCALHOST.</summary>
    Function ServerKey(DataSource As String) As String
        Dim S = If(DataSource, "").Trim()
        For Each P In {"tcp:", "np:", "lpc:", "admin:"}
            If S.StartsWith(P, StringComparison.OrdinalIgnoreCase) Then S = S.Substring(P.Length)
        Next
        Dim Host = S, Inst = ""
        Dim B = S.IndexOf("\"c)
        If B >= 0 Then
            Host = S.Substring(0, B)
            Inst = S.Substring(B + 1)
        End If
        ' Any port after a comma is dropped, so "srv,1433" and "srv,14330" both give the key SRV
        ' and share one folder, whereas SQL Server treats them as two endpoints, each reached on
        ' its own TCP port.
        Dim C = Host.IndexOf(","c)
        If C >= 0 Then Host = Host.Substring(0, C)
        Host = Host.Trim()
        Select Case Host.ToLowerInvariant()
            Case "", ".", "(local)", "localhost", "127.0.0.1", "::1", Environment.MachineName.ToLowerInvariant()
                Host = "LOCALHOST"
        End Select
        Dim K = Host.ToUpperInvariant() & If(Inst.Trim() = "", "", "$" & Inst.Trim().ToUpperInvariant())
        For Each Ch In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c})
            K = K.Replace(Ch, "_"c)
        Next
        Return K
    End Function

    Function ServerFolder(DataSource As String) As String
        Return Path.Combine(DataFolder(), ServerKey(DataSource))
    End Function

    ''' <summary>The servers held: (server name, instance name).</summary>
    Function ServerNames() As List(Of KeyValuePair(Of String, String))
        Dim L As New List(Of KeyValuePair(Of String, String))
        Dim F = DataFolder()
        If Not Directory.Exists(F) Then Return L
        For Each D In Directory.GetDirectories(F).OrderBy(Function(X) X)
            If Not File.Exists(Path.Combine(D, "master.sqlite")) Then Continue For
            Dim N = Path.GetFileName(D)
            Dim P = N.IndexOf("$"c)
            L.Add(If(P < 0, New KeyValuePair(Of String, String)(N, ""), New KeyValuePair(Of String, String)(N.Substring(0, P), N.Substring(P + 1))))
        Next
        Return L
    End Function

    Function FileName(Db As String) As String
        Dim K = Db
        For Each Ch In Path.GetInvalidFileNameChars().Concat({"\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c})
            K = K.Replace(Ch, "_"c)
        Next
        Return K & ".sqlite"
    End Function

    Function OpenFile(FilePath As String) As SqliteConnection
        Functions.RegisterAll()
        Dim C As New SqliteConnection("Data Source=" & FilePath & ";Version=3;Default Timeout=30;Journal Mode=Wal;")
        C.Open()
        Using Cmd As New SqliteCommand("PRAGMA foreign_keys = ON; PRAGMA busy_timeout = 30000; PRAGMA recursive_triggers = OFF;", C)
            Cmd.ExecuteNonQuery()
        End Using
        Return C
    End Function

    Const DbTables As String = "CREATE TABLE IF NOT EXISTS __users(name TEXT PRIMARY KEY COLLATE NOCASE, login TEXT COLLATE NOCASE, issqlrole INT NOT NULL DEFAULT 0, default_schema TEXT, createdate TEXT);" &
        "CREATE TABLE IF NOT EXISTS __rolemembers(role TEXT COLLATE NOCASE, member TEXT COLLATE NOCASE, PRIMARY KEY(role, member));" &
        "CREATE TABLE IF NOT EXISTS __schemas(name TEXT PRIMARY KEY COLLATE NOCASE, owner TEXT COLLATE NOCASE);" &
        "CREATE TABLE IF NOT EXISTS __modules(name TEXT PRIMARY KEY COLLATE NOCASE, type TEXT, definition TEXT, parent TEXT COLLATE NOCASE, createdate TEXT, modifydate TEXT);"

    Const MasterTables As String = "CREATE TABLE IF NOT EXISTS __logins(name TEXT PRIMARY KEY COLLATE NOCASE, password TEXT, default_db TEXT COLLATE NOCASE, is_windows INT NOT NULL DEFAULT 0, disabled INT NOT NULL DEFAULT 0, sysadmin INT NOT NULL DEFAULT 0, createdate TEXT);" &
        "CREATE TABLE IF NOT EXISTS __databases(name TEXT PRIMARY KEY COLLATE NOCASE, file TEXT, owner TEXT, createdate TEXT);"

    ''' <summary>Creates the tables the stand-in keeps in every database file.</summary>
    Sub InitDatabase(C As SqliteConnection, IsMaster As Boolean)
        Using Cmd As New SqliteCommand(DbTables & If(IsMaster, MasterTables, ""), C)
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Creates a server folder with its master database and the sa login.</summary>
    Sub CreateServer(Folder As String, SaPassword As String)
        Directory.CreateDirectory(Folder)
        Using C = OpenFile(Path.Combine(Folder, "master.sqlite"))
            InitDatabase(C, True)
            Using Cmd As New SqliteCommand("INSERT OR IGNORE INTO __logins(name, password, default_db, sysadmin, createdate) VALUES ('sa', @p, 'master', 1, @d);" &
                                           "INSERT OR IGNORE INTO __databases(name, file, owner, createdate) VALUES ('master', 'master.sqlite', 'sa', @d);", C)
                Cmd.Parameters.AddWithValue("@p", SaPassword)
                Cmd.Parameters.AddWithValue("@d", DateText(Now))
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module
