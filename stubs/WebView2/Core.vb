' Stand-in for Microsoft.Web.WebView2.Core (CoreWebView2 and its environment), the Windows-only engine behind the
' WebView2 control: it keeps the page shown by its control, prints that page's text and runs no script but the
' document commands SelectAll and copy.
Imports System.Drawing.Printing

Namespace Microsoft.Web.WebView2.Core

    Public Enum CoreWebView2PrintStatus
        Succeeded
        PrinterUnavailable
        OtherError
    End Enum

    Public Class CoreWebView2Environment
        Public Function CreatePrintSettings() As CoreWebView2PrintSettings
            Return New CoreWebView2PrintSettings
        End Function
    End Class

    Public Class CoreWebView2PrintSettings
        Public Property PrinterName As String = ""
        Public Property ScaleFactor As Double = 1.0R
    End Class

    Public Class CoreWebView2CookieManager
        Public Sub DeleteAllCookies()
        End Sub
    End Class

    Public Class CoreWebView2
        Private ReadOnly Owner As WinForms.WebView2
        Public ReadOnly Property Environment As CoreWebView2Environment
        Public ReadOnly Property CookieManager As New CoreWebView2CookieManager
        Public Property Source As String = "about:blank"
        Friend Html As String = ""

        Friend Sub New(Owner As WinForms.WebView2, Environment As CoreWebView2Environment)
            Me.Owner = Owner
            Me.Environment = Environment
        End Sub

        ''' <summary>
        ''' Shows a local page: an HTML or text file is read, any other address is kept as the source only.
        ''' </summary>
        Public Sub Navigate(Uri As String)
            Source = Uri
            Html = ""
            Try
                Dim Path As String = If(Uri.StartsWith("file:", StringComparison.OrdinalIgnoreCase), New Uri(Uri).LocalPath, Uri)
                If IO.File.Exists(Path) AndAlso {".htm", ".html", ".txt", ".xml"}.Contains(IO.Path.GetExtension(Path).ToLower) Then Html = IO.File.ReadAllText(Path)
            Catch
            End Try
            Owner.Invalidate()
        End Sub

        Public Sub [Stop]()
        End Sub

        Private Selected As Boolean

        ''' <summary>
        ''' No script engine here: of the document commands, 'SelectAll' selects the page (its editable part where it has one) and 'copy' puts it on the
        ''' clipboard in the HTML clipboard format, as a browser does; other scripts are not run. The result is JSON null.
        ''' </summary>
        Public Function ExecuteScriptAsync(JavaScript As String) As Task(Of String)
            Select Case JavaScript.Replace(" ", "").TrimEnd(";"c).ToLower
                Case "document.execcommand('selectall')" : Selected = True
                Case "document.execcommand('copy')"
                    If Not Selected Then Exit Select
                    Dim Opt = Text.RegularExpressions.RegexOptions.Singleline Or Text.RegularExpressions.RegexOptions.IgnoreCase
                    Dim Body = Text.RegularExpressions.Regex.Match(Html, "contenteditable[^>]*>(.*)</div>\s*</body>", Opt)
                    If Not Body.Success Then Body = Text.RegularExpressions.Regex.Match(Html, "<body[^>]*>(.*)</body>", Opt)
                    Dim Pre = "<html>" & vbCrLf & "<body>" & vbCrLf & "<!--StartFragment-->", Frag = If(Body.Success, Body.Groups(1).Value, Html), Post = "<!--EndFragment-->" & vbCrLf & "</body>" & vbCrLf & "</html>"
                    Dim N = Function(S As String) 105 + Text.Encoding.UTF8.GetByteCount(S)
                    Clipboard.SetText(String.Format("Version:0.9{4}StartHTML:{0:D10}{4}EndHTML:{1:D10}{4}StartFragment:{2:D10}{4}EndFragment:{3:D10}{4}", N(""), N(Pre & Frag & Post), N(Pre), N(Pre & Frag), vbCrLf) & Pre & Frag & Post, TextDataFormat.Html)
            End Select
            Return Task.FromResult("null")
        End Function

        Public Sub ShowPrintUI()
            Using D As New PrintDialog With {.UseEXDialog = True}
                If D.ShowDialog(Owner) = DialogResult.OK Then Print(D.PrinterSettings.PrinterName)
            End Using
        End Sub

        Public Function PrintAsync(Settings As CoreWebView2PrintSettings) As Task(Of CoreWebView2PrintStatus)
            Return Task.FromResult(Print(If(Settings?.PrinterName, "")))
        End Function

        Private Function Print(PrinterName As String) As CoreWebView2PrintStatus
            Try
                Using Doc As New PrintDocument
                    If PrinterName <> "" Then Doc.PrinterSettings.PrinterName = PrinterName
                    If Not Doc.PrinterSettings.IsValid Then Return CoreWebView2PrintStatus.PrinterUnavailable
                    Dim Text As String = Owner.PageText
                    AddHandler Doc.PrintPage, Sub(s, e)
                                                  e.Graphics.DrawString(Text, Owner.Font, Brushes.Black, e.MarginBounds)
                                              End Sub
                    Doc.Print()
                End Using
                Return CoreWebView2PrintStatus.Succeeded
            Catch
                Return CoreWebView2PrintStatus.OtherError
            End Try
        End Function
    End Class

End Namespace
