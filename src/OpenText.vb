' Lets the user browse, edit and delete text blocks stored in SYS_LISTE, both the public list and
' the current user's own list, grouped by CODIFICATION_TEXTE. LoadData fills the Pgg combo with
' the distinct codes, selects the first one and calls Pgg_ValueValidate, which loads the matching
' rows into the read-only grid Pg. Entering a row shows its OBSERVATION in Rtb. The modify and
' delete buttons act on Pg.CurrentDr and write straight to the database.
Imports SQPZFunctions

Public Class OpenText
    Inherits BaseForm
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub
    Public Sub LoadData()
        Pgg.IsComboBox = True
        ' The combo source is "LIST:" followed by pipe-separated codes, so codes A and B give
        ' "LIST:A|B" once the trailing pipe is trimmed.
        Dim obj As String = "LIST:"
        Dim FirstHide As String = ""

        ' Null codes are grouped as 'Indéfini', the same substitution the grid query filters on,
        ' so those rows can still be reached.
        Dim tb As DataTable = Pold.GetDataQuery("SELECT DISTINCT ISNULL(CODIFICATION_TEXTE, 'Indéfini') FROM SYS_LISTE WHERE SYS_LISTE IN('Bloc de Texte Public','Bloc de Texte " + Pold.Username.Replace("'", "''") + "')", "", False, False, False, Nothing, 30000, False, False)
        For Each r As DataRow In tb.Rows
            ' FirstHide keeps the first returned code so the grid opens on it, and it stays empty
            ' when no rows come back.
            If FirstHide = "" Then FirstHide = r(0)
            obj += r(0) + "|"
        Next
        ' The trim runs only if something was appended, so an empty result leaves a bare "LIST:".
        If obj <> "LIST:" Then obj = obj.Substring(0, obj.Length - 1)

        GlobalPolymorphe.LoadComboList(Pgg, Nothing, obj, True, False, Pgg.Width, 400, "")
        Pgg.SelectedValue = FirstHide
        ' Called directly so the grid is filled for the preselected code straight away.
        Pgg_ValueValidate(Pgg, FirstHide)
        Pg.NotInsertedRow = True : Pg.NotDeletedRow = True
        Pg.IsReadOnly = True
    End Sub
    Private Sub Pgg_ValueValidate(P As PolyGrid, NewValue As Object) Handles Pgg.ValueValidate
        ' The computed __BackColor__All column colours public rows light green. Quotes in the user
        ' name and the code are doubled so they stay inside the SQL literals.
        Pg.LoadData(General.GetXmlElementFromXElement(Appli.App.Xelt("xOpenTextBloc")),
        "SELECT SYS_LISTE, VALEUR, OBSERVATION, CASE WHEN SYS_LISTE = 'Bloc de Texte Public' THEN 'LightGreen' ELSE NULL END __BackColor__All " + vbCrLf + "                                                                FROM SYS_LISTE WHERE SYS_LISTE IN('Bloc de Texte Public','Bloc de Texte " + Pold.Username.Replace("'", "''") + "') " + vbCrLf + "                                                                AND ISNULL(CODIFICATION_TEXTE,'Indéfini') = '" + NewValue.ToString().Replace("'", "''") + "'", True, False, False, 0)
    End Sub
    Private Sub Pg_EnterCell(P As PolyGrid, Pc As PolyCell) Handles Pg.EnterCell
        If Pg.CurrentDr IsNot Nothing Then
            ' OBSERVATION may hold RTF or plain text. When assigning it as RTF throws, the raw
            ' text is shown instead, or an empty string for null.
            Try : Rtb.Rtf = Pg.CurrentDr("OBSERVATION") : Catch ex As Exception : Rtb.Text = General.Isnull(Pg.CurrentDr("OBSERVATION"), "") : End Try
        End If
    End Sub

    Private Sub BtnDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click
        If Pg.CurrentDr IsNot Nothing AndAlso
            PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir supprimer cette entrée de la liste"), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' A row is identified by SYS_LISTE plus VALEUR. LoadData then rebuilds both the combo
            ' and the grid, so a code left with no rows drops out.
            Pold.ExecuteQuery("DELETE SYS_LISTE WHERE SYS_LISTE = '" + Pg.CurrentDr("SYS_LISTE").ToString().Replace("'", "''") + "' AND VALEUR = '" + Pg.CurrentDr("VALEUR").ToString().Replace("'", "''") + "'", False, 0)
            LoadData()
        End If
    End Sub
    Private Sub BtnModify_Click(sender As Object, e As EventArgs) Handles BtnModify.Click
        If Pg.CurrentDr IsNot Nothing Then
            Dim TheString As String = General.Isnull(Pg.CurrentDr("OBSERVATION"), "")
            ' The RTF header decides the format, and the editor opens in plain mode otherwise, so
            ' the text is saved back in the format it was read in.
            Dim IsRichText As Boolean = TheString.StartsWith("{\rtf1")
            Dim PE As New PolyEditor(Not IsRichText)
            If IsRichText Then : PE.RTB.Rtf = TheString : Else : PE.RTB.Text = TheString : End If
            PE.ReadOnly = False
            If PE.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The in-memory row and Rtb are updated before the UPDATE, so the grid shows the
                ' edit without a reload.
                Pg.CurrentDr("OBSERVATION") = If(IsRichText, PE.RTB.Rtf, PE.RTB.Text)
                If IsRichText Then : Rtb.Rtf = PE.RTB.Rtf : Else : Rtb.Text = PE.RTB.Text : End If
                Pold.ExecuteQuery("UPDATE SYS_LISTE SET OBSERVATION = '" + Pg.CurrentDr("OBSERVATION").ToString().Replace("'", "''") + "' WHERE SYS_LISTE = '" + Pg.CurrentDr("SYS_LISTE").ToString().Replace("'", "''") + "' AND VALEUR = '" + Pg.CurrentDr("VALEUR").ToString().Replace("'", "''") + "'", False, 0)
            End If
            ' Runs whether the dialog was confirmed or cancelled.
            PE.Dispose()
        End If
    End Sub

    Private Sub Pg_DoubleClick(sender As Object, e As EventArgs) Handles Pg.DoubleClick
        ' Closing with OK lets a caller that shows this form as a dialog tell a row choice apart
        ' from a cancel.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

End Class
