' Shows a message dialog in place of MessageBox, with an optional text input and an optional
' on-screen keypad. The constructor maps the requested button set onto BtnOk, BtnNo and BtnCancel
' and stores in BtnOk.Tag the DialogResult that its click returns. A Tactile string selects the
' keypad layout and its columns and rows. The click handlers, the key handler and the keypad each
' close the form with a result or edit TxtInput.
Imports System.Windows.Forms
Imports SQPZFunctions

Public Class PolyMsg
    Inherits BaseForm

    Public Sub New(ByVal Message As String, ByVal Caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon,
                   Optional ByVal defaultbutton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, Optional InputBox As Boolean = False,
                   Optional InputBoxDefaultValue As String = "", Optional Tactile As String = "")

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent() 
        DontSavePosition = True
        TxtMessage.Text = Message
        ' An empty caption falls back to a fixed title.
        Text = If(Caption = "", "Séquoia PX.NET", Caption)
        Select Case buttons
            Case MessageBoxButtons.OK
                BtnOk.Visible = True
                BtnOk.Text = Appli.App.Traduction("Ok")
                ' BtnOk_Click returns whatever DialogResult is stored here, so this one button can
                ' act as OK, Retry or Yes.
                BtnOk.Tag = DialogResult.OK
                ' With a single button, both Escape and Enter trigger BtnOk, so dismissing with
                ' Escape still yields OK.
                CancelButton = BtnOk
                AcceptButton = BtnOk
            Case MessageBoxButtons.OKCancel
                BtnOk.Visible = True
                BtnOk.Text = Appli.App.Traduction("Ok")
                BtnOk.Tag = DialogResult.OK
                BtnCancel.Visible = True
                BtnCancel.Text = Appli.App.Traduction("Annuler")
                CancelButton = BtnCancel
                AcceptButton = BtnOk
            Case MessageBoxButtons.RetryCancel
                BtnOk.Visible = True
                BtnOk.Text = Appli.App.Traduction("Réessayer")
                BtnOk.Tag = DialogResult.Retry
                BtnCancel.Visible = True
                BtnCancel.Text = Appli.App.Traduction("Annuler")
                CancelButton = BtnCancel
                AcceptButton = BtnOk
            Case MessageBoxButtons.YesNo
                BtnOk.Visible = True
                BtnOk.Text = Appli.App.Traduction("Oui")
                BtnOk.Tag = DialogResult.Yes
                BtnNo.Visible = True
                BtnNo.Text = Appli.App.Traduction("Non")
                ' No is the cancel button here, so Escape returns No for a YesNo dialog.
                CancelButton = BtnNo
            Case MessageBoxButtons.YesNoCancel
                BtnOk.Visible = True
                BtnOk.Text = Appli.App.Traduction("Oui")
                BtnOk.Tag = DialogResult.Yes
                BtnNo.Visible = True
                BtnNo.Text = Appli.App.Traduction("Non")
                BtnCancel.Visible = True
                BtnCancel.Text = Appli.App.Traduction("Annuler")
                CancelButton = BtnCancel
        End Select
        ' Icons not listed here, such as None, leave PBox's image unchanged.
        Select Case icon
            Case MessageBoxIcon.Error
                PBox.Image = My.Resources._Error
            Case MessageBoxIcon.Warning, MessageBoxIcon.Exclamation
                PBox.Image = My.Resources.Exclamation
            Case MessageBoxIcon.Question
                PBox.Image = My.Resources.Question
            Case MessageBoxIcon.Information
                PBox.Image = My.Resources.Asterisk
        End Select
        Select Case defaultbutton
            Case MessageBoxDefaultButton.Button1
                BtnOk.Select()
            Case MessageBoxDefaultButton.Button2
                ' Button2 means the second visible button, which is Cancel for OKCancel and
                ' RetryCancel and No for the Yes sets.
                If buttons = MessageBoxButtons.OKCancel OrElse buttons = MessageBoxButtons.RetryCancel Then BtnCancel.Select() Else BtnNo.Select()
            Case MessageBoxDefaultButton.Button3
                BtnCancel.Select()
        End Select

        PnlTxt.Visible = InputBox
        TxtInput.Text = InputBoxDefaultValue
        If Tactile <> "" Then
            ' Tactile reads "layout;columns;rows". For "nums;0;5", Coupe is {"nums","0","5"}, so
            ' NbC falls back to 3 and NbL is 5.
            Dim Coupe = Tactile.Split(";")
            Pkp = New PolyKeyBoardPave With {.Dock = DockStyle.Fill}
            Pnl.Controls.Add(Pkp)
            Tactile = Coupe(0)
            ' Missing parts count as 0, which selects a default. Present parts go through VB's
            ' implicit String-to-Short conversion, so they must be numeric.
            Dim NbC As Short = If(Coupe.Length > 1, Coupe(1), 0)
            Dim NbL As Short = If(Coupe.Length > 2, Coupe(2), 0)
            ' The layout keywords are matched without regard to case and are swapped for Pkp's
            ' built-in lists. Any other text is treated as a custom key list separated by "|".
            If Tactile.ToLower = "nums" Then Tactile = Pkp.Nums
            If Tactile.ToLower = "alphas" Then Tactile = Pkp.Alphas
            If Tactile.ToLower = "alphasnums" Then Tactile = Pkp.AlphasNums
            If NbC = 0 Then
                If Tactile = Pkp.Nums Then
                    NbC = 3
                ElseIf Tactile = Pkp.Alphas Or Tactile = Pkp.AlphasNums Then
                    NbC = 10
                Else
                    ' For a custom list, each "|"-separated key gets its own column in a single
                    ' row. For example, "A|B|C" gives 3 columns and 1 line.
                    NbC = CShort(Tactile.Split("|").Length)
                End If
            End If
            If NbL = 0 Then
                If Tactile = Pkp.Nums Then
                    NbL = 4
                ElseIf Tactile = Pkp.Alphas Or Tactile = Pkp.AlphasNums Then
                    NbL = 4
                Else
                    NbL = 1
                End If
            End If
            ' The "|" separators become line breaks in the text passed to Pkp.List.
            Pkp.List = Tactile.Replace("|", vbCrLf)
            Pkp.NbCol = NbC
            Pkp.NbLine = NbL
            Pkp.Visible = True
            ' The form's height is doubled to make room for the keypad docked in Pnl.
            Height *= 2
        End If

    End Sub
    Private Sub PolyMsg_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter always closes with OK, whichever buttons are shown. SuppressKeyPress keeps the key
        ' from reaching the focused control.
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            DialogResult = DialogResult.OK
            Close()
        End If
        ' The letter shortcuts work only while the input box is hidden, so they do not hijack
        ' typing. O and Y both press BtnOk, and N presses No.
        If Not TxtInput.Visible Then
            If (e.KeyCode = Keys.O Or e.KeyCode = Keys.Y) AndAlso BtnOk.Visible Then BtnOk.PerformClick()
            If e.KeyCode = Keys.N AndAlso BtnNo.Visible Then BtnNo.PerformClick()
        End If
    End Sub
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        DialogResult = CType(BtnOk.Tag, DialogResult)
        Close()
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub BtnNo_Click(sender As Object, e As EventArgs) Handles BtnNo.Click
        DialogResult = DialogResult.No
        Close()
    End Sub

    Private Sub PolyMsg_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If TxtInput.Visible Then
            TxtInput.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Any selected text is removed first, and then the keypad character is appended at the end of
    ''' the text.
    ''' </summary>
    Private Sub Pkp_KeyPressed(C As String) Handles Pkp.KeyPressed
        TxtInput.SelectedText = ""
        TxtInput.Text &= C
    End Sub
    Private Sub BtnDel_Click(sender As Object, e As EventArgs) Handles BtnDel.Click
        If TxtInput.Text <> "" Then
            ' Drops the last character, then refocuses the input and puts the caret at the end.
            TxtInput.Text = TxtInput.Text.Substring(0, TxtInput.Text.Length - 1)
            TxtInput.Focus()
            TxtInput.SelectionStart = TxtInput.Text.Length
        End If
    End Sub

End Class
