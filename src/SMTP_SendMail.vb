' A modal form that takes the mail fields and attachment paths from the caller, shows them in two
' grids, and hands them back through read-only properties. LoadData must run first: it builds one
' row of mail fields in Dt for Pg and one row per attachment in Dtf for PgF. OK and Cancel only
' set DialogResult and close. The properties then read back whatever Dt and Dtf hold at that time.
Imports SQPZFunctions

Public Class SMTP_SendMail
    ''' <summary>
    ''' Dt holds exactly one row of mail fields and Dtf holds one row per attachment. Both stay
    ''' Nothing until LoadData runs, so reading any property before that fails.
    ''' </summary>
    Private Dt, Dtf As DataTable
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Public Sub LoadData(ByVal MailTo As String, CC As String, CCI As String, ByVal Subject As String,
                        ByVal Body As String, ByVal AttachFiles() As String, ByVal Importance As String,
                        ByVal OriginatorDeliveryReportRequested As Boolean, ByVal ReadReceiptRequested As Boolean)

        Dt = Appli.TablesDefinition.GetSendMail
        Dim Dr = Dt.NewRow
        Dr("MAILTO") = MailTo
        Dr("CC") = CC
        Dr("CCI") = CCI
        Dr("SUBJECT") = Subject
        Dr("BODY") = Body
        Dr("IMPORTANCE") = Importance
        Dr("ACC_RECEPT") = OriginatorDeliveryReportRequested
        Dr("ACC_READ") = ReadReceiptRequested
        ' The row is added before Pg binds the table, so the grid opens showing the values passed
        ' in.
        Dt.Rows.Add(Dr)
        Pg.LoadData(Appli.App.Xelt("xSendMail"), Dt, False, False, False)
        Pg.NotDeletedRow = False

        Dtf = Appli.TablesDefinition.GetSendMailAttachFiles
        ' Nothing or an empty array leaves the grid empty.
        For Each r As String In If(AttachFiles, New String() {})
            Dim Drf = Dtf.NewRow
            Drf("FILE") = r
            Dtf.Rows.Add(Drf)
        Next
        PgF.LoadData(Appli.App.Xelt("xSendMailAttahcFiles"), Dtf, False, True, True)
        PgF.NotDeletedRow = False
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        ' Setting DialogResult before Close lets the caller's ShowDialog tell OK from Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public ReadOnly Property MailTo
        Get
            ' Every mail property reads row 0, the only row LoadData adds. The properties are
            ' untyped, so the caller must cast each value.
            Return Dt.Rows(0)("MAILTO")
        End Get
    End Property

    Public ReadOnly Property CC
        Get
            Return Dt.Rows(0)("CC")
        End Get
    End Property

    Public ReadOnly Property CCI
        Get
            Return Dt.Rows(0)("CCI")
        End Get
    End Property
    Public ReadOnly Property Subject
        Get
            Return Dt.Rows(0)("SUBJECT")
        End Get
    End Property
    Public ReadOnly Property Body
        Get
            Return Dt.Rows(0)("BODY")
        End Get
    End Property
    Public ReadOnly Property Importance
        Get
            Return Dt.Rows(0)("IMPORTANCE")
        End Get
    End Property
    Public ReadOnly Property OriginatorDeliveryReportRequested
        Get
            Return Dt.Rows(0)("ACC_RECEPT")
        End Get
    End Property
    Public ReadOnly Property ReadReceiptRequested
        Get
            Return Dt.Rows(0)("ACC_READ")
        End Get
    End Property

    Public ReadOnly Property AttachFiles() As String()
        Get
            Dim L As New List(Of String)
            For Each r As DataRow In Dtf.Rows
                ' A FILE cell whose value General.Isnull maps to an empty string is skipped. For
                ' example, rows "a.pdf" and "" return {"a.pdf"}.
                If General.Isnull(r("FILE"), "") <> "" Then
                    L.Add(r("FILE"))
                End If
            Next
            Return L.ToArray
        End Get
    End Property

End Class
