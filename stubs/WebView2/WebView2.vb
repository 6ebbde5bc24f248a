' Stand-in for Microsoft.Web.WebView2.WinForms.WebView2, the Edge-based browser control that runs only on Windows:
' a plain control that keeps the page it is given and paints its text; scripts are not run.
Imports System.Text.RegularExpressions
Imports Microsoft.Web.WebView2.Core

Namespace Microsoft.Web.WebView2.WinForms

    Public Class WebView2
        Inherits Control
        Implements ComponentModel.ISupportInitialize

        Public Property CoreWebView2 As CoreWebView2
        Public Property ZoomFactor As Double = 1.0R
        Public Property AllowExternalDrop As Boolean = True
        Public Property CreationProperties As CoreWebView2CreationProperties

        Public Property DefaultBackgroundColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' The core is made at once and a finished task returned; a later call keeps the first
        ''' environment whatever it is given, whereas WebView2 throws ArgumentException when a later
        ''' call names another environment.
        ''' </summary>
        Public Function EnsureCoreWebView2Async(Optional Environment As CoreWebView2Environment = Nothing, Optional Options As Object = Nothing) As Task
            If CoreWebView2 Is Nothing Then CoreWebView2 = New CoreWebView2(Me, If(Environment, New CoreWebView2Environment))
            Return Task.FromResult(True)
        End Function

        Public Sub NavigateToString(HtmlContent As String)
            If CoreWebView2 Is Nothing Then Throw New InvalidOperationException("CoreWebView2 n'est pas initialisé.")
            CoreWebView2.Html = HtmlContent
            CoreWebView2.Source = "about:blank"
            Invalidate()
        End Sub

        ''' <summary>
        ''' Text of the page as shown: the head, markup, scripts and styles dropped, entities decoded.
        ''' </summary>
        Public ReadOnly Property PageText As String
            Get
                If CoreWebView2 Is Nothing Then Return ""
                Dim S As String = Regex.Replace(CoreWebView2.Html, "<(head|script|style)\b[^>]*>.*?</\1>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                S = Regex.Replace(S, "<br\s*/?>|</p>|</div>|</tr>|</h\d>", vbCrLf, RegexOptions.IgnoreCase)
                S = Regex.Replace(S, "<[^>]+>", "")
                Return Net.WebUtility.HtmlDecode(S).Trim
            End Get
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If CoreWebView2 Is Nothing Then Exit Sub
            Using F As New Font(Font.FontFamily, CSng(Font.Size * Math.Max(ZoomFactor, 0.1)))
                Dim Text As String = If(CoreWebView2.Html <> "", PageText, CoreWebView2.Source)
                TextRenderer.DrawText(e.Graphics, Text, F, New Rectangle(4, 4, Width - 8, Height - 8), ForeColor, TextFormatFlags.WordBreak)
            End Using
        End Sub

    End Class

    Public Class CoreWebView2CreationProperties
        Public Property UserDataFolder As String
    End Class

End Namespace
