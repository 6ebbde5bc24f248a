Imports SQPZFunctions.Appli
Imports Sequoia_PX_NET

' The SQL editor (PolyQuery, PolyQueryEditor2, PolyQueryProperty, ActionQuery) on the SQL Server stand-in.
<Collection("Database")>
Public Class QueryEditorTests
    Implements IDisposable

    Private ReadOnly Db As New TestDatabase
    Private ReadOnly Pd As PolyData = Db.Pd

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Dispose()
    End Sub

    Private Function Rows(SQL As String) As DataTable
        Dim Dt As DataTable = Pd.GetDataQuery(SQL, "", False, False, False, Nothing, 30000, False, False)
        Assert.True(Dt IsNot Nothing, Pd.LastError & " : " & SQL)
        Return Dt
    End Function

    Private Sub Exec(SQL As String)
        Assert.True(Pd.ExecuteQuery(SQL, False, 0) <> -2, Pd.LastError & " : " & SQL)
    End Sub

    <Fact>
    Public Sub CatalogQueries_RunOnTheServer()
        Exec("CREATE TABLE SPECIF_T([ID] Int IDENTITY (1,1) NOT NULL, [CODE] Nvarchar(50) NULL, CONSTRAINT [PK_SPECIF_T] PRIMARY KEY CLUSTERED (ID) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]")
        Pd.ExecuteQuery("ALTER TABLE [SPECIF_T] DROP CONSTRAINT [SPECIF_T_CODE]")
        Exec("ALTER TABLE [SPECIF_T] ADD CONSTRAINT [SPECIF_T_CODE] DEFAULT ('A') FOR [CODE]")
        Exec("INSERT SPECIF_T(CODE) SELECT 'B' INSERT SPECIF_T DEFAULT VALUES")
        Exec("CREATE VIEW V_SPECIF_T AS SELECT CODE FROM SPECIF_T")
        Assert.Equal("u", Rows("SELECT REPLACE(LOWER(xtype),' ',''), id FROM SysObjects WHERE name ='SPECIF_T'").Rows(0)(0))
        Assert.Equal("U ", Rows("SELECT xtype, id FROM SysObjects WHERE name ='SPECIF_T'").Rows(0)(0))
        Assert.Equal(1, Rows("SELECT NAME FROM dbo.sysobjects WHERE XTYPE  = 'V' AND Category = 0 ORDER BY 1").Rows.Count)
        Assert.Equal(1, Rows("SELECT S.NAME, S.ID FROM SYSINDEXES S INNER JOIN SYSOBJECTS O ON S.ID = O.ID WHERE O.TYPE = 'U' AND S.ROWS > 0 AND O.NAME = 'SPECIF_T'").Rows.Count)
        Dim Id As Integer = CInt(Pd.GetDataScalar("SELECT ID FROM dbo.sysobjects WHERE NAME = 'V_SPECIF_T'", False, False, 30000))
        Assert.Contains("CREATE VIEW", CStr(Rows("SELECT DEFINITION FROM sys.sql_modules WHERE OBJECT_ID = " & Id).Rows(0)(0)))
        Assert.Contains("CREATE VIEW", CStr(Rows("SELECT TEXT FROM dbo.syscomments WHERE ID = " & Id & " ORDER BY colid").Rows(0)(0)))
        Dim Tables As DataTable = Rows(GlobalFunctions.SQL_GetTable(False, True))
        Assert.Equal(2L, CLng(Tables.Select("NAME = 'SPECIF_T'")(0)("NBL")))
        Assert.Contains(Tables.Rows.Cast(Of DataRow), Function(R) R("NAME") = "V_SPECIF_T")
        Dim Cols As DataTable = Rows(GlobalFunctions.SQL_GetColumn("SPECIF_T"))
        Assert.Equal("nvarchar(50)", Cols.Rows(1)("DATA_TYPE").ToString.ToLower)
        Assert.Contains("'A'", Cols.Rows(1)("COLUMN_DEFAULT").ToString)
        Assert.Equal("V_SPECIF_T", Rows("SELECT TABLE_NAME, IIF(TABLE_TYPE = 'BASE TABLE', 0, 1) __IMG FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE '%SPECIF_T' UNION SELECT 'NewValue', 999 ORDER BY 2,1").Rows(1)(0))
        Assert.Equal("@MOT", Rows("SELECT PARAMETER_NAME FROM INFORMATION_SCHEMA.PARAMETERS WHERE SPECIFIC_NAME = 'QueryGetDepedency' AND ISNULL(PARAMETER_NAME,'') <> ''").Rows(0)(0))
        Dim Dep As DataTable = Rows("EXEC QueryGetDepedency 'SPECIF_T'")
        Assert.Equal("SQL Server", Dep.Rows(0)("Type"))
        Assert.Equal(Id, CInt(Dep.Rows(0)("__ID")))
        Assert.Equal("V_SPECIF_T", Dep.Rows(0)("name"))
        Exec("EXEC Sys_Optimisation 'SPECIF_T'")
        Exec("ALTER TABLE [SPECIF_T] DROP CONSTRAINT [SPECIF_T_CODE]")
        Exec("ALTER TABLE SPECIF_T ALTER COLUMN [CODE] Nvarchar(255) NOT NULL")
    End Sub
End Class
