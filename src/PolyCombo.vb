' A pop-up list control that wraps the grid Pg: LoadData runs a query, and the user picks rows by
' double-click, which calls Valid. Valid raises ValueValidate with P and the Result property.
' Result reads the FieldResult column of the selected rows. Column header resizes set the popup
' bounds through P.Pcb within P's parent form. The context menu refreshes, ticks rows when
' MultiSelect is set, or shows the query.
Imports System.ComponentModel
Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.Appli

Public Class PolyCombo
    Public List As XmlElement
    Public FieldResult As String
    Public SearchFields As String
    Public MultiSelect, ListOnly As Boolean
    Public Event ValueValidate(ByVal P As PolyGrid, Result As String)
    Friend _SQLString As String
    Public Property P As PolyGrid
    ''' <summary>
    ''' Sets the grid up as a read-only row picker that can neither insert nor delete rows.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Pg.ParentPolyCombo = Me
        Pg.ContextMenuStrip = Cmnu
        Pg.IsReadOnly = True
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.SelectionMode = PolyGridSelectionMode.RowSelect
    End Sub
    Public Sub LoadData(SQLString As String)
        ' Kept so TSSource can show and copy the query.
        _SQLString = SQLString
        Pg.LoadData(Nothing, SQLString, Pg.ViewFilter, Pg.ViewColumnHeader, Pg.ViewRowHeader, 0)
        If Pg.CurrentDt IsNot Nothing Then
            ' Counts columns not prefixed "__"; for Id, __Key, Name, Name is the second, which
            ' turns filter and headers on.
            Dim ColNumber As Short = 0
            For Each pc As DataColumn In Pg.CurrentDt.Columns
                If Not pc.ColumnName.StartsWith("__") Then
                    ColNumber += 1
                    If ColNumber > 1 Then
                        Pg.ViewFilter = True
                        Pg.ViewColumnHeader = True
                        Exit For
                    End If
                End If
            Next
            ' Replaces any earlier selection zones with one fixed zone, then puts the current cell
            ' at the top-left.
            Pg.SelectedZones.Clear()
            Pg.SelectedZones.Add("-2,0,-2,0,false,false")
            Pg.CurrentCell = GetCellByPosition(Pg, 0, 0)
        End If
    End Sub
    Private Sub Pg_DoubleClick() Handles Pg.PolyDoubleClick
        Valid()
    End Sub
    Public Sub Valid()
        If Pg.CurrentCell IsNot Nothing Then
            RaiseEvent ValueValidate(P, Result)
            ' Empties the rows ticked through TSSelectCell, so each validation starts without
            ' them.
            Pg.BoxSelectedDatarow.Clear()
        End If
    End Sub
    Private Sub TSRefresh_Click(sender As Object, e As EventArgs) Handles TSRefresh.Click
        Pg.TSRefresh_Click(Nothing, Nothing)
    End Sub

    Public Sub Pg_ColumnHeaderResize() Handles Pg.ColumnHeaderResize
        ' Sums column widths while they fit in the parent form width minus 50; with a form of 800
        ' and columns 300, 300, 300, the third fails 900 < 750, so Width becomes 750.
        Dim Width As Short = 0
        For Each Pcell As PolyCellStructure In Pg.Columns
            If Width + Pcell.Width < P.ParentForm.Width - 50 Then
                Width += Pcell.Width
            Else
                Width = P.ParentForm.Width - 50
                Exit For
            End If
        Next
        Dim ScreenRight As Single = P.ParentForm.Left + P.ParentForm.Width
        If P IsNot Nothing AndAlso Width < P.CurrentCell.Width Then Width = P.CurrentCell.Width

        ' Adds the vertical scrollbar when shown, then shifts the popup left so its right edge
        ' stays within the parent form.
        Width += If(Pg.VSVisible, Pg.Vs.Width, 0)
        If Me.Left + Width > ScreenRight Then
            Me.Left = CInt(ScreenRight - Width)
        End If
        ' Falls back to 200 when almost no width was found.
        If Width <= 10 Then Width = 200
        P.Pcb.SetBounds(Me.Left, Me.Top, Width, Me.Height)

    End Sub
    Private Sub Cmnu_Opening(sender As Object, e As CancelEventArgs) Handles Cmnu.Opening
        TSSelectCell.Visible = MultiSelect
    End Sub
    Private Sub TSSelectCell_Click(sender As Object, e As EventArgs) Handles TSSelectCell.Click
        ' Ticked rows build up here until Valid clears them.
        For Each Dr As DataRow In Pg.SelectedRows
            Pg.BoxSelectedDatarow.Add(Dr)
        Next
        Pg.Refresh()
    End Sub
    Private Sub TSSource_Click(sender As Object, e As EventArgs) Handles TSSource.Click
        If PolyMessage(App.Traduction("Source de la liste : ") & vbCrLf & _SQLString & vbCrLf & App.Traduction("Voulez-vous la copier dans le presse-papier"), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            CopyToClipboard(_SQLString)
        End If
    End Sub

    Public ReadOnly Property Result As String
        Get
            ' In cell-select mode, sets the fifth field of each zone string to True and keeps the
            ' others.
            If Pg.SelectionMode = PolyGridSelectionMode.CellSelect Then
                For i As Short = 0 To Pg.SelectedZones.Count - 1
                    Dim Z() As String = Pg.SelectedZones(i).Split(",")
                    Pg.SelectedZones(i) = Z(0) & "," & Z(1) & "," & Z(2) & "," & Z(3) & ",True," & Z(5)
                Next
            End If
            If Pg.SelectedRows.Count > 0 Then
                ' An empty or unknown FieldResult is replaced by the first column's name, and that
                ' choice stays in the field.
                If FieldResult = "" Then FieldResult = Pg.SelectedRows(0).Table.Columns(0).ColumnName
                If Not Pg.CurrentDt.Columns.Contains(FieldResult) Then FieldResult = Pg.SelectedRows(0).Table.Columns(0).ColumnName
                ' Joins the values of every selected row with "|", turning nulls into empty
                ' strings.
                If MultiSelect Or Not ListOnly Then
                    Result = ""
                    For Each dr As DataRow In Pg.SelectedRows
                        Result &= Isnull(dr(FieldResult), "").ToString & "|"
                    Next
                    Result = Result.Substring(0, Result.Length - 1).Substring(0, Result.Length - 1)
                Else
                    ' Only the first selected row counts here.
                    Result = Isnull(Pg.SelectedRows(0)(FieldResult), "").ToString
                End If
            Else
                Result = ""
            End If
        End Get
    End Property

End Class
