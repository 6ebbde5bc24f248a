' Toolbar and context-menu handlers for a report layout control that edits an XML report document
' and previews it page by page. Each row of Dt pairs an XmlElement (column ELT) with its drawn box
' (X, Y, W, H) and its PAGE. Commands act on rows whose element has a "selected" attribute
' beginning with "true". Layout edits call PushUndo first, write "left"/"top" attributes or new
' nodes into the XML, and then call Refresh to redraw. Other handlers move CurrentPage, change the
' zoom, copy the value under StartMenu, and run the in-place RTB editor, which EditCell opens and
' RTF_Validate closes.
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing.Printing
Imports System.Xml
Imports SQLPZ
Imports SQPZFunctions
Imports SQPZFunctions.XmlUtilities
Imports Color = System.Drawing.Color
Imports Font = System.Drawing.Font
Imports Point = System.Drawing.Point
Imports Rectangle = System.Drawing.Rectangle

Partial Public Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Spreads the selected elements so their horizontal centres are evenly spaced between the
    ''' leftmost and rightmost ones. The two end elements stay where they are. The others move in Dt
    ''' row order, not in X order.
    ''' </summary>
    Private Sub TS_RepH_Click(sender As Object, e As EventArgs) Handles TS_RepH.Click
        PushUndo()
        Dim Elt As XmlElement
        Dim DrL As DataRow = Nothing
        Dim DrR As DataRow = Nothing
        Dim LDr As New List(Of DataRow)
        For Each Dr As DataRow In Dt.Rows
            Elt = Dr("ELT")
            If Elt.GetAttribute("selected") Like "true*" Then
                If DrL Is Nothing Then
                    DrL = Dr
                Else
                    ' Uses >=, so when two rows share the smallest X, the later row becomes the
                    ' left anchor.
                    If DrL("X") >= Dr("X") Then DrL = Dr
                End If
                If DrR Is Nothing Then
                    DrR = Dr
                Else
                    If DrR("X") + DrR("W") <= Dr("X") + Dr("W") Then DrR = Dr
                End If
                LDr.Add(Dr)
            End If
        Next
        ' With two or fewer selected there are no middle elements to place.
        If LDr.Count <= 2 Then Exit Sub
        Dim X As Decimal = GetAttribute(DrL("ELT"), "left", True) + GetAttribute(DrL("ELT"), "width", True) / 2
        ' Step is measured from attribute values, not from the X/W columns. Example: left centre
        ' 10, right centre 90, five selected: Int = 80 / 4 = 20, so the three middle centres land
        ' at 30, 50 and 70.
        Dim Int As Decimal = (GetAttribute(DrR("ELT"), "left", True) + GetAttribute(DrR("ELT"), "width", True) / 2 - X) / (LDr.Count - 1)
        For Each Dr As DataRow In LDr
            If (Not (Dr Is DrL)) And (Not (Dr Is DrR)) Then
                X += Int
                Elt = Dr("ELT")
                ' Converts the centre back to a left edge using the element's own width, rounded
                ' to one decimal.
                Elt.SetAttribute("left", Format(X - GetAttribute(Elt, "width", True) / 2, "0.0"))
            End If
        Next
        Refresh()
    End Sub
    ''' <summary>
    ''' Vertical counterpart of TS_RepH_Click, using top/height and the Y/H columns. The top and
    ''' bottom anchors stay fixed.
    ''' </summary>
    Private Sub TS_RepV_Click(sender As Object, e As EventArgs) Handles TS_RepV.Click
        PushUndo()
        Dim Elt As XmlElement
        Dim DrT As DataRow = Nothing
        Dim DrB As DataRow = Nothing
        Dim LDr As New List(Of DataRow)
        For Each Dr As DataRow In Dt.Rows
            Elt = Dr("ELT")
            If Elt.GetAttribute("selected") Like "true*" Then
                If DrT Is Nothing Then
                    DrT = Dr
                Else
                    If DrT("Y") >= Dr("Y") Then DrT = Dr
                End If
                If DrB Is Nothing Then
                    DrB = Dr
                Else
                    If DrB("Y") + DrB("H") <= Dr("Y") + Dr("H") Then DrB = Dr
                End If
                LDr.Add(Dr)
            End If
        Next
        If LDr.Count <= 2 Then Exit Sub
        Dim Y As Decimal = GetAttribute(DrT("ELT"), "top", True) + GetAttribute(DrT("ELT"), "height", True) / 2
        Dim Int As Decimal = (GetAttribute(DrB("ELT"), "top", True) + GetAttribute(DrB("ELT"), "height", True) / 2 - Y) / (LDr.Count - 1)
        For Each Dr As DataRow In LDr
            If (Not (Dr Is DrT)) And (Not (Dr Is DrB)) Then
                Y += Int
                Elt = Dr("ELT")
                Elt.SetAttribute("top", Format(Y - GetAttribute(Elt, "height", True) / 2, "0.0"))
            End If
        Next
        Refresh()
    End Sub
    ''' <summary>
    ''' Serves both Ts_RedH and TS_AugH. It makes the gaps between selected elements equal, then
    ''' shrinks each gap by 3 for Ts_RedH or widens it by 3 for any other sender. The leftmost
    ''' element stays fixed.
    ''' </summary>
    Private Sub Ts_RedH_Click(sender As Object, e As EventArgs) Handles Ts_RedH.Click, TS_AugH.Click
        PushUndo()
        Dim X1 As Integer = 99999
        Dim X2 As Integer = 0
        Dim Wt As Integer
        Dim Cpt As Integer
        Dim Sel As New DataTable
        Sel.Columns.Add("DR", GetType(DataRow))
        Sel.Columns.Add("X", GetType(Integer))
        Sel.Columns.Add("W", GetType(Integer))
        For Each Dr As DataRow In Dt.Rows
            If CType(Dr("ELT"), XmlElement).GetAttribute("selected") Like "true*" Then
                If Dr("X") < X1 Then X1 = Dr("X")
                If Dr("X") + Dr("W") > X2 Then X2 = Dr("X") + Dr("W")
                Wt += Dr("W")
                Cpt += 1
                Dim SelDr As DataRow = Sel.NewRow()
                SelDr("DR") = Dr
                SelDr("X") = Dr("X")
                SelDr("W") = Dr("W")
                Sel.Rows.Add(SelDr)
            End If
        Next
        If Cpt < 2 Then Exit Sub
        ' Average free gap, adjusted by the sender. Example: span 0..100, total width 60, three
        ' elements: (100 - 0 - 60) / 2 = 20, so 17 for reduce and 23 for augment.
        Dim Spc As Integer = CInt(((X2 - X1 - Wt) / (Cpt - 1)) - If(sender Is Ts_RedH, 3, -3))
        ' Overlapping selections give a negative average, which is clamped so elements are packed
        ' edge to edge instead.
        If Spc < 0 Then Spc = 0
        ' Sorting by X makes the elements keep their left-to-right order while the gaps are
        ' rebuilt.
        Dim Drs As DataRow() = Sel.Select("", "X")
        ' Pos starts at the right edge of the first element, scaled by _Zoom. Each new left is
        ' divided back by _Zoom before it is stored.
        Dim Pos As Integer = CInt(GetAttribute(Drs(0)("DR")("ELT"), "left", True) * _Zoom) + GetAttribute(Drs(0)("DR")("ELT"), "width", True) * _Zoom
        For I = 1 To Drs.Length - 1
            Dim Dr As DataRow = Drs(I)
            Dim Elt As XmlElement = Dr("DR")("ELT")
            Pos += Spc
            Elt.SetAttribute("left", Format(Pos / _Zoom, "0.0"))
            Pos += Dr("W")
        Next
        Refresh()
    End Sub

    ''' <summary>
    ''' Vertical counterpart of Ts_RedH_Click for Ts_RedV and TS_AugV, with the topmost element
    ''' fixed.
    ''' </summary>
    Private Sub Ts_RedV_Click(sender As Object, e As EventArgs) Handles Ts_RedV.Click, TS_AugV.Click
        PushUndo()
        Dim Y1 As Integer = 99999
        Dim Y2 As Integer = 0
        Dim Ht As Integer
        Dim Cpt As Integer
        Dim Sel As New DataTable
        Sel.Columns.Add("DR", GetType(DataRow))
        Sel.Columns.Add("Y", GetType(Integer))
        Sel.Columns.Add("H", GetType(Integer))
        For Each Dr As DataRow In Dt.Rows
            If CType(Dr("ELT"), XmlElement).GetAttribute("selected") Like "true*" Then
                If Dr("Y") < Y1 Then Y1 = Dr("Y")
                If Dr("Y") + Dr("H") > Y2 Then Y2 = Dr("Y") + Dr("H")
                Ht += Dr("H")
                Cpt += 1
                Dim SelDr As DataRow = Sel.NewRow()
                SelDr("DR") = Dr
                SelDr("Y") = Dr("Y")
                SelDr("H") = Dr("H")
                Sel.Rows.Add(SelDr)
            End If
        Next
        If Cpt < 2 Then Exit Sub
        Dim Spc As Integer = CInt(((Y2 - Y1 - Ht) / (Cpt - 1)) - If(sender Is Ts_RedV, 3, -3))
        If Spc < 0 Then Spc = 0
        Dim Drs As DataRow() = Sel.Select("", "Y")
        Dim Pos As Integer = CInt(GetAttribute(Drs(0)("DR")("ELT"), "top", True) * _Zoom) + GetAttribute(Drs(0)("DR")("ELT"), "height", True) * _Zoom
        For I = 1 To Drs.Length - 1
            Dim Dr As DataRow = Drs(I)
            Dim Elt As XmlElement = Dr("DR")("ELT")
            Pos += Spc
            Elt.SetAttribute("top", Format(Pos / _Zoom, "0.0"))
            Pos += Dr("H")
        Next
        Refresh()
    End Sub

    ''' <summary>
    ''' Has no body; TS_AugH clicks are handled by Ts_RedH_Click.
    ''' </summary>
    Private Sub TS_AugH_Click(sender As Object, e As EventArgs) Handles TS_AugH.Click
    End Sub

    ''' <summary>
    ''' Copies the value of the first cell on the current page whose box contains the point in
    ''' StartMenu.
    ''' </summary>
    Private Sub TSP_Copy_Click(sender As Object, e As EventArgs) Handles TSP_Copy.Click
        If Not StartMenu = Nothing Then
            Dim Drs = Dt.Select("PAGE = " & CurrentPage.ToString() &
                                " AND VALUE IS NOT NULL" &
                                 " AND X <= " & StartMenu.X.ToString &
                                 " AND X + W >= " & StartMenu.X.ToString &
                                 " AND Y <= " & StartMenu.Y.ToString &
                                 " AND Y + H >= " & StartMenu.Y.ToString)
            If Drs.Length > 0 Then
                Dim V = Drs(0)("VALUE")
                ' Bitmaps go to the clipboard as images.
                If V.GetType Is GetType(Bitmap) Then
                    My.Computer.Clipboard.SetImage(CType(V, Bitmap))
                Else
                    Dim texte As String = V.ToString()
                    ' RTF text is loaded into RTB and copied from there, so the clipboard receives
                    ' formatted text rather than raw RTF markup.
                    If texte.StartsWith("{\rtf1") Then
                        RTB.Rtf = V
                        RTB.SelectAll()
                        RTB.Copy()
                    Else
                        CopyToClipboard(V)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub TS_AugV_Click(sender As Object, e As EventArgs) Handles TS_AugV.Click
    End Sub

    Private Sub CmnuPreview_Opening(sender As Object, e As CancelEventArgs) Handles CmnuPreview.Opening
        ' The create command is offered only when the user name is "dbo"; TS_Create_Click repeats
        ' the check.
        TS_Create.Visible = Pold.Username = "dbo"
    End Sub

    Private Sub TS_Refresh_Click(sender As Object, e As EventArgs) Handles TS_Refresh.Click
        Create = False
    End Sub

    Private Sub TS_Create_Click(sender As Object, e As EventArgs) Handles TS_Create.Click
        If Pold.Username <> "dbo" Then Exit Sub
        ' If unsaved changes are flagged, the user is asked whether to save before design mode is
        ' toggled.
        If (DoSave AndAlso PolyMessage("Souhaitez-vous sauvegarder l'état " & Id, "Séquoia PX.NET",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) =
                DialogResult.Yes) Then Save()

        Create = Not Create
    End Sub

    Sub FirstPage()
        CurrentPage = 1
        StartMenu = Nothing
        Refresh()
    End Sub

    Sub LastPage()
        ' Takes the PAGE of the last row as the last page, so Dt must hold rows in page order and
        ' at least one row.
        CurrentPage = Dt.Rows(Dt.Rows.Count - 1)("PAGE")
        ' Clearing StartMenu stops a copy from targeting a point taken on the previous page.
        StartMenu = Nothing
        Refresh()
    End Sub

    Public Sub TS_NextPage_Click(srender As Object, e As EventArgs) Handles TS_NextPage.Click
        If CurrentPage < Dt.Rows(Dt.Rows.Count - 1)("PAGE") Then CurrentPage += 1
        StartMenu = Nothing
        Refresh()
    End Sub

    Public Sub TS_PreviousPage_Click(sender As Object, e As EventArgs) Handles TS_PreviousPage.Click
        If CurrentPage > 1 Then CurrentPage -= 1
        StartMenu = Nothing
        Refresh()
    End Sub


    Public Sub TS_PageNumber_Click()
        Try
            ' InputBox returns a string that is converted to the page number. A cancel or
            ' non-numeric entry throws, the exception is swallowed, and the current page is kept.
            CurrentPage = InputBox("N° de Page", , CurrentPage)
            Refresh()
        Catch
        End Try
    End Sub

    Private Sub TSZoom1_1_Click(sender As Object, e As EventArgs) Handles TSZoom1_1.Click
        Zoomx(1)
    End Sub

    Private Sub TSZoomPP_Click(sender As Object, e As EventArgs) Handles TSZoomPP.Click
        ' The zoom is reset to 1 first, so Height is the unzoomed size when the fit ratio is
        ' computed. The ratio fits the page height into the parent, less the scrollbar and a
        ' margin.
        Zoomx(1)
        Zoomx((Parent.Height - _Hs.Height - 20) / Height)
    End Sub

    Private Sub TSZoomLP_Click(sender As Object, e As EventArgs) Handles TSZoomLP.Click
        Zoomx(1)
        ' Same reset-then-fit approach, fitting the page width into the parent's width.
        Zoomx((Parent.Width - Vs.Width - 30) / Width)
    End Sub
    Public Sub Zoomx(Zoom As Decimal)
        If Parent Is Nothing Then Exit Sub
        _Zoom2 = Zoom
        ' Stores the zoom under "polyreport/zoom2" in the application configuration.
        Appli.App.SetConfigElement("polyreport/zoom2", _Zoom2)
        ' First refresh lets the control resize for the new zoom before it is positioned.
        Refresh()
        ' In create mode the page is aligned left; otherwise it is centred in the parent's width,
        ' less the vertical scrollbar.
        If Create Then Left = 0 Else Left = (Parent.Width - Vs.Width - Width) / 2
        Vs.Value = 0
        Hs.Value = 0
        Refresh()
    End Sub

    Private Sub TS_Print_Click(sender As Object, e As EventArgs) Handles TS_Print.Click
        Print("", True, False)
    End Sub

    ''' <summary>
    ''' Shared by the seven aggregate buttons. The button name minus "TS", lowercased, becomes the
    ''' function, so TSAvg yields "=avg(...)". One such cell is added for each selected element to a
    ''' chosen group header or footer.
    ''' </summary>
    Private Sub TSSum_Click(sender As Object, e As EventArgs) Handles TSSum.Click, TSCount.Click, TSAvg.Click, TSVar.Click, TSStdev.Click, TSMin.Click, TSMax.Click
        Dim Grp As XmlElement
        Dim Elt As XmlElement
        Dim Lb As New PolyList(Me)
        ' Builds a "LIST:" string with two choices per group, separated by "|". The trailing
        ' separator is removed.
        Dim Pool As String = "LIST:"
        For Each Grp In Doc.SelectNodes("//group")
            Pool += "En en-tête du champ " & Grp.GetAttribute("fieldname") & "|"
            Pool += "En pied du champ " & Grp.GetAttribute("fieldname") & "|"
        Next
        If Pool <> "LIST:" Then Pool = Pool.Substring(0, Pool.Length - 1)
        Lb.LoadData(Pool)
        If Lb.ShowDialog = DialogResult.OK Then
            PushUndo()
            Dim Section = If(Lb.Result.StartsWith("En en-t"), "header", "footer")
            Dim Field = Lb.Result.Replace("En en-tête du champ ", "").Replace("En pied du champ ", "")
            Grp = Nothing
            For Each Grp In Doc.SelectNodes("//group")
                If Grp.GetAttribute("fieldname") = Field Then Exit For
            Next
            Dim HdFt As XmlElement
            ' The headers node is created before "details" so header sections come before details;
            ' footers are appended at the end.
            HdFt = Grp.SelectSingleNode(If(Lb.Result.StartsWith("En en-t"), "headers", "footers"))
            If HdFt Is Nothing Then
                If Section = "header" Then
                    HdFt = Grp.InsertBefore(Doc.CreateElement("headers"), Grp.SelectSingleNode("details"))
                Else
                    HdFt = Grp.AppendChild(Doc.CreateElement("footers"))
                End If
            End If
            ' Adds one section element if the container is empty. New cells go into the last
            ' section.
            If HdFt.ChildNodes.Count = 0 Then HdFt.AppendChild(Doc.CreateElement(Section))
            Grp = HdFt.LastChild
            Dim M As Short = 0
            ' M is the largest top among the existing cells, so the new cells share the row of the
            ' lowest existing cell.
            For Each Elt In Grp.ChildNodes
                If GetAttribute(Elt, "top", True) > M Then M = GetAttribute(Elt, "top", True)
            Next

            For Each Dr As DataRow In Dt.Rows
                Elt = CType(Dr("ELT"), XmlElement)
                If Elt.GetAttribute("selected") Like "true*" Then
                    HdFt = Doc.CreateElement("cell")
                    HdFt.InnerText = "=" & sender.name.replace("TS", "").ToString.ToLower & "(" & Elt.InnerXml & ")"
                    ' Copies every attribute of the source element, then overrides top and sets
                    ' bold.
                    For Each A As XmlAttribute In Elt.Attributes
                        HdFt.SetAttribute(A.Name, A.Value)
                    Next
                    HdFt.SetAttribute("top", M)
                    HdFt.SetAttribute("font-weight", "bold")
                    Grp.AppendChild(HdFt)
                    ' Grows the section so the new cell fits. Example: M = 30 and a cell 15 high
                    ' give a height of at least 45.
                    If GetAttribute(Grp, "height", True) < M + GetAttribute(Elt, "height", True) Then
                        Grp.SetAttribute("height", M + GetAttribute(Elt, "height", True))
                    End If
                End If
            Next
            DoSave = True
            Refresh()
        End If
    End Sub

    Private Sub TSPlanM_Click(sender As Object, e As EventArgs) Handles TSPlanM.Click
        Plan(True)
    End Sub

    Private Sub TSPlanP_Click(sender As Object, e As EventArgs) Handles TSPlanP.Click
        Plan(False)
    End Sub

    ''' <summary>
    ''' Opens RTB over the current cell's box. Its Tag, "txt" or "rtf", tells RTF_Validate whether
    ''' to store Text or Rtf.
    ''' </summary>
    Private Sub EditCell()
        Dim Dr As DataRow = CurrentCell()
        If Dr Is Nothing Then Exit Sub
        Dim Elt As XmlElement = Dr("ELT")
        If Not Elt.Name = "cell" Then Exit Sub
        Dim S As String = GetValidXml(Elt.InnerXml)

        RTB.Text = ""
        ' Clearing both Text and Rtf stops the previous cell's content or formatting from carrying
        ' over.
        RTB.Rtf = ""
        RTB.Visible = True
        RTB.SetBounds(Dr("X"), Dr("Y"), Dr("W"), Dr("H"))
        RTB.Tag = "txt"
        Dim F As Font = GetFont(Elt, Nothing, "", New SizeF(10, 10))
        If S <> "" Then
            If S.StartsWith("{\rtf1") Then
                RTB.Rtf = S
                RTB.Tag = "rtf"
                ' RTF content keeps its own formatting; the caret is only placed at the end.
                RTB.SelectionStart = RTB.Text.Length
                RTB.SelectionLength = 0
            Else
                RTB.Text = S
                ' Plain text is fully selected so the element's font and colour apply to all of
                ' it.
                RTB.SelectAll()
                RTB.ForeColor = GetColor(GetAttribute(Elt, "forecolor", False), Color.Black)
                RTB.SelectionFont = F
            End If
        Else
            ' Empty cells get the font for the text about to be typed.
            RTB.SelectionFont = F
        End If
        RTB.Focus()
    End Sub

    ''' <summary>
    ''' Writes the editor's content back into the current element and then hides the editor. It does
    ''' nothing when the editor is not shown.
    ''' </summary>
    Sub RTF_Validate()
        If Not RTB.Visible Then Exit Sub
        PushUndo()
        If CurrentElement() IsNot Nothing Then CurrentElement.InnerText = If(RTB.Tag = "txt", RTB.Text, RTB.Rtf)
        SetDefaultFormat(CurrentElement)
        RTB.Visible = False
        Lb.Visible = False
        Focus()
    End Sub


End Class
