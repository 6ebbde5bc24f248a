' Draws a wrapping strip of tabs on a panel and keeps it in step with the Pols display area. Each
' tab holds either a Polymorphe (MainPol plus the CurrentPol shown for it) or any other object.
' AddTab creates or reselects tabs, and AdjustHeight lays them out into each PolyTab.R and sizes
' the panel. The Paint and mouse handlers both work only from those stored rectangles: moving sets
' the hover tab, a click shows the tab's object through Pols.ViewObjectInPols or closes it, and
' Ctrl+wheel rescales the font. CloseTab empties the display, disposes the tab's contents and,
' unless told not to, shows a neighbor, so any change to Lp or zoom needs AdjustHeight before
' Refresh.
Imports System.Drawing
Imports System.Windows.Forms
Imports SQPZFunctions

Public Class PolyTabs
    Inherits Panel
    ''' <summary>
    ''' Tabs in display order; layout, painting, hit testing and the choice of neighbor on close all
    ''' follow this order.
    ''' </summary>
    Public Lp As New List(Of PolyTab)
    Public Ft As New Font("Arial Narrow", 12)
    ''' <summary>
    ''' Tab under the pointer. Only MouseLeave clears it, so moving over empty space keeps the last
    ''' hovered tab highlighted.
    ''' </summary>
    Private HoverP As PolyTab
    Public CurrentPTab As PolyTab
    ''' <summary>
    ''' Side of the close icon in pixels, used both to draw it and to size its click area in
    ''' MouseUp.
    ''' </summary>
    Private Const SzImg As Int16 = 8
    ''' <summary>
    ''' One-shot flag: while set, the next AddTab with a non-Polymorphe object replaces the current
    ''' tab's CurrentObject instead of adding a tab. Any AddTab call resets it.
    ''' </summary>
    Public IsSubAction As Boolean = False
    Friend WithEvents CmnuTc As New ContextMenuStrip
    Friend WithEvents TSClose As New ToolStripMenuItem
    Friend WithEvents TSCloseAllExceptSelect As New ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As New ToolStripSeparator
    Friend WithEvents TSClosedAll As New ToolStripMenuItem
    Private _Zoom As Decimal = 1

    ''' <summary>
    ''' The panel starts with zero height and only grows once AdjustHeight has tabs to lay out.
    ''' </summary>
    Public Sub New()
        TSClose.Image = My.Resources.Close_24
        TSClose.Size = New Size(230, 26)
        TSClose.Text = "Fermer"
        TSCloseAllExceptSelect.Image = My.Resources.CloseAll_24
        TSCloseAllExceptSelect.Size = New Size(230, 26)
        TSCloseAllExceptSelect.Text = "Fermer tout sauf cet élément"
        ToolStripSeparator1.Size = New Size(227, 6)
        TSClosedAll.Size = New Size(230, 26)
        TSClosedAll.Text = "Tout Fermer"
        DoubleBuffered = True
        Height = 0
        BackColor = SystemColors.WindowFrame
        CmnuTc.Items.AddRange(New ToolStripItem() {TSClose, TSCloseAllExceptSelect, ToolStripSeparator1, TSClosedAll})
        ContextMenuStrip = CmnuTc
    End Sub

    ''' <summary>
    ''' A Polymorphe with no parent, or any Polymorphe while Shift is held, gets its own tab, unless
    ''' a tab with the same Idp already exists, which is then just selected. A child Polymorphe
    ''' without Shift replaces CurrentPol in the current tab. Every other object always gets a new
    ''' tab.
    ''' </summary>
    Public Sub AddTab(O As Object, Title As String, ColorTab As Color)
        If IsSubAction And O.GetType IsNot GetType(Polymorphe) Then
            IsSubAction = False
            CurrentPTab.CurrentObject = O
            Exit Sub
        End If
        ColorTab = General.Isnull(ColorTab, DefaultBackColorAction)
        IsSubAction = False
        If O.GetType Is GetType(Polymorphe) Then
            Dim P As Polymorphe = CType(O, Polymorphe)
            If P.ParentPolymorphe Is Nothing Or (P.ParentPolymorphe IsNot Nothing And My.Computer.Keyboard.ShiftKeyDown) Then
                For Each Pt As PolyTab In Lp
                    If Pt.MainPol Is Nothing Then Continue For
                    If Pt.MainPol.Idp = P.Idp Then
                        CurrentPTab = Pt
                        Me.Refresh()
                        Exit Sub
                    End If
                Next
                Lp.Add(New PolyTab(O, Title, ColorTab))
                If P.ParentPolymorphe IsNot Nothing Then
                    If P.ParentPolymorphe.ChildDetachPolymorphe Is Nothing Then P.ParentPolymorphe.ChildDetachPolymorphe = New List(Of Polymorphe)
                    P.ParentPolymorphe.ChildDetachPolymorphe.Add(P)
                    ' Reads CurrentPTab before it is reassigned below, so a detached child takes
                    ' the color of the tab that was current when it was opened.
                    Lp(Lp.Count - 1).ColorTab = CurrentPTab.ColorTab
                    P.PolT.FixedLib = True
                End If
                CurrentPTab = Lp(Lp.Count - 1)
                CurrentPTab.MainPol = P
                AdjustHeight()
            Else
                CurrentPTab.CurrentPol = P
            End If
        Else
            ' Non-Polymorphe objects are not checked for duplicates, so opening the same object
            ' twice makes two tabs.
            Lp.Add(New PolyTab(O, Title, ColorTab))
            CurrentPTab = Lp(Lp.Count - 1)
            AdjustHeight()
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Places each tab left to right, starting a new row when the running x plus the title width
    ''' exceeds the panel width. Each tab is 15 pixels wider than its text to leave room for the
    ''' close icon and the color marker. Example: panel width 300 and text widths 120 then 170: the
    ''' first tab gets x 0 and width 135, then 135 + 170 = 305 &gt; 300, so the second starts a new
    ''' row at x 0.
    ''' </summary>
    Public Sub AdjustHeight()
        If Lp.Count = 0 Then
            Height = 0
            Exit Sub
        End If
        Dim y As Integer = 2
        Dim x As Decimal
        Dim Sz As SizeF
        For Each Pt As PolyTab In Lp
            Sz = GetSizeString(Pt.Title, New Font(Ft.FontFamily, Ft.Size * CSng(_Zoom)), -1, Nothing, Nothing)
            If CSng(x) + Sz.Width > Width Then
                x = 0
                y += Sz.Height + 2
            End If
            Pt.R = New Rectangle(x, y, Sz.Width + 15, Sz.Height)
            x += Sz.Width + 15
        Next
        ' Uses the size of the last measured title, so the panel height assumes the last row is as
        ' tall as the last tab.
        Height = y + Sz.Height + 4
    End Sub

    ''' <summary>
    ''' Compares by reference, so only a Polymorphe that is some tab's MainPol can be selected here;
    ''' otherwise nothing changes.
    ''' </summary>
    Public Sub ViewPol(P As Polymorphe)
        For Each Pt As PolyTab In Lp
            If Pt.MainPol Is P Then
                CurrentPTab = Pt
                Refresh()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub PolyTab_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        Try
            e.Graphics.Clear(DefaultBackColorTabBC)
            For Each Pt As PolyTab In Lp
                ' The hover fill takes precedence, so the current tab loses its own fill while the
                ' pointer is over it.
                If Pt Is HoverP Then
                    Using HoverBr As New SolidBrush(DefaultBackColorTabHover)
                        e.Graphics.FillRectangle(HoverBr, Pt.R)
                    End Using
                ElseIf Pt Is CurrentPTab Then
                    Using TabBr As New SolidBrush(DefaultBackColorTab)
                        e.Graphics.FillRectangle(TabBr, Pt.R)
                    End Using
                End If
                If Pt Is HoverP Or Pt Is CurrentPTab Then e.Graphics.DrawImage(My.Resources.Close_8x8, New Rectangle(Pt.R.Left + Pt.R.Width - 12, Pt.R.Top + 1, SzImg, SzImg))
                ' Color marker box 14 pixels in from the right edge. Below zoom 1.2 it fills the
                ' lower half of the tab minus 2 pixels, and from 1.2 up it is a fixed 12x12 box
                ' near the bottom.
                Dim R As New Rectangle(Pt.R.Left + Pt.R.Width - 14, Pt.R.Top + If(CDbl(_Zoom) < 1.2, Pt.R.Height / 2, Pt.R.Height - 14), 12, If(CDbl(_Zoom) < 1.2, Pt.R.Height / 2 - 2, 12))
                Using ColBr As New SolidBrush(Pt.ColorTab), BlackPen As New Pen(Color.Black)
                    ' The current tab shows a downward triangle (top corners to bottom middle) and
                    ' the others a circle, both filled with the tab's color.
                    If Pt Is CurrentPTab Then
                        Dim pts As PointF() = New PointF() {New PointF(R.Left, R.Top), New PointF(R.Left + R.Width, R.Top), New PointF(R.Left + R.Width / 2, R.Top + R.Height), New PointF(R.Left, R.Top)}
                        e.Graphics.FillPolygon(ColBr, pts)
                        e.Graphics.DrawPolygon(BlackPen, pts)
                    Else
                        e.Graphics.FillEllipse(ColBr, R)
                        e.Graphics.DrawEllipse(BlackPen, R)
                    End If
                End Using
                Using TitleFont As New Font(Ft.FontFamily, Ft.Size * CSng(_Zoom)), TitleBr As New SolidBrush(DefaultForeColorTab)
                    e.Graphics.DrawString(Pt.Title, TitleFont, TitleBr, New Rectangle(Pt.R.Left, Pt.R.Top, Pt.R.Width, Pt.R.Height))
                End Using
            Next
            ' Underline the whole strip in the tab color so the bottom row reads as attached to
            ' the content below.
            If Lp.Count > 0 Then
                Using LinePen As New Pen(DefaultBackColorTab, 3)
                    e.Graphics.DrawLine(LinePen, 0, Height - 3, Width, Height - 3)
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PolyTab_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Try
            For Each Pt As PolyTab In Lp
                ' Edges count as inside. The first matching tab in Lp wins.
                If Pt.R.Left <= e.X And Pt.R.Left + Pt.R.Width >= e.X And Pt.R.Top <= e.Y And Pt.R.Top + Pt.R.Height >= e.Y Then
                    HoverP = Pt
                    Refresh()
                    Exit Sub
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub PolyTabs_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        Try
            If My.Computer.Keyboard.CtrlKeyDown Then
                ' Each notch scales by 1.1 and the result is clamped to 0.75..2. Example: from 1,
                ' three notches down give 0.909, 0.826, 0.751, and a fourth gives 0.683, clamped
                ' to 0.75. The value is saved per screen size.
                If e.Delta > 0 Then _Zoom *= 1.1 Else _Zoom /= 1.1
                If CDbl(_Zoom) < 0.75 Then _Zoom = 0.75D
                If _Zoom > 2 Then _Zoom = 2
                Appli.App.SetConfigElement("polytab/zoom/" & GetScreenDim(), CStr(_Zoom))
                AdjustHeight()
                Refresh()
            End If
        Catch

        End Try
    End Sub

    Private Sub PolyTab_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        HoverP = Nothing
        Refresh()
    End Sub

    Friend Sub PolyTab_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        ' Any open cell editor on the current grid is removed before the click is handled.
        If Pols.CurrentPolyGrid IsNot Nothing Then DestroyTxt(Pols.CurrentPolyGrid)
        Dim PTb As PolyTab
        For i As Integer = 0 To Lp.Count - 1
            PTb = Lp(i)
            If PTb.R.Left <= e.X And PTb.R.Left + PTb.R.Width >= e.X And PTb.R.Top <= e.Y And PTb.R.Top + PTb.R.Height >= e.Y Then
                ' The close area is the top SzImg pixels of the tab's rightmost 12 pixels, left
                ' button only; anywhere else in the tab selects it.
                If e.X >= PTb.R.Left + PTb.R.Width - SzImg - 4 And e.Y >= PTb.R.Top And e.Y <= PTb.R.Top + SzImg And e.Button = Windows.Forms.MouseButtons.Left Then
                    CloseTab(PTb, False)
                    Exit Sub
                Else
                    CurrentPTab = PTb
                    If PTb.CurrentObject IsNot Nothing AndAlso PTb.CurrentObject.GetType Is GetType(PolyReportDesign) Then
                        Pols.ViewObjectInPols(PTb.CurrentObject)
                        ' If showing the report left the tab holding something other than a
                        ' PolyReportDesign, the menu and Pols.CurrentPol are left untouched.
                        If PTb.CurrentObject.GetType IsNot GetType(PolyReportDesign) Then Exit For
                        If CBool(PTb.CurrentObject.IsNewReport) Then
                            Pols.CPMnu.LoadData("System__WebViewPolyReport", General.GetXmlElementFromXElement(Appli.App.Xelt("xMenuWebViewPolyReport")), True, False)
                        Else
                            Pols.CPMnu.LoadData("System__PolyReport", General.GetXmlElementFromXElement(Appli.App.Xelt("xMenuPolyReport")), True, False)
                        End If
                        Pols.CurrentPol = CType(PTb.CurrentObject, PolyReportDesign).CallPolymorphe
                    ElseIf PTb.MainPol IsNot Nothing Then
                        ' Nothing is redisplayed when the tab's object already sits in Panel1. A
                        ' Polymorphe tab shows CurrentPol when Panel1 is empty or CurrentPol came
                        ' from 3D or a menu, and falls back to MainPol otherwise.
                        If Pols.Spc_Double.Panel1.Controls.Count = 0 Then
                            Pols.ViewObjectInPols(PTb.CurrentPol)
                        ElseIf PTb.CurrentPol Is Pols.Spc_Double.Panel1.Controls(0) Then
                            Exit For
                        ElseIf PTb.CurrentPol.LoadFrom3DOrMenu Then 'Menu
                            Pols.ViewObjectInPols(PTb.CurrentPol)
                        Else
                            Pols.ViewObjectInPols(PTb.MainPol)
                        End If
                    Else
                        If Pols.Spc_Double.Panel1.Controls.Count = 0 Then
                            Pols.ViewObjectInPols(PTb.CurrentObject)
                        ElseIf PTb.CurrentObject Is Pols.Spc_Double.Panel1.Controls(0) Then
                            Exit For
                        Else
                            Pols.ViewObjectInPols(PTb.CurrentObject)
                        End If
                    End If
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties the display panel only if it is showing this tab's object, then disposes that object
    ''' by kind. The whole body swallows exceptions, and relayout, repaint and a forced collection
    ''' always run.
    ''' </summary>
    Public Sub CloseTab(P As PolyTab, WithoutLoad As Boolean)
        Try
            Dim Index As Integer = Lp.IndexOf(P)
            If P.MainPol IsNot Nothing Or P.CurrentObject IsNot Nothing Then
                ' A Tag of "1" on the tab's object means it is displayed in Panel1; any other
                ' value means Panel2.
                With If(If(P.MainPol, P.CurrentObject).Tag = "1", Pols.Spc_Double.Panel1, Pols.Spc_Double.Panel2)
                    If .Controls.Count > 0 Then
                        If .Controls(0) Is If(P.MainPol Is Nothing, P.CurrentObject, P.CurrentPol) Then
                            .Controls.Clear()
                        End If
                    End If
                End With
            End If
            Lp.Remove(P)
            If P.MainPol IsNot Nothing Then
                Try
                    P.MainPol.Dispose()
                    P.MainPol = Nothing
                    If P.CurrentObject IsNot Nothing Then P.CurrentObject.Dispose()
                Catch
                End Try
            ElseIf P.CurrentObject.GetType Is GetType(PolyGrid) Then
                Try
                    P.CurrentObject.CurrentDt.Rows.Clear()
                    P.CurrentObject.CurrentDt = Nothing
                    P.CurrentObject.Dispose()
                    P.CurrentObject = Nothing
                Catch
                End Try
            ElseIf P.CurrentObject Is PHelp Then
                PHelp.Dispose()
                PHelp = Nothing
            ElseIf P.CurrentObject IsNot Nothing Then
                Try
                    P.CurrentObject.Dispose()
                    P.CurrentObject = Nothing
                Catch
                End Try
            End If
            ' With WithoutLoad True, CurrentPTab is left unchanged and nothing is shown or
            ' cleared, so bulk closes do not load each neighbor in turn.
            If Not WithoutLoad Then
                If Lp.Count > 0 Then
                    ' Selects the tab left of the closed one, or the new first tab when the first
                    ' was closed. Example: closing index 2 of 4 selects Lp(1); closing index 0
                    ' selects the former Lp(1), now Lp(0).
                    CurrentPTab = Lp(Index - (If(Index <> 0, 1, 0)))
                    If CurrentPTab.MainPol IsNot Nothing Then
                        Pols.ViewObjectInPols(CurrentPTab.CurrentPol)
                    Else
                        Pols.ViewObjectInPols(CurrentPTab.CurrentObject)
                    End If
                ElseIf Pols.CPMnu.DtMenu IsNot Nothing Then
                    Pols.CPMnu.DtMenu.Rows.Clear()
                    Pols.CPMnu.Refresh()
                End If
            End If
        Catch
        End Try
        AdjustHeight()
        Refresh()
        GC.Collect()
    End Sub

    Private Sub TSClose_Click(sender As Object, e As EventArgs) Handles TSClose.Click
        CloseTab(CurrentPTab, False)
    End Sub

    Private Sub TSCloseAllExcepSelect_Click(sender As Object, e As EventArgs) Handles TSCloseAllExceptSelect.Click
        ' Walks backwards so removing an entry does not shift the tabs still to visit.
        For i As Integer = Lp.Count - 1 To 0 Step -1
            If Lp(i) IsNot CurrentPTab Then CloseTab(Lp(i), True)
        Next
    End Sub

    Private Sub TSClosedAll_Click(sender As Object, e As EventArgs) Handles TSClosedAll.Click
        For i As Integer = Lp.Count - 1 To 0 Step -1
            CloseTab(Lp(i), True)
        Next
        ' The menu is cleared here because CloseTab with WithoutLoad True skips that step.
        If Pols.CPMnu.DtMenu IsNot Nothing Then
            Pols.CPMnu.DtMenu.Rows.Clear()
        End If
        Pols.CPMnu.Refresh()
    End Sub

    ''' <summary>
    ''' The setter only stores the value, with no 0.75..2 clamp; AdjustHeight and Refresh must
    ''' follow for layout and painting to use it.
    ''' </summary>
    Public Property Zoom
        Get
            Return _Zoom
        End Get
        Set(ByVal value)
            _Zoom = value
        End Set
    End Property
End Class

''' <summary>
''' One tab: its layout rectangle, title and color, and either a Polymorphe pair (MainPol,
''' CurrentPol) or some other CurrentObject.
''' </summary>
Public Class PolyTab
    Public MainPol As Polymorphe
    Public CurrentPol As Polymorphe
    ''' <summary>
    ''' Set only by AdjustHeight and read by painting and hit testing.
    ''' </summary>
    Public R As Rectangle
    Public Title As String
    Public CurrentObject As Object
    Public ColorTab As Color


    Public Sub New()
        Title = "Résultat"
    End Sub

    Public Sub New(O As Object, Title As String, ColorTab As Color)
        If Title = "" Then Title = "Non défini"
        ' A trailing period becomes a history suffix before translation, e.g. "Ventes." becomes
        ' "Ventes (Histo)".
        If Title.EndsWith(".") Then Title = Title.Substring(0, Title.Length - 1) & " (Histo)"
        Me.Title = Appli.App.Traduction(Title)
        Me.ColorTab = ColorTab
        ' Only an object whose exact type is Polymorphe fills MainPol and CurrentPol. Anything
        ' else, subclasses included, goes to CurrentObject.
        If O.GetType Is GetType(Polymorphe) Then
            MainPol = O
            CurrentPol = CType(O, Polymorphe)
        Else
            CurrentObject = O
        End If
    End Sub

End Class
