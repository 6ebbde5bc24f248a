Imports System.Xml
Imports SQPZFunctions.Appli

''' <summary>
''' The Database collection keeps these tests from running in parallel with the other classes of
''' that collection, which matters because they reset shared static state such as General.Pold and
''' App.Config.
''' </summary>
<Collection("Database")>
Public Class LibraryGeneralTests

    <Fact>
    Public Sub IsnullGivesDefaultOnlyForNothingAndDBNull()
        Assert.Equal("d", General.Isnull(Nothing, "d"))
        Assert.Equal("d", General.Isnull(DBNull.Value, "d"))
        ' Isnull substitutes the default only for Nothing and DBNull, so zero comes back as 0 and
        ' is not treated as empty.
        Assert.Equal(0, General.Isnull(0, "d"))
    End Sub

    <Fact>
    Public Sub CryptIsPrintableAndDecryptNeedsTheSameKey()
        Dim C As String = General.Crypt("srvÐbaseÐuserÐmot de passe", "SQPX_BASE")
        ' Every character must lie strictly between the space and code 127, so the ciphertext
        ' holds printable ASCII and no spaces.
        Assert.True(C.All(Function(x) x > " "c AndAlso x < ChrW(127)))
        Assert.Equal("srvÐbaseÐuserÐmot de passe", General.Decrypt(C, "SQPX_BASE"))
        ' A wrong key gives an empty string rather than garbled text, and so does text that was
        ' never encrypted.
        Assert.Equal("", General.Decrypt(C, "AUTRE_BASE"))
        Assert.Equal("", General.Decrypt("pas chiffré", ""))
    End Sub

    <Fact>
    Public Sub ConfigElementIsSavedAndReadBackAfterReload()
        ' This is cleared first, as in the translation test, so the result does not depend on what
        ' an earlier test left there.
        General.Pold = Nothing
        ' A 32-hex-digit GUID with no hyphens makes the root unique, so it cannot clash with
        ' existing entries or earlier runs.
        Dim Root As String = "Test_" & Guid.NewGuid.ToString("N")
        Dim Key As String = Root & "/zoom/1920x1080"
        App.SetConfigElement(Key, "1.25")
        App.SaveConfig()
        ' Dropping the in-memory document means the next read must reload it, which shows that
        ' SaveConfig persisted the value.
        App.Config = Nothing
        Assert.Equal("1.25", App.GetConfigElement(Key, "1"))
        ' A missing element returns the default as a string, so the integer -1 is read back as
        ' "-1".
        Assert.Equal("-1", App.GetConfigElement(Key & "/absent", -1))
        ' Cleanup removes the test root and saves again; it is skipped if an earlier assertion
        ' fails.
        App.Config.DocumentElement.RemoveChild(App.Config.DocumentElement.SelectSingleNode(Root))
        App.SaveConfig()
    End Sub

    <Fact>
    Public Sub TraductionWithoutDatabaseReturnsTheText()
        General.Pold = Nothing
        App.LoadTraduction()
        Assert.Equal("Propriété du document", App.Traduction("Propriété du document"))
    End Sub

    <Fact>
    Public Sub XeltLayoutsNameOnlyFieldsOfTheirTable()
        Dim Pairs As New Dictionary(Of String, DataTable) From {
            {"xAction", TablesDefinition.GetActionParams}, {"xActionList", TablesDefinition.GetActionListDatatable}, {"xIA", TablesDefinition.GetActionIA},
            {"xMail", TablesDefinition.GetMailParams}, {"xPol", TablesDefinition.GetPolymorpheParams}, {"xQuery", TablesDefinition.GetQueryParams},
            {"xPolyReportAction", TablesDefinition.GetPolyReportParams}, {"xStandardsFunctions", TablesDefinition.GetActionStandard},
            {"xXlsFusionParam", TablesDefinition.GetXlsFusionParams}, {"xXlsFusionLink", TablesDefinition.GetXlsFusionLinks},
            {"xUserList", TablesDefinition.GetMenuVisibility}, {"xUserProperty", TablesDefinition.GetUserProperty}, {"XProg", TablesDefinition.GetProgAction},
            {"xFilter", TablesDefinition.GetComplexFilter}, {"xSearch", TablesDefinition.GetFieldSearch}, {"xPolyColumns", TablesDefinition.GetColumnsProp},
            {"xPasteData", TablesDefinition.GetPasteData}, {"xPivot", TablesDefinition.GetPivot}, {"xGed", TablesDefinition.GetGED},
            {"xSendMail", TablesDefinition.GetSendMail}, {"xSendMailAttahcFiles", TablesDefinition.GetSendMailAttachFiles}, {"xTable", TablesDefinition.GetTableStructure},
            {"xPolyQuery2Par", TablesDefinition.GetPolyQuery2Parameters}, {"xGraph", TablesDefinition.GetGraph}, {"xGraphSeries", TablesDefinition.GetGraphSeries}}
        For Each P In Pairs
            Dim Layout As XmlElement = App.Xelt(P.Key).GetXmlElementFromXElement
            ' Layouts rooted at polyrows keep their cells under row/cell, and the others keep them
            ' under columns/column.
            Dim Cells As XmlNodeList = Layout.SelectNodes(If(Layout.Name = "polyrows", "row/cell", "columns/column"))
            Assert.True(Cells.Count > 0, P.Key)
            For Each C As XmlElement In Cells
                Dim F As String = C.GetAttribute("field")
                ' Only fields wrapped in braces are bound to a column, and literal fields are
                ' skipped; the message names the layout and the field.
                If F.StartsWith("{") Then Assert.True(P.Value.Columns.Contains(F.Trim("{"c, "}"c)), P.Key & " " & F)
            Next
        Next
        Assert.NotNull(App.Xelt("xPasteData").GetXmlElementFromXElement.SelectSingleNode("columns/column[@field='{PRIMARYKEY}'][1]"))
        ' Xelt returns Nothing for an unknown name instead of throwing.
        Assert.Null(App.Xelt("inconnu"))
    End Sub

    <Fact>
    Public Sub DataTableGoesToXmlAndBack()
        Dim Dt As DataTable = TablesDefinition.GetActionParams
        ' The values include XML special characters, a byte of 255 and a Boolean, to test escaping
        ' and typed conversion.
        Dt.Rows.Add("7d3c", "Titre <&>", New Byte() {1, 2, 255}, True, "Red")
        Dim Doc As New XmlDocument
        Dim Params As XmlElement = Doc.AppendChild(Doc.CreateElement("params"))
        Params.AppendChild(Doc.ImportNode(XmlUtilities.GetDatatableToXml(Dt, False), True))
        Assert.Equal("Titre <&>", Params.SelectSingleNode("DocumentElement/actionparams/TITLE").InnerText)
        Dim Back As DataTable = TablesDefinition.GetActionParams
        XmlUtilities.FillDataTableWithXml(General.GetXmlElementFromString(Doc.OuterXml), Back)
        ' The ItemArrays are compared element by element, so the byte array must come back intact.
        Assert.Equal(Dt.Rows(0).ItemArray, Back.Rows(0).ItemArray)
    End Sub

End Class
