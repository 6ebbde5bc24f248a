' Stands in for SQL Server and its client: a connection to a database of the SQLite-backed stand-in server.
Imports System.ComponentModel


Public NotInheritable Class SqlConnection
    Inherits DbConnection
    Implements ICloneable

    Private _ConnectionString As String = ""
    Private _State As ConnectionState = ConnectionState.Closed
    Private _Database As String = ""
    Friend Session As Session

    Public Sub New()
    End Sub

    Public Sub New(ConnectionString As String)
        _ConnectionString = If(ConnectionString, "")
    End Sub

    Public Overrides Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            If _State <> ConnectionState.Closed Then Throw New InvalidOperationException("The ConnectionString property cannot be changed while the connection is open.")
            _ConnectionString = If(value, "")
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            If Session IsNot Nothing Then Return Session.DatabaseName
            If _Database <> "" Then Return _Database
            Return New SqlConnectionStringBuilder(_ConnectionString).InitialCatalog
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return New SqlConnectionStringBuilder(_ConnectionString).DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            ' This stub always reports this fixed string. SqlClient reports the version of the
            ' server it is connected to, and throws while the connection is closed.
            Return "15.00.2000"
        End Get
    End Property

    Public ReadOnly Property WorkstationId As String
        Get
            Dim W As String = New SqlConnectionStringBuilder(_ConnectionString).WorkstationID
            Return If(W = "", Environment.MachineName, W)
        End Get
    End Property

    Public Overrides ReadOnly Property ConnectionTimeout As Integer
        Get
            Return New SqlConnectionStringBuilder(_ConnectionString).ConnectTimeout
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            If _State = ConnectionState.Open AndAlso (Session Is Nothing OrElse Session.IsClosed) Then
                Session = Nothing
                _State = ConnectionState.Closed
            End If
            Return _State
        End Get
    End Property

    Public Overrides Sub Open()
    If _State = ConnectionState.Open Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
        Dim Old = _State
        Session = Engine.Open(Me)
        _State = ConnectionState.Open
        OnStateChange(New StateChangeEventArgs(Old, _State))
    End Sub

    Public Overrides Sub Close()
        If Session IsNot Nothing Then
            Session.Close()
            Session = Nothing
        End If
        If _State <> ConnectionState.Closed Then
            _State = ConnectionState.Closed
            OnStateChange(New StateChangeEventArgs(ConnectionState.Open, ConnectionState.Closed))
        End If
    End Sub

    Public Overrides Sub ChangeDatabase(databaseName As String)
        If Session Is Nothing Then
            ' On a closed connection this stub only records the name for Database to report.
            ' SqlClient throws InvalidOperationException there.
            _Database = databaseName
        Else
            Session.Execute("USE [" & databaseName.Replace("]", "]]") & "]", Nothing, Nothing, False)
        End If
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Return BeginTransaction(isolationLevel)
    End Function

    Public Shadows Function BeginTransaction() As SqlTransaction
        Return BeginTransaction(IsolationLevel.ReadCommitted)
    End Function

    Public Shadows Function BeginTransaction(isolationLevel As IsolationLevel) As SqlTransaction
        If Session Is Nothing Then Throw New InvalidOperationException("BeginTransaction requires an open and available Connection.")
        ' The isolation level is only kept on the returned transaction and never reaches the
        ' server. SqlClient applies it to the session.
        Session.Execute("BEGIN TRANSACTION", Nothing, Nothing, False)
        Return New SqlTransaction(Me, isolationLevel)
    End Function

    Public Shadows Function CreateCommand() As SqlCommand
        Return New SqlCommand() With {.Connection = Me}
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return CreateCommand()
    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Return New SqlConnection(_ConnectionString)
    End Function

    ''' <summary>
    ''' The body is empty, so no pool is cleared. SqlClient's ClearAllPools and ClearPool empty the
    ''' connection pools.
    ''' </summary>
    Public Shared Sub ClearAllPools()
    End Sub

    Public Shared Sub ClearPool(connection As SqlConnection)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then Close()
        MyBase.Dispose(disposing)
    End Sub

    Friend Function CurrentSession() As Session
        If Session Is Nothing OrElse Session.IsClosed Then
            Session = Nothing
            _State = ConnectionState.Closed
            Throw New InvalidOperationException("ExecuteReader requires an open and available Connection. The connection's current state is closed.")
        End If
        Return Session
    End Function
End Class

Public NotInheritable Class SqlTransaction
    Inherits DbTransaction

    Private _Connection As SqlConnection
    Private _Level As IsolationLevel
    Private _Done As Boolean

    Friend Sub New(Connection As SqlConnection, Level As IsolationLevel)
        _Connection = Connection
        _Level = Level
    End Sub

    Public Shadows ReadOnly Property Connection As SqlConnection
        Get
            Return If(_Done, Nothing, _Connection)
        End Get
    End Property

    Protected Overrides ReadOnly Property DbConnection As DbConnection
        Get
            Return Connection
        End Get
    End Property

    Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
        Get
            Return _Level
        End Get
    End Property

    Public Overrides Sub Commit()
        If _Done Then Throw New InvalidOperationException("This SqlTransaction has completed; it is no longer usable.")
        _Connection.CurrentSession.Execute("COMMIT TRANSACTION", Nothing, Nothing, False)
        _Done = True
    End Sub

    Public Overrides Sub Rollback()
        If _Done Then Throw New InvalidOperationException("This SqlTransaction has completed; it is no longer usable.")
        _Connection.CurrentSession.Execute("ROLLBACK TRANSACTION", Nothing, Nothing, False)
        _Done = True
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso Not _Done AndAlso _Connection.Session IsNot Nothing Then
            Try
                Rollback()
            Catch
            End Try
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class

