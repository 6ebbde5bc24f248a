' Event handlers for a polymorphe designer, a control that edits the XML layout behind a
' polymorphe grid. Most cell-level edits go through ApplyProperty. It writes or removes one
' attribute on every selected cell element, sets CurrentPol.ModifyCreate, reloads the property
' panel from the current cell and repaints the grid through RefreshPolygrid. ModifyCreate then
' drives the save prompt in Btn_Close_Click, where OldXml supplies the content to restore when the
' user declines to save. Toolbar handlers create, delete, copy and paste whole polymorphe
' definitions, which are stored in the POLYMORPHE3 and POLYMENU3 tables.
Imports System.Net.Http
Imports System.Runtime.InteropServices
Imports System.Security.Principal
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports Sequoia_PX_NET.GlobalFunctions
Imports SQPZFunctions

Partial Public Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' When True, ApplyProperty returns at once. Property controls can then be filled in code
    ''' without their TextChanged or SelectedIndexChanged handlers writing attributes or flagging
    ''' the polymorphe as modified.
    ''' </summary>
    Private _StopEvt As Boolean

    ''' <summary>
    ''' Snapshot of the polymorphe XML. When the user answers No to the save prompt on close and
    ''' this is not Nothing, its InnerXml replaces CurrentPol.Xml, discarding the unsaved edits.
    ''' </summary>
    Private OldXml As XmlDocument


    ''' <summary>
    ''' The selected font name is written as the "font-family" attribute of every selected cell, not
    ''' only the current one.
    ''' </summary>
    Private Sub Cb_Font_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_Font.SelectedIndexChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("font-family", Cb_Font.SelectedItem)

    End Sub

    Private Sub Cb_Size_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_Size.SelectedIndexChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("font-size", Cb_Size.SelectedItem.ToString)

    End Sub

    ''' <summary>
    ''' TextUpdate fires on each keystroke, so typed sizes are applied as they are entered. Clearing
    ''' the box removes the "font-size" attribute, because ApplyProperty treats an empty value as a
    ''' removal.
    ''' </summary>
    Private Sub Cb_Size_TextUpdate(sender As Object, e As EventArgs) Handles Cb_Size.TextUpdate
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("font-size", Cb_Size.Text.ToString)

    End Sub

    ''' <summary>
    ''' Edits the "tactilekey" attribute, stored as "list;columns;lines;empty;auto". A Ctrl-click
    ''' removes the attribute from the current cell only, whereas confirming the dialog writes to
    ''' every selected cell.
    ''' </summary>
    Private Sub Btn_Tactile_Click(sender As Object, e As EventArgs) Handles Btn_Tactile.Click

        Dim Frm As PolyKeyboard
        Dim tactilekey As String
        Dim tactil() As String
        If TestCellIsNothing() = True Then Exit Sub

        If My.Computer.Keyboard.CtrlKeyDown = True Then
            CurrentCell.Xml.RemoveAttribute("tactilekey")
            CurrentPol.ModifyCreate = True
            LoadProperty(CurrentCell.Xml)
            RefreshPolygrid()
            Exit Sub
        End If

        Frm = New PolyKeyboard

        tactilekey = CurrentCell.Xml.GetAttribute("tactilekey")
        ' A cell without the attribute starts from four parts: list "Nums", 3 columns, 4 lines and
        ' empty False. The auto flag is absent in that case.
        If tactilekey = "" Then tactilekey = "Nums;3;4;False"
        tactil = tactilekey.Split(";")

        ' An empty list part also falls back to "Nums", for example ";3;4;False".
        Frm.LoadData(IIf(tactil(0) = "", "Nums", tactil(0)), tactil(1), tactil(2), "")
        Frm.ChEmpty.Checked = General.Isnull(tactil(3), False)

        ' Values with only four parts carry no auto flag, so ChAuto keeps the dialog's own initial
        ' state.
        If tactil.Length = 5 Then
            Frm.ChAuto.Checked = General.Isnull(tactil(4), False)
        End If

        If Frm.ShowDialog = DialogResult.OK Then
            For Each Pcell As PolyCell In CurrentPolyGrid.SelectedCells
                ' Line breaks in the list become "|" so the list fits in one field. For example,
                ' "A" and "B" on two lines with 2 columns, 1 line and both flags off give
                ' "A|B;2;1;False;False".
                Pcell.Xml.SetAttribute("tactilekey", Frm.TxtList.Text.Replace(vbCrLf, "|") & ";" & Frm.UD_NbCol.Value.ToString & ";" & Frm.UD_NBLine.Value.ToString & ";" & Frm.ChEmpty.Checked.ToString & ";" & Frm.ChAuto.Checked.ToString)
            Next
            CurrentPol.ModifyCreate = True
        End If
        Frm.Dispose()

        ' The panel and grid are refreshed even when the dialog was cancelled.
        LoadProperty(CurrentCell.Xml)

        RefreshPolygrid()

    End Sub

    Private Sub Btn_Bold_Click(sender As Object, e As EventArgs) Handles Btn_Bold.Click
        If TestCellIsNothing() = True Then Exit Sub
        CheckIcon(sender)
        ' CheckIcon runs first, so the background color read here is the button's new state. A
        ' white button means the style is off, and "normal" is written.
        ApplyProperty("font-weight", IIf(Btn_Bold.BackColor = Color.White, "normal", "bold"))

    End Sub

    Private Sub Btn_Italic_Click(sender As Object, e As EventArgs) Handles Btn_Italic.Click
        If TestCellIsNothing() = True Then Exit Sub
        CheckIcon(sender)
        ApplyProperty("font-style", IIf(Btn_Italic.BackColor = Color.White, "normal", "italic"))

    End Sub

    Private Sub Btn_Underline_Click(sender As Object, e As EventArgs) Handles Btn_Underline.Click
        If TestCellIsNothing() = True Then Exit Sub
        CheckIcon(sender)
        ApplyProperty("text-decoration", IIf(Btn_Underline.BackColor = Color.White, "none", "underline"))
    End Sub

    Private Sub Btn_Format_Click(sender As Object, e As EventArgs) Handles Btn_Format.Click
        If TestCellIsNothing() = True Then Exit Sub
        Dim Frm As New PolyFormat
        Frm.TxtFormat.Text = CurrentCell.Format
        If Frm.ShowDialog = DialogResult.OK Then
            ApplyProperty("format", Frm.TxtFormat.Text)
        End If
        Frm.Dispose()
    End Sub

    Private Sub Btn_Align_Click(sender As Object, e As EventArgs) Handles Btn_AlignRight.Click, Btn_AlignCenter.Click, Btn_AlignLeft.Click
        If TestCellIsNothing() = True Then Exit Sub

        CheckIcon(sender)
        ' The value comes from the button name: "Btn_AlignRight" gives "right". Renaming these
        ' buttons changes the value stored in the XML.
        ApplyProperty("text-align", sender.name.Replace("Btn_Align", "").ToString.ToLower)
    End Sub

    Private Sub Btn_VerticalAlign_Click(sender As Object, e As EventArgs) Handles Btn_AlignBottom.Click,
        Btn_AlignMiddle.Click, Btn_AlignTop.Click
        If TestCellIsNothing() = True Then Exit Sub

        CheckIcon(sender)
        ' "Btn_AlignMiddle" gives "middle". The vertical buttons share the "Btn_Align" prefix with
        ' the horizontal ones.
        ApplyProperty("vertical-align", sender.name.Replace("Btn_Align", "").ToString.ToLower)

    End Sub

    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click, TSDeleteField.Click
        If TestCellIsNothing() = True Then Exit Sub

        If PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir supprimer les champs Sélectionnés ?"), "Séquoia PX.NET", MessageBoxButtons.YesNo,
           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Removal of the selected fields is delegated to the drag-drop handler, called with
            ' Nothing for sender and arguments.
            PgPolymorphes_DragDrop(Nothing, Nothing)
        End If

    End Sub

    Private Sub Btn_Field_Data_Click(sender As Object, e As EventArgs) Handles Btn_Field_Data.Click

        ' Toggles the field-name display on Gr, then copies the result to Un so both stay in the
        ' same state.
        CurrentPol.Gr.VisibilityFieldName = Not CurrentPol.Gr.VisibilityFieldName
        CurrentPol.Un.VisibilityFieldName = CurrentPol.Gr.VisibilityFieldName

    End Sub

    ''' <summary>
    ''' Cancel leaves everything open. Yes saves and No restores the snapshot, and both reset
    ''' ModifyCreate. The database check afterwards tells a never-saved polymorphe apart from a
    ''' stored one.
    ''' </summary>
    Public Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click, Ts_Close.Click

        If CurrentPol.ModifyCreate = True Then
            Dim Res As DialogResult = PolyMessage(Appli.App.Traduction("Voulez-vous sauvegarder votre Polymorphe ?"), "Séquoia PX.NET", MessageBoxButtons.YesNoCancel,
                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If Res = DialogResult.Cancel Then Exit Sub
            If Res = DialogResult.Yes Then
                CurrentPol.SaveXml()

            ElseIf Res = DialogResult.No Then
                If OldXml IsNot Nothing Then
                    CurrentPol.Xml.InnerXml = OldXml.InnerXml
                End If
                OldXml = Nothing
            End If
            CurrentPol.ModifyCreate = False
        End If

        If CurrentPol.Id IsNot Nothing Then
            ' Cas pour un polymorphe de création qui a été annulé
            If Pold.GetDataScalar("Select COUNT(*) FROM POLYMORPHE3 WHERE ID = '" & CurrentPol.Id.Replace("'", "''") & "'", False, False, 30000) = 0 Then
                ' The panel is looked up before CurrentPol is cleared, because the lookup takes
                ' the polymorphe as its argument.
                Dim MyPan As Panel = GetActivePanel(CurrentPol)
                CurrentPol = Nothing
                If MyPan IsNot Nothing Then
                    MyPan.Controls.Clear()
                    Pnl_CreateMode.Visible = False
                End If

                Sp.Panel2Collapsed = True
                PTab.Visible = True
                Exit Sub
            Else
                CurrentPol.Gr.VisibilityFieldName = False
                CurrentPol.Un.VisibilityFieldName = False

                ' A stored polymorphe stays loaded, with field names hidden on both Gr and Un.
                InitCreate(False)
            End If

        End If

    End Sub

    Private Sub Btn_Default_Click(sender As Object, e As EventArgs) Handles Btn_Default.Click
        If CurrentCell() Is Nothing Then Exit Sub
        ' The existing "defaultvalue" is opened in the query editor. The text it returns replaces
        ' the attribute, and an empty result removes it.
        ApplyProperty("defaultvalue", ViewInfo(CurrentCell.Xml.GetAttribute("defaultvalue"), True, "Valeur par défaut"))
    End Sub

    Private Sub Btn_List_Click(sender As Object, e As EventArgs) Handles Btn_List.Click
        If TestCellIsNothing() = True Then Exit Sub

        ' Finds the cell's "list" child element and creates it when missing. The dialog edits this
        ' element in place.
        Dim QueryElement As XmlElement = CurrentCell.Xml.SelectSingleNode("list")
        If QueryElement Is Nothing Then
            ' The element is created from the grid XML's OwnerDocument so it belongs to the same
            ' document as the cell node it is appended to.
            QueryElement = CType(CurrentCell.Xml.AppendChild(CurrentPolyGrid.Xml.OwnerDocument.CreateElement("list")), XmlElement)
        End If
        Dim Frm As New PolyQueryProperty(CurrentPolyGrid, QueryElement, CurrentCell.Xml.GetAttribute("field")) With {.Text = "Liste déroulante attachée au champ " & CurrentCell.FieldName}
        If Frm.ShowDialog = DialogResult.OK Then
            ' Only OK marks the polymorphe as modified.
            CurrentPol.ModifyCreate = True
        End If
        Frm.Dispose()

        LoadProperty(CurrentCell.Xml)

        CurrentPolyGrid.Refresh()

    End Sub

    Private Sub Btn_ValidValue_Click(sender As Object, e As EventArgs) Handles Btn_TestValue.Click
        If TestCellIsNothing() = True Then Exit Sub

        ApplyProperty("testvalue", ViewInfo(CurrentCell.Xml.GetAttribute("testvalue"), True, "Valeur pour tester la donnée saisie"))
    End Sub

    Private Sub Btn_BeforeValidation_Click(sender As Object, e As EventArgs) Handles Btn_BeforeValidation.Click
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("beforevalidation", ViewInfo(CurrentCell.Xml.GetAttribute("beforevalidation"), True, "Valeur pour travail avant validation"))
    End Sub

    Private Sub Btn_AfterValidation_Click(sender As Object, e As EventArgs) Handles Btn_AfterValidation.Click
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("aftervalidation", ViewInfo(CurrentCell.Xml.GetAttribute("aftervalidation"), True, "Valeur pour travail après validation"))
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        If TestCellIsNothing() = True Then Exit Sub
        ' The help text is edited as RTF rather than through ViewInfo. As with the other editors,
        ' an empty result removes the attribute.
        Dim Res As String = EditRTFEditor(CurrentCell.Xml.GetAttribute("help"), "Aide sur champ " + CurrentCell.FieldNameWithoutAccodance, False, 0, False)
        ApplyProperty("help", Res)

    End Sub

    ''' <summary>
    ''' Adds " - " and the current field name to the title. It then opens either the query editor or
    ''' the RTF editor and returns the edited text, which callers pass straight to ApplyProperty.
    ''' </summary>
    Private Function ViewInfo(Info As String, QueryEditor As Boolean, Title As String) As String

        Title = Title & " - " & CurrentCell.FieldName
        Dim ResInfo As String
        If QueryEditor = True Then
            ResInfo = EditQuery(Info, Title, True, False, Nothing, Nothing)
        Else
            ResInfo = EditRTFEditor(Info, Title, True, 0, False)
        End If
        Return ResInfo

    End Function

    Private Sub Btn_Xml_Click(sender As Object, e As EventArgs) Handles Btn_Xml.Click
        ' Edits the whole polymorphe as formatted XML. The loop reopens the editor after a parse
        ' error until the user gives up, or returns text identical to what was shown.
        Dim OldStr As String = XmlUtilities.GetXmlFormatToString(CurrentPol.Xml)
        Do
            Dim NewStr As String = EditXml(OldStr, "Modification XML du Polymorphe " & CurrentPol.Id, True, False)

            ' Returning the text unchanged exits without touching the polymorphe. This also covers
            ' the second pass after an error, where unchanged text means the faulty edit is
            ' abandoned.
            If OldStr = NewStr Then Exit Sub

            Try
                ' Change en XML dans le document XML
                Dim XDoc As New XmlDocument
                ' A parse error is thrown here, before ModifyCreate or CurrentPol.Xml change, so a
                ' failed edit leaves the polymorphe intact.
                XDoc.LoadXml(NewStr)
                CurrentPol.ModifyCreate = True
                CurrentPol.Xml = XDoc
                ' The grid is rebuilt from the new document. All other settings are passed back
                ' from the current polymorphe so only the XML changes.
                CurrentPol.Build(CurrentPol.Id, CurrentPol.Where, CurrentPol.Xml, CurrentPol._Title, CurrentPol.PolyDynID, CurrentPol.IsReadOnly, CurrentPol.NotInsertedRow,
                                              CurrentPol.NotDeletedRow, CurrentPol.ViewFilter, CurrentPol.ViewTotal, CurrentPol.NotCascadeLock, CurrentPol.Gr.No3D,
                                              CurrentPol.ExportForbidden)

                GlobalPolymorphe.PolyGridInitPaint(CurrentPolyGrid)
                CurrentPolyGrid.Refresh()

                Exit Do

            Catch ex As Exception

                If PolyMessage("Erreur dans votre Xml" & vbCrLf & ex.Message & "Cliquer sur Ignorer pour revenir avant modification.", "Séquoia PX.NET", MessageBoxButtons.OKCancel,
                                   MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.OK Then
                    ' On OK, the next pass shows the faulty text again so the user can correct it
                    ' instead of retyping it.
                    OldStr = NewStr
                Else
                    Exit Sub
                End If

            End Try

        Loop

    End Sub

    Private Sub Txt_Width_TextChanged(sender As Object, e As EventArgs) Handles Txt_Width.TextChanged
        If TestCellIsNothing() = True Then Exit Sub
        ' Fires on each keystroke, so every intermediate value is written. An empty box removes
        ' the "width" attribute.
        ApplyProperty("width", Txt_Width.Text)
    End Sub

    Private Sub Txt_Height_TextChanged(sender As Object, e As EventArgs) Handles Txt_Height.TextChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("height", Txt_Height.Text)
    End Sub

    Private Sub TxtGroup_TextChanged(sender As Object, e As EventArgs) Handles Txt_Group.TextChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("group", Txt_Group.Text)

    End Sub

    Private Sub Txt_Hidden_TextChanged(sender As Object, e As EventArgs) Handles Txt_Hidden.TextChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("hidden", Txt_Hidden.Text)

    End Sub

    Private Sub Txt_Display_TextChanged(sender As Object, e As EventArgs) Handles Txt_Display.TextChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("display", Txt_Display.Text)
    End Sub

    Private Sub Txt_Title_TextChanged(sender As Object, e As EventArgs) Handles Txt_Title.TextChanged
        If TestCellIsNothing() = True Then Exit Sub
        ApplyProperty("title", Txt_Title.Text)
    End Sub

    Private Sub Label13_Click(sender As Object, e As EventArgs) Handles Label13.Click
        ' Assigning the edited query to the text box raises its TextChanged handler, which stores
        ' it as the "hidden" attribute.
        Txt_Hidden.Text = EditQuery(Txt_Hidden.Text, "Requête propriété " & Label13.Text & " du polymorphe " & CurrentPol.Id, True, False, Nothing, Nothing)

    End Sub

    Private Sub Label14_Click(sender As Object, e As EventArgs) Handles Label14.Click
        Txt_Display.Text = EditQuery(Txt_Display.Text, "Requête propriété " & Label14.Text & " du polymorphe " & CurrentPol.Id, True, False, Nothing, Nothing)

    End Sub

    Private Sub Label15_Click(sender As Object, e As EventArgs) Handles Label15.Click
        Txt_Title.Text = EditQuery(Txt_Title.Text, "Requête propriété " & Label15.Text & " du polymorphe " & CurrentPol.Id, True, False, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' 3D actions are kept in XD and keyed by the field name without accodance, so they are shared
    ''' by that field in every polymorphe. A Ctrl-click removes the action after confirmation, and a
    ''' plain click edits it through ActionPolSec.
    ''' </summary>
    Private Sub Btn_3D_Click(sender As Object, e As EventArgs) Handles Btn_3D.Click

        If CurrentCell() Is Nothing Then Exit Sub
        Dim FieldName As String = CurrentCell.FieldNameWithoutAccodance

        If My.Computer.Keyboard.CtrlKeyDown = True Then
            If PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir supprimer l'action 3D") & vbCrLf &
                           Appli.App.Traduction("Celle-ci sera supprimée pour tous les champs ") & FieldName & Appli.App.Traduction(" de tous les polymrophes"),
            "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning,
                   MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                Dim Node3D As XmlNode = XD.SelectSingleNode(CurrentCell.FieldNameWithoutAccodance)
                If Node3D IsNot Nothing Then XD.RemoveChild(Node3D)
            Else
                Exit Sub
            End If

        Else
            ActionPolSec(CurrentPolyGrid, XD, FieldName)
        End If

        ' XD is saved to the first row of DtXD after either branch, including when no node was
        ' found to remove.
        DtXD.Rows(0)("XML") = XD.OuterXml
        Pold.SaveDataRow(DtXD.Rows(0), False, "")
        GlobalPolymorphe.PolyGridInitPaint(CurrentPolyGrid)
        CurrentPolyGrid.Refresh()

    End Sub

    ''' <summary>
    ''' Central writer for cell properties. An empty Value removes the attribute instead of storing
    ''' an empty string. ModifyCreate is set even when no cell is selected.
    ''' </summary>
    Public Sub ApplyProperty(ByVal Prop As String, Value As String)
        If _StopEvt = True Then Exit Sub

        CurrentPol.ModifyCreate = True
        For Each XPropChange In CurrentPolyGrid.SelectedXlmElements

            If Value = "" Then
                XPropChange.RemoveAttribute(Prop)
            Else
                XPropChange.SetAttribute(Prop, Value)
            End If

            ' Modification du champ requis
            If Prop = "required" And Value = "false" Then
                Dim FName = XPropChange.GetAttribute("field").Replace("{", "").Replace("}", "")
                If CurrentPolyGrid.CurrentDt.ExtendedProperties.Contains("TableMain") Then
                    Dim DtMain As DataTable = CurrentPolyGrid.CurrentDt.ExtendedProperties("TableMain")
                    If DtMain.Columns.Contains(FName) Then
                        DtMain.Columns(FName).AllowDBNull = True
                    End If
                End If
            End If

        Next
        ' The property panel is reloaded only when there is a current cell, but the grid is
        ' repainted in every case.
        If CurrentCell() IsNot Nothing Then LoadProperty(CurrentCell.Xml)
        RefreshPolygrid()

    End Sub

    Private Sub TS_Polymorphe_ButtonClick(sender As Object, e As EventArgs) Handles TS_Polymorphe.ButtonClick
        TS_Polymorphe.ShowDropDown()
    End Sub

    Private Sub TS_NewPolymorphe_Click(sender As Object, e As EventArgs) Handles TS_NewPolymorphe.Click
        ' Empty arguments open a blank polymorphe in creation mode, and focus moves to the
        ' main-table selector.
        LoadPolymorphe("", "", "", "", "")
        Pg_TableMain.Focus()
    End Sub

    Private Sub Ts_DeletePolymorphe_Click(sender As Object, e As EventArgs) Handles Ts_DeletePolymorphe.Click

        If PolyMessage(Appli.App.Traduction("Etes-vous certain de vouloir supprimer le Polymorphe ?") & CurrentPol.Id & "'",
                       "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then

            ' Both the definition and its menu row are deleted for the same Id, with quotes
            ' doubled in the literal.
            Pold.ExecuteQuery("DELETE POLYMORPHE3 WHERE ID = '" & CurrentPol.Id.Replace("'", "''") & "'", False, 0)
            Pold.ExecuteQuery("DELETE POLYMENU3 WHERE ID = '" & CurrentPol.Id.Replace("'", "''") & "'", False, 0)
            ' Controls.Clear does not dispose the removed controls, so the hosted Polymorphe is
            ' disposed explicitly first.
            If CurrentPanel(CurrentPol) IsNot Nothing AndAlso CurrentPanel(CurrentPol).Controls.Count > 0 Then CType(CurrentPanel(CurrentPol).Controls(0), Polymorphe).Dispose()
            If CurrentPanel(CurrentPol) IsNot Nothing Then
                CurrentPanel(CurrentPol).Controls.Clear()
            End If

            Sp.Panel2Collapsed = True
            Pnl_CreateMode.Visible = False
        End If

    End Sub

    Private Sub Ts_CopyPolymorphe_Click(sender As Object, e As EventArgs) Handles Ts_CopyPolymorphe.Click

        Dim Poly2 As Boolean = False

        If CurrentPol.ChildPolymorphe IsNot Nothing AndAlso
            PolyMessage(Appli.App.Traduction("Le polymorphe courant comporte également des sous-polymorphes, voulez-vous également les copier ?"),
                        "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            Poly2 = True
        End If

        ' The clipboard text comes from GetCopyPoly. Sub-polymorphes are included only when the
        ' current one has children and the user answers Yes.
        CopyToClipboard(Appli.App.GetCopyPoly("polymorphe", CurrentPol.Id, Poly2, Nothing))

    End Sub

    Private Sub Ts_PastePolymorphe_Click(sender As Object, e As EventArgs) Handles Ts_PastePolymorphe.Click

        If My.Computer.Clipboard.ContainsText Then
            ' UpdatePolys imports the clipboard text and returns the new Id. An empty Id means
            ' nothing was created, and nothing is loaded.
            Dim NewId As String = Appli.App.UpdatePolys("polymorphe", My.Computer.Clipboard.GetText(), False)
            If NewId <> "" Then
                LoadPolymorphe(NewId, Nothing, Nothing, "Duplication de Polymorphe", Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Repaints the current grid after its XML has changed. It runs the paint initialization before
    ''' Refresh so new attributes are taken into account.
    ''' </summary>
    Private Sub RefreshPolygrid()

        GlobalPolymorphe.PolyGridInitPaint(CurrentPolyGrid)
        CurrentPolyGrid.Refresh()

    End Sub

    ''' <summary>
    ''' Walks ParentPolymorphe up to the top-level polymorphe and reloads it with its own Where,
    ''' Link, title and dynamic Id. It does nothing when the current polymorphe has no parent.
    ''' </summary>
    Private Sub Btn_PolStart_Click(sender As Object, e As EventArgs)

        If CurrentPol Is Nothing OrElse CurrentPol.ParentPolymorphe Is Nothing Then Exit Sub
        Dim PolyStart As Polymorphe = CurrentPol
        Do Until PolyStart.ParentPolymorphe Is Nothing

            PolyStart = PolyStart.ParentPolymorphe
        Loop

        LoadPolymorphe(PolyStart.Id, PolyStart.Where, PolyStart.Link, PolyStart._Title, PolyStart.PolyDynID)

    End Sub

End Class
