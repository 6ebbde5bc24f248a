' Stands in for SQL Server and its client: an error reported by the stand-in server (message and SQL Server error number).

<Serializable>
Public NotInheritable Class SqlException
    Inherits DbException

    Private ReadOnly _Number As Integer

    Friend Sub New(Message As String, Number As Integer, Optional Inner As Exception = Nothing)
        MyBase.New(Message, Inner)
        _Number = Number
        HResult = &H80131904
    End Sub

    Public ReadOnly Property Number As Integer
        Get
            Return _Number
        End Get
    End Property

    ''' <summary>
    ''' Unlike SQL Server, Class is fixed at 16 (0 for number 0); State and LineNumber always 1.
    ''' </summary>
    Public ReadOnly Property [Class] As Byte
        Get
            Return If(_Number = 0, CByte(0), CByte(16))
        End Get
    End Property

    Public ReadOnly Property State As Byte
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property LineNumber As Integer
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Procedure As String = ""
    Public ReadOnly Property Server As String = ""

    Public Overrides ReadOnly Property ErrorCode As Integer
        Get
            Return HResult
        End Get
    End Property
End Class
