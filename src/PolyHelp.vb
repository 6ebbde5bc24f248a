' Shows help content in the form: the news label loads News.rtf from the startup folder as rich
' text into Rtb, which then becomes the only control docked in Sp.Panel2. The help, presentation
' and forum labels, and links clicked inside the text, are all handed to FollowHyperLink.
Partial Public Class PolyHelp
    Sub LoadDataRTF(ByVal RTF As String)
        Try
            ' Text that is not valid RTF makes this setter throw, so the catch shows the raw
            ' string as plain text instead.
            Rtb.Rtf = RTF
        Catch
            Rtb.Text = RTF
        End Try
        ' This makes Rtb format URLs in the text as links, and clicking one raises LinkClicked,
        ' handled below.
        Rtb.DetectUrls = True
        AddInSpPanel(Rtb)
    End Sub

    Private Sub Rtb_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles Rtb.LinkClicked
        'Lien hypertexte
        FollowHyperLink(e.LinkText)
    End Sub

    Public Sub LoadHelp()
        FollowHyperLink("http://www.editeur.example/Sequoia_doc/SQPX_Guide_Utilisateur.htm")
    End Sub

    Public Sub LoadPresentation()
        FollowHyperLink("http://www.editeur.example/Sequoia_doc/SQPX_Presentation_detaillee.htm")
    End Sub

    Public Sub LoadDataNews()
        Try
            ' A missing or unreadable file throws before LoadDataRTF runs, so the panel keeps
            ' whatever it already showed.
            LoadDataRTF(System.IO.File.ReadAllText(Application.StartupPath & "\News.rtf"))
        Catch
        End Try
    End Sub

    Private Sub AddInSpPanel(ByVal O As Object)
        ' O is typed Object, so dock is resolved late, at run time.
        O.dock = DockStyle.Fill
        Sp.Panel2.Controls.Clear()
        Sp.Panel2.Controls.Add(O)
    End Sub

    Private Sub LblNews_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LblNews.LinkClicked
        LoadDataNews()
    End Sub

    Private Sub LblHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LblHelp.LinkClicked
        LoadHelp()
    End Sub

    Private Sub LblPresentation_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LblPresentation.LinkClicked
        LoadPresentation()
    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to Lk_Forum.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles Lk_Forum.LinkClicked
        FollowHyperLink("http://forum.editeur.example/")
    End Sub

End Class
