' Shows panel Pn as a semi-transparent, topmost window filling the form. LoadData warns if the
' database object ElNAvigator_Avant is missing but still passes the Guid to Pn. Escape in Pn
' closes the form, and Pn's messages become the caption.
Imports System.Windows.Forms.DataVisualization.Charting
Imports SQPZFunctions

Public Class ElNavigator : Inherits BaseForm

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Pn.Dock = DockStyle.Fill
        Me.Controls.Add(Pn)
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.Opacity = 0.8
        Me.KeyPreview = True

    End Sub
    Public Sub LoadData(ByVal Id As Guid)

        ' An empty result is read as the object not existing. Loading still goes on after the
        ' warning.
        If Pold.GetDataScalar("SELECT NAME FROM dbo.sysobjects WHERE NAME = 'ElNAvigator_Avant'", False, False, 30000) = "" Then

            PolyMessage(App.Traduction("Vous devez vous connecter en Administrateur(Sa) au moins une fois pour mettre a jour la base de données,") + vbCrLf +
                     App.Traduction("et faire fonctionner correctement ElNavigator"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

        End If
        Pn.LoadData(Id)
    End Sub
    Private Sub ElNavigator_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Resets ElNav so it no longer refers to this closed form.
        ElNav = Nothing
    End Sub

    Private Sub Pn_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Pn.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub Pn_Message(ByVal Msg As String) Handles Pn.Message
        Me.Text = "El Navigator - " & Msg
    End Sub

End Class
