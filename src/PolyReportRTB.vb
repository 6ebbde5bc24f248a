' A rich text editor that raises a Tab event in place of inserting a tab and raises an Escape
' event on Escape. Double-clicking selects a whole {...} field, or a word bounded by spaces or
' line breaks.
Partial Public Class PolyReportRTB

    Public Event Tab()
    Public Event Escape()

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                RaiseEvent Tab()
                Return True
            Case Keys.Escape
                ' There is no Return here: Escape falls through to False, so the control's normal
                ' key processing still runs after the event.
                RaiseEvent Escape()
        End Select
        Return False
    End Function

    Public Sub New()
        MyBase.New()

        Me.HideSelection = False
        Me.WordWrap = True
        Me.Multiline = True
        Me.ScrollBars = RichTextBoxScrollBars.Both
        Me.Enabled = True
        Me.DetectUrls = True
        Me.ReadOnly = False
        Me.Visible = False
        Me.AutoWordSelection = False
    End Sub

    Private Sub PolyReportRTB_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        Dim c As String

        ' Example: in "a {Name} b" with the caret at index 4, the backward scan stops at '{'
        ' (index 2) and keeps it. The forward scan from 3 stops at '}' (7), giving length 7-2+1 =
        ' 6, that is "{Name}".
        For i As Integer = (Me.SelectionStart - 1) To 0 Step -1
            c = Me.Text.Substring(i, 1)
            If {"{", " ", ControlChars.Cr, ControlChars.Lf}.Contains(c) Then
                Me.SelectionStart = i + If(c = "{", 0, 1)
                Exit For
            End If
        Next
        For i As Integer = Me.SelectionStart + 1 To Me.Text.Length - 1
            c = Me.Text.Substring(i, 1)
            If {"}", " ", ControlChars.Cr, ControlChars.Lf}.Contains(c) Then
                Me.SelectionLength = i - Me.SelectionStart + If(c = "}", 1, 0)
                Exit For
            End If
        Next
    End Sub


End Class
