' Editing commands for a report designer whose elements are XmlElements in Doc, each referenced by
' the ELT column of a row in Dt along with its X, Y, W and H. Menu handlers turn into operations
' on the elements whose "selected" attribute begins with "true". These operations are copy, cut,
' delete, duplicate-beside, paste and arming an insertion. Copy and paste share a clipboard
' format: element XML wrapped in a sequoia_copypolyreports root. Paste positions new content from
' the StartMenu point and calls PushUndo first. Any operation that adds content below a section
' can grow that section through AdjustSectionHeight.
Imports System.Xml
Imports Sequoia_PX_NET.GlobalFunctions
Imports SQPZFunctions

Partial Public Class PolyReportBuild
    Inherits UserControl

    ''' <summary>
    ''' Returns the first row whose box contains Dr's X,Y point, edges included, and whose element
    ''' is a rectangle; otherwise Nothing. Example: point (30,40) falls in a rectangle at X=10,
    ''' Y=20, W=100, H=50, because 10&lt;=30, 20&lt;=40, 110&gt;=30 and 70&gt;=40.
    ''' </summary>
    Private Function GetDrTable(Dr As DataRow) As DataRow
        For Each DrTest As DataRow In Dt.Select("X <= " & Dr("X").ToString & " And Y <= " & Dr("Y").ToString & " And X + W >= " & Dr("X").ToString & " And Y + H >= " & Dr("Y").ToString)
            If DrTest("ELT").name = "rectangle" Then Return DrTest
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks only at rows strictly left of Dr at exactly the same Y, nearest first (X DESC). It
    ''' returns the first line that belongs to the same rectangle, compared by row identity. When
    ''' there is none, it returns the rectangle itself, so the caller always gets a left boundary.
    ''' </summary>
    Private Function GetDrPreviousColumn(DrTable As DataRow, Dr As DataRow) As DataRow
        For Each DrTest As DataRow In Dt.Select("X < " & Dr("X").ToString & " And Y = " & Dr("Y").ToString, " X DESC")
            If DrTest("ELT").Name = "line" AndAlso GetDrTable(DrTest) Is DrTable Then Return DrTest
        Next
        Return DrTable
    End Function

    Private Sub Cmnu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Cmnu.Opening
        TSCalcul.Visible = CurrentCellIsField()
        TS_Copy.Enabled = CurrentCell() IsNot Nothing
        TS_Cut.Enabled = TS_Copy.Enabled
        ' Clipboard access can throw while another process holds the clipboard; in that case the
        ' Paste item keeps its previous enabled state.
        Try
            TS_Paste.Enabled = My.Computer.Clipboard.ContainsText Or My.Computer.Clipboard.ContainsImage Or My.Computer.Clipboard.ContainsFileDropList
        Catch
        End Try
        Ts_Del.Enabled = TS_Copy.Enabled
        ' Alignment, sizing and distribution need at least two selected cells.
        TS_Align.Enabled = CurrentSelectedCells.Count > 1
        Ts_Size.Enabled = TS_Align.Enabled
        Ts_Repartition.Enabled = TS_Align.Enabled
    End Sub

    Private Sub TS_Align_Click(sender As Object, e As EventArgs) Handles TS_AlignRight.Click, TS_AlignTop.Click, TS_AlignMiddle.Click, TS_AlignLeft.Click, TS_AlignCenter.Click, TS_AlignBottom.Click
        ' Substring(8) strips "TS_Align" from the item name, so TS_AlignRight gives "right";
        ' renaming these items changes the argument.
        Align(sender.name.ToString.Substring(8).ToLower)
    End Sub

    Private Sub TS_Uniform_Click(sender As Object, e As EventArgs) Handles TS_UniformWidth.Click, TS_UniformHeight.Click, TS_UniformAll.Click
        ' Substring(10) strips "TS_Uniform", so TS_UniformWidth gives "width".
        Uniform(sender.name.ToString.Substring(10).ToLower)
    End Sub

    Private Sub TS_Cut_Click(sender As Object, e As EventArgs) Handles TS_Cut.Click
        Cut()
    End Sub

    ''' <summary>
    ''' Copy must run before delete, because the delete removes the selected elements that the copy
    ''' reads.
    ''' </summary>
    Public Sub Cut()
        TS_Copy_Click(Nothing, Nothing)
        Ts_Del_Click(Nothing, Nothing)
    End Sub

    Private Sub TS_Copy_Click(sender As Object, e As EventArgs) Handles TS_Copy.Click
        Copy()
    End Sub

    Public Sub Copy()
        If CurrentSelectedCells.Count = 0 Then Exit Sub
        CopyToClipboard(GetCopy())
    End Sub

    ''' <summary>
    ''' Concatenates the XML of every selected element in Dt row order. Like "true*" accepts any
    ''' value starting with "true". The result is "" when nothing is selected, otherwise it is
    ''' wrapped in the root element that Paste recognises as native data.
    ''' </summary>
    Public Function GetCopy() As String

        Dim List As String = ""

        For Each Drv As DataRow In Dt.Rows
            Dim Elt As XmlElement = Drv("ELT")
            If Elt.GetAttribute("selected") Like "true*" Then
                List &= Elt.OuterXml
            End If
        Next

        If List = "" Then
            Return ""
        Else
            Return "<sequoia_copypolyreports>" & List & "</sequoia_copypolyreports>"
        End If

    End Function

    Private Sub Ts_Del_Click(sender As Object, e As EventArgs) Handles Ts_Del.Click
        ' The whole document is captured before any removal, so the batch is saved as one
        ' modification.
        _XmlAfterMassModification = Doc.OuterXml
        ' Removing elements from the XML does not change Dt, so iterating Dt.Rows while deleting
        ' stays valid.
        For Each Drv As DataRow In Dt.Rows
            Dim Elt As XmlElement = Drv("ELT")
            If Elt.GetAttribute("selected") Like "true*" Then Elt.ParentNode.RemoveChild(Elt)
        Next
        DoSaveMassModification()
        Refresh()
    End Sub

    Private Sub TS_Paste_Click(sender As Object, e As EventArgs) Handles TS_Paste.Click
        Paste(PasteType.None, "")
    End Sub

    Friend Sub TS_PasteRight_Click(sender As Object, e As EventArgs) Handles TS_PasteRight.Click
        PasteRB("right")
    End Sub

    Friend Sub TS_PasteBottom_Click(sender As Object, e As EventArgs) Handles TS_PasteBottom.Click
        PasteRB("bottom")
    End Sub

    ''' <summary>
    ''' Duplicates each selected element next to itself, offset by its own width ("right") or height
    ''' ("bottom"). With Ctrl held the offset is negated. Example: left=20 and width=30 give a clone
    ''' at 50, or at -10 with Ctrl. The clone is made before the original's "selected" is removed,
    ''' so the copy stays selected. Clones are appended to the XML only, not to Dt, so the loop
    ''' never revisits them.
    ''' </summary>
    Private Sub PasteRB(Type As String)
        PushUndo()
        For Each Drv As DataRow In Dt.Rows
            Dim Elt As XmlElement = Drv("ELT")
            If Elt.GetAttribute("selected") Like "true*" Then
                Dim NewElt As XmlElement = Elt.ParentNode.AppendChild(Elt.CloneNode(True))
                NewElt.SetAttribute(If(Type = "right", "left", "top"), GetAttribute(Elt, If(Type = "right", "left", "top"), True) + GetAttribute(Elt, If(Type = "right", "width", "height"), True) * If(My.Computer.Keyboard.CtrlKeyDown, -1, 1))
                If Type = "bottom" Then AdjustSectionHeight(Elt.ParentNode)
                Elt.RemoveAttribute("selected")
            End If
        Next
        Refresh()
    End Sub

    Public Sub Paste(PType As PasteType, Copy As String)
        ' With Ctrl held, Right becomes Left and Bottom becomes Top.
        If My.Computer.Keyboard.CtrlKeyDown Then
            If PType = PasteType.Right Then PType = PasteType.Left
            If PType = PasteType.Bottom Then PType = PasteType.Top
        End If

        PushUndo()

        ' A non-empty Copy argument takes precedence over the clipboard text.
        If My.Computer.Clipboard.ContainsText Or Copy <> "" Then
            Dim CopyText As String = If(Copy = "", My.Computer.Clipboard.GetText, Copy)

            Dim IsNative As Boolean = True

            Dim Elt As XmlElement = CurrentElement()

            If Not CopyText.StartsWith("<sequoia_copypolyreports>") Then
                ' Text is measured with a width limit of the space right of StartMenu.X, but at
                ' least 100. Example: Width 800, _Ps 20 and X 300 give 480; X 700 gives 100.
                Dim Psize As SizeF = GetSizeString(CopyText, _Ft, If(Width - _Ps > StartMenu.X + 100, Width - _Ps - StartMenu.X, 100), Nothing, Nothing)
                ' Foreign text becomes one escaped cell placed at StartMenu, with top relative to
                ' the section's Y and sizes converted to millimetres.
                CopyText = "<sequoia_copypolyreports><cell left = """ & Format((StartMenu.X - _Vrl) / _Zoom, "0.0") & """ top = """ & Format((StartMenu.Y - GetSectionDrByY(StartMenu.Y, True)("Y")) / _Zoom, "0.0") & """ width = """ & Format(PixelToMM(Psize.Width), "0.0") & """ height = """ & Format(PixelToMM(Psize.Height), "0.0") & """>" & System.Security.SecurityElement.Escape(CopyText) & "</cell></sequoia_copypolyreports>"
                IsNative = False
            End If

            If CopyText.StartsWith("<sequoia_copypolyreports>") Then
                DeselectAll()
                Dim NewDoc As New XmlDocument

                Try
                    NewDoc.LoadXml(CopyText)
                Catch ex As Exception
                    PolyMessage("Données du presse-papier non compatible", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try

                Dim DecXPaste As Decimal = 0
                Dim DecYPaste As Decimal = 0

                ' Offsets apply only when there is a current element. None shifts by 5,5 so the
                ' paste does not cover the source exactly.
                If Elt IsNot Nothing Then

                    Select Case PType
                        Case PasteType.None
                            DecXPaste = 5
                            DecYPaste = 5
                        Case PasteType.Left
                            DecXPaste = -GetAttribute(Elt, "width", True)
                        Case PasteType.Top
                            DecYPaste = -GetAttribute(Elt, "height", True)
                        Case PasteType.Right
                            DecXPaste = GetAttribute(Elt, "width", True)
                        Case PasteType.Bottom
                            DecYPaste = GetAttribute(Elt, "height", True)
                    End Select
                End If

                For Each EltChirpol As XmlElement In NewDoc.FirstChild.ChildNodes
                    ' Wrapped foreign text is already placed at StartMenu and gets no shift. Line
                    ' elements keep their top and only move horizontally.
                    EltChirpol.SetAttribute("left", GetAttribute(EltChirpol, "left", True) + If(IsNative, DecXPaste, 0))
                    If EltChirpol.Name.ToLower <> "line" Then
                        EltChirpol.SetAttribute("top", GetAttribute(EltChirpol, "top", True) + If(IsNative, DecYPaste, 0))
                    End If
                Next

                Dim FirstDrByY As DataRow = GetSectionDrByY(StartMenu.Y, False)

                If FirstDrByY IsNot Nothing Then
                    ' The pasted elements are appended by concatenating InnerXml to the section
                    ' found at StartMenu.Y.
                    FirstDrByY("ELT").InnerXml += NewDoc.FirstChild.InnerXml
                    AdjustSectionHeight(FirstDrByY("ELT"))
                End If

                ' The shifted XML goes back onto the clipboard, so each repeated paste moves one
                ' more offset: with None, the second paste lands 10,10 from the source.
                CopyToClipboard(NewDoc.OuterXml)
                Refresh()
            Else
                PolyMessage("Votre presse-papier ne contient pas de données conforme", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If

        ElseIf My.Computer.Clipboard.ContainsImage Or My.Computer.Clipboard.ContainsFileDropList Then
            Dim Img As XmlElement = Doc.CreateElement("image")

            ' For a file drop list, only the first path is kept, as the element text, with a fixed
            ' 50x50 size. An empty list makes the index throw, which is caught.
            If My.Computer.Clipboard.ContainsFileDropList Then
                Try
                    Img.InnerText = My.Computer.Clipboard.GetFileDropList()(0)
                    Img.SetAttribute("width", "50")
                    Img.SetAttribute("height", "50")
                Catch ex As Exception
                    PolyMessage("Votre presse-papier ne contient pas de fichier image", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End Try

            Else
                ' The clipboard bitmap is re-saved as BMP and reloaded, then stored as
                ' space-separated decimal byte values. Its pixel size is divided by the zoom.
                Dim b As Bitmap = My.Computer.Clipboard.GetImage
                Dim MSt As New IO.MemoryStream
                b.Save(MSt, Imaging.ImageFormat.Bmp)
                b.Dispose()
                b = Image.FromStream(MSt)
                Img.InnerXml = String.Join(" ", GetBytesFromImage(b).Select(Function(x) x.ToString))
                Img.SetAttribute("width", Format(b.Width / _Zoom, "0"))
                Img.SetAttribute("height", Format(b.Height / _Zoom, "0"))
                b.Dispose()
            End If

            ' Unlike text, left is divided by the zoom with no _Vrl offset; top is measured
            ' from the top of the section's content, below its title.
            Img.SetAttribute("left", Format(StartMenu.X / _Zoom, "0"))

            ' If no section lies at StartMenu.Y, the image element is never attached and the paste
            ' has no effect on the document.
            Dim FirstSectionByY As XmlElement = GetSectionElementByY(CShort(StartMenu.Y), True)
            If FirstSectionByY IsNot Nothing Then
                Img.SetAttribute("top", Format((StartMenu.Y - (GetSectionDrByY(StartMenu.Y, True)("Y") + _HeightSectionTitle)) / _Zoom, "0"))
                FirstSectionByY.AppendChild(Img)
                AdjustSectionHeight(FirstSectionByY)
            End If

        End If

        Refresh()
        Focus()
    End Sub

    ''' <summary>
    ''' Grows the section so it reaches the lowest bottom (top + height) of its children, ignoring
    ''' rectangles and lines. It never shrinks the section. Example: a child at top 10 with height
    ''' 25 lifts a 30-high section to 35. The name check is case-sensitive.
    ''' </summary>
    Private Sub AdjustSectionHeight(Elt As XmlElement)
        Dim TopTmp As Decimal

        Dim Hmax As Decimal = 0
        For Each EltChirpol As XmlElement In Elt.ChildNodes
            If Not {"rectangle", "line"}.Contains(EltChirpol.Name) Then
                TopTmp = GetAttribute(EltChirpol, "top", True) + GetAttribute(EltChirpol, "height", True)
                If Hmax < TopTmp Then Hmax = TopTmp
            End If
        Next
        If Hmax > GetAttribute(Elt, "height", True) Then Elt.SetAttribute("height", Hmax)
    End Sub

    ''' <summary>
    ''' Records the element tag name to insert and shows a cross cursor. Each insert menu handler
    ''' below passes one fixed tag name.
    ''' </summary>
    Private Sub SetWaitInsertObject(Obj As String)
        WaitInsertObject = Obj
        Cursor.Current = Cursors.Cross
    End Sub

    Private Sub TS_InsText_Click(sender As Object, e As EventArgs) Handles TS_InsText.Click
        SetWaitInsertObject("cell")
    End Sub

    Private Sub TS_InsLine_Click(sender As Object, e As EventArgs) Handles TS_InsLine.Click
        SetWaitInsertObject("line")
    End Sub

    Private Sub TS_InsRect_Click(sender As Object, e As EventArgs) Handles TS_InsRect.Click
        SetWaitInsertObject("rectangle")
    End Sub

    Private Sub TS_Table_Click(sender As Object, e As EventArgs) Handles TS_Table.Click
        SetWaitInsertObject("table")
    End Sub

    Private Sub TS_Polygrid_Click(sender As Object, e As EventArgs) Handles TS_Polygrid.Click
        SetWaitInsertObject("polygrid")
    End Sub

    Private Sub TS_InsSubReport_Click(sender As Object, e As EventArgs) Handles TS_InsSubReport.Click
        SetWaitInsertObject("subreport")
    End Sub

    Private Sub TS_InsGraphic_Click(sender As Object, e As EventArgs) Handles TS_InsGraphic.Click
        SetWaitInsertObject("chart")
    End Sub

    Private Sub TS_InsQRCode_Click(sender As Object, e As EventArgs) Handles TS_InsQRCode.Click
        SetWaitInsertObject("qrcode")
    End Sub

    Private Sub TS_Drawing_Click(sender As Object, e As EventArgs) Handles TS_Drawing.Click
        SetWaitInsertObject("drawing")
    End Sub

End Class
