Imports System.Xml
Imports Sequoia_PX_NET

<Collection("Database")>
Public Class ReportTests
    Implements IDisposable

    Private ReadOnly Db As New TestDatabase

    Private Const ReportXml As String = "<polyreport><params isnewdim=""true""><sql>SELECT CLIENT, MONTANT FROM VENTE</sql><printersetting><page width=""210"" height=""297"" /><marge left=""10"" right=""10"" top=""10"" bottom=""10"" /></printersetting></params>" &
        "<pageheader height=""10""><cell left=""0"" top=""0"" width=""50"" height=""5"">Ventes</cell></pageheader>" &
        "<group fieldname=""CLIENT""><headers><header height=""8""><cell left=""0"" top=""0"" width=""50"" height=""5"">{CLIENT}</cell></header></headers>" &
        "<details><detail height=""60""><cell left=""10"" top=""0"" width=""30"" height=""5"">{MONTANT}</cell></detail></details>" &
        "<footers><footer height=""8""><cell left=""10"" top=""0"" width=""30"" height=""5"">=sum({MONTANT})</cell></footer></footers></group>" &
        "<pagefooter height=""10""><cell left=""0"" top=""0"" width=""50"" height=""5"">{pagenumber}</cell></pagefooter></polyreport>"

    Public Sub New()
        Db.Pd.ExecuteQuery("CREATE TABLE VENTE (CLIENT VARCHAR(20), MONTANT DECIMAL(10,2))", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO VENTE VALUES ('A', 10), ('A', 15), ('A', 20), ('B', 7), ('B', 3)", False, 0)
        Db.Pd.ExecuteQuery("INSERT INTO POLYREPORT (ID, XML) VALUES ('R1', '" & ReportXml.Replace("'", "''") & "')", False, 0)
        GlobalFunctions.Pold = Db.Pd
        ' The program's culture (Samarkand): the user's, with "." as decimal separator.
        Dim Ci As New Globalization.CultureInfo("fr-FR")
        Ci.NumberFormat.NumberDecimalSeparator = "."
        Threading.Thread.CurrentThread.CurrentCulture = Ci
        ' The main window's status labels and Polymorphes.
        GlobalFunctions.StInfos = New Windows.Forms.ToolStripStatusLabel
        GlobalFunctions.StOperations = New Windows.Forms.ToolStripStatusLabel
        If Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        GlobalFunctions.Pold = Nothing
        Db.Dispose()
    End Sub

    Private Function Values(B As PolyReportBuild) As List(Of String)
        Return B.Dt.Rows.Cast(Of DataRow).Select(Function(r) r("PAGE").ToString & ":" & CType(r("ELT"), XmlElement).ParentNode.Name & ":" & r("VALUE").ToString).ToList
    End Function

    <Fact>
    Public Sub PreviewLaysOutGroupsTotalsAndPages()
        Dim B As New PolyReportBuild(Nothing, "R1", Nothing, "1=1", False)
        Dim V = Values(B)
        Assert.Equal("1:pageheader:Ventes|1:header:A|1:detail:10.00|1:detail:15.00|1:detail:20.00|1:footer:45|1:header:B|1:detail:7.00|1:pagefooter:1|" &
                     "2:pageheader:Ventes|2:detail:3.00|2:footer:10|2:pagefooter:2", String.Join("|", V))
    End Sub
End Class
