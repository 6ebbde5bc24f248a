' Dialog that edits how a Polymorphe attaches other elements, kept in the XML element
' head/attachpol of its document. That element holds at most one child for each of four slots, LT,
' LB, BL and BR. RefreshBtn copies each slot onto its button's image and caption and onto its
' condition text box. The handlers that attach, remove or paste a slot then call
' RefreshBtnKeepHidden, so conditions the user has typed are not lost. Those conditions stay only
' in the text boxes until Btn_OK_Click writes each one back, through RemakeHidden, as the slot's
' hidden child.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Xml
Imports SQPZFunctions

Public Class PolymorpheParam
    Inherits BaseForm
    ''' <summary>
    ''' Polymorphe being edited; its CurrentPolyGrid is handed to ActionPolSec when a slot is
    ''' attached.
    ''' </summary>
    Private _Pol As Polymorphe
    ''' <summary>
    ''' Parent of the slot elements. Every handler below reads and changes the XML through this
    ''' element, never through _Pol.Xml directly.
    ''' </summary>
    Public AttachPol As XmlElement
    Public Sub New(Pol As Polymorphe)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _Pol = Pol
        AttachPol = Pol.Xml.DocumentElement.SelectSingleNode("head/attachpol")
        ' When head/attachpol is missing, the element is only created, not appended. Its
        ' OwnerDocument is still Pol.Xml, which lets ImportNode in BtnPaste_Click work, but none
        ' of its changes are part of Pol.Xml's tree until it is inserted.
        If AttachPol Is Nothing Then AttachPol = Pol.Xml.CreateElement("attachpol")
        RefreshBtn()

        ' The key column chooser is shown only when the Polymorphe has no main table. It lists the
        ' columns of CurrentDt, skipping the internal columns whose names start with "__system__".
        ' When CurrentDt is Nothing, an empty DataTable is used, so the list stays empty.
        If Pol.TableMain = "" Then
            Label8.Visible = True
            Label9.Visible = True
            CbPk.Visible = True
            For Each DC As DataColumn In If(Pol.CurrentDt, New DataTable).Columns
                If Not DC.ColumnName.StartsWith("__system__") Then CbPk.Items.Add(DC.ColumnName)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The four blocks below are identical except for the slot name and controls. A filled slot
    ''' gets the full image and an enabled condition box. An empty slot gets the "Empty" image and
    ''' its default caption, and its box is cleared and disabled.
    ''' </summary>
    Private Sub RefreshBtn()
        Dim e As XmlElement
        e = AttachPol.SelectSingleNode("LT")
        If Not e Is Nothing Then
            BtnLT.Image = My.Resources.LeftTop
            ' When the TITLE path is missing, SelectSingleNode returns Nothing and .InnerXml
            ' throws. The empty Catch then leaves the caption as it was before this refresh.
            Try
                BtnLT.Text = "En haut à droite (" & e.SelectSingleNode("Action/params/DocumentElement/actionparams/TITLE").InnerXml & ")"
            Catch
            End Try
            Try
                ' The ?. yields Nothing when the slot has no hidden child, and that value is
                ' passed to GetValidXml. Any exception is swallowed, which leaves the box's
                ' previous text.
                TxtHiddenPolLT.Text = XmlUtilities.GetValidXml(e.SelectSingleNode("hidden")?.InnerText)
            Catch
            End Try
            TxtHiddenPolLT.Enabled = True
            LblHiddenLT.Enabled = True
        Else
            BtnLT.Image = My.Resources.LeftTopEmpty
            BtnLT.Text = "En haut à droite"
            TxtHiddenPolLT.Text = ""
            TxtHiddenPolLT.Enabled = False
            LblHiddenLT.Enabled = False
        End If
        e = AttachPol.SelectSingleNode("LB")
        If Not e Is Nothing Then
            BtnLB.Image = My.Resources.LeftBottom
            Try
                BtnLB.Text = "En bas à droite (" & e.SelectSingleNode("Action/params/DocumentElement/actionparams/TITLE").InnerXml & ")"
            Catch
            End Try
            Try
                TxtHiddenPolLB.Text = XmlUtilities.GetValidXml(e.SelectSingleNode("hidden")?.InnerText)
            Catch
            End Try
            TxtHiddenPolLB.Enabled = True
            LblHiddenLB.Enabled = True
        Else
            BtnLB.Image = My.Resources.LeftBottomEmpty
            BtnLB.Text = "En bas à droite"
            TxtHiddenPolLB.Text = ""
            TxtHiddenPolLB.Enabled = False
            LblHiddenLB.Enabled = False
        End If
        e = AttachPol.SelectSingleNode("BL")
        If Not e Is Nothing Then
            BtnBL.Image = My.Resources.BottomLeft
            Try
                BtnBL.Text = "A gauche au-dessous (" & e.SelectSingleNode("Action/params/DocumentElement/actionparams/TITLE").InnerXml & ")"
            Catch
            End Try
            Try
                TxtHiddenPolBL.Text = XmlUtilities.GetValidXml(e.SelectSingleNode("hidden")?.InnerText)
            Catch
            End Try
            TxtHiddenPolBL.Enabled = True
            LblHiddenBL.Enabled = True
        Else
            BtnBL.Image = My.Resources.BottomLeftEmpty
            BtnBL.Text = "A gauche au-dessous"
            TxtHiddenPolBL.Text = ""
            TxtHiddenPolBL.Enabled = False
            LblHiddenBL.Enabled = False
        End If
        e = AttachPol.SelectSingleNode("BR")
        If Not e Is Nothing Then
            BtnBR.Image = My.Resources.BottomRight
            Try
                BtnBR.Text = "A droite au-dessous (" & e.SelectSingleNode("Action/params/DocumentElement/actionparams/TITLE").InnerXml & ")"
            Catch
            End Try
            Try
                TxtHiddenPolBR.Text = XmlUtilities.GetValidXml(e.SelectSingleNode("hidden")?.InnerText)
            Catch
            End Try
            TxtHiddenPolBR.Enabled = True
            LblHiddenBR.Enabled = True
        Else
            BtnBR.Image = My.Resources.BottomRightEmpty
            BtnBR.Text = "A droite au-dessous"
            TxtHiddenPolBR.Text = ""
            TxtHiddenPolBR.Enabled = False
            LblHiddenBR.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Calls RefreshBtn but keeps the conditions typed in the boxes of slots that still exist. The
    ''' slot named by Except takes its condition from the XML.
    ''' </summary>
    Private Sub RefreshBtnKeepHidden(Except As String)
        Dim Boxes As TextBox() = {TxtHiddenPolLT, TxtHiddenPolLB, TxtHiddenPolBL, TxtHiddenPolBR}
        Dim Typed As New Dictionary(Of TextBox, String)
        For Each Txt As TextBox In Boxes
            If Txt.Enabled Then Typed(Txt) = Txt.Text
        Next
        RefreshBtn()
        For Each Txt As TextBox In Boxes
            ' Only boxes that were enabled before and after the refresh get their typed text back.
            ' For example, with Except = "LB", TxtHiddenPolLB shows the condition from the XML.
            ' With Except = "", no box name matches, so every surviving box keeps its typed text.
            If Typed.ContainsKey(Txt) AndAlso Txt.Enabled AndAlso Txt.Name <> "TxtHiddenPol" & Except Then Txt.Text = Typed(Txt)
        Next
    End Sub

    ''' <summary>
    ''' Each label click passes its text box's content and caption to EditQuery and replaces the
    ''' content with the returned string.
    ''' </summary>
    Private Sub Label4_Click(sender As Object, e As EventArgs) Handles Label4.Click
        Txt_Field_Search.Text = EditQuery(Txt_Field_Search.Text, Label4.Text, True, False, Nothing, Nothing)
    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        Txt_PolSec.Text = EditQuery(Txt_PolSec.Text, Label1.Text, True, False, Nothing, Nothing)
    End Sub

    Private Sub Label7_Click(sender As Object, e As EventArgs) Handles Label7.Click
        Txt_GEDPath.Text = EditQuery(Txt_GEDPath.Text, Label7.Text, True, False, Nothing, Nothing)
    End Sub

    Private Sub Label10_Click_1(sender As Object, e As EventArgs) Handles Label10.Click
        Txt_PhotoPath.Text = EditQuery(Txt_PhotoPath.Text, Label10.Text, True, False, Nothing, Nothing)
    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs) Handles Label2.Click
        Txt_Ged.Text = EditQuery(Txt_Ged.Text, Label2.Text, True, False, Nothing, Nothing)
    End Sub

    Private Sub Btn_Attach_Click(sender As Object, e As EventArgs) Handles BtnLT.Click, BtnLB.Click, BtnBL.Click, BtnBR.Click
        ' The sender is late-bound, so BtnLT gives the slot name "LT". Attaching may create or
        ' replace that slot, and passing "" keeps every typed condition.
        ActionPolSec(_Pol.CurrentPolyGrid, AttachPol, sender.Name.Replace("Btn", ""))
        RefreshBtnKeepHidden("")
    End Sub

    Private Sub BtnRemove_Click(sender As Object, e As EventArgs) Handles BtnRemoveLT.Click, BtnRemoveLB.Click, BtnRemoveBL.Click, BtnRemoveBR.Click
        Dim name As String = sender.name.replace("BtnRemove", "")
        ' Removing a missing slot does nothing. Afterwards RefreshBtn disables that slot's box, so
        ' the typed text is not restored.
        If AttachPol.SelectSingleNode(name) IsNot Nothing Then
            AttachPol.RemoveChild(AttachPol.SelectSingleNode(name))
        End If
        RefreshBtnKeepHidden(name)
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles BtnCopyLT.Click, BtnCopyLB.Click, BtnCopyBL.Click, BtnCopyBR.Click
        Dim name As String = sender.name.replace("BtnCopy", "")
        ' Puts the whole slot element on the clipboard, outer tag included, for example
        ' <LT>...</LT>. BtnPaste_Click can retag this text to another slot.
        If AttachPol.SelectSingleNode(name) IsNot Nothing Then CopyToClipboard(AttachPol.SelectSingleNode(name).OuterXml)
    End Sub

    Private Sub BtnPaste_Click(sender As Object, e As EventArgs) Handles BtnPasteLT.Click, BtnPasteLB.Click, BtnPasteBL.Click, BtnPasteBR.Click
        Dim name As String = sender.name.replace("BtnPaste", "")
        Dim txt As String = My.Computer.Clipboard.GetText

        ' Clipboard text is accepted in two forms: a copied slot, whose slot tags are renamed
        ' everywhere in the text to the target slot, or a bare <actions> block, which gets wrapped
        ' in the target slot's tags. Any other text is ignored. For example, <LT>…</LT> pasted on
        ' BR becomes <BR>…</BR>.
        If txt.StartsWith("<LT>") Or txt.StartsWith("<LB>") Or txt.StartsWith("<BR>") Or txt.StartsWith("<BL>") Then
            txt = txt.Replace("<LT>", "<" & name & ">")
            txt = txt.Replace("<LB>", "<" & name & ">")
            txt = txt.Replace("<BR>", "<" & name & ">")
            txt = txt.Replace("<BL>", "<" & name & ">")
            txt = txt.Replace("</LT>", "</" & name & ">")
            txt = txt.Replace("</LB>", "</" & name & ">")
            txt = txt.Replace("</BR>", "</" & name & ">")
            txt = txt.Replace("</BL>", "</" & name & ">")
        ElseIf txt.StartsWith("<actions>") Then
            txt = "<" & name & ">" & txt & "</" & name & ">"
        Else
            Exit Sub
        End If

        Dim El As XmlElement = SQPZFunctions.General.GetXmlElementFromString(txt)
        If AttachPol.SelectSingleNode(name) IsNot Nothing Then
            AttachPol.RemoveChild(AttachPol.SelectSingleNode(name))
        End If
        ' The parsed element belongs to another XmlDocument. It must be imported into AttachPol's
        ' document before AppendChild, or the append throws.
        Dim el2 As XmlElement = AttachPol.OwnerDocument.ImportNode(El, True)
        AttachPol.AppendChild(el2)
        ' The pasted slot's condition is taken from the pasted XML, and the other slots keep their
        ' typed text.
        RefreshBtnKeepHidden(name)
    End Sub

    Private Sub Label10_Click(sender As Object, e As EventArgs) Handles LblHiddenLT.Click
        TxtHiddenPolLT.Text = EditQuery(TxtHiddenPolLT.Text, "Polymorphe en haut à droite masqué si", True, False, Nothing, Nothing)
    End Sub

    Private Sub Label11_Click(sender As Object, e As EventArgs) Handles LblHiddenLB.Click
        TxtHiddenPolLB.Text = EditQuery(TxtHiddenPolLB.Text, "Polymorphe en bas à droite masqué si", True, False, Nothing, Nothing)
    End Sub
    Private Sub Label12_Click(sender As Object, e As EventArgs) Handles LblHiddenBL.Click
        TxtHiddenPolBL.Text = EditQuery(TxtHiddenPolBL.Text, "Polymorphe à gauche au-dessous masqué si", True, False, Nothing, Nothing)
    End Sub

    Private Sub Label13_Click(sender As Object, e As EventArgs) Handles LblHiddenBR.Click
        TxtHiddenPolBR.Text = EditQuery(TxtHiddenPolBR.Text, "Polymorphe à droite au-dessous masqué si", True, False, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Only the slot conditions are written back to the XML here.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        RemakeHidden(TxtHiddenPolLT)
        RemakeHidden(TxtHiddenPolLB)
        RemakeHidden(TxtHiddenPolBL)
        RemakeHidden(TxtHiddenPolBR)
    End Sub

    Private Sub RemakeHidden(Txt As TextBox)
        ' The last two characters of the box name give the slot: TxtHiddenPolBR gives "BR". When
        ' that slot is absent, the typed text is dropped.
        Dim El As XmlElement = AttachPol.SelectSingleNode(Txt.Name.Substring(Txt.Name.Length - 2))
        If El Is Nothing Then Exit Sub
        Dim ElHid As XmlElement = El.SelectSingleNode("hidden")
        If Not ElHid Is Nothing Then El.RemoveChild(ElHid)
        ' The old hidden child is always removed first. Empty text therefore deletes the
        ' condition, and non-empty text replaces it with a single new hidden child.
        If Txt.Text <> "" Then
            ElHid = Appli.App.CreateXmlElement("hidden", El)
            ElHid.InnerText = Txt.Text
            El.AppendChild(ElHid)
        End If
    End Sub
End Class
