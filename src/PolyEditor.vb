' A formatting editor around the RTB control: toolbar and context-menu handlers change the font,
' style, size, colour and alignment of the selection, and the form closes with OK or Cancel. Most
' formatting goes through ApplyFont, which then calls LoadToolBarData so the toolbar shows the
' selection's state again. The shared _StopEvt flag stops the font and size combo handlers from
' running while code fills or syncs them. In text-only mode the formatting controls are hidden and
' save/open work on plain text instead of RTF. Text can be kept in, or loaded from, the SYS_LISTE
' tables.
Imports SQPZFunctions
Imports System.Text.RegularExpressions

Public Class PolyEditor

    Private _CurrentDatarow As DataRow, _SplitterDistance As Integer
    Private _StopEvt As Boolean, _TextOnly As Boolean, _Title As String
    Friend WithEvents P As Process

    Public Sub New(TextOnly As Boolean)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _TextOnly = TextOnly
        ' The font list is filled only when formatting is allowed, so in text-only mode CBFonts
        ' stays empty and setting its SelectedItem below has no effect.
        If Not TextOnly Then LoadFont()

        ' The default font comes from the "Police par défaut" and "Police Taille par défaut"
        ' parameters, falling back to Arial 11.
        Dim Font As String = Pold.GetParameter("Police par défaut", "Arial")
        Dim FontSize As Single = CSng(Pold.GetParameter("Police Taille par défaut", "11"))
        RTB.Font = New Drawing.Font(Font, FontSize)
        CBFonts.SelectedItem = Font
        ' A size that is not among the preset entries, such as "13" when only "12" and "14" are
        ' listed, is still shown as typed text.
        If CBSize.Items.Contains(FontSize.ToString) Then CBSize.SelectedItem = FontSize.ToString Else CBSize.Text = FontSize.ToString
        ' An empty box gets the default font as its selection font, so the first characters typed
        ' use it.
        If RTB.Text = Nothing Then RTB.SelectionFont = RTB.Font
        CBFonts.Visible = Not TextOnly
        CBSize.Visible = Not TextOnly
        TSLeftAlign.Visible = Not TextOnly
        TSRightAlign.Visible = Not TextOnly
        TSCenterAlign.Visible = Not TextOnly
        TSSizeMore.Visible = Not TextOnly
        TSSizeMinus.Visible = Not TextOnly
        TSBold.Visible = Not TextOnly
        TSItalic.Visible = Not TextOnly
        TSUnderline.Visible = Not TextOnly
        TSColor.Visible = Not TextOnly
        TSWord.Visible = Not TextOnly

    End Sub

    Private Sub LoadFont()
        ' Clearing and refilling the list can raise SelectedIndexChanged, and the flag makes that
        ' handler return at once.
        _StopEvt = True
        CBFonts.Items.Clear()
        For Each Ff As Drawing.FontFamily In Drawing.FontFamily.Families
            CBFonts.Items.Add(Ff.Name)
        Next
        _StopEvt = False
    End Sub

    Private Sub BtnUndo_Click(sender As Object, e As EventArgs) Handles T.Click, CmnuUndo.Click
        RTB.Undo()
    End Sub

    Private Sub BtnRedo_Click(sender As Object, e As EventArgs) Handles TSRedo.Click, CmnuRedo.Click
        RTB.Redo()
    End Sub

    Private Sub TSUpperLower_Click(sender As Object, e As EventArgs) Handles TSUpperLower.Click
        ' With no selection nothing happens.
        If RTB.SelectedText <> "" Then
            Dim SelectionPoint As Integer = RTB.SelectionStart
            Dim SelectionLength As Integer = RTB.SelectionLength
            ' The first selected character picks the direction. "hello World" becomes "HELLO
            ' WORLD", and "Hello" becomes "hello". Only ASCII a-z counts, so a selection that
            ' starts with "é" is lowercased.
            If Regex.IsMatch(RTB.SelectedText(0).ToString, "[a-z]") Then RTB.SelectedText = RTB.SelectedText.ToUpper Else RTB.SelectedText = RTB.SelectedText.ToLower
            ' Assigning SelectedText collapses the selection, so it is put back to the same start
            ' and length.
            RTB.SelectionStart = SelectionPoint
            RTB.SelectionLength = SelectionLength
        End If
    End Sub

    Private Sub BtnCut_Click(sender As Object, e As EventArgs) Handles TSCut.Click, CmnuCut.Click
        RTB.Cut()
    End Sub

    Private Sub BtnCopy_Click(sender As Object, e As EventArgs) Handles TSCopy.Click, CmnuCopy.Click
        RTB.Copy()
    End Sub

    Private Sub BtnPaste_Click(sender As Object, e As EventArgs) Handles TSPaste.Click, CmnuPaste.Click
        RTB.Paste()
    End Sub

    Private Sub _Color_Click(sender As Object, e As EventArgs) Handles TSColor.Click
        ' The dialog opens on the current selection colour and is disposed after use because it is
        ' made for each click.
        Dim ColorDialog1 As New ColorDialog With {.AllowFullOpen = True, .Color = RTB.SelectionColor}
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then RTB.SelectionColor = ColorDialog1.Color
        ColorDialog1.Dispose()
    End Sub

    Private Sub _SizeMore_Click(sender As Object, e As EventArgs) Handles TSSizeMore.Click
        ApplyFont(Nothing, 0, 1, 0, 0, 0)
    End Sub

    Private Sub _SizeLess_Click(sender As Object, e As EventArgs) Handles TSSizeMinus.Click
        ApplyFont(Nothing, 0, -1, 0, 0, 0)
    End Sub

    Private Sub TSBold_Click(sender As Object, e As EventArgs) Handles TSBold.Click
        ' The checked state, which LoadToolBarData syncs from the selection, sets the direction:
        ' checked clears bold and unchecked sets it. The italic and underline handlers follow the
        ' same rule.
        If TSBold.Checked Then ApplyFont(Nothing, 0, 0, -1, 0, 0) Else ApplyFont(Nothing, 0, 0, 1, 0, 0)
    End Sub

    Private Sub TSItalic_Click(sender As Object, e As EventArgs) Handles TSItalic.Click
        If TSItalic.Checked Then ApplyFont(Nothing, 0, 0, 0, -1, 0) Else ApplyFont(Nothing, 0, 0, 0, 1, 0)
    End Sub

    Private Sub TSUnderline_Click(sender As Object, e As EventArgs) Handles TSUnderline.Click
        If TSUnderline.Checked Then ApplyFont(Nothing, 0, 0, 0, 0, -1) Else ApplyFont(Nothing, 0, 0, 0, 0, 1)
    End Sub

    Private Sub TSLeftAlign_Click(sender As Object, e As EventArgs) Handles TSLeftAlign.Click
        RTB.SelectionAlignment = HorizontalAlignment.Left
        ' Refreshes the toolbar so exactly one alignment button reflects the new alignment.
        LoadToolBarData()
    End Sub

    Private Sub TSCenterAlign_Click(sender As Object, e As EventArgs) Handles TSCenterAlign.Click
        RTB.SelectionAlignment = HorizontalAlignment.Center
        LoadToolBarData()
    End Sub

    Private Sub TSRightAlign_Click(sender As Object, e As EventArgs) Handles TSRightAlign.Click
        RTB.SelectionAlignment = HorizontalAlignment.Right
        LoadToolBarData()
    End Sub

    Private Sub TSJutifyAlign_Click(sender As Object, e As EventArgs) Handles TSJutifyAlign.Click
        PolyMessage("Vous devez finaliser votre texte dans Word en cliquant sur le bouton flèche haut/flèche bas ci-après dans la barre d'icône", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub CBFonts_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBFonts.SelectedIndexChanged
        If _StopEvt Then Return
        ' With no text there is no selection to format, so the control's base font is changed
        ' instead, keeping its size and style.
        If RTB.Text = "" Then
            RTB.Font = New Drawing.Font(CBFonts.SelectedItem.ToString, RTB.Font.Size, RTB.Font.Style)
        Else
            ApplyFont(CBFonts.SelectedItem.ToString, 0, 0, 0, 0, 0)
        End If
    End Sub

    Private Sub CBSize_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CBSize.SelectedIndexChanged
        If _StopEvt Then Return
        If Not IsNumeric(CBSize.Text) Then
            PolyMessage(Appli.App.Traduction("Vous devez saisir un Nombre compris entre 4 et 200"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If
        ' Sizes from 4 to 200 inclusive are accepted: "3" or "abc" show the message and change
        ' nothing, and "12" applies 12 points.
        If CDbl(CBSize.Text) < 4 Or CDbl(CBSize.Text) > 200 Then
            PolyMessage(Appli.App.Traduction("Vous devez saisir un Nombre compris entre 4 et 200"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Return
        End If
        Call ApplyFont(Nothing, CSng(CBSize.Text.ToString), 0, 0, 0, 0)
    End Sub

    Private Sub LoadToolBarData()
        ' A selection that mixes fonts has no single font to show, so the toolbar is left as it
        ' was.
        If RTB.SelectionFont Is Nothing Then Exit Sub
        ' Setting CBFonts and CBSize below raises their change handlers. The flag keeps them from
        ' reapplying the font to the selection.
        _StopEvt = True
        If RTB.Text = Nothing Then RTB.SelectionFont = RTB.Font
        Dim F As Font = RTB.SelectionFont
        TSLeftAlign.Checked = RTB.SelectionAlignment = HorizontalAlignment.Left
        TSCenterAlign.Checked = RTB.SelectionAlignment = HorizontalAlignment.Center
        TSRightAlign.Checked = RTB.SelectionAlignment = HorizontalAlignment.Right
        TSBold.Checked = F.Bold
        TSItalic.Checked = F.Italic
        TSUnderline.Checked = F.Underline
        CBFonts.SelectedItem = F.Name
        ' The size is rounded with CInt, which uses banker's rounding: 10.5 shows as "10" and 11.5
        ' as "12".
        CBSize.Text = CStr(CInt(F.Size))
        ' Focus goes back to the text after a toolbar click.
        RTB.Focus()
        _StopEvt = False
    End Sub

    ''' <summary>
    ''' Changes the font of the selection: Nothing or 0 keeps the name or size, SizeStep adds points,
    ''' and a style at 1 is set, at -1 cleared, at 0 kept. A selection that mixes fonts is done
    ''' character by character.
    ''' </summary>
    Private Sub ApplyFont(FontName As String, Size As Single, SizeStep As Integer, Bold As Integer, Italic As Integer, Underline As Integer)
        Dim Start As Integer = RTB.SelectionStart, Length As Integer = RTB.SelectionLength
        ' SelectionFont is Nothing when the selected characters use different fonts. In that case
        ' each character is changed on its own, so it keeps its own name, size or style where the
        ' arguments say to keep them.
        Dim Mixed As Boolean = RTB.SelectionFont Is Nothing And Length > 0
        ' When the selection is not mixed, the loop runs once (I = 0 to 0) over the whole
        ' selection. For a mixed selection at start 5 with length 3, it visits characters 5, 6 and
        ' 7.
        For I As Integer = If(Mixed, Start, 0) To If(Mixed, Start + Length - 1, 0)
            If Mixed Then RTB.Select(I, 1)
            Dim F As Font = If(RTB.SelectionFont, RTB.Font)
            Dim St As FontStyle = F.Style
            ' With Bold = -1, a Bold|Italic style becomes Italic. With 0 the bit is left as it is.
            If Bold <> 0 Then St = If(Bold > 0, St Or FontStyle.Bold, St And Not FontStyle.Bold)
            If Italic <> 0 Then St = If(Italic > 0, St Or FontStyle.Italic, St And Not FontStyle.Italic)
            If Underline <> 0 Then St = If(Underline > 0, St Or FontStyle.Underline, St And Not FontStyle.Underline)
            ' The size is clamped to at least 1 point. 11 with step -1 gives 10, and 1 with step
            ' -1 stays 1. An explicit Size above 0 replaces the current size before the step is
            ' added.
            RTB.SelectionFont = New Font(If(String.IsNullOrEmpty(FontName), F.Name, FontName), Math.Max(1, If(Size > 0, Size, F.Size) + SizeStep), St)
        Next
        ' The per-character Select calls move the selection, so the user's original range is
        ' restored.
        If Mixed Then RTB.Select(Start, Length)
        LoadToolBarData()
    End Sub


    Private Sub _Cancel_Click(sender As System.Object, e As System.EventArgs) Handles TSCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub _Save_Click(sender As System.Object, e As System.EventArgs) Handles TSSave.Click

        ' The selection is saved if there is one, otherwise the whole text. Single quotes are
        ' doubled because the value is placed inside a SQL string literal. An empty box yields ""
        ' rather than an RTF header, so the emptiness check below works.
        Dim Txt As String = If(_TextOnly, RTB.SelectedText.Replace("'", "''"), If(RTB.SelectedText = "", "", RTB.SelectedRtf.Replace("'", "''")))
        If Txt = "" Then Txt = If(_TextOnly, RTB.Text.Replace("'", "''"), If(RTB.Text = "", "", RTB.Rtf.Replace("'", "''")))
        If Txt = "" Then
            PolyMessage(Appli.App.Traduction("Vous ne pouvez pas enregistrer de chaine vide"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            Dim SaveText As New SaveText()
            SaveText.ShowDialog()
            ' The SaveText dialog supplies the list name and the row (Dr) whose TITRE and GROUPE
            ' are stored with the text.
            If SaveText.DialogResult = Windows.Forms.DialogResult.Cancel Then Return
            ' The list header row in SYS_LISTE_ET is created first, and only when the name is not
            ' there yet. The entry is then added to SYS_LISTE, with GROUPE stored as NULL when it
            ' is empty.
            If Pold.GetDataScalar("SELECT COUNT(*) FROM SYS_LISTE_ET WHERE SYS_LISTE_ET = '" & Replace(SaveText.ListName, "'", "''") & "'", False, False, 30000) = 0 _
            Then Pold.ExecuteQuery("INSERT SYS_LISTE_ET(SYS_LISTE_ET) SELECT '" & Replace(SaveText.ListName, "'", "''") & "'", False, 0)
            Pold.ExecuteQuery("INSERT SYS_LISTE(SYS_LISTE, VALEUR, OBSERVATION, CODIFICATION_TEXTE) " &
                              "SELECT '" & Replace(SaveText.ListName, "'", "''") & "','" & SaveText.Dr!TITRE.ToString.Replace("'", "''") & "','" & Txt & "'," &
                              If(General.Isnull(SaveText.Dr("GROUPE"), "") = "", "NULL", "'" & SaveText.Dr("GROUPE").ToString.Replace("'", "''") & "'"), False, 0)
        End If
    End Sub

    Private Sub _Open_Click(sender As System.Object, e As System.EventArgs) Handles TSOpen.Click

        Dim OpenText As New OpenText
        OpenText.LoadData()
        If OpenText.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            If _TextOnly Then
                ' The loaded text replaces the current selection, or is inserted at the caret.
                RTB.SelectedText = OpenText.Rtb.Text
            Else
                Try
                    RTB.SelectedRtf = OpenText.Rtb.Rtf
                Catch
                    RTB.SelectedText = OpenText.Rtb.Text
                End Try
            End If
        End If

    End Sub

    Private Sub RTFEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown, RTB.KeyDown
        ' Ctrl+Enter acts like the OK button. SuppressKeyPress keeps the box from also inserting a
        ' line break.
        If e.Control And e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            _Apply_Click(TSOk, New EventArgs())
        End If
    End Sub

    Private Sub RTB_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RTB.SelectionChanged
        LoadToolBarData()
    End Sub

    Private Sub _Apply_Click(sender As System.Object, e As System.EventArgs) Handles TSOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub RTB_TextChanged(sender As System.Object, e As System.EventArgs) Handles RTB.TextChanged
        ' The length counter appears only when MaxLength is between 1 and 1,000,000.
        If RTB.MaxLength = 0 Or RTB.MaxLength > 1000000 Then Return
        ' The base title is captured once, so the counter is not appended again on each change.
        If _Title = "" Then _Title = Me.Text
        ' For example, with MaxLength 500 and 120 characters, the title reads "… - Longueur : 120
        ' car., reste : 380car.".
        Me.Text = _Title & " - Longueur : " & RTB.TextLength.ToString & " car., reste : " & (RTB.MaxLength - RTB.TextLength).ToString & "car."
    End Sub

    Public Property [ReadOnly]() As Boolean
        Get
            Return False
        End Get
        Set(value As Boolean)
            ' Every editing command is enabled or disabled together. Copy and cancel are not
            ' touched, so their state does not change.
            If value Then Me.Text = "Editeur en lecture seule"
            T.Enabled = Not value
            TSRedo.Enabled = Not value
            TSOk.Enabled = Not value
            TSBold.Enabled = Not value
            TSColor.Enabled = Not value
            TSItalic.Enabled = Not value
            TSUnderline.Enabled = Not value
            CBSize.Enabled = Not value
            CBFonts.Enabled = Not value
            TSLeftAlign.Enabled = Not value
            TSRightAlign.Enabled = Not value
            TSCenterAlign.Enabled = Not value
            TSSizeMinus.Enabled = Not value
            TSSizeMore.Enabled = Not value
            TSCut.Enabled = Not value
            TSPaste.Enabled = Not value
            TSOpen.Enabled = Not value
            CmnuCut.Enabled = Not value
            CmnuPaste.Enabled = Not value
            CmnuUndo.Enabled = Not value
            CmnuRedo.Enabled = Not value
            TSSave.Enabled = Not value
            TSWord.Enabled = Not value
            RTB.ReadOnly = value
        End Set
    End Property

    Public Property MaxLength As Integer
        Get
            Return RTB.MaxLength
        End Get
        Set(value As Integer)
            ' Changing this also turns the title-bar counter in RTB_TextChanged on or off.
            RTB.MaxLength = value
        End Set
    End Property

    Private Sub TsEditExt_Click(sender As System.Object, e As System.EventArgs) Handles TSWord.Click
        Try
            ' The same temporary file name is used each time, so every export overwrites the
            ' previous one.
            Dim TempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\ExportRTF.rtf"
            RTB.SaveFile(TempPath)
            FollowHyperLink(TempPath)
            ' Answering Yes reloads the temporary file into the box and replaces its whole content
            ' with the edited version.
            If PolyMessage(Appli.App.Traduction("Voulez-vous récupérer les modifications apportées dans Word"),
                           "Liaison Polymorphe-Office", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then RTB.LoadFile(TempPath)
        Catch Ex As Exception
            PolyMessage(Ex.Message, "RTFEditor.TsEditExt_Click", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
        ' Brings the editor back to the front after the external application and the message box.
        Me.Activate()
    End Sub

    Private Sub RTB_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB.MouseWheel
        ' Ctrl+wheel zooms the box. BeginInvoke delays the read until the control has handled the
        ' wheel, so the ZoomFactor saved under "Editor/Zoom" is the new one.
        If My.Computer.Keyboard.CtrlKeyDown Then RTB.BeginInvoke(New MethodInvoker(Sub() Appli.App.SetConfigElement("Editor/Zoom", CStr(RTB.ZoomFactor))))
    End Sub

End Class
