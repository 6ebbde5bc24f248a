' A form that hosts a PolyPlanning control, docked to fill the form, for the given PolyGrid and
' Id, and removes itself from GlobalFunctions.Plannings when it closes; PolyDay and PolyDayDetail
' hold time spans measured in minutes.
Imports System.ComponentModel

Public Class Planning
    Inherits BaseForm

    Friend WithEvents Pp As PolyPlanning
    Private _Id As String

    Public Sub New(P As PolyGrid, Id As String)
        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何 Init 程式碼。
        _Id = Id
        Pp = New PolyPlanning
        pp.Pg = P
        pp.Dock = DockStyle.Fill
        Me.Controls.Add(Pp)
    End Sub

    Private Sub Planning_Closed(sender As Object, e As System.EventArgs) Handles Me.Closed
        ''刪除集合對象
        For Each _a As Planning In GlobalFunctions.Plannings
            If _a Is Me Then
                GlobalFunctions.Plannings.Remove(_a)
                ' Returning right after Remove is needed, because continuing the For Each over a
                ' list that has changed would throw.
                Return
            End If
        Next
    End Sub

    Public ReadOnly Property Id As String
        Get
            Return _Id
        End Get
    End Property
End Class

Public Class PolyDay

    Public StartDate As Date
    Public EndDate As Date
    Public During As Long
    Public Nw As New List(Of PolyDayDetail)
    Public Tk As New List(Of PolyDayDetail)

    Sub New(_StartDate As Date, _EndDate As Date)
        StartDate = _StartDate
        EndDate = _EndDate
        ' DateDiff counts minute boundaries crossed, so During is negative if EndDate is earlier.
        During = DateDiff(DateInterval.Minute, StartDate, EndDate)
    End Sub
End Class

Public Class PolyDayDetail

    Public Resource As String
    Public StartDate As Date
    Public EndDate As Date
    Public StartDuring As Long
    Public During As Long
    Public Dr As DataRow

    Sub New(_Resource As String, _StartDateOfColumn As Date, _StartDate As Date, _EndDate As Date, _Dr As DataRow)
        Resource = _Resource
        StartDate = _StartDate
        EndDate = _EndDate
        Dr = _Dr
        During = DateDiff(DateInterval.Minute, StartDate, EndDate)
        ' StartDuring is the offset from the column's start, e.g. column 08:00, start 09:30, end
        ' 11:00 gives StartDuring 90 and During 90.
        StartDuring = DateDiff(DateInterval.Minute, _StartDateOfColumn, StartDate)
    End Sub
End Class
