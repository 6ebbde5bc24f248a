' Holds the state of the PolyGrid user control: its context-menu items, public configuration
' flags, column and filter lists, references to the current table, row and cell, and the events it
' raises. Almost every field is Public or Friend, so other code reads and writes this state
' directly rather than through properties. Dispose releases the component container before the
' base UserControl cleans up.
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.VisualBasic.Logging
Imports System.Drawing.Printing
Imports System.Xml
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Drawing.Drawing2D
Imports System.Text.Json
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class PolyGrid
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws, so the base
        ' control still releases its handle and child controls.
        Try
            ' The container is disposed only on an explicit Dispose (disposing True) and only when
            ' it was created; during finalization its managed objects may already be collected.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these menu items; assigning a new object to a field
    ''' moves those handlers onto it.
    ''' </summary>
    Friend WithEvents TSParColumns As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents TSSelectColumn As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents TSSave2Filter As ToolStripMenuItem
    Friend WithEvents TSSavedFilters As ToolStripMenuItem
    Friend WithEvents TSSave3Filter As ToolStripMenuItem
    Friend WithEvents TSSaved2Filter As ToolStripMenuItem
    Friend WithEvents TSFilter As ToolStripMenuItem

    Public Columns As List(Of PolyCellStructure) 'Contient la structure des colonnes
    Public DeleteColumns As List(Of String)
    ''' <summary>
    ''' FreezeColumns and FreezeCount are separate fields, so nothing here keeps the count equal to
    ''' the list's length.
    ''' </summary>
    Public FreezeColumns As List(Of PolyCellStructure)
    ''' <summary>
    ''' As a Short, FreezeCount tops out at 32767.
    ''' </summary>
    Public FreezeCount As Short
    Public Groups As List(Of String) 'Contient la liste de tous les champs appelés par la grille.
    Public FontTitle As Font
    Dim _SimpleMenu As Boolean

#Region "events"
#End Region

    Public Flash As Boolean

    Public Pl As Planning

    Public LastEscape As String

    ''' <summary>
    ''' Being WithEvents, the print document's events can be handled with Handles clauses on this
    ''' control.
    ''' </summary>
    Friend WithEvents PDoc As System.Drawing.Printing.PrintDocument
    Public DrUnder As DataRow
    Public No3D As Boolean
    Public PRB As PolyReportBuild
    Public PRBCreate As PolyReportBuild
    'Gestion de griilage GED
    Private _Ged As Boolean
#Region "gedevents"
    ''' <summary>
    ''' Raising any of these events with no subscriber does nothing.
    ''' </summary>
    Public Event GedFollowHyperLink As GedFollowHyperLinkEventHandler
    Public Event GedDelete As GedDeleteEventHandler
    Public Event GedRename As GedRenameEventHandler
    Public Event GedCopy As GedCopyEventHandler
    Public Event GedPaste As GedPasteEventHandler
    Public Event GedRefresh As GedRefreshEventHandler
    Public Event GedCreateDir As GedCreateDirEventHandler
    Public Event GedOpenExplorer As GedOpenExplorerEventHandler
#End Region
    'Gestion du DragDrop des cellules du polygrid
    Public NoDragDropCells As Boolean
    'Pour conserver la couleurs de fond du polymorhe
    Public PDefaultBackColorPolymoprhe As Color
    Public PDefaultBackColorTitleColumn As Color
    Public PDefaultBorderLineColorCell As Color
    Public PDefaultBorderLineColorTitle As Color
    Public PDefaultFontColorTitleColumn As Color
    Dim _Isgrid As Boolean
    Dim _ParentPolyList As PolyList
    Public _ParentTxt As System.Windows.Forms.TextBox
    Dim _IsComboBox As Boolean
    'Gestion pour la grille de dialogue:
    Public IsReadOnly, NotInsertedRow, NotDeletedRow, ExportForbidden As Boolean
    Public InsertWithoutOrder As Boolean
    ''' <summary>
    ''' Both limits start at 0 until assigned.
    ''' </summary>
    Public MaxDelete, MaxUpdate As Integer
    Public ViewFilter, ViewColumnHeader, AutoResizeRow, ViewRowHeader, ViewTotal As Boolean
    Public Id, IdExport As String
    Public Pcb As PolyCombo
    ''' <summary>
    ''' Collection is one-based and untyped, so items come back as Object and need casting.
    ''' </summary>
    Public Pcbs As Collection
    Public Pcl As PolyList
    Public Pcls As Collection
    Public LastGroupAll As String
    'Gestion du NoCascadeLock dans le cas d'une actionquery:
    Public NotCascadeLock As Boolean
    ''' <summary>
    ''' The array stays Nothing until assigned, so reading its Length before then throws.
    ''' </summary>
    Public PolyComboHiddenColumn() As String
    Public IndexOfLastPrintDatarow As Short
    Public PolygridFromAction As DataRow 'contient éventuellement ,le datarow d'un polygrid appartenant à une action
    Public PolygridFromActionTitle As String
    Public AutoColumnsWidth As List(Of Integer)
    Public FixedRowHeight As Integer
    Public BoxSelectedDatarow As List(Of DataRow)
    Private _Xml As System.Xml.XmlElement
    Public StopRedraw As Boolean
    Public PDragDrop As System.Drawing.Point
    Public IDragDrop As Integer
    Private _VsVisible As Boolean
    Private _HsVisible As Boolean
    Public Pol As Polymorphe
    Public CurrentDt As DataTable
    Dim _CurrentDr As DataRow
    Public Un As PolyGrid
    Public Create As Boolean
    Private _VisibilityFieldName As Boolean
    ''' <summary>
    ''' Zoom starts at 0 until assigned.
    ''' </summary>
    Public Zoom As Single
    Public LastVisibleRow As Integer
    Public IsPolydyn As Boolean
    Public ColumnHeaderClick As PolyCellStructure
    Public SelectionMode As GlobalFunctions.PolyGridSelectionMode
    ''' <summary>
    ''' The non-generic SortedList keeps keys sorted, needs mutually comparable keys and throws on a
    ''' duplicate Add.
    ''' </summary>
    Public CurrentFilter As SortedList 'Stocke les filtres en cours de validité.
    Public FilterFromPols As Boolean
    Public ArboViewFilter As SortedList 'Stocke les filtres en cours de validité.
    Public DefaultPolygridFont As Font 'police de caractères par defaut et ses propriétés angle, alignements, etc...
    Dim _CurrentCell As PolyCell

    Public SelectedZones As List(Of String)
    ''' <summary>
    ''' As an Object, StartRow can hold any value; value types are boxed.
    ''' </summary>
    Public StartRow As Object
    Public StartColumn As Integer
    Friend WithEvents Txt As System.Windows.Forms.TextBox
    Public StartSelectedRow As Boolean

    Public Event EnterCell As EnterCellEventHandler
    Public Event BeforeValueValidate As BeforeValueValidateEventHandler
    Public Event ValueValidate As ValueValidateEventHandler
    Public Event DeleteDatarow As DeleteDatarowEventHandler
    Public Event DragDropRow As DragDropRowEventHandler
    Public Event PolyDoubleClick As PolyDoubleClickEventHandler
    Public Event StartEditCell As StartEditCellEventHandler

    ''' <summary>
    ''' DMove starts at Date.MinValue until assigned.
    ''' </summary>
    Private DMove As Date
    Public ColumnResize As PolyCellStructure
    Dim SearchPattern As String
    Public TemporaryHidden As List(Of String)
    Public TemporaryFreeze As String
    ''' <summary>
    ''' Private to this class; default Nothing.
    ''' </summary>
    Private _SQLString As String

    Dim _ParentPolyCombo As PolyCombo
    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Private _IsActionQuery As Boolean
End Class
