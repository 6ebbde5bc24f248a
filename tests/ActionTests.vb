Imports Sequoia_PX_NET
Imports System.Reflection
Imports System.Xml
Imports SQPZFunctions.Appli

<Collection("Database")>
Public Class ActionTests
    Implements IClassFixture(Of TestDatabase)

    Private ReadOnly Db As TestDatabase

    Public Sub New(Db As TestDatabase)
        Me.Db = Db
        GlobalFunctions.Pold = Db.Pd
        Environment.SetEnvironmentVariable("OUTLOOK_STUB_FOLDER", IO.Path.Combine(Db.Folder, "outlook"))
    End Sub

    Private Shared Function ActionRow(Action As String) As DataRow
        Dim Dt As DataTable = TablesDefinition.GetActionListDatatable
        Return Dt.Rows.Add(Guid.NewGuid.ToString, Action)
    End Function

    ' Runs the private save of an action editor, as its grid's ValueValidate does.
    Private Shared Sub Save(Editor As Object)
        Editor.GetType.GetMethod("SaveDr", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Editor, Nothing)
    End Sub

    ' Runs the action list of one step through the program's menu pipeline.
    Private Shared Function Run(Dr As DataRow) As Polymorphes
        Dim Doc As New XmlDocument
        Doc.LoadXml("<menu action=""test""><actionlist/></menu>")
        Doc.DocumentElement.FirstChild.AppendChild(Doc.ImportNode(XmlUtilities.GetDatatableToXml(Dr.Table, False), True))
        If GlobalFunctions.Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
        GlobalFunctions.Pols.Action(Doc.DocumentElement, "")
        Return GlobalFunctions.Pols
    End Function

    <Fact>
    Public Sub QueryActionWritesTheResultToAFile()
        Dim F As String = IO.Path.Combine(Db.Folder, "requete.txt")
        Dim Dr As DataRow = ActionRow("Requête")
        Dim Ed As New ActionQuery
        Ed.LoadData(Dr, Nothing)
        Ed.Pg.CurrentDr("SQL") = "SELECT 'A1' CODE, 3 QTE UNION ALL SELECT 'B2', 4"
        Ed.Pg.CurrentDr("TYPE") = "Fichier texte"
        Ed.Pg.CurrentDr("FILENAME") = F
        Ed.Pg.CurrentDr("FILE_HEADER") = True
        Ed.Pg.CurrentDr("FILE_SEPARATOR") = ";"
        Save(Ed)
        Run(Dr)
        Assert.Equal({"CODE;QTE", "A1;3", "B2;4"}, IO.File.ReadAllLines(F))
    End Sub

    <Fact>
    Public Sub StandardFunctionLoadsXmlIntoATable()
        Dim Dr As DataRow = ActionRow("Fonction Standard")
        Dr("PARAMETERS") = "XmlToTable¥x¶String¶<r><l><CODE>A1</CODE></l><l><CODE>B2</CODE></l></r>¦TableName¶String¶IMPORT_TEST"
        Dim Ed As New ActionStandardFunction
        Ed.LoadData(Dr, Nothing)
        Save(Ed)
        Assert.StartsWith("XmlToTable¥", Dr("PARAMETERS"))
        Run(Dr)
        Assert.Equal(2, CInt(Db.Pd.GetDataScalar("SELECT COUNT(*) FROM IMPORT_TEST WHERE CODE IN ('A1','B2')")))
    End Sub

    <Fact>
    Public Sub CustomFunctionIsRaisedWithItsName()
        Dim Dr As DataRow = ActionRow("Fonction Personnalisée")
        Dim Ed As New ActionPerso
        Ed.LoadData(Dr, Nothing)
        Ed.Txt_Name.Text = "CalculPrix"
        Save(Ed)
        Dim Got As String = Nothing
        If GlobalFunctions.Pols Is Nothing Then GlobalFunctions.Pols = New Polymorphes
        Dim H As Polymorphes.ExecPersoFunctionEventHandler = Sub(N) Got = N
        AddHandler GlobalFunctions.Pols.ExecPersoFunction, H
        Run(Dr)
        RemoveHandler GlobalFunctions.Pols.ExecPersoFunction, H
        Assert.Equal("CalculPrix", Got)
    End Sub

    <Fact>
    Public Sub FieldIsAddedToTheChosenTable()
        Db.Pd.ExecuteQuery("CREATE TABLE CHAMP_TEST (ID INT)")
        Dim F As New AddField("CHAMP_TEST")
        F.CbType.SelectedIndex = 1
        F.TxtFieldName.Text = "remise client"
        Dim Added As String = Nothing
        AddHandler F.CreateNewField, Sub(T, N) Added = T & "." & N
        F.Show()
        F.BtnAdd.PerformClick()
        F.Close()
        Assert.Equal("CHAMP_TEST.SPECIF_REMISE_CLIENT", Added)
        Assert.NotNull(Db.Pd.GetDataQuery("SELECT SPECIF_REMISE_CLIENT FROM CHAMP_TEST"))
    End Sub
End Class
