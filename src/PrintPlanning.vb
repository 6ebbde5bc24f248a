' Lets the user pick a printer, a paper size, an orientation and a date range, previews the
' planning and prints it. LoadData restores the saved settings and must run first: _StopEvt keeps
' SetPBoxImg idle until then. Choosing a printer refills the paper list; any change of paper,
' orientation or dates redraws the preview through the same PolyPlanning.Print call used for
' printing. Closing the form saves the choices for the next LoadData.
Imports System.Drawing.Printing

Public Class PrintPlanning
    Private _StopEvt As Boolean = True
    Private _Pl As PolyPlanning
    Private _SD As Date
    Private _ED As Date
    Friend WithEvents PDoc As PrintDocument

    Public Sub LoadData(Pl As PolyPlanning)
        _Pl = Pl
        For Each C As String In PrinterSettings.InstalledPrinters()
            CbPrint.Items.Add(C)
        Next
        ' Setting the printer fires CbPrint_SelectedIndexChanged, which fills CbPaperSize, so the
        ' saved paper size can be matched by its text just below.
        CbPrint.SelectedItem = SQPZFunctions.Appli.App.GetConfigElement("PrintPlanningPrinter", "")
        Dim Str As String = SQPZFunctions.Appli.App.GetConfigElement("PrintPlanningPaperSize", "")
        If Str <> "" Then
            For Each C As Object In CbPaperSize.Items
                If C.ToString = Str Then CbPaperSize.SelectedItem = C
            Next
        End If
        Rb1.Checked = CBool(SQPZFunctions.Appli.App.GetConfigElement("PrintPlanningRb1", "True"))
        RB2.Checked = Not Rb1.Checked
        ' The defaults give the Monday and Sunday of the current week: on a Wednesday (DayOfWeek
        ' 3), SD is today minus 2 days and ED today plus 4 days.
        _SD = CDate(SQPZFunctions.Appli.App.GetConfigElement("PrintPlanningSD", CStr(Date.Now.AddDays(-(Date.Now.DayOfWeek - 1)))))
        _ED = CDate(SQPZFunctions.Appli.App.GetConfigElement("PrintPlanningED", CStr(Date.Now.AddDays(-Date.Now.DayOfWeek).AddDays(7))))
        ' A saved range starting before the planning is moved to its start with the same length,
        ' e.g. 6 days from SD to ED stays 6 days.
        If _SD < _Pl.StartDate Then
            Dim R As Integer = CInt(DateDiff(DateInterval.Day, _SD, _ED))
            _SD = _Pl.StartDate
            _ED = _SD.AddDays(R)
        End If
        _StopEvt = False
        SetPBoxImg()
        RefreshLabelDate()
    End Sub

    Private Sub RefreshLabelDate()
        LblDates.Text = "Du " & _SD.ToString("dd/MM/yy") & " au " & _ED.ToString("dd/MM/yy")
    End Sub

    ''' <summary>
    ''' Draws the preview in paper units; W is the width the planning used, so the area to its right
    ''' is cleared and a border is drawn around the used part.
    ''' </summary>
    Public Sub SetPBoxImg()
        If _StopEvt Then Exit Sub
        Dim Siz = GetPaperSize()
        ' No paper selected gives a zero size, and a zero-sized Bitmap cannot be created.
        If Siz.Width = 0 Or Siz.Height = 0 Then Exit Sub
        Dim B As New Bitmap(Siz.Width, Siz.Height)
        Dim G As Graphics = Graphics.FromImage(B)
        ' Passes the day after _ED as the end bound, as printing does.
        Dim W As Single = _Pl.Print(G, Siz.Width, Siz.Height, _SD, _ED.AddDays(1))
        G.FillRectangle(New SolidBrush(Color.White), New Rectangle(CInt(W), 0, Siz.Width, Siz.Height))
        G.DrawRectangle(New Pen(Color.Black), 0, 0, W, Siz.Height - 2)
        PBox.Image = B
    End Sub

    Private Function GetPaperSize() As Size
        Dim PaperSize As PaperSize = CType(CbPaperSize.SelectedItem, PaperSize)
        If PaperSize Is Nothing Then Return New Size(0, 0)
        ' RB2 means landscape (see BtnPrint_Click), so width and height are swapped.
        Return New Size(If(RB2.Checked, PaperSize.Height, PaperSize.Width), If(RB2.Checked, PaperSize.Width, PaperSize.Height))

    End Function

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles LblDates.Click
        Dim Dlg As New PolyCal3
        Dlg.LoadData("Impression du Planning", _SD, _ED, _Pl.StartDate, _Pl.EndDate, True, False)
        If Dlg.ShowDialog = DialogResult.OK Then
            _SD = Dlg.FirstSelectedDate
            _ED = Dlg.LastSelectedDate
            RefreshLabelDate()
        End If
        Dlg.Dispose()
        ' Redraws even after a cancel, which leaves the image unchanged.
        SetPBoxImg()
    End Sub

    Private Sub CbPrint_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbPrint.SelectedIndexChanged
        Dim PrintDoc As New PrintDocument
        PrintDoc.PrinterSettings.PrinterName = CStr(CbPrint.SelectedItem)
        CbPaperSize.Items.Clear()
        For Each PaperSize As PaperSize In PrintDoc.PrinterSettings.PaperSizes
            CbPaperSize.Items.Add(PaperSize)
        Next
        CbPaperSize.DisplayMember = "PaperName"
    End Sub

    ''' <summary>
    ''' Rb1 and RB2 are kept opposite, so watching Rb1 covers both orientations.
    ''' </summary>
    Private Sub CbPaperSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbPaperSize.SelectedIndexChanged, Rb1.CheckedChanged
        SetPBoxImg()
    End Sub

    Private Sub BtnPrint_Click(sender As Object, e As EventArgs) Handles BtnPrint.Click
        PDoc = New PrintDocument
        PDoc.PrinterSettings.PrinterName = CStr(CbPrint.SelectedItem)
        Dim PaperSize As PaperSize = CType(CbPaperSize.SelectedItem, PaperSize)
        PDoc.DefaultPageSettings.PaperSize = PaperSize
        PDoc.DefaultPageSettings.Landscape = RB2.Checked
        PDoc.Print()
        Close()
    End Sub

    Private Sub PDoc_PrintPage(sender As Object,
                               e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim Siz = GetPaperSize()
        ' Mono places text and arrow heads on the printer's Graphics in points whatever its page unit: the page is
        ' drawn in points there, zoomed to 1/100 inch.
        If Environment.OSVersion.Platform = PlatformID.Unix Then e.Graphics.PageUnit = GraphicsUnit.Point : e.Graphics.ScaleTransform(0.72F, 0.72F)
        ' Leaves a 20-unit margin, hence the 40 taken from each dimension and the border at 42.
        e.Graphics.TranslateTransform(20, 20)
        _Pl.Print(e.Graphics, Siz.Width - 40, Siz.Height - 40, _SD, _ED.AddDays(1))
        e.Graphics.DrawRectangle(New Pen(Color.Black), 0, 0, Siz.Width - 42, Siz.Height - 42)
        e.Graphics.ResetTransform()
    End Sub
    Private Sub PrintPlanning_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' The paper size is stored by its ToString text, the same text LoadData compares.
        SQPZFunctions.Appli.App.SetConfigElement("PrintPlanningPaperSize", If(CbPaperSize.SelectedItem Is Nothing, "", CbPaperSize.SelectedItem.ToString()))
        SQPZFunctions.Appli.App.SetConfigElement("PrintPlanningPrinter", CStr(CbPrint.SelectedItem))
        SQPZFunctions.Appli.App.SetConfigElement("PrintPlanningRb1", Rb1.Checked.ToString())
        SQPZFunctions.Appli.App.SetConfigElement("PrintPlanningSD", _SD.ToString("dd/MM/yy"))
        SQPZFunctions.Appli.App.SetConfigElement("PrintPlanningED", _ED.ToString("dd/MM/yy"))
    End Sub
End Class
