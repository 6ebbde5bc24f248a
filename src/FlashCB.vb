' A barcode-entry form sends scanned codes, optionally with a primary code and a quantity, to the
' SQL procedure named by ExecProcedure, then refreshes the current Polymorphe view. The TypeFlash
' given to the constructor decides which panels are shown on load. Enter in Txt_CB checks the code
' through the scalar function named by ControlFunction, via RefreshLib. It then either moves to
' the quantity box or runs the procedure; Enter in Txt_Qte runs it with the quantity. The label
' colour set by RefreshLib, red for an "ERR:" result and blue otherwise, decides whether the flow
' goes on.
Imports SQPZFunctions
Imports System.Linq.Expressions
Imports System.Media

Public Class FlashCB

    ''' <summary>
    ''' Each value hides a different set of Pnl1 and Pnl3 in FlashCB_Load; PrimaryAndCbAndQty
    ''' matches no Case, so both stay visible.
    ''' </summary>
    Public Enum TypeFlash
        CbOnly
        PrimaryAndCb
        CbAndQty
        PrimaryAndCbAndQty
    End Enum

    Private _Type As TypeFlash
    Public ExecProcedure As String
    Public ControlFunction As String
    Public RefreshAllData As String
    Public IdAction As String
    Public SoundSignal As Boolean
    Private Bx As Short

    Public Sub New(Type As TypeFlash)
        ' L’appel est requis par le Concepteur.
        InitializeComponent()
        ' Ajoutez du code d’initialisation après l’appel InitializeComponent().
        _Type = Type
    End Sub

    Private Sub FlashCB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Select Case _Type
            Case TypeFlash.CbOnly
                Pnl1.Visible = False
                Pnl3.Visible = False
            Case TypeFlash.PrimaryAndCb
                Pnl3.Visible = False
            Case TypeFlash.CbAndQty
                Pnl1.Visible = False
        End Select
    End Sub

    Private Sub Txt_CB0_KeyUp(sender As Object, e As KeyEventArgs) Handles Txt_CB0.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' Single quotes are doubled so the code stays inside the SQL literal; focus moves on
            ' whatever the function returns.
            LblCB0.Text = Pold.GetDataScalar("SELECT dbo." & ControlFunction & "('" & Txt_CB0.Text.Replace("'", "''") & "')", False, False, 30000)
            Txt_CB.Focus()
        End If
    End Sub

    Private Sub Txt_CB_KeyUp(sender As Object, e As KeyEventArgs) Handles Txt_CB.KeyUp
        Dim Pol As Polymorphe
        If e.KeyCode = Keys.Enter Then
            Lbl_Infos.Text = ""
            RefreshLib(Lbl_Infos)
            ' Blue means no "ERR:" prefix. With a quantity box, the quantity defaults to 1 and the
            ' return keeps Txt_CB filled and skips the refresh, leaving execution to
            ' Txt_Qte_KeyUp.
            If Lbl_Infos.ForeColor = Color.Blue Then
                If Txt_Qte.Visible Then
                    If Txt_Qte.Text = "" Then
                        Txt_Qte.Text = 1
                    End If
                    Txt_Qte.Focus()
                    Return
                Else
                    Lbl_Infos.Text = Pold.GetDataScalar("EXEC " & ExecProcedure & " '" & Txt_CB.Text.Replace("'", "''") & "'", False, False, 30000)
                    RefreshLib(Lbl_Infos)
                End If
            End If
            ' The view is refreshed even after a red result. Any RefreshAllData other than "false"
            ' reloads the Polymorphe picked by GetPolRefreshAllData with its own Where.
            If Not Pols.CurrentPol Is Nothing Then
                If RefreshAllData.ToLower <> "false" Then
                    Pol = GetPolRefreshAllData()
                    Pol.LoadData(Pol.Where, False, Nothing)
                Else
                    Pols.CurrentPol.RefreshCurrentData(Nothing)
                End If
            End If
            Txt_CB.Text = ""
            Txt_CB.Focus()
        End If
    End Sub

    ''' <summary>
    ''' When ControlFunction is set, this clears both info labels and puts the function's result for
    ''' Txt_CB into Lbl. Lbl turns red if its text starts with "ERR:" in any case, blue otherwise,
    ''' and red can play a sound.
    ''' </summary>
    Private Sub RefreshLib(Lbl As Label)
        Dim Qte As String

        If ControlFunction <> "" Then
            Lbl_Infos.Text = ""
            Lbl_Qte_Infos.Text = ""
            Lbl.Text = Pold.GetDataScalar("SELECT dbo." & ControlFunction & "('" & Txt_CB.Text.Replace("'", "''") & "')", False, False, 30000)
            If Lbl.Text.ToUpper.StartsWith("ERR:") = False Then
                ' The quantity after the QTE tag is copied into Txt_Qte only when numeric; the
                ' label then keeps the text before the tag.
                If Lbl_Infos.Text.Contains(";QTE:") Then
                    Qte = Lbl_Infos.Text.Split(";QTE:")(1).Substring(4)
                    If IsNumeric(Qte) Then
                        Lbl_Infos.Text = Lbl_Infos.Text.Split(";QTE:")(0)
                        Txt_Qte.Text = Qte
                    End If
                End If
            End If
        End If
        Lbl.ForeColor = If(Lbl.Text.ToUpper.StartsWith("ERR:"), Color.Red, Color.Blue)
        If SoundSignal And Lbl.ForeColor = Color.Red Then
            Dim MySound As String
            ' The sound file is named after ExecProcedure and looked up in the "Répertoire Son"
            ' parameter directory; nothing plays if it is absent.
            MySound = Pold.GetParameter("Répertoire Son", "") & "\" & ExecProcedure & ".wav"
            If IO.File.Exists(MySound) Then
                Dim CurrentSound As SoundPlayer = New SoundPlayer(MySound)
                CurrentSound.Play()
                CurrentSound.Dispose()
            End If
        End If
    End Sub

    Private Sub Txt_Qte_KeyUp(sender As Object, e As KeyEventArgs) Handles Txt_Qte.KeyUp
        Dim Pol As Polymorphe
        If e.KeyCode = Keys.Enter Then
            ' A non-numeric quantity is rejected before any SQL is sent.
            If Not IsNumeric(Txt_Qte.Text) Then
                PolyMessage("Vous devez saisir un nombre", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Return
            End If
            ' The primary code and barcode go as one string joined by ";" when Txt_CB0 is visible.
            ' The quantity uses invariant culture, so "A1;B2" with 2,5 gives EXEC proc
            ' 'A1;B2',2.5, and a comma decimal cannot split the argument list.
            Lbl_Qte_Infos.Text = Pold.GetDataScalar("EXEC " & ExecProcedure & " '" & If(Txt_CB0.Visible, Txt_CB0.Text.Replace("'", "''") & ";", "") & Txt_CB.Text.Replace("'", "''") & "'," & CDbl(Txt_Qte.Text).ToString(System.Globalization.CultureInfo.InvariantCulture), False, False, 30000)
            If Not Pols.CurrentPol Is Nothing Then
                If RefreshAllData.ToLower <> "false" Then
                    Pol = GetPolRefreshAllData()
                    Pol.LoadData(Pol.Where, False, Nothing)
                Else
                    Pols.CurrentPol.RefreshCurrentData(Nothing)
                End If
            End If
            RefreshLib(Lbl_Qte_Infos)
            Txt_Qte.Text = ""
            Txt_CB.Text = ""
            Txt_Qte.Text = ""
            Txt_CB.Focus()
            ' After each submitted quantity, the menu action named by IdAction runs, if one is
            ' set.
            If IdAction <> "" Then
                Pols.Action(Pols.PMnu.GetShortCutElement(IdAction), "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' "true" returns the current Polymorphe. Otherwise the ParentPolymorphe chain is walked with a
    ''' case-insensitive Id comparison. With no match, or after a swallowed exception, the last
    ''' Polymorphe reached is returned.
    ''' </summary>
    Private Function GetPolRefreshAllData() As Polymorphe
        Dim CurrentPol As Polymorphe

        CurrentPol = Pols.CurrentPol
        Try
            If RefreshAllData.ToLower = "true" Then
                Return Pols.CurrentPol
            End If
            Do While Not CurrentPol.ParentPolymorphe Is Nothing
                CurrentPol = CurrentPol.ParentPolymorphe
                If CurrentPol.Id.ToLower = RefreshAllData.ToLower Then
                    Return CurrentPol
                End If
            Loop
        Catch
        End Try
        Return CurrentPol
    End Function

    ''' <summary>
    ''' The keypad buttons insert their caption into Txt_Qte, replacing any selection.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles Button9.Click, Button8.Click, Button7.Click, Button6.Click, Button5.Click, Button4.Click, Button3.Click, Button2.Click, Button12.Click, Button11.Click, Button1.Click, Button14.Click
        If Txt_Qte.SelectionLength > 0 Then
            Txt_Qte.SelectedText = sender.text
        Else
            Txt_Qte.Text += sender.text
        End If
    End Sub

    ''' <summary>
    ''' This backspace removes the selection or the last character, and does nothing on an empty
    ''' box.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        If Txt_Qte.Text <> "" Then
            If Txt_Qte.SelectionLength > 0 Then
                Txt_Qte.SelectedText = ""
            Else
                Txt_Qte.Text = Txt_Qte.Text.Substring(0, Txt_Qte.Text.Length - 1)
            End If
        End If
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        ' The OK button acts as Enter in the quantity box.
        Txt_Qte_KeyUp(Txt_Qte, New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Focus returns to the first visible entry box.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Txt_CB0.Text = ""
        Txt_CB.Text = ""
        Txt_Qte.Text = ""
        If Txt_CB0.Visible Then
            Txt_CB0.Focus()
        Else
            Txt_CB.Focus()
        End If
    End Sub
End Class
