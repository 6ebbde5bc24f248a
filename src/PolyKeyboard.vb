' An on-screen key pad form that builds text in Lbl from keys pressed on PkP and copies it into
' the attached PolyGrid's Txt box. It re-raises each action as an event for the caller. The key
' set is kept one entry per line in TxtList; KeyList, the list combo, LoadData and the MAJ key all
' rewrite it, and TxtList's TextChanged handler pushes it to PkP. Pressing OK and closing the form
' both store the window bounds in the application config.
Imports SQPZFunctions

Public Class PolyKeyboard
    Inherits BaseForm
    Public Pol As PolyGrid
    ''' <summary>
    ''' Set only by OK, so a caller can tell an accepted entry from an Escape or a plain close.
    ''' </summary>
    Public IsSave As Boolean = False

    Public Event PolyKeyPress(C As String)
    Public Event PolyClearPress()
    Public Event PolyDeleteCarPress()
    Public Event PolyOk()

    Private Sub BtnClear_Click(sender As Object, e As EventArgs) Handles BtnClear.Click
        Lbl.Text = ""
        RaiseEvent PolyClearPress()
    End Sub

    Private Sub Btn_DeleteCar_Click(sender As Object, e As EventArgs) Handles Btn_DeleteCar.Click
        Lbl.Text = If(Lbl.Text.Length = 1, "", GetRemoveString(Lbl.Text, 1))
        RaiseEvent PolyDeleteCarPress()
    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click
        SaveConfig()
        IsSave = True
        RaiseEvent PolyOk()
        DialogResult = DialogResult.OK
        Close()
    End Sub
    Sub SaveConfig()
        If Pol IsNot Nothing Then
            ' Bounds are stored as "Left;Top;Width;Height" under a key built from the grid Id and
            ' the current cell's field name, so each field keeps its own key pad position.
            Appli.App.SetConfigElement("polymorphe/" + Pol.Id + "/tactilekey/dim/" + Pol.CurrentCell.FieldNameWithoutAccodance, Left.ToString & ";" & Top.ToString & ";" & Width.ToString & ";" & Height.ToString)
        End If
    End Sub
    Private Sub PolyKeyboard_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        SaveConfig()
    End Sub

    Private Sub Cb_Liste_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_Liste.SelectedIndexChanged
        ' Each choice sets its key set and grid shape: numeric is 3x4, alpha is 10x3, and anything
        ' else is alphanumeric at 10x4.
        If Cb_Liste.SelectedItem = "Numérique" Then
            UD_NbCol.Value = 3
            UD_NBLine.Value = 4
            KeyList = PkP.Nums
        ElseIf Cb_Liste.SelectedItem = "Alpha" Then
            KeyList = PkP.Alphas
            UD_NbCol.Value = 10
            UD_NBLine.Value = 3
        Else
            KeyList = PkP.AlphasNums
            UD_NbCol.Value = 10
            UD_NBLine.Value = 4
        End If
        Refresh()
    End Sub

    Private Sub PkP_MouseClick(C As String) Handles PkP.KeyPressed
        ' MAJ flips the case of every single-character entry and leaves longer ones alone, so "a"
        ' becomes "A" while "Del" is unchanged. It is never typed into the label.
        If C.ToUpper = "MAJ" Then
            Dim Ar() = TxtList.Text.Split(vbCrLf)
            Dim S, S1 As String
            For I As Int16 = 0 To Ar.Length - 1
                ' Splitting on vbCrLf can leave stray CR or LF characters on the pieces, so both
                ' are stripped.
                S = Ar(I).Replace(vbCr, "").Replace(vbLf, "")
                If S.Length = 1 Then
                    S1 &= If(S = S.ToLower, S.ToUpper, S.ToLower) & vbCrLf
                Else
                    S1 &= S & vbCrLf
                End If
            Next
            TxtList.Text = GetRemoveString(S1, 1)
        Else
            Lbl.Text &= C
            If Pol IsNot Nothing Then
                If Pol.Txt IsNot Nothing Then Pol.Txt.Text = Lbl.Text
            End If
            RaiseEvent PolyKeyPress(C)
        End If
    End Sub
    Private Sub UD_NbCol_ValueChanged(sender As Object, e As EventArgs) Handles UD_NbCol.ValueChanged, UD_NBLine.ValueChanged
        ' A change to either spinner reapplies both values to PkP.
        PkP.NbCol = CShort(UD_NbCol.Value)
        PkP.NbLine = CShort(UD_NBLine.Value)
        Refresh()
    End Sub
    Private Sub TxtList_TextChanged(sender As Object, e As EventArgs) Handles TxtList.TextChanged
        PkP.List = TxtList.Text
        Refresh()
    End Sub
    Public Sub LoadData(List As String, ColQty As Short, LineQty As Short, StartValue As String)
        ' The names Nums, Alphas and AlphasNums select PkP's built-in lists. Any other value is
        ' taken as a literal pipe-separated list.
        If List = "Nums" Then List = PkP.Nums
        If List = "Alphas" Then List = PkP.Alphas
        If List = "AlphasNums" Then List = PkP.AlphasNums
        ' Comparing a Short with Nothing is a zero test, so 0 means "use the default". For
        ' example, LoadData("Nums", 0, 0, "") gives 3 columns and 4 lines.
        If ColQty = Nothing Then
            If List = PkP.Nums Then
                ColQty = 3
            Else
                ColQty = 10
            End If
        End If
        ' Every built-in list defaults to 4 lines. A custom list passed with LineQty 0 keeps 0.
        If LineQty = Nothing Then
            If List = PkP.Nums Then
                LineQty = 4
            ElseIf List = PkP.Alphas Then
                LineQty = 4
            ElseIf List = PkP.AlphasNums Then
                LineQty = 4
            End If
        End If
        KeyList = List
        ' Setting the spinners fires their ValueChanged handler, which passes the counts on to
        ' PkP.
        UD_NbCol.Value = ColQty
        UD_NBLine.Value = LineQty
        Lbl.Text = StartValue
    End Sub
    Private Sub PolyKeyboard_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Refresh()
    End Sub
    Private Sub PolyKeyboard_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' Escape leaves IsSave False. The Closed handler still saves the bounds.
            DialogResult = DialogResult.Cancel
            Close()
        End If
    End Sub

    Public Property KeyList() As String
        Get
            Return TxtList.Text
        End Get
        Set
            Dim S, S1 As String
            ' Entries are separated by "|", and each is stored on its own line with any inner line
            ' breaks removed, so "A|B|C" becomes three lines.
            Dim T() = Value.Split("|")
            For Each S In T
                S = S.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
                S1 &= S & vbCrLf
            Next
            TxtList.Text = GetRemoveString(S1, 1)
            PkP.List = TxtList.Text
        End Set
    End Property
End Class
