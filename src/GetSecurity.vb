Friend Class GetSecurity
    Inherits BaseForm
                        '==============================================
    Private _CalcKey As Integer                  'Clé calculée pour comparer
                        '==============================================
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Id is only displayed, read-only; CalcKey is the sole value the typed key is checked against.
    ''' </summary>
    Friend Sub New(Id As String, CalcKey As Integer)
    
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Me.DontSavePosition = True
        Me.StartPosition = FormStartPosition.CenterScreen
    
        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent
        TxtSecurityCode.Text = Id
        _CalcKey = CalcKey 
        
    End Sub

    Private Sub TxtKey_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtKey.TextChanged
        Try
            ' CDbl throws on empty or non-numeric text, so the Catch keeps Ok disabled until the
            ' typed key equals _CalcKey as a number.
            Ok.Enabled = CDbl(TxtKey.Text) = _CalcKey
        Catch
            Ok.Enabled = False
        End Try
    End Sub
    
    Private Sub BtnDemo_Click(sender As Object, e As EventArgs) Handles BtnDemo.Click
        
    End Sub
End Class
