' Shows a location inside an embedded WebBrowser that fills Panel1, with toolbar buttons to
' regenerate, go back, return to the start location or open the page externally. LoadUrl stores
' each address it accepts in Start, and the Up, Root and Navigated handlers compare the current
' location against it. The constructor writes a browser emulation value for the running executable
' under the current user's registry.
Imports Microsoft.Win32

Public Class GED2
    Inherits BaseForm

    Friend WithEvents Wb As WebBrowser
    Private Start As String
    Public StopEvt As Boolean
    Public Sub New()
        MyBase.New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Runs before the WebBrowser is created, so the emulation setting is already in the
        ' registry when the control starts.
        SetBrowserFeatureControl()
        ' Ajoutez une instance de WebBrowser au formulaire
        Wb = New WebBrowser() With {
            .Dock = DockStyle.Fill
        }
        Panel1.Controls.Add(Wb)

        ' Ajouter le name de l'applicatoin au WebBrowserEmulationMode
        Dim appName = Process.GetCurrentProcess().ProcessName & ".exe"
        Using key = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
            key.SetValue(appName, 11001, RegistryValueKind.DWord)
        End Using

    End Sub

    Private Sub SetBrowserFeatureControl()
        ' Ajouter le name de l'applicatoin au WebBrowserEmulationMode

        Dim AppName As String = Process.GetCurrentProcess().ProcessName + ".exe"
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION")
            Key.SetValue(AppName, 11001, RegistryValueKind.DWord)
        End Using
    End Sub
    Sub LoadUrl(url As String, Optional Reload As Boolean = False)
        ' And binds tighter than Or, so this exits whenever StopEvt is set, or when url already
        ' matches the loaded path and no reload is asked.
        If StopEvt Or url = Wb.Url?.LocalPath And Reload = False Then Exit Sub
        Start = url
        Try
            Wb.Url = New Uri(url)
            Text = url
        Catch
            Wb.Url = Nothing
        End Try
        TxtLink.Text = url
    End Sub
    Private Sub TSNew_Click(sender As Object, e As EventArgs) Handles TSNew.Click
        GetPathGEDAndCreateDirectory(Pols.CurrentPolyGrid, True)
        ' Forces a reload, since Start usually equals the page already shown.
        LoadUrl(Start, True)
    End Sub
    Private Sub TSUp_Click(sender As Object, e As EventArgs) Handles TSUp.Click
        If Wb.Url.LocalPath <> Start Then
            Wb.GoBack()
        End If
    End Sub
    Private Sub TSRoot_Click(sender As Object, e As EventArgs) Handles TSRoot.Click
        LoadUrl(Start, False)
    End Sub

    Private Sub GED2_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        _GED2 = Nothing
    End Sub

    Private Sub TSOpen_Click(sender As Object, e As EventArgs) Handles TSOpen.Click
        FollowHyperLink(Wb.Url.AbsoluteUri)
    End Sub

    Private Sub Wb_Navigated(sender As Object, e As WebBrowserNavigatedEventArgs) Handles Wb.Navigated
        ' Compares ignoring case, so both buttons turn off once back at Start.
        TSUp.Enabled = e.Url.LocalPath.ToLower <> Start.ToLower
        TSRoot.Enabled = e.Url.LocalPath.ToLower <> Start.ToLower
        TxtLink.Text = Wb.Url.ToString
    End Sub

End Class
