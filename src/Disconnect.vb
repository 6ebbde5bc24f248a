' Copies a database's structure from a server connection to a local one and pulls data from that
' server into the local database. UpdateDataBaseStructure does three steps in order. It creates
' the tables missing locally, using scripts that CreateTable builds by reading the schema through
' Pold. It then sends every SQL module as CREATE, or as ALTER when the name already exists
' locally. Last, it retries the statements that failed. Any statement for which ExecuteQuery
' returns -2 is stored in the shared _SQLNoExec list, which NoExecute works through. Synchro runs
' only when Pold's server is this machine. It runs the scripts listed in Synchro_View with their
' placeholders filled in and logs each failed batch in the linked server's journal.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports SQPZFunctions
Imports SQPZFunctions.General
Public Module Disconnect
    ''' <summary>
    ''' Holds one statement whose execution returned -2, with the object name that is shown in the
    ''' retry progress message.
    ''' </summary>
    Public Class NoEx
        Public Property Name As String
        Public Property SQL As String
        Public Sub New(Name As String, SQL As String)
            Me.Name = Name
            Me.SQL = SQL
        End Sub
    End Class
    ''' <summary>
    ''' Filled by CreateTables and CreateFunctionsProceduresAndTriggers and emptied entry by entry
    ''' by NoExecute; UpdateDataBaseStructure creates it anew before either step runs.
    ''' </summary>
    Dim _SQLNoExec As List(Of NoEx)
    ''' <summary>
    ''' Counts NoExecute passes for the progress message; it is never reset, so numbering continues
    ''' across calls to UpdateDataBaseStructure.
    ''' </summary>
    Dim _DoNoExec As Short
    Dim Query As String
    ''' <summary>
    ''' Set by Synchro; UpdateDataBaseStructure and the creation methods use their own parameter of
    ''' the same name instead.
    ''' </summary>
    Friend WithEvents PoldServer As PolyData
    Public Function ServerIsLocal(ServerName) As Boolean
        ' Compares only the part before the first "\" and the part before the first "/" with the
        ' machine name, ignoring case, so "MYPC\SQLEXPRESS" matches a machine named MyPc.
        If ServerName.Split("\")(0).ToLower = My.Computer.Name.ToLower Or ServerName.Split("/")(0).ToLower = My.Computer.Name.ToLower Then
            Return True
        End If
        Return False
    End Function
    Public Sub BuildNewBase()
    End Sub

    ''' <summary>
    ''' Tables come before modules so that objects which refer to tables can compile. When
    ''' PoldServer is Nothing, only the retry pass runs.
    ''' </summary>
    Public Sub UpdateDataBaseStructure(PoldServer As PolyData, PoldLocal As PolyData, LinkServer As String)
        ShowPolyWait("Initialisation des objets de la base de données...")
        ' Must be set before the creation steps, which add to this list, and before NoExecute,
        ' which reads it.
        _SQLNoExec = New List(Of NoEx)
        If PoldServer IsNot Nothing Then
            CreateTables(PoldServer, PoldLocal)
            CreateFunctionsProceduresAndTriggers(PoldServer, PoldLocal, "")
        End If
        NoExecute(PoldLocal)
        ShowPolyWaitMsg = False
    End Sub

    Private Function CreateTables(ByVal PoldServer As PolyData, PoldLocal As PolyData) As Boolean
        Dim d As DataTable = PoldServer.GetDataQuery("SELECT NAME FROM sysobjects WHERE TYPE = 'U' AND NAME NOT IN ('sysdiagrams')", "", False, False, False, Nothing, 30000, False, False)
        Dim Incr As Short = 0
        For Each dr As DataRow In d.Rows
            Incr += 1
            PolyWaitMsg = "Création Table " + dr("NAME")
            ' Progress is a percentage of the tables seen so far: the 3rd of 12 tables gives 25.
            PolyWaitProgress = Incr / d.Rows.Count * 100
            ' Only tables absent from the local database are scripted; existing local tables are
            ' left unchanged.
            If PoldLocal.GetDataScalar("SELECT COUNT(*) FROM sysobjects WHERE type = 'U' AND NAME = '" + Replace(dr("NAME").ToString, "'", "''") + "'", False, False, 30000) = 0 Then
                Dim SQL As String = CreateTable(dr("NAME"))
                ' Runs the script one GO-separated batch at a time. Skipping 4 characters passes
                ' CRLF and "GO", and Trim removes the CRLF left over. Text after the last
                ' separator is not run, but CreateTable always ends its script with a separator.
                While SQL.IndexOf(vbCrLf + "GO" + vbCrLf) > 0
                    Dim SQLTable As String = SQL.Substring(0, SQL.IndexOf(vbCrLf + "GO" + vbCrLf)).Trim
                    If SQLTable <> "" Then
                        ' A failing batch is queued under the table name; for example, a foreign
                        ' key can refer to a table created later in this loop, so a later retry
                        ' may succeed.
                        If PoldLocal.ExecuteQuery(SQLTable.Replace(Chr(13), vbCrLf), False, 0) = -2 Then _SQLNoExec.Add(New NoEx(dr("NAME"), SQLTable))
                    End If
                    SQL = SQL.Substring(SQL.IndexOf(vbCrLf + "GO" + vbCrLf) + 4)
                End While
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds one script for the table, in GO-separated sections: columns with primary key,
    ''' defaults, indexes, foreign keys, then triggers. Each section opens with its own comment
    ''' header, and every schema read goes through Pold.
    ''' </summary>
    Public Function CreateTable(TableName As String) As String
        Dim dr As DataRow = Nothing
        Dim SQL As String = "---------------------" + vbCrLf
        Dim DataType As String
        Dim GO1 As String = vbCrLf + "GO" + vbCrLf

        SQL += "--CREATION DES CHAMPS" + vbCrLf
        SQL += "---------------------" + vbCrLf
        SQL += "GO" + vbCrLf

        SQL += "CREATE TABLE [" + TableName + "](" + vbCrLf

        Dim d As DataTable = Pold.GetDataQuery("SELECT  * FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '" + Replace(TableName, "'", "''") + "' ORDER BY ORDINAL_POSITION", "", False, False, False, Nothing, 30000, False, False)
        For Each dr In d.Rows
            ' Sizes are added from the catalogue: decimal with precision 18 and scale 2 gives
            ' "[decimal](18,2)", and nvarchar with length -1 gives "[nvarchar](MAX)".
            DataType = "[" + dr("DATA_TYPE") + "]"
            Select Case DataType
                Case "[decimal]", "[numeric]" : DataType += "(" + dr("NUMERIC_PRECISION").ToString + "," + dr("NUMERIC_SCALE").ToString + ")"
                Case "[nvarchar]", "[varchar]", "[char]", "[nchar]", "[varbinary]", "[binary]" : DataType += "(" + If(dr("CHARACTER_MAXIMUM_LENGTH") = -1, "MAX", dr("CHARACTER_MAXIMUM_LENGTH").ToString) + ")"
            End Select
            ' The lookup returns the column's own name only when it is an identity column; the
            ' script then always writes seed 1 and increment 1.
            If Pold.GetDataScalar("SELECT DISTINCT S.NAME FROM sys.identity_columns S INNER JOIN sysobjects O ON S.OBJECT_ID = O.ID WHERE S.NAME = '" + Replace(dr("COLUMN_NAME").ToString, "'", "''") + "' AND O.NAME = '" + Replace(TableName, "'", "''") + "'", False, False, 30000) = dr("COLUMN_NAME") Then
                DataType += " IDENTITY(1,1)"
            End If
            SQL += "[" + dr("COLUMN_NAME") + "]" + DataType + If(dr("IS_NULLABLE") = "YES", " NULL", " NOT NULL") + "," + vbCrLf
        Next

        d = Pold.GetDataQuery("SELECT U.CONSTRAINT_NAME, U.COLUMN_NAME
                                FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS T INNER JOIN [INFORMATION_SCHEMA].[KEY_COLUMN_USAGE] U ON T.CONSTRAINT_NAME = U.CONSTRAINT_NAME
                                WHERE CONSTRAINT_TYPE = 'PRIMARY KEY' AND T.TABLE_NAME = '" + Replace(TableName, "'", "''") + "'ORDER BY U.ORDINAL_POSITION", "", False, False, True, Nothing, 30000, False, False)
        If d IsNot Nothing Then
            ' The index kind comes from sys.indexes, with CLUSTERED used when the lookup gives no
            ' value.
            SQL += "CONSTRAINT [" + d.Rows(0).Item("CONSTRAINT_NAME") + "] PRIMARY KEY " + Isnull(Pold.GetDataScalar("SELECT I.type_desc FROM sys.indexes I INNER JOIN sys.tables T ON I.object_id = T.object_id WHERE I.is_primary_key = 1 AND T.name = @p0", False, False, 30000, {TableName}), "CLUSTERED").ToString + " (" + vbCrLf
            For Each dr In d.Rows
                SQL += dr("COLUMN_NAME") + " ASC,"
            Next
            ' Dropping the last character removes the comma after the final " ASC", so key columns
            ' ID and CODE give "ID ASC,CODE ASC".
            SQL = SQL.Substring(0, SQL.Length - 1) +
                  ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]
                 ) ON [PRIMARY]"
        Else
            SQL = SQL.Substring(0, SQL.Length - 1) + ")"
        End If
        SQL += GO1


        SQL += "---------------------------------" + vbCrLf
        SQL += "--CREATION DES VALEURS PAR DEFAUT" + vbCrLf
        SQL += "---------------------------------" + vbCrLf
        SQL += "GO" + vbCrLf
        ' Columns 0, 1 and 2 are the constraint name, its stored definition text and the column it
        ' applies to.
        d = Pold.GetDataQuery("SELECT C.NAME, C.DEFINITION, COL.NAME FROM sysobjects S INNER JOIN sys.default_constraints C ON S.ID = C.PARENT_OBJECT_ID INNER JOIN syscolumns COL ON C.object_id = COL.cdefault WHERE S.NAME = '" + Replace(TableName, "'", "''") + "'", "", False, False, False, Nothing, 30000, False, False)
        For Each dr In d.Rows
            SQL += "ALTER TABLE [" + TableName + "]  ADD  CONSTRAINT [" + dr(0) + "]  DEFAULT " + dr(1) + " FOR [" + dr(2) + "]"
            SQL += GO1
        Next

        SQL += "--------------------" + vbCrLf
        SQL += "--CREATION DES INDEX" + vbCrLf
        SQL += "--------------------" + vbCrLf
        SQL += "GO" + vbCrLf
        ' One row per indexed column, excluding the primary key. Within each index, key columns
        ' come before included ones, which the grouping loop below relies on.
        d = Pold.GetDataQuery("SELECT Idx.name, Col.name, Idx.is_unique, Idx.type_desc, IdxCol.is_included_column
                                FROM sys.tables Tab
                                INNER JOIN sys.indexes  Idx ON Tab.object_id = Idx.object_id 
                                INNER JOIN sys.index_columns IdxCol ON IdxCol.object_id = Idx.object_id And IdxCol.index_id  = Idx.index_id 
                                INNER JOIN sys.columns Col ON Col.object_id = IdxCol.object_id And Col.column_id    = IdxCol.column_id 
                                WHERE Tab.type_desc = 'USER_TABLE' AND TAB.NAME = '" + Replace(TableName, "'", "''") + "' AND ISNULL(Idx.is_primary_key,0) = 0
                                ORDER BY Idx.name, IdxCol.is_included_column, Idxcol.key_ordinal, IdxCol.index_column_id", "", False, False, False, Nothing, 30000, False, False)

        Dim LastName As String = ""
        Dim SQL2 As String = ""
        Dim Included As Boolean = False
        ' Rows are grouped by consecutive equal Name values. A new name first writes out the
        ' statement held in SQL2. For index IX_A with key X and included Y and Z, this gives
        ' "CREATE NONCLUSTERED INDEX [IX_A] ON [T]([X]) INCLUDE ([Y], [Z])".
        For Each dr In d.Rows
            If LastName <> dr("Name") Then
                LastName = dr("Name")
                If SQL2 <> "" Then
                    SQL += SQL2 + ")" + vbCrLf + "WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" + GO1
                End If
                SQL2 = "CREATE " + If(Isnull(dr(2), False), "UNIQUE ", "") + If(dr(3).ToString = "CLUSTERED", "CLUSTERED", "NONCLUSTERED") + " INDEX [" + dr(0) + "] ON [" + TableName + "]([" + dr(1) + "]"
                Included = False
            ElseIf dr(4) AndAlso Not Included Then
                SQL2 += ") INCLUDE ([" + dr(1) + "]"
                Included = True
            Else
                SQL2 += ", [" + dr(1) + "]"
            End If
        Next
        ' The last group is never followed by a new name, so it is written out here.
        If SQL2 <> "" Then
            SQL += SQL2 + ")" + vbCrLf + "WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, SORT_IN_TEMPDB = OFF, DROP_EXISTING = OFF, ONLINE = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" + GO1
        End If

        SQL += "------------------------------" + vbCrLf
        SQL += "--CREATION DES CLES ETRANGERES" + vbCrLf
        SQL += "------------------------------" + vbCrLf
        SQL += "GO" + vbCrLf
        ' One row per column pair of each foreign key: TD/CD are this table and its column, and
        ' TA/CA are the referenced table and column.
        d = Pold.GetDataQuery("SELECT obj.name, tab1.name TD, col1.name CD, tab2.name TA, col2.name CA, fk.delete_referential_action_desc ONDELETE, fk.update_referential_action_desc ONUPDATE
                                    FROM sys.foreign_key_columns fkc
                                    INNER JOIN sys.foreign_keys fk on fkc.constraint_object_id = fk.object_id
                                    INNER JOIN sys.objects obj ON obj.object_id = fkc.constraint_object_id
                                    INNER JOIN sys.tables tab1 ON tab1.object_id = fkc.parent_object_id
                                    INNER JOIN sys.columns col1 ON col1.column_id = parent_column_id AND col1.object_id = tab1.object_id
                                    INNER JOIN sys.tables tab2 ON tab2.object_id = fkc.referenced_object_id
                                    INNER JOIN sys.columns col2 ON col2.column_id = referenced_column_id AND col2.object_id = tab2.object_id
                                    WHERE tab1.name = '" + Replace(TableName, "'", "''") + "'", "", False, False, False, Nothing, 30000, False, False)
        LastName = ""
        SQL2 = ""
        Dim SQL3 As String = ""
        ' LastRow is kept because a group is written out only when the next group starts, and the
        ' referenced table and actions must come from that group's rows.
        Dim LastRow As DataRow = Nothing
        For Each dr In d.Rows
            If LastName <> dr("Name") Then
                LastName = dr("Name")
                If SQL2 <> "" Then
                    SQL += SQL2 + ")" + vbCrLf + "REFERENCES [" + LastRow(3) + "] (" + SQL3 + ")" + vbCrLf
                    ' NO_ACTION and empty actions are left out; CASCADE gives "ON DELETE CASCADE".
                    If ({"", "NO_ACTION"}).Contains(Isnull(LastRow(5), "")) = False Then SQL += "ON DELETE " + LastRow(5) + vbCrLf
                    If ({"", "NO_ACTION"}).Contains(Isnull(LastRow(6), "")) = False Then SQL += "ON UPDATE " + LastRow(6) + vbCrLf
                    SQL += "GO" + vbCrLf
                    ' Run as a separate batch after the key is added.
                    SQL += "ALTER TABLE " + TableName + " CHECK CONSTRAINT [" + LastRow(0) + "]" + GO1
                End If
                SQL2 = "ALTER TABLE [" + TableName + "] WITH CHECK ADD  CONSTRAINT [" + dr(0) + "] FOREIGN KEY([" + dr(2) + "]"
                SQL3 = "[" + dr(4) + "]"
            Else
                SQL2 += ", [" + dr(2) + "]"
                SQL3 += ", [" + dr(4) + "]"
            End If
            LastRow = dr
        Next
        If SQL2 <> "" Then
            SQL += SQL2 + ")" + vbCrLf + "REFERENCES [" + LastRow(3) + "] (" + SQL3 + ")" + vbCrLf
            If ({"", "NO_ACTION"}).Contains(Isnull(LastRow(5), "")) = False Then SQL += "ON DELETE " + LastRow(5) + vbCrLf
            If ({"", "NO_ACTION"}).Contains(Isnull(LastRow(6), "")) = False Then SQL += "ON UPDATE " + LastRow(6) + vbCrLf
            SQL += "GO" + vbCrLf
            SQL += "ALTER TABLE " + TableName + " CHECK CONSTRAINT [" + LastRow(0) + "]" + GO1
        End If

        SQL += "-----------------------" + vbCrLf
        SQL += "--CREATION DES TRIGGERS" + vbCrLf
        SQL += "-----------------------" + vbCrLf
        SQL += "GO" + vbCrLf
        ' Triggers whose parent object is this table are appended with their stored text
        ' unchanged.
        d = Pold.GetDataQuery("SELECT S.DEFINITION FROM sys.sql_modules S INNER JOIN sysobjects SO ON S.OBJECT_ID = SO.ID INNER JOIN sysobjects SP ON SO.PARENT_OBJ = SP.ID WHERE SP.NAME = '" + Replace(TableName, "'", "''") + "'", "", False, False, False, Nothing, 30000, False, False)
        For Each dr In d.Rows
            SQL += dr(0) + GO1
        Next
        Return SQL
    End Function

    Private Function CreateFunctionsProceduresAndTriggers(PoldServer As PolyData, PoldLocal As PolyData, LinkServer As String) As Boolean
        ' Sorting TF as "ATF" places table-valued functions ahead of types such as FN, IF, P, TR
        ' and V.
        Dim SQL As String = "SELECT S.NAME, SX.DEFINITION, S.XTYPE
                             FROM sysobjects S INNER JOIN SYS.SQL_MODULES SX ON S.ID = SX.OBJECT_ID
                             ORDER BY IIF(XTYPE = 'TF','ATF',XTYPE)"
        Dim d As DataTable = PoldServer.GetDataQuery(SQL, "", False, False, False, Nothing, 30000, False, False)
        Dim Incr As Short = 0
        For Each dr As DataRow In d.Rows
            Incr += 1
            PolyWaitMsg = "Création " + dr("XTYPE") + " - " + dr("NAME")
            PolyWaitProgress = Incr / d.Rows.Count * 100
            ' When the name already exists locally, only the first "CREATE " in the text, the
            ' header, becomes "ALTER ".
            If PoldLocal.GetDataScalar("SELECT COUNT(*) FROM sysobjects WHERE NAME = '" + dr("NAME").replace("'", "''") + "'", False, False, 30000) = 1 Then dr("DEFINITION") = New Regex("CREATE ").Replace(dr("DEFINITION").ToString, "ALTER ", 1)
            If PoldLocal.ExecuteQuery(dr("DEFINITION"), False, 0) = -2 Then _SQLNoExec.Add(New NoEx(dr("Name"), dr("DEFINITION")))
        Next
        Return True
    End Function


    ''' <summary>
    ''' Walks the list from the end so that RemoveAt does not shift entries not yet visited. It
    ''' calls itself again whenever a pass runs at least one statement, and stops after a pass that
    ''' runs none, leaving those statements in the list. Five queued statements of which three run,
    ''' then two, end after a third pass over an empty list.
    ''' </summary>
    Private Sub NoExecute(PoldLocal As PolyData)
        Dim Executed As Short = 0
        _DoNoExec += 1
        For iNoEx = _SQLNoExec.Count - 1 To 0 Step -1
            Dim Ex As NoEx = _SQLNoExec(iNoEx)
            PolyWaitMsg = "Tentative " + _DoNoExec.ToString + " " + Ex.Name + vbCrLf
            If PoldLocal.ExecuteQuery(Ex.SQL, False, 0) <> -2 Then
                _SQLNoExec.RemoveAt(iNoEx)
                Executed += 1
            End If
        Next
        If Executed > 0 Then NoExecute(PoldLocal)
    End Sub

    Public Sub Synchro()
        Dim Linkserver As String
        Dim iSync As Integer
        Dim SQL As String
        ' The script run happens only when Pold's server is this machine and a link server is
        ' configured.
        If ServerIsLocal(Pold.Server) Then
            Linkserver = GetLinkServer()
            If Linkserver <> "" Then
                iSync = 0
                ' The server login uses the local user name lowercased, with the user "dbo" as
                ' "sa".
                PoldServer = New PolyData(Linkserver, Pold.Database, If(Pold.Username.ToLower = "dbo", "sa", Pold.Username.ToLower), Pold.PassWord)
                ' Becomes the prefix substituted for {SERVEUR}: server SRV1 and database Base give
                ' "[SRV1].[Base]".
                Linkserver = "[" + Linkserver + "].[" + Pold.Database + "]"
                ' A Nothing result becomes an empty table, so the loop simply does not run.
                Dim dt As DataTable = If(PoldServer.GetDataQuery("SELECT ID, SENS, SQL, FILTRE FROM Synchro_View ORDER BY SENS, ORDRE", "", False, False, False, Nothing, 30000, False, False), New DataTable)
                ShowPolyWait("Synchronisation du serveur vers le poste local")
                For Each dr As DataRow In dt.Rows
                    PolyWaitMsg = "Synchronisation " + dr("SENS") + ", script : " + dr("ID")
                    ' Computed before the increment, so the first script shows 0.
                    PolyWaitProgress = iSync / dt.Rows.Count * 100
                    iSync += 1
                    If Isnull(dr("SQL"), "") <> "" Then
                        ' Placeholders are matched ignoring case, and the script and the inserted
                        ' FILTRE value keep their case. Line ends
                        ' become a lone CR.
                        SQL = Regex.Replace(Regex.Replace(dr("SQL").ToString, "\{SERVEUR\}", Function(m) Linkserver, RegexOptions.IgnoreCase), "\{FILTRE\}", Function(m) Isnull(dr("FILTRE"), "").ToString, RegexOptions.IgnoreCase).Replace(vbCrLf, Chr(13)).Replace(vbLf, Chr(13))
                        ' The added terminator lets the splitting loop pick up the script's final
                        ' batch.
                        SQL += Chr(13) + "GO" + Chr(13)
                        SQL = GetGoodSQL(SQL)
                        ' Same splitting as in CreateTables but with CR separators; skipping 4
                        ' characters passes CR and "GO", and Trim removes the CR that remains.
                        While SQL.IndexOf(Chr(13) + "GO" + Chr(13)) > 0
                            Query = SQL.Substring(0, SQL.IndexOf(Chr(13) + "GO" + Chr(13))).Trim
                            If Query <> "" Then
                                ' Each failed batch is logged through Pold into the linked
                                ' server's SYS_JOURNAL_EVT, with its text and Pold.LastError, and
                                ' the loop then carries on with the next batch.
                                If Pold.ExecuteQuery(Query, False, 0) = -2 Then
                                    Pold.ExecuteQuery("INSERT " + Linkserver + ".dbo.SYS_JOURNAL_EVT (NOM_CHAMP, ANCIENNE_VALEUR, NOUVELLE_VALEUR, CREATEUR) 
                                               SELECT 'Erreur Synchro','" + Query.Replace("'", "''") + "','" + Pold.LastError.Replace("'", "''") + "','" + Replace(Pold.Username, "'", "''") + "'", False, 0)
                                End If
                            End If
                            SQL = SQL.Substring(SQL.IndexOf(Chr(13) + "GO" + Chr(13)) + 4)
                        End While
                    End If
                Next
                ShowPolyWaitMsg = False
                ' Colours, menu and configuration are reloaded so that synchronised settings take
                ' effect; the menu call is skipped when Pols is Nothing.
                LoadColor()
                Pols?.LoadMenuAndConfig()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaves CR as the only line separator and ends each kept line with CR. Lines beginning "--"
    ''' in their first column are dropped, while indented comments and comments after code are kept.
    ''' </summary>
    Private Function GetGoodSQL(SQL As String) As String
        SQL = SQL.Replace(vbLf, "").Replace(vbCrLf, "")
        Dim NewSQL As String = ""
        For Each Line As String In SQL.Split(Chr(13))
            If Line.StartsWith("--") = False Then
                ' A line that is the word GO, alone or followed by more text, becomes a bare GO, so "GO 5" is reduced to "GO".
                If Regex.IsMatch(Line, "^GO(\s|$)", RegexOptions.IgnoreCase) Then Line = "GO"
                NewSQL += Line + Chr(13)
            End If
        Next
        Return NewSQL

    End Function
    Public Function GetLinkServer() As String
        ' Returns "" when the Disconnect parameter is absent or null, and Synchro then does
        ' nothing.
        Return Isnull(Pold.GetDataScalar("SELECT VALEUR FROM SYS_PARAMETRE WHERE SYS_PARAMETRE = 'Disconnect'", False, False, 30000), "")
    End Function
End Module
