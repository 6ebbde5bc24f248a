' Part of the Polymorphes user control: declares the delegate signatures its events use, an enum
' of report output modes, and two toolbar handlers. Each handler awaits an installation call on
' the current connection string and shows the exception message in a dialog instead of letting it
' propagate.
Imports System.Data.SqlTypes
Imports System.Reflection.Emit
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports SQPZFunctions
Partial Public Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    Public Delegate Sub ShowPlanningEventHandler(ByVal PlanningName As String)
    Public Delegate Sub StOperationsTextChangedEventHandler(ByVal Text As String)
    Public Delegate Sub StInfosTextChangedEventHandler(ByVal Text As String)
    Public Delegate Sub ExecPersoFunctionEventHandler(ByVal Name As String)
    Public Delegate Sub ExecStandardFunctionEventHandler(ByVal N As Xml.XmlElement)
    Public Delegate Sub PolymorpheBeforeLoadDataEventHandler(ByVal P As Polymorphe)
    ''' <summary>
    ''' NewValue is ByRef so a handler can replace the value that the raising code uses afterwards.
    ''' </summary>
    Public Delegate Sub PolymorpheBeforeValueValidateEventHandler(ByVal P As PolyGrid, ByRef NewValue As Object)
    Public Delegate Sub PolymorpheValueValidateEventHandler(ByVal P As PolyGrid, ByVal NewValue As Object)
    Public Delegate Sub PolymorpheDeleteDatarowEventHandler(ByVal P As PolyGrid, ByVal Dr As DataRow)
    Public Delegate Sub PolymorpheBeforeDeletedDataRowEventHandler(ByVal P As PolyGrid)
    ''' <summary>
    ''' DontRefreshCurrentcell is ByRef so a handler can pass its choice back to the raising code.
    ''' </summary>
    Public Delegate Sub DragDropRowEventHandler(ByVal P As PolyGrid, ByVal MoveDatarows As List(Of DataRow), ByVal TargetDatarow As DataRow, ByVal TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)

    ''' <summary>
    ''' Choices for where a report goes: a preview, the printer, an email, or a PDF file directly.
    ''' </summary>
    Public Enum PolyReportMode
        Preview 'Standard
        Print 'Imprimante
        SendMail 'as Mail
        ExportPDF 'Directement en pdf
    End Enum


    ''' <summary>
    ''' A l'install de la base serveur
    ''' </summary>
    Private Async Function BtnInstallService_ClickAsync(sender As Object, e As EventArgs) As Task Handles TSInstallService.Click
        ' The click event does not observe the returned Task, so this Catch is the only place an
        ' installation failure is reported.
        Try
            Await Appli.App.InstallService(Pold.ConnectionString, False)
        Catch ex As Exception
            PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Function


    Private Async Function BtnInstallApi_ClickAsync(sender As Object, e As EventArgs) As Task Handles TSInstallApi.Click
        Try
            ' Same pattern as the service install; only the connection string is passed here.
            Await Appli.App.InstallAPI(Pold.ConnectionString)
        Catch ex As Exception
            PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Function


End Class
