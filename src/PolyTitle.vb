' Shows a stacked list of a polymorphe's ancestor labels, one HLine-high row each, and lets the
' user jump to one of them or maximize the view that hosts it. Build walks up the ParentPolymorphe
' chain, filling Libs with labels and Ps with the matching polymorphes, then sizes the control to
' the row count. Paint draws each row with growing indentation, highlights the row under the mouse
' (tracked in Movey by MouseMove and MouseLeave) and draws a maximize or minimize icon in the
' top-right square. A click on a row maps it back to its Ps entry and makes that polymorphe
' current. A click on the icon collapses or restores the enclosing SplitContainer panels.
Imports SQPZFunctions

Public Class PolyTitle
    ''' <summary>
    ''' Newline-separated labels: the top row is the farthest ancestor. An empty value makes the
    ''' next Build start a fresh Ps, so callers reset it to "" before rebuilding.
    ''' </summary>
    Public Libs As String
    ''' <summary>
    ''' When True, rows are never highlighted and clicks on rows do nothing.
    ''' </summary>
    Public FixedLib As Boolean = False
    Private DefaultFontLib As New Font("Arial Narrow", 14)
    ''' <summary>
    ''' Filled nearest parent first, so it runs in the opposite order to the rows of Libs.
    ''' </summary>
    Private Ps As New List(Of Polymorphe)
    Private MaximWindows As Boolean = False
    ''' <summary>
    ''' Panel1s collapsed by the last maximize, reopened on restore.
    ''' </summary>
    Private LCollapsed As List(Of Control)
    ''' <summary>
    ''' Mouse Y inside the control, or -1 when the mouse is outside so no row matches, since rows
    ''' start at 0.
    ''' </summary>
    Dim Movey As Short = -1
    Const HLine As Short = 24
    ''' <summary>
    ''' Recursive: each level handles P, then calls itself on P's parent with the same
    ''' CallPolymorphe. The caller's own label is skipped, so with the chain P0 to P1 to P2, Ps
    ''' becomes [P1, P2] and Libs becomes "P2" &amp; vbLf &amp; "P1".
    ''' </summary>
    Public Sub Build(CallPolymorphe As Polymorphe, P As Polymorphe)
        'POUR LE SPECIALPANEL
        If Libs = "" Then
            Ps.Clear()
        End If
        ' An attached caller shows only its own translated title: nothing is added to Ps and the
        ' climb stops here.
        If P.IsAttachPolymorphe And CallPolymorphe Is P Then
            'on garde le libelle
            Libs = Appli.App.Traduction(ReplaceAccodance(P, P.CurrentDr, P._Title, False, False, Nothing, Nothing, False, False, False, Nothing))
        Else
            If CallPolymorphe IsNot P Then
                ' Falls back to the Id when the resolved label is empty.
                Dim _Lib As String = ReplaceAccodance(P, P.CurrentDr, P.Libs, False, False, Nothing, Nothing, False, True, False, Nothing)
                If _Lib = "" Then
                    _Lib = P.Id
                End If
                Ps.Add(P)
                Libs = _Lib + If(Libs = "", "", vbLf + Libs)
            End If
            If P.ParentPolymorphe IsNot Nothing Then
                Build(CallPolymorphe, P.ParentPolymorphe)
            End If
        End If
        ' For example, two rows give 48 pixels.
        Height = Libs.Split(vbLf).Count * HLine
    End Sub
    ''' <summary>
    ''' Skips attached polymorphes up the chain. Every attached polymorphe on the way is expected to
    ''' have a parent.
    ''' </summary>
    Private Function GetMainPolymorphe(P As Polymorphe) As Polymorphe
        If P.IsAttachPolymorphe Then
            Return GetMainPolymorphe(P.ParentPolymorphe)
        End If
        Return P
    End Function
    ''' <summary>
    ''' Climbs the parent chain; wherever it passes through Panel2 of a SplitContainer, an open Panel1 is
    ''' collapsed and recorded so it can be reopened later.
    ''' </summary>
    Private Sub MaximizePolymorphe(c As System.Windows.Forms.Control)
        If c IsNot Nothing Then
            If c.GetType Is GetType(System.Windows.Forms.SplitterPanel) Then
                Dim Sp As SplitContainer = CType(c.Parent, SplitContainer)
                If Sp.Panel2 Is c AndAlso Not Sp.Panel1Collapsed Then
                    Sp.Panel1Collapsed = True
                    LCollapsed.Add(Sp.Panel1)
                End If
            End If
            MaximizePolymorphe(c.Parent)
        End If
    End Sub
    ''' <summary>
    ''' True starts a new record and walks up from this control's parent. False reopens each
    ''' recorded Panel1 whose parent is still a SplitContainer.
    ''' </summary>
    Public Sub MaximizePolymorphe(Value As Boolean)
        MaximWindows = Value
        If MaximWindows Then
            LCollapsed = New List(Of Control)
            MaximizePolymorphe(Parent)
        Else
            If LCollapsed IsNot Nothing Then
                For Each c As Control In LCollapsed
                    Dim Sp As SplitContainer = CType(c.Parent, SplitContainer)
                    If Sp IsNot Nothing Then
                        Sp.Panel1Collapsed = False
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Nothing is drawn until Pold is set.
    ''' </summary>
    Private Sub PolyTitle_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        If Pold IsNot Nothing Then
            Try
                Dim h As Long = 0
                Dim i As Integer = 1
                Dim c As Short = Libs.Split(vbLf).Length
                Dim Tab As Short = 0
                Dim MyLib As SolidBrush
                For Each l As String In Libs.Split(vbLf)
                    ' Row n is indented by n spaces, giving a staircase from root to nearest
                    ' parent.
                    l = (If(Tab > 0, "".PadRight(Tab, " "c), "")) + l
                    ' A row is red when Movey falls in [h, h + HLine). For example, Movey = 30
                    ' lights the second row (24 to 47).
                    If Movey >= h And Movey < h + HLine And FixedLib = False Then
                        MyLib = New SolidBrush(Color.Red)
                    Else
                        MyLib = New SolidBrush(DefaultForeColorPolymorpheTitle)
                    End If
                    e.Graphics.DrawString(l, DefaultFontLib, MyLib, New Rectangle(0, h, Me.Width, HLine))
                    MyLib.Dispose()
                    If c > 0 And c >= i Then
                        'VISUALISATION MAX
                        e.Graphics.DrawImage(If(MaximWindows, My.Resources.Minimize, My.Resources.Maximize), New Rectangle(Me.Width - HLine, 0, HLine, HLine))
                    End If
                    h += HLine
                    i += 1
                    Tab += 1
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Open text box edits are closed first, so their lost-focus handling runs before the current
    ''' polymorphe changes.
    ''' </summary>
    Private Sub PolyTitle_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        If Pols.CurrentPolyGrid IsNot Nothing Then
            'FIXE LES LOSTFOCUS SUR LES Textboxs
            DestroyTxt(Pols.CurrentPolyGrid)
        End If
        ' Row clicks are handled only when Ps has entries and the click is outside the icon
        ' square.
        If Ps.Count > 0 And Not (e.X >= Width - HLine And e.Y < HLine) Then
            Dim h As Long
            Dim i As Short = 0
            For Each l As String In Libs.Split(vbLf)
                If e.Y >= h And e.Y < h + HLine And FixedLib = False Then
                    Dim P As Polymorphe
                    ' Row i is turned into a Ps index counted from the end. With Ps = [P1, P2],
                    ' row 0 gives Ps(1) = P2 and row 1 gives Ps(0) = P1. A row beyond Ps falls
                    ' back to Ps(0).
                    If Ps.Count <= i Then
                        P = Ps.Item(0)
                    Else
                        P = Ps.Item(Ps.Count - i - 1)
                    End If
                    Dim MainPolymorphe As Polymorphe
                    ' A polymorphe loaded from the 3D view or a menu is shown itself. Any other is
                    ' replaced by its first non-attached ancestor.
                    If P.LoadFrom3DOrMenu Then
                        'sous menu contextuel CP
                        MainPolymorphe = P
                    Else
                        'POLYMORPHE PRINCIPAL
                        MainPolymorphe = GetMainPolymorphe(P)
                    End If
                    Pols.AddInSPPanel(MainPolymorphe, False, "", DefaultBackColorAction)
                    Pols.CurrentPol = MainPolymorphe
                    If P.CurrentPolyGrid IsNot Nothing Then
                        P.CurrentPolyGrid.Focus()
                    End If
                    Pols.CPMnu.LoadData(P.Id, Nothing, True, False)
                    Dim c As Polymorphe
                    ' The polymorphes called from P are disposed after the menu reloads. The
                    ' forced collection then reclaims them.
                    For Each c In P.CallPolymorphe
                        'SUPPRESSION DES CP 
                        c.Dispose()
                    Next
                    GC.Collect()
                    Pols.PTab.CurrentPTab.CurrentPol = MainPolymorphe
                End If
                h += HLine
                i += 1
            Next
        Else
            'MAXIMISATION DES POLYMORPHES
            If e.X >= Width - HLine Then
                ' Reached by a click in the HLine-wide square at the top right corner, or at the
                ' right edge when Ps is empty.
                MaximizePolymorphe(Not MaximWindows)
            End If
        End If
    End Sub
    Private Sub PolyTitle_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Try
            Movey = e.Y
            Refresh()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub PolyTitle_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        Movey = -1
        Refresh()
    End Sub
End Class
