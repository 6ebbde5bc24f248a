''' <summary>
''' Dialog that lets the user pick a display format from a fixed list, then confirm or cancel. The
''' constructor fills a two-column table that pairs a French label with an identifier and binds it
''' to the list box Lb. Each selection copies the chosen identifier into TxtFormat, where it can
''' still be edited. Double-clicking copies and accepts in one step. Apply and Cancel set
''' DialogResult before closing, so a caller that shows the form modally can tell which button ended
''' it.
''' </summary>
Public Class PolyFormat
    Inherits BaseForm

    Private _Drs As DataRow()

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Columns added without a type hold strings, and the type check in the selection handler
        ' relies on that.
        Dim Dt As DataTable = New DataTable("Liste")
        Dt.Columns.Add("Description")
        Dt.Columns.Add("Id")

        ' One two-slot array is reused for every entry: slot 0 is the label shown to the user and
        ' slot 1 is the identifier copied to TxtFormat. Rows.Add builds a new row from the array's
        ' current values, so overwriting the array afterwards leaves earlier rows unchanged.
        Dim row As String() = New String(1) {}

        row(0) = "Numérique (0)"
        ' Identifiers such as N0, C2, P, d or G are standard .NET format strings, while others
        ' like N*, rtf, html or aes-256* are keywords in the same column.
        row(1) = "N0"
        Dt.Rows.Add(row)

        row(0) = "Numérique (0.0)"
        row(1) = "N1"
        Dt.Rows.Add(row)

        row(0) = "Numérique (0.00)"
        row(1) = "N2"
        Dt.Rows.Add(row)

        row(0) = "Numérique (0.000)"
        row(1) = "N3"
        Dt.Rows.Add(row)

        row(0) = "Numérique (0.0000)"
        row(1) = "N4"
        Dt.Rows.Add(row)

        row(0) = "Numérique (Auto)"
        row(1) = "N*"
        Dt.Rows.Add(row)

        row(0) = "Kilo (0.00 Kg)"
        row(1) = "0.00 Kg"
        Dt.Rows.Add(row)

        row(0) = "M2 (0.00 m2)"
        row(1) = "0.00 m2"
        Dt.Rows.Add(row)

        row(0) = "M3 (0.000 m3)"
        row(1) = "0.000 m3"
        Dt.Rows.Add(row)

        row(0) = "Monétaire (0 €)"
        row(1) = "C0"
        Dt.Rows.Add(row)

        row(0) = "Monétaire (0.0 €)"
        row(1) = "C1"
        Dt.Rows.Add(row)

        row(0) = "Monétaire (0.00 €)"
        row(1) = "C2"
        Dt.Rows.Add(row)

        row(0) = "Pourcentage (100.00 %)"
        row(1) = "P"
        Dt.Rows.Add(row)

        row(0) = "Date (10/11/2016)"
        row(1) = "d"
        Dt.Rows.Add(row)

        row(0) = "Date (10/11/16)"
        row(1) = "dd/MM/yy"
        Dt.Rows.Add(row)

        row(0) = "Date (Lundi 11 Janvier 2016"
        row(1) = "D"
        Dt.Rows.Add(row)

        row(0) = "Date (Lundi 11 Janvier 2016 15:32"
        row(1) = "f"
        Dt.Rows.Add(row)

        row(0) = "Date (Lundi 11 Janvier 2016 15:32:15"
        row(1) = "F"
        Dt.Rows.Add(row)

        row(0) = "Date (10/11/16 15:32)"
        row(1) = "dd/MM/yy HH:mm"
        Dt.Rows.Add(row)

        row(0) = "Date (10/11/16 15:32:15)"
        row(1) = "dd/MM/yy HH:mm:ss"
        Dt.Rows.Add(row)

        row(0) = "Date (10/11/2016 15:32)"
        row(1) = "g"
        Dt.Rows.Add(row)

        row(0) = "Date (10/11/2016 15:32:15)"
        row(1) = "G"
        Dt.Rows.Add(row)

        row(0) = "Heure (15:32)"
        row(1) = "t"
        Dt.Rows.Add(row)

        row(0) = "Heure (15:32:15)"
        row(1) = "T"
        Dt.Rows.Add(row)

        row(0) = "Texte avec mise en forme (RTF)"
        row(1) = "rtf"
        Dt.Rows.Add(row)

        row(0) = "Texte html"
        row(1) = "html"
        Dt.Rows.Add(row)

        row(0) = "Editeur de Texte"
        row(1) = "text"
        Dt.Rows.Add(row)

        row(0) = "Editeur de Requête"
        row(1) = "query"
        Dt.Rows.Add(row)

        row(0) = "Editeur XML"
        row(1) = "xml"
        Dt.Rows.Add(row)

        row(0) = "Fonction Externe"
        row(1) = "externe"
        Dt.Rows.Add(row)

        row(0) = "Choisir un fichier image"
        row(1) = "imgfolder"
        Dt.Rows.Add(row)

        row(0) = "Choisir un fichier"
        row(1) = "folder"
        Dt.Rows.Add(row)

        row(0) = "Dessiner"
        row(1) = "draw"
        Dt.Rows.Add(row)

        row(0) = "Password"
        row(1) = "password"
        Dt.Rows.Add(row)

        row(0) = "Chiffrement des données AES-256 (Visible)"
        row(1) = "aes-256"
        Dt.Rows.Add(row)

        row(0) = "Chiffrement des données AES-256 (Affichage Mot de passe)"
        row(1) = "aes-256*"
        Dt.Rows.Add(row)

        row(0) = "Police de Caractère"
        row(1) = "font"
        Dt.Rows.Add(row)

        row(0) = "Tout en Majuscules"
        row(1) = "AA"
        Dt.Rows.Add(row)

        row(0) = "Tout en Minuscules"
        row(1) = "aa"
        Dt.Rows.Add(row)

        row(0) = "Première Lettre en Majuscule"
        row(1) = "Aa"
        Dt.Rows.Add(row)


        row(0) = "Première Lettre de Chaque Mot en Majuscule"
        row(1) = "AaA"
        Dt.Rows.Add(row)

        ' DataSource is assigned before DisplayMember and ValueMember, so the list briefly binds
        ' whole rows.
        Lb.DataSource = Dt
        Lb.DisplayMember = "Description"
        Lb.ValueMember = "Id"

    End Sub

    Private Sub Lb_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Lb.SelectedIndexChanged
        ' While ValueMember is unset, SelectedValue is the DataRowView item rather than the Id
        ' string. The check skips that case, so only identifiers reach TxtFormat.
        If Lb.SelectedValue.GetType = GetType(String) Then
            TxtFormat.Text = Lb.SelectedValue
        End If

    End Sub

    Private Sub Lb_DoubleClick(sender As Object, e As EventArgs) Handles Lb.DoubleClick

        ' Both handlers are called with Nothing arguments, which works because neither reads
        ' sender or e.
        Lb_SelectedIndexChanged(Nothing, Nothing)
        OK_Button_Click(Nothing, Nothing)

    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        ' ShowDialog returns this value to the caller, and the Cancel handler sets Cancel the same
        ' way.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
