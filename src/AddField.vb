''' <summary>
''' A form that adds a column to an existing user table. The constructor fills a table list from the
''' database and a fixed list of SQL types, and can preselect a table. Picking a type enables and
''' pre-fills the size and decimal boxes. The add button checks those values, builds an ALTER TABLE
''' statement, runs it through Pold.ExecuteQuery and raises CreateNewField when that returns -1.
''' </summary>
Public Class AddField


    Public Event CreateNewField(TableName As String, FieldName As String)
    Public Sub New(TableName As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' The list must be bound before FindString can search it.
        LoadList()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        If TableName <> "" Then
            ' FindString matches by prefix, so "CLI" selects the first table starting with it;
            ' with no match it gives -1 and nothing is selected.
            CBTable.SelectedIndex = CBTable.FindString(TableName)

        End If

    End Sub
    Private Sub LoadList()
        Dim dt As DataTable

        ' Only user tables (XTYPE 'U', Category 0) are listed, aliased VALEUR so column 0 of each
        ' row holds the name.
        dt = Pold.GetDataQuery("SELECT NAME VALEUR FROM dbo.sysobjects WHERE XTYPE = 'U' AND Category = 0 ORDER BY XTYPE, NAME", "", False, False, False, Nothing, 30000, False, False)

        CBTable.DataSource = dt
        CBTable.DisplayMember = "VALEUR"
        CBTable.DisplayMember = "VALEUR"

        ' Column 0 goes verbatim into the SQL statement; column 1 is the label shown.
        Dim dt2 As New DataTable
        dt2.Columns.Add("FORMAT")
        dt2.Columns.Add("LIBELLE")
        Dim dr As DataRow
        dr = dt2.NewRow
        dr(0) = "nvarchar"
        dr(1) = "Texte"
        dt2.Rows.Add(dr)

        dr = dt2.NewRow
        dr(0) = "decimal"
        dr(1) = "Numérique avec décimales"
        dt2.Rows.Add(dr)

        dr = dt2.NewRow
        dr(0) = "int"
        dr(1) = "Numérique Entier"
        dt2.Rows.Add(dr)

        dr = dt2.NewRow
        dr(0) = "bit"
        dr(1) = "Booleen (Oui/Non)"
        dt2.Rows.Add(dr)

        dr = dt2.NewRow
        ' The size is already part of this type, so the size box stays disabled and empty.
        dr(0) = "varbinary(Max)"
        dr(1) = "Image"
        dt2.Rows.Add(dr)

        dr = dt2.NewRow
        dr(0) = "datetime"
        dr(1) = "Date"
        dt2.Rows.Add(dr)

        dr = dt2.NewRow
        dr(0) = "uniqueidentifier"
        dr(1) = "Identifiant unique(GUID)"
        dt2.Rows.Add(dr)

        CbType.DataSource = dt2
        CbType.ValueMember = "FORMAT"
        CbType.DisplayMember = "LIBELLE"
    End Sub
    Private Sub CbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbType.SelectedIndexChanged
        ' Resetting first keeps leftover sizes from reaching the statement for types that take
        ' none.
        TxtSize.Enabled = False
        TxtDecimal.Enabled = False
        TxtSize.Text = ""
        TxtDecimal.Text = ""

        Select Case CStr(CbType.SelectedItem(0))

            Case "nvarchar"
                TxtSize.Enabled = True
                TxtSize.Text = 50

            Case "decimal"
                TxtSize.Enabled = True
                TxtSize.Text = 18
                TxtDecimal.Enabled = True
                TxtDecimal.Text = 2
            Case Else

        End Select
    End Sub

    Private Sub BtnAdd_Click(sender As Object, e As EventArgs) Handles BtnAdd.Click

        ' Spaces and dots become underscores, so "code client" gives "CODE_CLIENT".
        TxtFieldName.Text = TxtFieldName.Text.Replace(" ", "_").Replace(".", "_").ToUpper

        Dim fieldname As String = ""
        ' Holding Ctrl while clicking drops the SPECIF_ prefix.
        If My.Computer.Keyboard.CtrlKeyDown = False Then fieldname = "SPECIF_"
        fieldname &= TxtFieldName.Text

        Dim sizeValue As Integer
        ' The size must be an integer or MAX, and the decimals an integer; sizeValue only receives
        ' the parse.
        If (TxtSize.Text <> "" AndAlso Not Integer.TryParse(TxtSize.Text, sizeValue) AndAlso String.Compare(TxtSize.Text.Trim, "MAX", True) <> 0) OrElse (TxtDecimal.Text <> "" AndAlso Not Integer.TryParse(TxtDecimal.Text, sizeValue)) Then
            MsgBox("Taille ou nombre de décimales invalide.")
            Exit Sub
        End If

        Dim statement As String

        statement = "ALTER TABLE "
        ' Doubling ] keeps a name containing ] inside one bracketed identifier.
        statement += "[" & CStr(CBTable.SelectedItem(0)).Replace("]", "]]") & "]"
        statement += " ADD ["
        statement += fieldname.Replace("]", "]]")
        statement += "] "
        statement += CbType.SelectedItem(0)
        ' For decimal with 18 and 2 this appends "(18,2)", giving "decimal(18,2)".
        If TxtSize.Text <> "" Then

            statement += "(" & TxtSize.Text
            If TxtDecimal.Text <> "" Then statement += "," & TxtDecimal.Text
            statement += ")"
        End If

        ' Any other return value ends silently, without a message or the event.
        If Pold.ExecuteQuery(statement, True, 0) = -1 Then RaiseEvent CreateNewField(CBTable.SelectedItem(0), fieldname)
    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Close()
    End Sub
End Class
