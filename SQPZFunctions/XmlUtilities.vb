Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' Helpers that move DataTable rows to and from the layout written by DataTable.WriteXml, and turn
''' XML nodes into strings and back.
''' </summary>
Public Module XmlUtilities

    ''' <summary>
    ''' Ajoute à Dt une ligne par élément du DocumentElement trouvé dans Node (Node lui-même ou son enfant) ; les colonnes sont lues par nom.
    ''' </summary>
    Public Sub FillDataTableWithXml(Node As XmlNode, Dt As DataTable)
        If Node Is Nothing OrElse Dt Is Nothing Then Return
        ' The rows are looked for under Node when Node is itself named DocumentElement, then under
        ' a DocumentElement child, and otherwise directly under Node; a menuvisibility element
        ' holding <DocumentElement><row>… therefore yields the row elements of its inner
        ' DocumentElement.
        Dim Root As XmlNode = If(Node.Name = "DocumentElement", Node, If(Node.SelectSingleNode("DocumentElement"), Node))
        For Each Xr As XmlNode In Root.ChildNodes
            ' Text and comment nodes are skipped, and so is the inline xs:schema that WriteXml
            ' emits in WriteSchema mode; LocalName ignores its prefix.
            If Xr.NodeType <> XmlNodeType.Element OrElse Xr.LocalName = "schema" Then Continue For
            Dim Dr As DataRow = Dt.NewRow
            For Each Xc As XmlNode In Xr.ChildNodes
                If Xc.NodeType <> XmlNodeType.Element Then Continue For
                ' DecodeName reverses the _xHHHH_ escaping applied to column names that are not
                ' valid XML names, so MY_x0020_COL finds the column "MY COL" again.
                Dim Name As String = XmlConvert.DecodeName(Xc.LocalName)
                ' Elements without a matching column are ignored, and columns without an element
                ' keep their default value.
                If Not Dt.Columns.Contains(Name) Then Continue For
                ' A value that cannot be converted leaves that column at its default, and the row
                ' is still added.
                Try
                    Dr(Name) = GetValueFromXmlText(Xc.InnerText, Dt.Columns(Name).DataType)
                Catch ex As Exception
                End Try
            Next
            ' Rows.Add is outside the Try, so a constraint violation such as a null in a non-null
            ' column stops the loop with an exception.
            Dt.Rows.Add(Dr)
        Next
    End Sub

    Private Function GetValueFromXmlText(Text As String, T As Type) As Object
        ' String and Object columns get the raw text, so an empty element gives "" rather than
        ' DBNull.
        If T Is GetType(String) OrElse T Is GetType(Object) Then Return Text
        ' For every other type an empty element means null.
        If Text = "" Then Return DBNull.Value
        If T Is GetType(Byte()) Then Return Convert.FromBase64String(Text)
        ' XmlConvert accepts only lower-case true/false or 1/0, so "True" is lowered first.
        If T Is GetType(Boolean) Then Return XmlConvert.ToBoolean(Text.ToLower)
        ' RoundtripKind keeps the kind as written: "Z" gives Utc, and a value without a zone gives
        ' Unspecified.
        If T Is GetType(Date) Then Return XmlConvert.ToDateTime(Text, XmlDateTimeSerializationMode.RoundtripKind)
        If T Is GetType(Guid) Then Return New Guid(Text)
        ' TimeSpan values are in xs:duration form, e.g. "PT1H30M".
        If T Is GetType(TimeSpan) Then Return XmlConvert.ToTimeSpan(Text)
        ' The invariant culture makes "1.5" parse the same on any machine culture.
        Return Convert.ChangeType(Text, T, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' La table au format de DataTable.WriteXml : &lt;DocumentElement&gt;&lt;TableName&gt;&lt;COL&gt;…, avec le schéma si WithSchema.
    ''' </summary>
    Public Function GetDatatableToXml(Dt As DataTable, WithSchema As Boolean) As XmlElement
        Dim T As DataTable = Dt
        ' WriteXml refuses a table with no name, so a renamed copy is written, which leaves the
        ' caller's table untouched.
        If String.IsNullOrEmpty(Dt.TableName) Then
            T = Dt.Copy
            T.TableName = "Table"
        End If
        Dim Sw As New StringWriter
        ' With WriteSchema the schema comes first inside DocumentElement, and FillDataTableWithXml
        ' skips it when reading back.
        T.WriteXml(Sw, If(WithSchema, XmlWriteMode.WriteSchema, XmlWriteMode.IgnoreSchema))
        Dim Doc As New XmlDocument
        ' The element belongs to this new XmlDocument, so it must be imported before it can be
        ' placed in another document.
        Doc.LoadXml(Sw.ToString)
        Return Doc.DocumentElement
    End Function

    ''' <summary>
    ''' Rend le texte d'un InnerXml sans ses entités (&amp;lt; &amp;gt; &amp;amp; …), pour exécuter le SQL rangé en XML.
    ''' </summary>
    Public Function GetValidXml(Text As String) As String
        If Text Is Nothing Then Return ""
        ' &amp; is replaced last so that "&amp;lt;" ends as the literal text "&lt;" and not "<";
        ' numeric entities are left as they are.
        Return Text.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&apos;", "'").Replace("&amp;", "&")
    End Function

    Public Function GetXElementFromString(Xml As String) As XElement
        Return XElement.Parse(Xml)
    End Function

    Public Function GetXmlFormatToString(Node As XmlNode) As String
        If Node Is Nothing Then Return ""
        Dim Sb As New StringBuilder
        ' Fragment conformance lets any node be written without a document around it, indented by
        ' two spaces and with no declaration.
        Using W As XmlWriter = XmlWriter.Create(Sb, New XmlWriterSettings With {.Indent = True, .IndentChars = "  ", .OmitXmlDeclaration = True, .ConformanceLevel = ConformanceLevel.Fragment})
            Node.WriteTo(W)
        End Using
        Return Sb.ToString
    End Function

    ''' <summary>
    ''' Exécute SQL et écrit le résultat dans un fichier XML (racine RootName, lignes RowName), puis l'ouvre si OpenFile.
    ''' </summary>
    Public Sub SaveDataTableToXml(SQL As String, FileName As String, WithSchema As Boolean, OpenFile As Boolean, RootName As String, RowName As String)
        Dim Dt As DataTable = General.Pold.GetDataQuery(SQL)
        ' When the query returns no table, no file is written or opened.
        If Dt Is Nothing Then Return
        ' EncodeLocalName escapes names that are invalid in XML, e.g. "Ligne 1" becomes
        ' "Ligne_x0020_1".
        Dt.TableName = XmlConvert.EncodeLocalName(If(String.IsNullOrEmpty(RowName), "Row", RowName))
        ' The DataSet name becomes the root element of the file.
        Dim Ds As New DataSet(XmlConvert.EncodeLocalName(If(String.IsNullOrEmpty(RootName), "DocumentElement", RootName)))
        Ds.Tables.Add(Dt)
        Ds.WriteXml(FileName, If(WithSchema, XmlWriteMode.WriteSchema, XmlWriteMode.IgnoreSchema))
        ' The file is opened only after the write has succeeded.
        If OpenFile Then General.FollowHyperlink(FileName)
    End Sub

End Module
