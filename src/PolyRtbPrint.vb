' Measures and draws rich text within a rectangle using a RichTextBox that is never shown.
' PrintRTF and PrintRTF21 load plain text or RTF into the control. With Calcul True, they return a
' "¥"-separated string saying whether the text overflows the rectangle's height, giving the height
' used when it fits or the RTF split into the part that fits and the rest. With Calcul False, they
' draw the text into the Graphics through the Win32 EM_FORMATRANGE message, or through DrawString
' in PrintRTF under Unix. PixelToTwip converts coordinates for that message, and GetRTFZoom scales
' \fs font sizes.
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Public Class PolyRtbPrint
    Inherits System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' EM_FORMATRANGE is WM_USER + 57, that is &amp;H439.
    ''' </summary>
    Private Const WM_USER As Integer = &H400
    Private Const EM_FORMATRANGE As Integer = WM_USER + 57

    <StructLayout(LayoutKind.Sequential)>
    Private Structure St_CharRange
        Public cpMin As Integer
        Public cpMax As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure St_Rect
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    ''' <summary>
    ''' Mirrors the Win32 FORMATRANGE structure field for field in sequential layout, so
    ''' Marshal.StructureToPtr writes the layout the message reads.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure St_FormatRange
        Public hdc As IntPtr
        Public hdcTarget As IntPtr
        Public rc As St_Rect
        Public rcPage As St_Rect
        Public chrg As St_CharRange
    End Structure

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As Integer
    End Function

    Public Sub New()
        MyBase.New()
        Me.WordWrap = True
    End Sub

    ''' <summary>
    ''' The results are "0¥height¥RTF¥" when the text fits, "1¥¥part¥rest" when it must be split,
    ''' "1¥¥¥RTF" when no split point is found, "0¥0¥RTF¥" on any exception, and "" for empty text
    ''' and on the Unix drawing path. The Windows drawing path ends without a Return, so it yields
    ''' Nothing.
    ''' </summary>
    Public Function PrintRTF(ByVal RTF As String, ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF, ByVal Calcul As Boolean) As String
        Dim e As String

        Try
            ' Plain text is turned into RTF by assigning Text and reading Rtf back, so from here
            ' on RTF holds RTF, and that is what the results return.
            If Not RTF.StartsWith("{\rtf1") Then
                Me.Text = RTF
                RTF = Me.Rtf
            Else
                Me.Rtf = RTF
            End If

            If Me.Text = "" Then Return ""

            Me.Width = R.Width
            Me.Height = R.Height
            Me.WordWrap = True
            e = RTF
            ' Trims any characters after the last '}' and turns that brace into \par}, so the
            ' loaded text ends with a paragraph break; for example, "{\rtf1 abc}" followed by CrLf
            ' becomes "{\rtf1 abc\par}".
            Do While Not e.EndsWith("}")
                e = e.Substring(0, e.Length - 1)
            Loop
            Me.Rtf = e.Substring(0, e.Length - 1) & "\par}"

            Dim pos As Point
            Dim nh As Integer
            If Calcul Then
                If Not IsHandleCreated Then CreateHandle()
                pos = Me.GetPositionFromCharIndex(Me.Text.Length)
                ' The measuring window is never shown: painting its huge height fails under Mono.
                DestroyHandle()
                nh = pos.Y

                ' When the text fits, the Y of the end position is reported as the height.
                ' Otherwise the split point is the first character of the line above the one under
                ' the bottom-right corner, so only whole lines go into the first part; a split at
                ' 0 or a failed lookup returns the whole RTF as the rest.
                If nh <= Me.Height Then
                    Return "0¥" & (nh).ToString & "¥" & RTF & "¥"
                Else
                    Try
                        nh = Me.GetFirstCharIndexFromLine(Me.GetLineFromCharIndex(Me.GetCharIndexFromPosition(New Point(Me.Width, Me.Height))) - 1)
                    Catch ex As Exception
                        Return "1¥¥¥" & RTF
                    End Try
                    If nh = 0 Then Return "1¥¥¥" & RTF

                    ' Reloads the RTF without the added \par before slicing: the first part takes
                    ' characters 0 to nh-2 (length nh-1), and the rest starts at nh.
                    Me.Rtf = RTF
                    Me.SelectionStart = 0
                    Me.SelectionLength = nh - 1
                    Dim nb1 As String = Me.SelectedRtf
                    Me.SelectionStart = nh
                    Me.SelectionLength = Me.TextLength - Me.SelectionStart
                    Return "1¥¥" & nb1 & "¥" & Me.SelectedRtf

                End If
            Else
                If Environment.OSVersion.Platform = PlatformID.Unix Then
                    ' Mono ignores EM_FORMATRANGE: the text is drawn plainly, in device units like the message.
                    Dim T As Drawing2D.Matrix = g.Transform
                    Me.SelectionStart = 0
                    g.ResetTransform()
                    ' Font and color come from the first character, with the control's Font used
                    ' when SelectionFont is Nothing; the caller's transform is restored
                    ' afterwards.
                    g.DrawString(Me.Text, If(Me.SelectionFont, Me.Font), New SolidBrush(Me.SelectionColor), R)
                    g.Transform = T
                    Return ""
                End If
                ' Any DPI other than exactly 96 is treated as 200, giving 14.4 twips per unit in
                ' place of 15; for example, R.Left 100 becomes 1500 twips at 96 DPI and 1440
                ' otherwise. The Single coordinates are converted to Integer when passed.
                Dim lg = If(g.DpiX = 96, 96, 200)

                Dim Ch As New St_CharRange
                Ch.cpMin = 0
                Ch.cpMax = Me.TextLength

                Dim rc As New St_Rect
                rc.top = Me.PixelToTwip(R.Top, lg)
                rc.bottom = Me.PixelToTwip(R.Bottom + If(lg = 200, 0, 0), lg)
                rc.left = Me.PixelToTwip(R.Left, lg)
                rc.right = Me.PixelToTwip(R.Right + If(lg = 200, 0, 0), lg)
                Dim rc_p As New St_Rect()
                rc_p.top = rc.top
                rc_p.bottom = rc.bottom
                rc_p.left = rc.left
                rc_p.right = rc.right

                ' GetHdc locks the Graphics until ReleaseHdc, and the same device handle serves as
                ' both the render and the target device.
                Dim LaDc As IntPtr = g.GetHdc
                Dim fr As New St_FormatRange
                fr.chrg = Ch
                fr.hdc = LaDc
                fr.hdcTarget = LaDc
                fr.rc = rc
                fr.rcPage = rc_p

                ' Calcul is False in this branch, so wparam is 1 and the message renders the text
                ' rather than only measuring it.
                Dim wparam As Integer = If(Calcul = True, 0, 1)
                Dim lparam As IntPtr

                ' The structure is copied into unmanaged memory because the message takes a
                ' pointer; the block is freed once the synchronous SendMessage returns.
                lparam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fr))
                Marshal.StructureToPtr(fr, lparam, False)

                SendMessage(MyBase.Handle, EM_FORMATRANGE, wparam, lparam)
                Marshal.FreeCoTaskMem(lparam)
                ' A null lParam tells the control to release the formatting information it cached
                ' while rendering.
                SendMessage(MyBase.Handle, EM_FORMATRANGE, 0, IntPtr.Zero)
                g.ReleaseHdc(LaDc)
            End If
        Catch ex As Exception
            Return "0¥" & (0).ToString & "¥" & RTF & "¥"
        End Try

    End Function

    ''' <summary>
    ''' Same result formats as PrintRTF, but it measures differently. The width is floored and the
    ''' height set very large, a line break is appended, the fit is judged against R.Height and
    ''' reported as Y + 1, and results carry Value as passed in. Drawing has no Unix branch.
    ''' </summary>
    Public Function PrintRTF21(ByVal Value As String, ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF, ByVal Calcul As Boolean) As String
        Try
            If Not Value.StartsWith("{\rtf1") Then
                Me.Text = Value
            Else
                Me.Rtf = Value
            End If

            Me.Width = Math.Floor(R.Width)
            Me.Height = 999999999
            ' At the end of the text the selection is empty, so this appends CrLf after the text.
            Me.SelectionStart = Me.TextLength
            Me.SelectedText = Me.SelectedText & ControlChars.CrLf
            Dim pos As Point
            Dim nh As Integer
            If Calcul Then
                If Not IsHandleCreated Then CreateHandle()
                pos = Me.GetPositionFromCharIndex(Me.Text.Length)
                ' The measuring window is never shown: painting its huge height fails under Mono.
                DestroyHandle()
                nh = pos.Y

                If nh <= R.Height Then
                    Return "0¥" & (nh + 1).ToString & "¥" & Value & "¥"
                Else
                    Try
                        ' The split point is the character under the left edge at R.Height; if
                        ' that is index 120, the first part is characters 0 to 118 and the rest
                        ' starts at 120.
                        nh = Me.GetCharIndexFromPosition(New Point(0, R.Height))
                    Catch ex As Exception
                        Return "1¥¥¥" & Value
                    End Try
                    If nh <= 0 Then Return "1¥¥¥" & Value
                    Me.Select(0, nh - 1)
                    Dim nb1 As String = Me.SelectedRtf
                    Me.Select(nh, Me.TextLength - nh)
                    Return "1¥¥" & nb1 & "¥" & Me.SelectedRtf
                End If
            Else
                Dim lg = If(g.DpiX = 96, 96, 200)

                Dim Ch As New St_CharRange
                Ch.cpMin = 0
                Ch.cpMax = Me.TextLength
                Dim rc As New St_Rect
                rc.top = Me.PixelToTwip(R.Top, lg)
                rc.bottom = Me.PixelToTwip(R.Bottom + If(lg = 200, 0, 0), lg)
                rc.left = Me.PixelToTwip(R.Left, lg)
                rc.right = Me.PixelToTwip(R.Right + If(lg = 200, 0, 0), lg)
                Dim rc_p As New St_Rect
                rc_p.top = rc.top
                rc_p.bottom = rc.bottom
                rc_p.left = rc.left
                rc_p.right = rc.right

                Dim LaDc As IntPtr = g.GetHdc
                Dim fr As New St_FormatRange
                fr.chrg = Ch
                fr.hdc = LaDc
                fr.hdcTarget = LaDc
                fr.rc = rc
                fr.rcPage = rc_p


                Dim wparam As Integer = If(Calcul = True, 0, 1)
                Dim lparam As IntPtr

                lparam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fr))
                Marshal.StructureToPtr(fr, lparam, False)

                SendMessage(MyBase.Handle, EM_FORMATRANGE, wparam, lparam)
                Marshal.FreeCoTaskMem(lparam)
                SendMessage(MyBase.Handle, EM_FORMATRANGE, 0, IntPtr.Zero)
                g.ReleaseHdc(LaDc)
            End If
        Catch ex As Exception
            Return "0¥" & (0).ToString & "¥" & Value & "¥"
        End Try

    End Function

    ''' <summary>
    ''' Uses 15 twips per unit at 96 DPI or lower (1440 / 96) and 14.4 above; the Double product is
    ''' rounded back to Integer, so 7 at high DPI gives 100.8, returned as 101.
    ''' </summary>
    Public Function PixelToTwip(ByVal Value As Integer, ByVal Resolution As Integer) As Integer
        If Resolution <= 96 Then
            Return Value * 15
        Else
            Return (Value * 14.4)
        End If
    End Function

    ''' <summary>
    ''' Multiplies every \fs size by Zoom and floors it, so \fs24 at Zoom 1.5 becomes \fs36 and
    ''' \fs22 at 0.75 becomes \fs16; a Zoom of exactly 1 returns Value unchanged.
    ''' </summary>
    Friend Function GetRTFZoom(ByVal Value As String, ByVal Zoom As Decimal) As String
        If Zoom <> 1 Then
            Dim ind As Integer
            Do While Value.IndexOf("\fs", ind) >= 0
                ind = Value.IndexOf("\fs", ind) + 3
                Dim nb As Integer = 1
                ' Grows the digit run one character at a time. Spaces become x because IsNumeric
                ' accepts surrounding spaces, so the run stops at the space ending the control
                ' word. If no digit follows \fs, nb stays 1 and nothing changes.
                Do While IsNumeric(Value.Substring(ind, nb).Replace(" ", "x"))
                    nb += 1
                Loop
                If nb > 1 Then
                    ' The next search starts at ind, just after \fs, and the inserted digits
                    ' contain no \fs, so each size is scaled once.
                    Value = Value.Substring(0, ind) & Math.Floor(CDbl(Value.Substring(ind, nb - 1)) * Zoom).ToString & Value.Substring(ind + nb - 1)
                End If
            Loop
        End If

        Return Value
    End Function

End Class
