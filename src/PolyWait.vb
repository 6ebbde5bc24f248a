Imports System.Windows.Forms
Public Class PolyWait

    ''' <summary>
    ''' InitializeComponent must run first because it creates LblInfos and the PRB progress bar.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub


End Class
