''' <summary>
''' Search dialog for a PolyGrid, where LoadData must run first. It stores the grid and fills the
''' combo with one entry per grid column, each pairing the field name as value with the title as
''' display text. The Previous and Next buttons then call the grid's SearchRowue with the chosen
''' column and text, differing only in one flag.
''' </summary>
Public Class PolySearch

    Private _Pg As PolyGrid

    Public Sub LoadData(ByVal Pg As PolyGrid)
        _Pg = Pg

        Dim DtSource As New DataTable
        DtSource.Columns.Add("NOM_CHAMP")
        DtSource.Columns.Add("TRADUCTION")
        Dim dr As DataRow

        For Each xc As PolyCellStructure In Pg.Columns
            dr = DtSource.NewRow
            dr(0) = xc.FieldNameWithoutAccodance
            dr(1) = xc.Title
            DtSource.Rows.Add(dr)
        Next
        CbSearch.DataSource = DtSource
        CbSearch.ValueMember = "NOM_CHAMP"
        CbSearch.DisplayMember = "TRADUCTION"
    End Sub


    Private Sub BtnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrevious.Click
        ' The fourth argument is True here and False in BtnNext_Click, and ChCase's state is
        ' passed negated.
        _Pg.SearchRowue(CbSearch.SelectedValue, TxtSearch.Text, Not ChCase.Checked, True, ChEntire.Checked)
    End Sub

    Private Sub BtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNext.Click
        _Pg.SearchRowue(CbSearch.SelectedValue, TxtSearch.Text, Not ChCase.Checked, False, ChEntire.Checked)
    End Sub


    Private Sub PolySearch_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Key code 27 is Escape, which closes the dialog.
        If e.KeyCode = 27 Then
            Me.Close()
        End If
    End Sub

    Public Property ColumnSearch() As String
        Get
            Return CbSearch.SelectedValue
        End Get
        Set(ByVal value As String)
            CbSearch.SelectedValue = value
        End Set
    End Property
End Class
