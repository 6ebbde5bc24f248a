' Stands in for SQL Server and its client: builds and reads connection strings for the stand-in server.

Public NotInheritable Class SqlConnectionStringBuilder
    Inherits DbConnectionStringBuilder

    Private Shared ReadOnly Synonyms As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"data source", "Data Source"}, {"server", "Data Source"}, {"address", "Data Source"}, {"addr", "Data Source"}, {"network address", "Data Source"},
        {"initial catalog", "Initial Catalog"}, {"database", "Initial Catalog"},
        {"user id", "User ID"}, {"uid", "User ID"}, {"user", "User ID"},
        {"password", "Password"}, {"pwd", "Password"},
        {"integrated security", "Integrated Security"}, {"trusted_connection", "Integrated Security"},
        {"persist security info", "Persist Security Info"}, {"persistsecurityinfo", "Persist Security Info"},
        {"encrypt", "Encrypt"}, {"trustservercertificate", "Trust Server Certificate"}, {"trust server certificate", "Trust Server Certificate"},
        {"workstation id", "Workstation ID"}, {"wsid", "Workstation ID"},
        {"packet size", "Packet Size"},
        {"connect timeout", "Connect Timeout"}, {"connection timeout", "Connect Timeout"}, {"timeout", "Connect Timeout"},
        {"application name", "Application Name"}, {"app", "Application Name"},
        {"multipleactiveresultsets", "Multiple Active Result Sets"}, {"multiple active result sets", "Multiple Active Result Sets"},
        {"pooling", "Pooling"}, {"max pool size", "Max Pool Size"}, {"min pool size", "Min Pool Size"},
        {"current language", "Current Language"}, {"language", "Current Language"},
        {"application intent", "Application Intent"}, {"applicationintent", "Application Intent"},
        {"multisubnetfailover", "Multi Subnet Failover"}, {"multi subnet failover", "Multi Subnet Failover"},
        {"attachdbfilename", "AttachDbFilename"}, {"initial file name", "AttachDbFilename"}}

    Public Sub New()
    End Sub

    Public Sub New(connectionString As String)
        Me.ConnectionString = If(connectionString, "")
    End Sub

    Private Shared Function Canonical(Keyword As String) As String
        Dim K As String = Nothing
        If Keyword IsNot Nothing AndAlso Synonyms.TryGetValue(Keyword.Trim(), K) Then Return K
        Throw New ArgumentException("Keyword not supported: '" & Keyword & "'.")
    End Function

    Default Public Overrides Property Item(keyword As String) As Object
        Get
            Dim K = Canonical(keyword)
            If MyBase.ContainsKey(K) Then Return MyBase.Item(K)
            Return DefaultOf(K)
        End Get
        Set(value As Object)
            Dim K = Canonical(keyword)
            If value Is Nothing Then
                MyBase.Remove(K)
            Else
                ' Values are stored exactly as given, with no conversion or validation.
                ' SqlClient's builder converts each value to its keyword's type and throws on one
                ' it cannot convert.
                MyBase.Item(K) = value
            End If
        End Set
    End Property

    Private Shared Function DefaultOf(K As String) As Object
        Select Case K
            Case "Integrated Security", "Persist Security Info", "Encrypt", "Trust Server Certificate", "Multiple Active Result Sets", "Multi Subnet Failover"
                Return False
            Case "Pooling"
                Return True
            Case "Packet Size"
                Return 8000
            Case "Connect Timeout"
                Return 15
            Case "Max Pool Size"
                Return 100
            Case "Min Pool Size"
                Return 0
            Case Else
                Return ""
        End Select
    End Function

    Public Overrides Function ContainsKey(keyword As String) As Boolean
        Dim K As String = Nothing
        Return keyword IsNot Nothing AndAlso Synonyms.TryGetValue(keyword.Trim(), K)
    End Function

    Public Overrides Function Remove(keyword As String) As Boolean
        Return MyBase.Remove(Canonical(keyword))
    End Function

    Public Overrides Function TryGetValue(keyword As String, ByRef value As Object) As Boolean
        If Not ContainsKey(keyword) Then
            value = Nothing
            Return False
        End If
        value = Item(keyword)
        Return True
    End Function

    Private Function Text(K As String) As String
        Return Convert.ToString(Item(K))
    End Function

    Private Function Flag(K As String) As Boolean
        Dim V = Item(K)
        If TypeOf V Is Boolean Then Return V
        Dim S = Convert.ToString(V).Trim().ToLowerInvariant()
        ' Every flag reads true for "sspi" and false for any unrecognised text. SqlClient accepts
        ' "sspi" only for Integrated Security and throws on text it cannot read as a boolean.
        Return S = "true" OrElse S = "yes" OrElse S = "sspi"
    End Function

    Public Property DataSource As String
        Get
            Return Text("Data Source")
        End Get
        Set(value As String)
            Item("Data Source") = value
        End Set
    End Property

    Public Property InitialCatalog As String
        Get
            Return Text("Initial Catalog")
        End Get
        Set(value As String)
            Item("Initial Catalog") = value
        End Set
    End Property

    Public Property UserID As String
        Get
            Return Text("User ID")
        End Get
        Set(value As String)
            Item("User ID") = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return Text("Password")
        End Get
        Set(value As String)
            Item("Password") = value
        End Set
    End Property

    Public Property IntegratedSecurity As Boolean
        Get
            Return Flag("Integrated Security")
        End Get
        Set(value As Boolean)
            Item("Integrated Security") = value
        End Set
    End Property

    Public Property PersistSecurityInfo As Boolean
        Get
            Return Flag("Persist Security Info")
        End Get
        Set(value As Boolean)
            Item("Persist Security Info") = value
        End Set
    End Property

    Public Property Encrypt As Boolean
        Get
            Return Flag("Encrypt")
        End Get
        Set(value As Boolean)
            Item("Encrypt") = value
        End Set
    End Property

    Public Property TrustServerCertificate As Boolean
        Get
            Return Flag("Trust Server Certificate")
        End Get
        Set(value As Boolean)
            Item("Trust Server Certificate") = value
        End Set
    End Property

    Public Property WorkstationID As String
        Get
            Return Text("Workstation ID")
        End Get
        Set(value As String)
            Item("Workstation ID") = value
        End Set
    End Property

    Public Property ApplicationName As String
        Get
            Return Text("Application Name")
        End Get
        Set(value As String)
            Item("Application Name") = value
        End Set
    End Property

    Public Property PacketSize As Integer
        Get
            Return CInt(Item("Packet Size"))
        End Get
        Set(value As Integer)
            Item("Packet Size") = value
        End Set
    End Property

    Public Property ConnectTimeout As Integer
        Get
            Dim V As Integer
            ' Text that does not parse as an integer falls back to 15 here. SqlClient throws on
            ' such a value.
            Return If(Integer.TryParse(Convert.ToString(Item("Connect Timeout")), V), V, 15)
        End Get
        Set(value As Integer)
            Item("Connect Timeout") = value
        End Set
    End Property

    Public Property MultipleActiveResultSets As Boolean
        Get
            Return Flag("Multiple Active Result Sets")
        End Get
        Set(value As Boolean)
            Item("Multiple Active Result Sets") = value
        End Set
    End Property

    Public Property Pooling As Boolean
        Get
            Return Flag("Pooling")
        End Get
        Set(value As Boolean)
            Item("Pooling") = value
        End Set
    End Property
End Class
