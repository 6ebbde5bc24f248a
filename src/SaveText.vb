' Edits the TYPE, GROUPE and TITRE of a text block in a one-row table shown in the Pg grid. After
' each validated edit, the OK button is enabled only when the title is filled and SYS_LISTE has no
' matching entry.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Rebar
Imports SQPZFunctions.Appli
Imports SQPZFunctions.General

Public Class SaveText
    Inherits System.Windows.Forms.Form

    Friend Dt As DataTable
    Friend Dr As DataRow
    Friend ListName As String
    Public Sub New()
        InitializeComponent()

        Dt = New DataTable
        Dt.Columns.Add("TYPE")
        Dt.Columns.Add("GROUPE")
        Dt.Columns.Add("TITRE")
        Dr = Dt.NewRow
        Dr("TYPE") = "Public"
        Dt.Rows.Add(Dr)
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.LoadData(App.Xelt("xSaveText"), Dt, True, True, False)
        ' This is the same row as Dr, so the validation handler reads the values the grid edits.
        Pg.CurrentDr = Dt.Rows(0)
    End Sub
    Private Sub Pg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
        ' The list is shared when TYPE is "Public" and otherwise per user.
        ListName = "Bloc de Texte " + If(Dr("TYPE") = "Public", "Public", Pold.Username)
        BtnOk.Enabled = False
        If Isnull(Dr("TITRE"), "") <> "" Then
            ' Quotes are doubled for the SQL literals, and an empty group is compared as
            ' 'Indéfini' on both sides, so it matches stored null codifications.
            BtnOk.Enabled = (Pold.GetDataScalar("SELECT COUNT(*) FROM SYS_LISTE WHERE SYS_LISTE = '" + ListName.Replace("'", "''") + "' AND VALEUR = '" + Dr("TITRE").replace("'", "''") + "' AND ISNULL(CODIFICATION_TEXTE,'Indéfini') = '" + Isnull(Dr("GROUPE"), "Indéfini").replace("'", "''") + "'", False, False, 30000) = 0)
        End If
    End Sub
End Class
