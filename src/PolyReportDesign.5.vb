' Turns toolbar clicks, combo edits and selection events into calls on the report builder Prb,
' which holds the XML document (Prb.Doc), the current selection and the undo stack. Most
' formatting buttons go through ApplyProperty, which edits the selection through Prb or, when no
' cell is selected, recolours the current row of the Pg grid. Report-level commands (new, delete,
' restore, copy, paste) read or write the POLYREPORT table through Pold and then reload through
' LoadData or Prb.Doc. Each open report sits in a tab of Tc with its builder at control index 2,
' and ClosePrb offers to save before ClosePage removes and disposes the tab.
Imports SQPZFunctions


Partial Public Class PolyReportDesign
    Inherits System.Windows.Forms.UserControl


    ' Gestionnaire d'évènements pour la sélection
    Private Sub Prb_ObjectSelection(Elt As Xml.XmlElement)
        If Elt Is Nothing Then Exit Sub
        ' The element's XML name picks which property panel is loaded; names not listed here, such
        ' as "qrcode" or "table", load no panel but still give focus back to the builder.
        Select Case Elt.Name
            Case "params" : LoadPropertyDocument(Elt)
            Case "group", "headers", "details", "footers" : LoadPropertyGroup(Elt)
            Case "header", "detail", "footer", "pageheader", "pagefooter" : LoadPropertySection(Elt)
            Case "cell", "line", "rectangle", "subreport", "image", "chart", "polygrid", "drawing" : LoadProperty(Elt)
        End Select

        ' Focus goes back to the design surface after the panel is loaded, so keyboard input keeps
        ' reaching the builder.
        Prb.Focus()
    End Sub

    Private Sub Prb_DoSaveEvent()
        ' Raised after the builder saves state, so the Undo and Redo buttons are brought up to
        ' date.
        RefreshUndoRedo()
    End Sub

    Private Sub Prb_OpenSubReport(Id As String, Create As Boolean, Elt As Xml.XmlElement)
        For Each Tab As TabPage In Tc.TabPages
            ' A tab with three or more controls holds its PolyReportBuild at control index 2. This local Prb hides the Prb
            ' property inside the loop, so SR_Elt goes to the matching tab's builder.
            If Tab.Controls.Count < 3 Then Continue For
            Dim Prb As PolyReportBuild = Tab.Controls(2)
            If Prb.Id = Id Then
                Tc.SelectedTab = Tab
                Prb.SR_Elt = Elt
                Exit Sub
            End If
        Next

        ' Outside the loop Prb is this control's property again, so after AddTab the element is
        ' handed to whatever builder that property returns.
        AddTab(Id, Create, Nothing)
        Prb.SR_Elt = Elt
    End Sub

    Private Sub Btn_Xml_Click(sender As Object, e As EventArgs) Handles Btn_Xml.Click
        Dim xml, new_xml As String
        ' The whole document is edited as formatted XML text; if the returned text is identical,
        ' nothing is pushed or reloaded.
        xml = XmlUtilities.GetXmlFormatToString(Prb.Doc)
        new_xml = EditXml(xml, "Modification XML du Polymorphe " & Prb.Id, True, False)
        If xml <> new_xml Then
            ' Undo is pushed before loading so the hand edit can be undone; if the new text fails
            ' to parse, the original text is loaded back and the parser's message is shown.
            Prb.PushUndo()
            Try
                Prb.Doc.LoadXml(new_xml)
            Catch ex As Exception
                Prb.Doc.LoadXml(xml)
                PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
            Refresh()
        End If
    End Sub

    ' Appliquer une propriété à la sélection
    Public Sub ApplyProperty(Prop As String, Value As String)
        ' When _StopEvt is True, no property is applied at all.
        If Not _StopEvt Then
            Try
                ' With no current cell, only BackColor is handled, and only when Pg has a Tag and
                ' its table has a COULEUR column; every other property is dropped silently.
                If Prb.CurrentCell() Is Nothing Then
                    If Pg.Tag IsNot Nothing AndAlso Prop = "BackColor" AndAlso Pg.CurrentDt.Columns.Contains("COULEUR") Then
                        Prb.PushUndo()
                        ' The colour is written twice, into the grid row's COULEUR value and into
                        ' the backcolor attribute of the element held in the row's ELT column, so
                        ' that column must hold an XmlElement.
                        Pg.CurrentDr.Item("COULEUR") = Value
                        Pg.CurrentDr.Item("ELT").SetAttribute("backcolor", Value)
                        Pg.Refresh()
                        Prb.Refresh()
                    End If
                    Exit Sub
                End If
                ' With a cell selected, the builder applies the property, then the Undo/Redo
                ' buttons and the display are refreshed.
                Prb.ApplyProperty(Prop, Value)
                RefreshUndoRedo()
                Refresh()

                ' The panel is reloaded from the cell's element unless the font or size combo has
                ' focus, so text the user is typing there is not replaced mid-edit.
                If Not Cb_Font.Focused And Not Cb_Size.Focused Then LoadProperty(Prb.CurrentCell()("ELT"))
            Catch
            End Try
        End If
    End Sub

    ' Attribution de couleur à une propriété
    Private Sub Btn_Color_Click(sender As Object, e As EventArgs) Handles Btn_ForeColor.Click, Btn_BackColor.Click
        ' The property name is the button name minus its first four characters: Btn_ForeColor
        ' gives "ForeColor" and Btn_BackColor gives "BackColor", the one ApplyProperty also
        ' accepts without a selected cell.
        Dim prop As String = sender.name.Substring(4)
        ApplyProperty(prop, ShowColor(prop))
    End Sub

    ' Pinceau
    Private Sub Btn_Pinceau_Click(sender As Object, e As EventArgs) Handles Btn_Pinceau.Click
        Prb.Pinceau = Prb.CurrentElement
    End Sub

    ' Attribut Font 
    Private Sub Cb_Font_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_Font.SelectedIndexChanged
        If _StopEvt Then Exit Sub
        ApplyProperty("font-family", Cb_Font.SelectedItem)
    End Sub

    ' Attribut Size 
    Private Sub Cb_Size_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_Size.SelectedIndexChanged
        If _StopEvt Then Exit Sub
        ' SelectedItem can be Nothing when the combo's text no longer matches a list entry;
        ' nothing is applied then.
        If Cb_Size.SelectedItem Is Nothing Then Exit Sub
        ApplyProperty("font-size", Cb_Size.SelectedItem.ToString)
    End Sub

    'Augmenter Font size 
    Private Sub Btn_FontPlus_Click(sender As Object, e As EventArgs) Handles Btn_FontPlus.Click
        Dim val As Int16
        ' Only numeric text is stepped, capped at 100: "12" applies "13", "100" applies nothing.
        ' CShort rounds halves to even, so "12.5" reads as 12 and applies "13".
        If IsNumeric(Cb_Size.Text.ToString) Then
            val = CShort(Cb_Size.Text.ToString)
            If val < 100 Then ApplyProperty("font-size", (val + 1).ToString)
        End If
    End Sub

    'Diminuer Font size
    Private Sub Btn_FontMoins_Click(sender As Object, e As EventArgs) Handles Btn_FontMoins.Click
        Dim val As Int16
        If IsNumeric(Cb_Size.Text.ToString) Then
            val = CShort(Cb_Size.Text.ToString)
            ' Floor of 4: "5" applies "4", while "4" or less applies nothing.
            If val > 4 Then ApplyProperty("font-size", (val - 1).ToString)
        End If
    End Sub

    Private Sub Cb_Size_TextUpdate(sender As Object, e As EventArgs) Handles Cb_Size.TextUpdate
        If Not _StopEvt Then
            Dim val As Int16
            ' Every keystroke applies the raw combo text as font-size; the caret position is saved
            ' and focus restored afterwards so typing continues where it was.
            val = Cb_Size.SelectionStart
            ApplyProperty("font-size", Cb_Size.Text.ToString)
            Cb_Size.Focus()
            Cb_Size.SelectionStart = val
        End If
    End Sub

    'Btn Undo
    Private Sub Btn_Undo_Click(sender As Object, e As EventArgs) Handles Btn_Undo.Click
        Prb.Undo()
        ' Undo and Redo change the stack depth, so the button states are refreshed after each.
        RefreshUndoRedo()
    End Sub

    'Btn Redo
    Private Sub Btn_Redo_Click(sender As Object, e As EventArgs) Handles Btn_Redo.Click
        Prb.Redo()
        RefreshUndoRedo()
    End Sub

    ' Attribut Gras
    Private Sub Btn_Bold_Click(sender As Object, e As EventArgs) Handles Btn_Bold.Click
        ' The button's background colour serves as its state: white means off, so a click sets
        ' bold; any other colour sets normal. Italic and underline below work the same way.
        ApplyProperty("font-weight", If(Btn_Bold.BackColor = Color.White, "bold", "normal"))
    End Sub

    ' Attribut Italique
    Private Sub Btn_Italic_Click(sender As Object, e As EventArgs) Handles Btn_Italic.Click
        ApplyProperty("font-style", If(Btn_Italic.BackColor = Color.White, "italic", "normal"))
    End Sub

    ' Attribut Souligné
    Private Sub Btn_Underline_Click(sender As Object, e As EventArgs) Handles Btn_Underline.Click
        ApplyProperty("text-decoration", If(Btn_Underline.BackColor = Color.White, "underline", "none"))
    End Sub

    ' Edition générale du format
    Private Sub Btn_Format_Click(sender As Object, e As EventArgs) Handles Btn_Format.Click
        Dim F As New PolyFormat
        ' The dialog starts with the format of the first selected element, and only OK applies the
        ' edited text.
        F.TxtFormat.Text = GetFirstSelectedAttribute("format")
        If F.ShowDialog() = DialogResult.OK Then
            ApplyProperty("format", F.TxtFormat.Text)
        End If
    End Sub

    ' Attribut Alignement entre champs page
    Private Sub Btn_AlignTop_Click(sender As Object, e As EventArgs) Handles Btn_AlignBottom.Click, Btn_AlignMiddle.Click, Btn_AlignTop.Click
        ' The value comes from the button name: Btn_AlignBottom becomes "Bottom" and then
        ' "bottom"; likewise "middle" and "top".
        ApplyProperty("vertical-align", sender.name().replace("Btn_Align", "").ToString.ToLower)
    End Sub

    ' Attribut Alignement horizontal
    Private Sub Btn_AlignLeft_Click(sender As Object, e As EventArgs) Handles Btn_AlignRight.Click, Btn_AlignCenter.Click, Btn_AlignLeft.Click
        ' Same derivation for horizontal alignment: Btn_AlignCenter gives "center", and similarly
        ' "left" and "right".
        ApplyProperty("text-align", sender.name().replace("Btn_Align", "").ToString.ToLower)
    End Sub

    ' Attribut Justify
    Private Sub Btn_Justify_Click(sender As Object, e As EventArgs) Handles Btn_Justify.Click
        ApplyProperty("text-align", "justify")
    End Sub

    'Aligner à gauche
    Private Sub Btn_AlignsLeft_Click(sender As Object, e As EventArgs) Handles Btn_AlignsLeft.Click
        ' Unlike the text-align buttons, these align buttons pass a direction keyword straight to
        ' Prb.Align and do not go through ApplyProperty.
        Prb.Align("left")
    End Sub

    'Aligner au centre
    Private Sub Btn_AlignsCenter_Click(sender As Object, e As EventArgs) Handles Btn_AlignsCenter.Click
        Prb.Align("center")
    End Sub

    'Aligner à droite
    Private Sub Btn_AlignsRight_Click(sender As Object, e As EventArgs) Handles Btn_AlignsRight.Click
        Prb.Align("right")
    End Sub

    'Aligner en haut
    Private Sub Btn_AlignsTop_Click(sender As Object, e As EventArgs) Handles Btn_AlignsTop.Click
        Prb.Align("top")
    End Sub

    'Aligner au milieu
    Private Sub Btn_AlignsMiddle_Click(sender As Object, e As EventArgs) Handles Btn_AlignsMiddle.Click
        Prb.Align("middle")
    End Sub

    'Aligner en bas
    Private Sub Btn_AlignsBottom_Click(sender As Object, e As EventArgs) Handles Btn_AlignsBottom.Click
        Prb.Align("bottom")
    End Sub

    'Uniformiser largeur
    Private Sub Btn_UniformWidth_Click(sender As Object, e As EventArgs) Handles Btn_UniformWidth.Click
        ' Prb.Uniform receives "width", "height" or "all" from the three buttons.
        Prb.Uniform("width")
    End Sub

    'Uniformiser hauteur
    Private Sub Btn_UniformHeight_Click(sender As Object, e As EventArgs) Handles Btn_UniformHeight.Click
        Prb.Uniform("height")
    End Sub

    'Uniformiser taille
    Private Sub Btn_UniformAll_Click(sender As Object, e As EventArgs) Handles Btn_UniformAll.Click
        Prb.Uniform("all")
    End Sub

    'Derriere 
    Private Sub Btn_PlanM_Click(sender As Object, e As EventArgs) Handles Btn_PlanM.Click
        Prb.Plan(True)
    End Sub

    'Devant
    Private Sub Btn_PlanP_Click(sender As Object, e As EventArgs) Handles Btn_PlanP.Click
        Prb.Plan(False)
    End Sub

    'Copier
    Private Sub Btn_Copy_Click(sender As Object, e As EventArgs) Handles Btn_Copy.Click
        Prb.Copy()
    End Sub

    'Couper 
    Private Sub Btn_Cut_Click(sender As Object, e As EventArgs) Handles Btn_Cut.Click
        Prb.Cut()
    End Sub

    'Coller 
    Private Sub Btn_Paste_Click(sender As Object, e As EventArgs) Handles Btn_Paste.Click
        ' A plain paste uses PasteType.None with an empty second argument; the two buttons below
        ' reuse the builder's own menu handlers, passing sender and e through.
        Prb.Paste(PasteType.None, "")
    End Sub

    Private Sub Btn_PasteRight_Click(sender As Object, e As EventArgs) Handles Btn_PasteRight.Click
        Prb.TS_PasteRight_Click(sender, e)
    End Sub

    Private Sub Btn_PasteUnder_Click(sender As Object, e As EventArgs) Handles Btn_PasteUnder.Click
        Prb.TS_PasteBottom_Click(sender, e)
    End Sub

    Private Sub BtnRecup_Click(sender As Object, e As EventArgs) Handles BtnRecup.Click
        ' The update copies XML_SAVE into XML and clears XML_SAVE, and only where a saved copy
        ' exists; quotes in the Id are doubled for the SQL literal.
        If PolyMessage("Etes-vous certain de vouloir récupérer la dernière sauvegarde de votre polyreport", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            Pold.ExecuteQuery("UPDATE POLYREPORT SET XML = XML_SAVE, XML_SAVE = NULL WHERE ID = '" & Prb.Id.Replace("'", "''") & "' AND XML_SAVE IS NOT NULL", False, 0)
            ' The document is reloaded from the table in every case, so with no saved copy it
            ' simply gets the currently stored XML.
            Prb.Doc.LoadXml(Pold.GetDataScalar("SELECT XML FROM POLYREPORT WHERE ID = '" & Prb.Id.Replace("'", "''") & "'", False, False, 30000))
            Prb.Refresh()
            BtnRecupActive()

        End If
    End Sub

    'Coller horizontal Repeter H
    Private Sub Btn_RepHoriz_Click(sender As Object, e As EventArgs) Handles Btn_RepHoriz.Click
        ' Modifier keys at click time pick the builder menu item: Ctrl runs TS_AugH, Shift runs
        ' TS_RepH, neither runs Ts_RedH; Ctrl wins when both are held.
        If My.Computer.Keyboard.CtrlKeyDown Then
            Prb.TS_AugH.PerformClick()
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            Prb.TS_RepH.PerformClick()
        Else
            Prb.Ts_RedH.PerformClick()
        End If
    End Sub

    'Coller Vertical Repeter V
    Private Sub Bn_RepVert_Click(sender As Object, e As EventArgs) Handles Bn_RepVert.Click
        ' Same choice for the vertical direction: Ctrl gives TS_AugV, Shift gives TS_RepV,
        ' otherwise Ts_RedV.
        If My.Computer.Keyboard.CtrlKeyDown Then
            Prb.TS_AugV.PerformClick()
        ElseIf My.Computer.Keyboard.ShiftKeyDown Then
            Prb.TS_RepV.PerformClick()
        Else
            Prb.Ts_RedV.PerformClick()
        End If
    End Sub

    'Btn Delete
    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click
        ' Delete goes through the builder's Ts_Del menu item, like the repeat buttons above.
        Prb.Ts_Del.PerformClick()
    End Sub

    Private Sub TS_BorderAll_Click(sender As Object, e As EventArgs) Handles TS_BorderAll.Click
        ' Each border item passes its side keyword, or "all" or "none", to Prb.Border.
        Prb.Border("all")
    End Sub
    Private Sub TS_BorderNone_Click(sender As Object, e As EventArgs) Handles TS_BorderNone.Click
        Prb.Border("none")
    End Sub
    Private Sub TS_BorderLeft_Click(sender As Object, e As EventArgs) Handles TS_BorderLeft.Click
        Prb.Border("left")
    End Sub
    Private Sub TS_BorderTop_Click(sender As Object, e As EventArgs) Handles TS_BorderTop.Click
        Prb.Border("top")
    End Sub
    Private Sub TS_BorderRight_Click(sender As Object, e As EventArgs) Handles TS_BorderRight.Click
        Prb.Border("right")
    End Sub
    Private Sub TS_BorderBottom_Click(sender As Object, e As EventArgs) Handles TS_BorderBottom.Click
        Prb.Border("bottom")
    End Sub

    Private Sub TS_BorderColor_Click(sender As Object, e As EventArgs) Handles TS_BorderColor.Click
        ' This reads the current cell directly; the drop-down opening handler disables this item
        ' when there is none.
        Dim ElementSource As Xml.XmlElement = Prb.CurrentCell()("ELT")
        ' Only these element types take a border colour; for any other type the click does
        ' nothing.
        If ({"rectangle", "line", "subreport", "cell", "polygrid"}).Contains(ElementSource.Name) Then
            Dim Dl As New ColorDialog
            LoadCustomColorInDialogColor(Dl)
            Dl.FullOpen = True
            If Dl.ShowDialog = DialogResult.OK Then
                ' The colour goes as an ARGB integer straight to Prb.ApplyProperty, bypassing this
                ' class's ApplyProperty, so no _StopEvt check or Undo/Redo refresh happens here.
                Prb.ApplyProperty("bordercolor", Dl.Color.ToArgb)
            End If
        End If
    End Sub

    Private Sub TS_Border_ButtonClick(sender As Object, e As EventArgs) Handles TS_Border.ButtonClick
        ' Clicking the main part of the split button opens the same drop-down as its arrow.
        TS_Border.ShowDropDown()
    End Sub

    Private Sub TS_Border_DropDownOpening(sender As Object, e As EventArgs) Handles TS_Border.DropDownOpening
        ' Every border item is enabled only when a cell is selected.
        Dim IsEnabled As Boolean = Prb.CurrentCell() IsNot Nothing
        TS_BorderAll.Enabled = IsEnabled
        TS_BorderLeft.Enabled = IsEnabled
        TS_BorderTop.Enabled = IsEnabled
        TS_BorderRight.Enabled = IsEnabled
        TS_BorderBottom.Enabled = IsEnabled
        TS_BorderNone.Enabled = IsEnabled
        TS_BorderColor.Enabled = IsEnabled
    End Sub

    Private Sub TS_Objects_ButtonClick(sender As Object, e As EventArgs) Handles TS_Objects.ButtonClick
        TS_Objects.ShowDropDown()
    End Sub

    Private Sub TS_TextBox_Click(sender As Object, e As EventArgs) Handles TS_TextBox.Click
        ' Each insert button only sets the pending object type on the builder; nothing is inserted
        ' by these handlers.
        Prb.WaitInsertObject = "cell"
    End Sub

    Private Sub Ts_Line_Click(sender As Object, e As EventArgs) Handles Ts_Line.Click
        Prb.WaitInsertObject = "line"
    End Sub

    Private Sub TS_Rectangle_Click(sender As Object, e As EventArgs) Handles TS_Rectangle.Click
        Prb.WaitInsertObject = "rectangle"
    End Sub

    Private Sub TS_Table_Click_1(sender As Object, e As EventArgs) Handles TS_Table.Click
        Prb.WaitInsertObject = "table"
    End Sub

    Private Sub Ts_Polygrid_Click(sender As Object, e As EventArgs) Handles Ts_Polygrid.Click
        Prb.WaitInsertObject = "polygrid"
    End Sub

    Private Sub TS_SubReport_Click(sender As Object, e As EventArgs) Handles TS_SubReport.Click
        Prb.WaitInsertObject = "subreport"
    End Sub

    Private Sub TS_Image_Click(sender As Object, e As EventArgs) Handles TS_Image.Click
        Prb.WaitInsertObject = "image"
    End Sub

    Private Sub TS_Graphic_Click(sender As Object, e As EventArgs) Handles TS_Graphic.Click
        Prb.WaitInsertObject = "chart"
    End Sub

    Private Sub TS_Table_Click(sender As Object, e As EventArgs)
        Prb.WaitInsertObject = "table"
    End Sub

    Private Sub TS_QRCode_Click(sender As Object, e As EventArgs) Handles TS_QRCode.Click
        Prb.WaitInsertObject = "qrcode"
    End Sub

    Private Sub TS_Drawing_Click(sender As Object, e As EventArgs) Handles TS_Drawing.Click
        Prb.WaitInsertObject = "drawing"
    End Sub

    Private Sub TS_Report_ButtonClick(sender As Object, e As EventArgs) Handles TS_Report.ButtonClick
        TS_Report.ShowDropDown()
    End Sub

    Private Sub TS_Report_DropDownOpening(sender As Object, e As EventArgs) Handles TS_Report.DropDownOpening
        ' Paste starts disabled and is enabled only when the clipboard text begins with the
        ' <sequoia_copypolyreports tag.
        Ts_PastePolyReport.Enabled = False
        If My.Computer.Clipboard.ContainsText Then
            If My.Computer.Clipboard.GetText().StartsWith("<sequoia_copypolyreports") Then
                Ts_PastePolyReport.Enabled = True
            End If
        End If
    End Sub

    Friend Sub TS_NewPolyReport_Click(sender As Object, e As EventArgs) Handles TS_NewPolyReport.Click
        NewPolyReport()
    End Sub

    Private Function NewPolyReport() As Boolean
        Dim NewId As String

        ' The name prompt repeats until the name is not yet in POLYREPORT; an empty answer ends
        ' the function with False and nothing inserted.
        Do
            NewId = PolyInputBox("Nom de votre nouveau Report", "Polymorphe 3.0", Nothing, "", False)
            If NewId = "" Then Return False

            ' Verifier s'il existe déjà
            If CShort(Pold.GetDataScalar("SELECT COUNT(*) FROM POLYREPORT WHERE ID = '" & NewId.Replace("'", "''") & "'", False, False, 30000)) > 0 Then
                PolyMessage("Ce nom est déjà présent dans la base de données, vous devez le modifier", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Else
                Exit Do
            End If
        Loop

        ' The user then picks the table or view the report is based on; cancelling returns False
        ' with no row written.
        Dim Pl As New PolyList(Me)
        Pl.LoadData(SQL_GetTable(False, False))
        Pl.Text = "Sur quelle table ou vue se base votre état"
        If (Pl.ShowDialog() = DialogResult.OK) Then

            Dim Xml As String = Appli.App.Xelt("xPolyReportNew").ToString
            ' The template's empty <sql /> tag is replaced with a query aliased by the first
            ' letter of the chosen name, e.g. CLIENTS gives "SELECT * FROM CLIENTS C"; if the
            ' template lacks that exact text, the query stays empty.
            Xml = Xml.Replace("<sql />", "<sql>SELECT * " & vbCrLf & "FROM " & Pl.Result & " " & Pl.Result.Substring(0, 1) & "</sql>")
            ' The new row is inserted with the quoted name and XML, then opened through LoadData.
            Pold.ExecuteQuery("INSERT POLYREPORT(ID, XML) SELECT '" & NewId.Replace("'", "''") & "','" & Xml.Replace("'", "''") & "'", False, 0)

            LoadData(NewId, Nothing, True, True, Nothing, Nothing)

            Return True
        Else
            Return False
        End If
    End Function
    Private Sub Ts_DeletePolyReport_Click(sender As Object, e As EventArgs) Handles Ts_DeletePolyReport.Click
        If PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir supprimer le Polyreport ?") & Prb.Id & "'", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            ' After confirmation the row is deleted and the selected tab removed; when no tab is
            ' left the control is hidden and CPMnu is reloaded.
            Pold.ExecuteQuery("DELETE POLYREPORT WHERE ID = '" & Prb.Id.Replace("'", "''") & "'", False, 0)
            Tc.TabPages.Remove(Tc.SelectedTab)
            If Tc.TabPages.Count = 0 Then Visible = False : Pols.CPMnu.LoadData("", Nothing, True, False)

        End If
    End Sub

    Friend Sub TS_OpenPolyReport_Click(sender As Object, e As EventArgs) Handles TS_OpenPolyReport.Click
        ' The "r" argument is passed to the shared open routine.
        Pols.OpenPolyMorpheAndPolyReport("r")
    End Sub

    Friend Sub Ts_CopyPolyReport_Click(sender As Object, e As EventArgs) Handles Ts_CopyPolyReport.Click
        Dim DocResult As New Xml.XmlDocument
        DocResult.LoadXml("<sequoia_copypolyreports/>")
        Dim copysubreports As Boolean = False
        Dim xml As New Xml.XmlDocument
        ' The subreport check reads the XML stored in the table for this control's Id, not
        ' Prb.Doc.
        xml.LoadXml(Pold.GetDataScalar("SELECT XML FROM POLYREPORT WHERE ID = '" & Id.Replace("'", "''") & "'", False, False, 30000))

        ' The question is asked only when that XML contains "<subreport", and its default button
        ' is No.
        If xml.InnerXml.Contains("<subreport") AndAlso PolyMessage(Appli.App.Traduction("Le polyreport courant comporte également des sous-états, voulez-vous également les copier ?"), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            copysubreports = True
        End If

        ' GetCopyPoly builds the text, which is then placed on the clipboard.
        CopyToClipboard(Appli.App.GetCopyPoly("polyreport", Id, copysubreports, Nothing))

    End Sub

    Friend Sub Ts_PastePolyReport_Click(sender As Object, e As EventArgs) Handles Ts_PastePolyReport.Click
        If My.Computer.Clipboard.ContainsText Then
            ' UpdatePolys returns the Id to open; an empty result opens nothing.
            Dim s As String = Appli.App.UpdatePolys("polyreport", My.Computer.Clipboard.GetText, False)
            If s <> "" Then
                LoadData(s, "", True, True, Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub Btn_Field_Data_Click(sender As Object, e As EventArgs)
        'Enregistrement
        If Prb.DoSave AndAlso PolyMessage("Souhaitez-vous sauvegarder l'état " & Prb.Id, "Séquoia PX.NET", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then Prb.Save()
        Prb.Create = Not Prb.Create
    End Sub

    Friend Sub LoadList()
        ' The field list is read-only, with no row insertion or deletion.
        PgPolyreports.IsReadOnly = True
        PgPolyreports.NotDeletedRow = True
        PgPolyreports.NotInsertedRow = True
        ' The report's own SQL is run to learn its columns; the result is kept as Prb.DtStructure
        ' even when it is Nothing.
        Dim SqlQuery As String = Prb.Doc.SelectSingleNode("polyreport/params/sql").InnerText
        Dim dt As DataTable = Pold.GetDataQuery(SqlQuery, "", False, True, False, Nothing, 30000, False, False)
        Prb.DtStructure = dt
        If dt IsNot Nothing Then
            ' Column names become rows of a one-column "name" table, one row per column of the
            ' query.
            Dim dt2 As New DataTable
            dt2.Columns.Add("name")
            For Each dc As DataColumn In dt.Columns
                dt2.Rows.Add(dc.ColumnName)
            Next
            PgPolyreports.LoadData(General.GetXmlElementFromXElement(xField), dt2, True, False, False)
            ' The field list takes the lower two thirds of SpRight, e.g. a 600-pixel height puts
            ' the splitter at 200; when the query returns no table, the panel is left as it was.
            SpRight.SplitterDistance = SpRight.Height / 3
            SpRight.Panel2Collapsed = False
        End If
    End Sub

    Private Sub TSClose_Click(sender As Object, e As EventArgs) Handles TSClose.Click
        ClosePrb(Tc.SelectedTab)
    End Sub

    Friend Function ClosePrb(P As TabPage) As Boolean
        ' With no tab given, the selected tab is used; with none selected the result is False.
        If P Is Nothing Then P = Tc.SelectedTab
        If P Is Nothing Then Return False

        ' A tab with one control closes without a prompt. A tab with exactly two controls is
        ' neither closed nor prompted, yet True is still returned.
        If P.Controls.Count = 1 Then
            ClosePage(P)
        ElseIf P.Controls.Count >= 3 Then
            Dim Rb As PolyReportBuild = P.Controls(2)
            ' RTF_Validate runs before DoSave is read, so its effect on the builder counts in the
            ' save decision.
            Rb.RTF_Validate()

            If Rb.DoSave Then
                ' While the application is closing only Yes and No are offered; False is returned
                ' only on Cancel, which lets the caller stop the close.
                Select Case PolyMessage("Souhaitez-vous sauvegarder l'état " & Rb.Id, "Séquoia PX.NET", If(CloseApplication, MessageBoxButtons.YesNo, MessageBoxButtons.YesNoCancel), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Case DialogResult.Yes
                        ' P is made the selected tab before DeselectAll and BtnSave_Click, because
                        ' those act through Prb rather than through Rb.
                        Tc.SelectedTab = P
                        Prb.DeselectAll()
                        BtnSave_Click(Nothing, Nothing)
                        ClosePage(P)
                    Case DialogResult.No
                        ClosePage(P)
                    Case DialogResult.Cancel
                        Return False
                End Select
            Else
                ClosePage(P)
            End If
        End If

        Return True
    End Function

    Private Sub ClosePage(P As TabPage)
        ' In StartWithAction mode a tab whose TabIndex is 0 is never closed, and any error during
        ' disposal is ignored.
        If StartWithAction Then
            If P.TabIndex > 0 Then
                Try
                    P.Controls(0).Dispose()
                    Tc.TabPages.Remove(P)
                    P.Dispose()
                Catch
                End Try
            End If
        Else
            ' The tab's first control is disposed, then the tab is removed from Tc before being
            ' disposed itself.
            P.Controls(0).Dispose()
            Tc.TabPages.Remove(P)
            P.Dispose()
        End If
    End Sub
End Class
