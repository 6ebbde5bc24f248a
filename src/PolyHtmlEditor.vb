''' <summary>
''' Lets the user edit an HTML fragment in a WebView2 page whose body holds one contenteditable div,
''' and hands the edited fragment back through Result. The constructor starts InitializeAsync, which
''' waits for the WebView2 core and then loads a page wrapping the given html. Most toolbar buttons
''' send one document.execCommand script to that page. The OK handler selects all, copies, reads the
''' clipboard back as HTML and keeps what lies between the body tags before closing with
''' DialogResult.OK, while Cancel closes without setting Result.
''' </summary>
Public Class PolyHtmlEditor
    ''' <summary>
    ''' Holds the edited fragment only after OK succeeds, and is set back to Nothing when the
    ''' clipboard text has no body pair.
    ''' </summary>
    Public Result As String

    Public Sub New(ByRef html As String, Title As String)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Text = Title
        ' This is an Async Sub, so the constructor returns before WebView2 is ready; the toolbar
        ' handlers do nothing while Wb.CoreWebView2 is unset, which lasts until
        ' EnsureCoreWebView2Async completes.
        InitializeAsync(html)
    End Sub

    Private Sub TSUndo_Click(sender As Object, e As EventArgs) Handles TSUndo.Click
        ' The returned task is not awaited, so the click returns at once and execCommand acts on
        ' whatever the page has selected.
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('undo')")
    End Sub

    Private Sub TSRedo_Click(sender As Object, e As EventArgs) Handles TSRedo.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('redo')")
    End Sub

    Private Sub TSCut_Click(sender As Object, e As EventArgs) Handles TSCut.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('cut')")
    End Sub

    Private Sub TSCopy_Click(sender As Object, e As EventArgs) Handles TSCopy.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('copy')")
    End Sub

    Private Sub TSPaste_Click(sender As Object, e As EventArgs) Handles TSPaste.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('paste')")
    End Sub


    Private Sub TSSizeMore_Click(sender As Object, e As EventArgs) Handles TSSizeMore.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('increaseFontSize')")
    End Sub

    Private Sub TSSizeMinus_Click(sender As Object, e As EventArgs) Handles TSSizeMinus.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('decreaseFontSize')")
    End Sub

    Private Sub TSBold_Click(sender As Object, e As EventArgs) Handles TSBold.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('bold')")
    End Sub

    Private Sub TSItalic_Click(sender As Object, e As EventArgs) Handles TSItalic.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('italic')")
    End Sub

    Private Sub TSUnderline_Click(sender As Object, e As EventArgs) Handles TSUnderline.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('underline')")
    End Sub

    Private Sub TSColor_Click(sender As Object, e As EventArgs) Handles TSColor.Click
        Dim colorDialog As New ColorDialog()
        colorDialog.AllowFullOpen = True

        If colorDialog.ShowDialog() = DialogResult.OK Then
            Dim pickedColor As Color = colorDialog.Color
            ' ToHtml turns a non-named colour into hex, e.g. (255,0,0) becomes #FF0000, which
            ' foreColor accepts as a CSS colour.
            Dim Couleur As String = ColorTranslator.ToHtml(pickedColor)
            Wb.CoreWebView2?.ExecuteScriptAsync($"document.execCommand('foreColor', false, '{Couleur}')")
        End If

        ' Runs whether the dialog was confirmed or cancelled, so the dialog is released on both
        ' paths.
        colorDialog.Dispose()
    End Sub

    Private Sub TSLeftAlign_Click(sender As Object, e As EventArgs) Handles TSLeftAlign.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('justifyLeft')")
    End Sub


    Private Sub TSCenterAlign_Click(sender As Object, e As EventArgs) Handles TSCenterAlign.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('justifyCenter');")
    End Sub

    Private Sub TSRightAlign_Click(sender As Object, e As EventArgs) Handles TSRightAlign.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('justifyRight');")
    End Sub

    Private Sub TSJutifyAlign_Click(sender As Object, e As EventArgs) Handles TSJutifyAlign.Click
        Wb.CoreWebView2?.ExecuteScriptAsync("document.execCommand('justifyFull');")
    End Sub

    Private Sub TSSave_Click(sender As Object, e As EventArgs) Handles TSSave.Click

    End Sub

    Private Sub TSOpen_Click(sender As Object, e As EventArgs) Handles TSOpen.Click

    End Sub

    Private Async Sub TSOk_Click(sender As Object, e As EventArgs) Handles TSOk.Click
        ' Before the core exists there is nothing to copy, so the click is ignored and the form
        ' stays open.
        If Wb.CoreWebView2 Is Nothing Then Return
        ' Each script is awaited so that selecting, copying and reading the clipboard happen in
        ' that order.
        Await Wb.CoreWebView2.ExecuteScriptAsync("document.execCommand('SelectAll');")
        Await Wb.CoreWebView2.ExecuteScriptAsync("document.execCommand('copy');")
        ' The copy replaces whatever the user had on the clipboard.
        Result = My.Computer.Clipboard.GetText(TextDataFormat.Html)
        ' Only the exact lowercase tag without attributes is matched.
        Dim bodyStart As Integer = Result.IndexOf("<body>")
        ' Without a body in the clipboard the editor stays open, so the field is not emptied.
        If bodyStart < 0 OrElse Result.IndexOf("</body>", bodyStart) < 0 Then Result = Nothing : Return
        ' 6 is the length of "<body>", so with "x<body>ab</body>" bodyStart is 1 and the remainder
        ' is "ab</body>".
        Result = Result.Substring(bodyStart + 6)
        ' In that example the closing tag is now at 2, leaving "ab"; the check above guarantees
        ' the tag is present.
        Result = Result.Substring(0, Result.IndexOf("</body>"))
        ' Setting DialogResult before Close lets a ShowDialog caller see OK.
        DialogResult = DialogResult.OK
        Me.Close()
    End Sub


    Private Sub TSCancel_Click(sender As Object, e As EventArgs) Handles TSCancel.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Async Sub InitializeAsync(html As String)
        ' Code after this Await runs only once CoreWebView2 exists, which is what the toolbar null
        ' checks wait for.
        Await Wb.EnsureCoreWebView2Async(Nothing)
        ' The html is inserted as markup inside the editable div, so its tags render as
        ' formatting, and the div is 300 pixels high and scrolls.
        Dim Content As String = "<!DOCTYPE html> 
            <html lang=""fr""> 
                <head> 
                    <meta charset=""UTF-8""> 
                    <meta name=""viewport"" content=""width=device-width, initial-scale=1.0""> 
                    <style> #textArea { width: 100%; height: 300px; padding: 10px; overflow: auto; } 
                    </style> 
                </head> 
                <body> 
                    <div id=""textArea"" contenteditable=""True"" spellcheck=""true"">" & html & "</div> 
                </body>
            </html>"
        Wb.NavigateToString(Content)
        Return
    End Sub

    Private Async Function GetHtmlContent() As Task(Of String)
        Dim jsCode As String = "getHtmlContent();"
        Dim result As String = Await Wb.CoreWebView2.ExecuteScriptAsync(jsCode)
        Return Nothing
    End Function

End Class
