Imports SQPZFunctions.Appli

' PolyData over the SQL Server stand-in, each test on a fresh server folder.
<Collection("Database")>
Public Class PolyDataTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own TestDatabase, and
    ''' Dispose tears it down after that test.
    ''' </summary>
    Private ReadOnly Db As New TestDatabase
    Private ReadOnly Pd As PolyData = Db.Pd

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
    End Sub

    <Fact>
    Public Sub Update_DataBase_CreatesWhatStartUpReads()
        ' Logging in as sa maps to the database user dbo.
        Assert.Equal("dbo", Pd.Username)
        ' On a fresh database the menu function lists only the General menu, whose XML holds an
        ' empty polymenus element.
        Assert.Equal("General", Pd.GetDataScalar("SELECT dbo.Sys_GetMenus(NULL)", False, False, 30000))
        Dim Colors As DataTable = Pd.GetDataQuery("SELECT * FROM SYS_COULEUR WHERE UTILISATEUR = USER", "", False, False, True, Nothing, 30000, False, False)
        Assert.Equal(1, Colors.Rows.Count)
        Assert.True(Colors.Columns.Contains("HeaderColor1"))
        Assert.Equal("<polymenus></polymenus>", Pd.GetDataScalar("SELECT XML FROM POLYMENU3 WHERE ID = 'General'"))
        ' -2 is ExecuteQuery's failure value (see the failing DELETE further down), so these only
        ' check that the start-up procedures exist and run.
        Assert.NotEqual(-2, Pd.ExecuteQuery("EXEC AutoStart"))
        Assert.NotEqual(-2, Pd.ExecuteQuery("EXEC Specif_Validation_Configuration '12'", False, 0))
    End Sub

    <Fact>
    Public Sub GetDataQuery_GivesTableNameKeyAndIdentity()
        ' With the table name and schema loading, the empty result still carries the table name,
        ' its primary key and the identity column as AutoIncrement.
        Dim Dt As DataTable = Pd.GetDataQuery("SELECT * FROM POLYCONFIG3", "POLYCONFIG3", False, True)
        Assert.Equal("POLYCONFIG3", Dt.TableName)
        Assert.Equal(0, Dt.Rows.Count)
        Assert.Equal("ID", Dt.PrimaryKey.Single.ColumnName)
        Assert.True(Dt.Columns("ID").AutoIncrement)
        Assert.Equal(1, Pd.GetDataQuery("SELECT * FROM POLYMENU3", LoadSchema:=True).Rows.Count)
    End Sub

    <Fact>
    Public Sub SaveDataRow_InsertsUpdatesAndDeletes()
        Dim Unread As String = "SELECT COUNT(*) FROM MESSAGE WHERE UTILISATEUR = USER AND ISNULL(VALIDE,0) = 0"
        Dim Dt As DataTable = Pd.GetDataQuery("SELECT ID, UTILISATEUR, MESSAGE, VALIDE, CREATEUR FROM MESSAGE", "MESSAGE")
        ' ID is left Nothing for the identity column; after the save the server-assigned ID and
        ' the CREATEUR it filled in are read back into the row, which is reported as DataChanged.
        Dim Dr As DataRow = Dt.Rows.Add(Nothing, "dbo", "MSG:Bonjour")
        Assert.Equal(PolyData.SaveResponse.DataChanged, Pd.SaveDataRow(Dr, False, ""))
        Assert.True(CInt(Dr("ID")) > 0)
        Assert.Equal("dbo", Dr("CREATEUR"))
        Assert.Equal(1, CInt(Pd.GetDataScalar(Unread, False, False, 30000)))
        Dr("VALIDE") = True
        ' The update changes nothing server-side that needs reading back, so the result is a plain
        ' Save.
        Assert.Equal(PolyData.SaveResponse.Save, Pd.SaveDataRow(Dr, True, "VALIDE"))
        Assert.Equal(0, CInt(Pd.GetDataScalar(Unread)))
        Dr.Delete()
        Assert.Equal(PolyData.SaveResponse.Save, Pd.SaveDataRow(Dr))
        ' Once the only message is deleted, the scalar query returns Nothing.
        Assert.Null(Pd.GetDataScalar("SELECT ID FROM MESSAGE"))
    End Sub

    <Fact>
    Public Sub GetParameter_FallsBackToDefault()
        ' A missing parameter and a parameter with an empty value both fall back to the default;
        ' only a non-empty value replaces it.
        Assert.Equal("Smtp", Pd.GetParameter("Messagerie par défaut", "Smtp"))
        Pd.ExecuteQuery("INSERT SYS_PARAMETRE(SYS_PARAMETRE, VALEUR) SELECT 'Messagerie par défaut', ''")
        Assert.Equal("Smtp", Pd.GetParameter("Messagerie par défaut", "Smtp"))
        Pd.ExecuteQuery("UPDATE SYS_PARAMETRE SET VALEUR = 'Outlook'")
        Assert.Equal("Outlook", Pd.GetParameter("Messagerie par défaut", "Smtp"))
    End Sub

    <Fact>
    Public Sub Config_IsPerUser()
        ' The second call overwrites the first rather than adding a row (the Single below proves
        ' it), and the integer 5 and the string "6" are both accepted.
        Pd.SetConfig("FilterɎ12Ɏmes filtres", 5)
        Pd.SetConfig("FilterɎ12Ɏmes filtres", "6")
        Assert.Equal("6", Pd.GetConfig("FilterɎ12Ɏmes filtres"))
        ' The key is split on 'Ɏ', and its third part is the title "mes filtres".
        Dim Dt As DataTable = Pd.GetDataQuery("SELECT *, dbo.SPLIT(PARAMETRE, 'Ɏ', 3) TITLE FROM POLYCONFIG3 WHERE UTILISATEUR = USER AND PARAMETRE LIKE 'FilterɎ12Ɏ%'", "POLYCONFIG3")
        Assert.Equal("mes filtres", Dt.Rows.Cast(Of DataRow).Single()("TITLE"))
        Assert.Equal("6", Pd.GetDataScalar("SELECT dbo.getconfig('FilterɎ12Ɏmes filtres')"))
        Pd.ExecuteQuery("CREATE LOGIN [jdupont] WITH PASSWORD = 'Mdp1', DEFAULT_DATABASE=[SQPX_TEST], CHECK_EXPIRATION=OFF, CHECK_POLICY=OFF", True)
        Pd.ExecuteQuery("CREATE USER [jdupont] FOR LOGIN [jdupont]", True)
        ' A second login with its own database user reads the same key as Nothing, which shows
        ' that configuration is stored per user.
        Dim User As New PolyData("127.0.0.1", "SQPX_TEST", "jdupont", "Mdp1", False)
        Assert.Equal("jdupont", User.Username)
        Assert.Null(User.GetConfig("FilterɎ12Ɏmes filtres"))
    End Sub

    <Fact>
    Public Sub Login_RefusedLeavesNoUser()
        Dim Pd2 As New PolyData("127.0.0.1", "SQPX_TEST", "sa", "Mauvais", False)
        ' A refused login does not throw; it leaves Username empty and puts the reason in
        ' LastError.
        Assert.Equal("", Pd2.Username)
        Assert.NotEqual("", Pd2.LastError)
    End Sub

    <Fact>
    Public Sub Reconnect_WithTheKeptPassword()
        ' PassWord keeps the password of the first login, so it can be reused to open a second
        ' connection.
        Assert.Equal("dbo", New PolyData(Pd.Server, Pd.Database, "sa", Pd.PassWord, False).Username)
    End Sub

    <Fact>
    Public Sub Notification_ALoneNewMessageAfterTheFirst()
        Dim Delivered As New Threading.SemaphoreSlim(0)
        ' The handler marks every message as read and then signals, so each notification is
        ' counted once and an already read message cannot raise another.
        AddHandler Pd.SqlNotification, Sub()
                                           Pd.ExecuteQuery("UPDATE MESSAGE SET VALIDE = 1")
                                           Delivered.Release()
                                       End Sub
        Pd.ExecuteQuery("INSERT MESSAGE(UTILISATEUR, MESSAGE) SELECT 'dbo', 'MSG:Un'")
        Pd.StartNotification()
        ' The private NotificationTimer is read by reflection so the test can force an immediate
        ' tick instead of waiting 30 seconds for the next one.
        Dim Tick As Threading.Timer = GetType(PolyData).GetField("NotificationTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Pd)
        Try
            ' The message inserted before StartNotification gives the first notification.
            Assert.True(Delivered.Wait(10000))
            Threading.Thread.Sleep(500)
            Pd.ExecuteQuery("INSERT MESSAGE(UTILISATEUR, MESSAGE) SELECT 'dbo', 'MSG:Deux'")
            ' Due time 0 runs the check at once for the new message; the 30000 period keeps the
            ' timer from firing again during the wait.
            Tick.Change(0, 30000)
            Assert.True(Delivered.Wait(5000))
        Finally
            ' Disposing the timer stops further ticks on this connection after the test.
            Tick.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub FailingStatement_RaisesWarningUnlessNoMessage()
        Dim Warnings As New List(Of PolyDataWarning)
        AddHandler Pd.Warning, Sub(s, e) Warnings.Add(e)
        ' With these arguments a failing query returns Nothing and raises no Warning, and the
        ' query on MESSAGE returns Nothing as well.
        Assert.Null(Pd.GetDataQuery("SELECT * FROM TABLE_ABSENTE", "", False, False, True, Nothing, 30000, False, False))
        Assert.Null(Pd.GetDataQuery("SELECT * FROM MESSAGE", "", False, False, True, Nothing, 30000, False, False))
        Assert.Empty(Warnings)
        ' With the default arguments the same failure raises one Warning that carries the failing
        ' SQL.
        Assert.Null(Pd.GetDataQuery("SELECT * FROM TABLE_ABSENTE"))
        Assert.Equal("SELECT * FROM TABLE_ABSENTE", Warnings.Single.Query)
        ' ExecuteQuery with False as its second argument returns -2 and adds no Warning, so the
        ' count stays at one.
        Assert.Equal(-2, Pd.ExecuteQuery("DELETE TABLE_ABSENTE", False, 0))
        Assert.Single(Warnings)
        ' True as the third argument makes the SqlException reach the caller instead of being
        ' turned into a return value.
        Assert.Throws(Of Microsoft.Data.SqlClient.SqlException)(Function() Pd.GetDataScalar("SELECT X FROM TABLE_ABSENTE", False, True, 30000))
    End Sub

    <Fact>
    Public Sub TSqlOfTheProgram_Runs()
        ' The text is split into batches on the GO lines, and the result here is 2 for two batches
        ' that each insert one row.
        Assert.Equal(2, Pd.ExecuteQueries("INSERT POLYMENU3(ID, XML) SELECT 'Ventes','<polymenus></polymenus>'" & vbCrLf & "GO" & vbCrLf &
                                          "INSERT POLYMORPHE3(ID, XML) SELECT N'Ventes_Liste', '<polymorphe/>'"))
        Pd.ExecuteQuery("INSERT POLYMENU3(ID, XML) SELECT 'Ventes_Liste', NULL")
        ' Ventes_Liste has NULL XML and is absent from the result, which lists General first and
        ' then Ventes.
        Assert.Equal("General|Ventes", Pd.GetDataScalar("SELECT dbo.Sys_GetMenus(NULL)"))
        ' Ordering by 'AAAAAA' for General puts it ahead of every other ID.
        Assert.Equal("General", Pd.GetDataQuery("SELECT TOP 1 [ID] FROM POLYMENU3 ORDER BY IIF(ID = 'General', 'AAAAAA', ID)").Rows(0)(0))
        Pd.ExecuteQuery("INSERT SYS_COULEUR(ID, UTILISATEUR, HeaderColor1) SELECT NEWID(), 'jdupont', HeaderColor1 FROM SYS_COULEUR WHERE UTILISATEUR = 'dbo'")
        Assert.Equal(2, CInt(Pd.GetDataScalar("SELECT COUNT(*) FROM SYS_COULEUR")))
        Pd.ExecuteQuery("INSERT TIERS(TIERS, DESIGNATION, TYPE, UTILISATEUR_SEQUOIA) SELECT 'JD', 'jdupont', 'Personnel', 1")
        Pd.ExecuteQuery("INSERT ADRESSE(LIEN) SELECT ID FROM TIERS WHERE TIERS = 'JD'")
        Pd.ExecuteQuery("UPDATE A SET A.E_MAIL = T.DESIGNATION + '@exemple.fr' FROM TIERS T INNER JOIN ADRESSE A ON T.ID = A.LIEN WHERE T.TIERS = 'JD'")
        Assert.Equal("jdupont@exemple.fr", Pd.GetDataScalar("SELECT E_MAIL FROM ADRESSE"))
        Pd.ExecuteQuery("INSERT NOMENCLATURE(ARTICLE, COMPOSANT, SOUS_ORDRE) SELECT 'A', 'B', 1")
        Pd.ExecuteQuery("UPDATE NOMENCLATURE SET SOUS_ORDRE += 2 WHERE ARTICLE = 'A'")
        Assert.Equal("3", Pd.GetDataScalar("SELECT CONVERT(NVarchar(50), SOUS_ORDRE) FROM NOMENCLATURE"))
        ' The tiers for the dbo login comes back upper-cased as "DBO".
        Assert.Equal("DBO", Pd.GetDataScalar("SELECT dbo.GetTiersByUserName()"))
        ' The return value is the number of rows affected, 1 here.
        Assert.Equal(1, Pd.ExecuteQuery("DELETE POLYMENU3 WHERE ID = 'Ventes'"))
        ' A word with no translation comes back unchanged.
        Assert.Equal("Mot", Pd.GetDataScalar("SELECT dbo.TRAD('Mot','EN')"))
        Assert.Equal(Now.Year, Pd.GetDate.Year)
    End Sub

    <Fact>
    Public Sub CopyPoly_PastesUnderANewIdWithParameters()
        ' @p0 and @p1 are bound in array order, so the apostrophe in the ID needs no escaping.
        Pd.ExecuteQuery("INSERT POLYMORPHE3(ID, XML) SELECT @p0, @p1", False, 0, {"L'article", "<polymorphe/>"})
        Dim Copy As String = App.GetCopyPoly("Polymorphe", "L'article", False, Nothing)
        ' Pasting the copied text stores it under the original ID plus "_COPIE" and returns that
        ' new ID.
        Assert.Equal("L'article_COPIE", App.UpdatePolys("Polymorphe", Copy, False))
        Assert.Equal("<polymorphe/>", Pd.GetDataScalar("SELECT XML FROM POLYMORPHE3 WHERE ID = @p0", Parameters:={"L'article_COPIE"}))
    End Sub

    <Fact>
    Public Sub CopyBaseSQL_CopiesTheRows()
        Pd.ExecuteQuery("INSERT MESSAGE(UTILISATEUR, MESSAGE) VALUES ('dbo', 'Bonjour')")
        ' The copy goes to a database named after the source with a _COPIE suffix, and the rows
        ' come with it, as the read through a new connection shows.
        Assert.Equal("La base SQPX_TEST a été copiée dans SQPX_TEST_COPIE.", General.CopyBaseSQL(Pd.Server, Pd.Database, Pd.PassWord))
        Assert.Equal("Bonjour", New PolyData(Pd.Server, "SQPX_TEST_COPIE", "sa", Pd.PassWord, False).GetDataScalar("SELECT MESSAGE FROM MESSAGE"))
    End Sub
End Class
