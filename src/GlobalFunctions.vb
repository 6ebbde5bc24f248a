Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Data.Common
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Net.Mail
Imports System.IO
Imports System.Security.AccessControl

Imports SQPZFunctions
Imports SQPZFunctions.Appli
Imports System.Drawing.Printing
Imports System.Threading
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core

''' <summary>
''' Shared helpers and application-wide state for a WinForms data application. The module holds the
''' display theme (colours, fonts, editor format keys), references to the status-bar labels, and the
''' current Polymorphes collection. It also provides placeholder substitution, conditions evaluated
''' in SQL, modal editors, image conversion, printer selection and mail sending. The central path is
''' ReplaceAccodance: GetAccodance pulls out each {token}, each token is resolved from a dialog, the
''' clipboard, a file, the current Polymorphe and its parents, or a DataRow, and the text is
''' rewritten; ReplaceAccodanceAndExecuteSQL, GetSQLStringCondition, GetExecuteAction and SendMail
''' all build on it. Database work goes through General.Pold, and Pols, StInfos and StOperations
''' must be assigned before the helpers that read them are called.
''' </summary>
Public Module GlobalFunctions

    Public QRCodeString As String
    Public LattitudeLongitudeString As String
    ''' <summary>
    ''' Each Format_* pair maps a French label shown to users to the short key that code stores and
    ''' compares. Font and Draw have only a key constant.
    ''' </summary>
    Public Const Format_RTF As String = "Texte avec mise en forme (RTF)"
    Public Const Format_RTF_Value As String = "rtf"
    Public Const Format_HTML As String = "Texte html"
    Public Const Format_HTML_Value As String = "html"
    Public Const Format_TextOnly As String = "Editeur de Texte"
    Public Const Format_TextOnly_Value As String = "text"
    Public Const Format_TextOrtho As String = "Editeur avec correcteur orthographique"
    Public Const Format_TextOrtho_Value As String = "ortho"
    Public Const Format_Query As String = "Editeur de Requête"
    Public Const Format_Query_Value As String = "query"
    Public Const Format_Xml As String = "Editeur XML"
    Public Const Format_Xml_Value As String = "xml"
    Public Const Format_External As String = "Fonction Externe"
    Public Const Format_External_Value As String = "externe"
    Public Const Format_imgfolder As String = "Choisir un fichier image"
    Public Const Format_imgfolder_Value As String = "imgfolder"
    Public Const Format_Folder As String = "Choisir un fichier"
    Public Const Format_Folder_Value As String = "folder"
    Public Const Format_Font_Value As String = "font"
    Public Const Format_Draw_Value As String = "draw"
    Public Const Format_Image As String = "Editeur d'image"
    Public Const Format_Image_Value As String = "img"
    ''' <summary>
    ''' Declared WithEvents so Pold_Warning receives its Warning event through Handles. Assigning a
    ''' new PolyData to this field moves the handler to the new instance automatically.
    ''' </summary>
    Friend WithEvents Pold As PolyData
    ''' <summary>
    ''' When this is set, Pold_Warning posts warnings through it, so the message dialog opens on the
    ''' UI thread even when the warning is raised from a worker thread.
    ''' </summary>
    Public UiContext As SynchronizationContext
    Public SequoiaForm As Form
    ''' <summary>
    ''' Scratch RichTextBox reused by RtfToText to turn RTF into plain text without building a
    ''' control on each call. ReplaceAccodance declares its own local box and does not use this one.
    ''' </summary>
    Private Rtb As New RichTextBox()
    Friend XmlMenus As List(Of XmlElement)
    Public ApplicationCultureInfo As System.Globalization.CultureInfo

    ''' <summary>
    ''' Separators use rare Unicode characters so they are unlikely to clash with user data.
    ''' SepPgLine and SepPgColumn split the serialized per-user print table in
    ''' SetWebView2PrinterParams, and SepColumn marks an ACCEPTNULLVALUE option inside
    ''' ReplaceAccodance.
    ''' </summary>
    Public Const SepLine = "¥"
    Public Const SepColumn = "Ð"
    Public Const SepPgLine = "¦"
    Public Const SepPgColumn = "¶"
    Public Const SepMessage = "Ɏ"
    ''' <summary>
    ''' Prefix that marks a string as RTF. ReplaceAccodance, RtfToText and EditRTFEditor use it to
    ''' choose between RTF and plain-text handling.
    ''' </summary>
    Public Const RTFStart = "{\rtf1"
    ''' <summary>
    ''' The first SELECT returns an empty name, so a combo bound to this list offers a blank choice.
    ''' Only user tables (xtype U) follow.
    ''' </summary>
    Public Const __SQL_TableList = "SELECT '' Name UNION SELECT name FROM Sysobjects where xtype IN ('U') ORDER BY Name"
    ''' <summary>
    ''' Built-in db_ roles and the listed system principals are excluded. ORDER BY ISSQLROLE lists
    ''' users before roles, and each group is sorted by name.
    ''' </summary>
    Public Const __Liste_Utilisateur_Role = "SELECT Name FROM sysusers WHERE LEFT(Name,3) <> 'db_' AND Name NOT IN ('Guest','sys','Public','INFORMATION_SCHEMA') ORDER BY ISSQLROLE, Name"

    Private _Pols As Polymorphes
    Public _GED As GED
    Public _GED2 As GED2
    Public UserHasUnlockRight As Boolean
    Public ElNav As ElNavigator
    Public DtXD As DataTable
    Public XD As XmlElement
    Public Plannings As List(Of Planning)
    ''' <summary>
    ''' PolyWaitMsg and PolyWaitProgress are polled by the ShowPolyWait loop every 200 ms, so any
    ''' code can update the wait window by assigning these fields.
    ''' </summary>
    Public PolyWaitMsg As String
    Public PolyWaitProgress As Short
    Public StInfos, StOperations As ToolStripStatusLabel
    Public StAlert As ToolStripStatusLabel
    Public StProgress As ToolStripProgressBar
    Public SendViewMessageIsRefresh As Boolean

    ''' <summary>
    ''' kernel32 global-memory imports. A handle from GlobalAlloc must be locked to get a pointer,
    ''' then unlocked and freed by the caller.
    ''' </summary>
    <DllImport("kernel32.dll")>
    Public Function GlobalAlloc(ByVal wFlags As Integer, ByVal dwBytes As Integer) As IntPtr
    End Function
    <DllImport("kernel32.dll")>
    Public Function GlobalUnlock(ByVal hMem As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll")>
    Public Function GlobalFree(ByVal hMem As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32.dll")>
    Public Function GlobalLock(ByVal hMem As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Holds the one control currently suspended by LockWindowUpdate, so the next call can resume
    ''' it.
    ''' </summary>
    Private LockedControl As Control
    ''' <summary>
    ''' Managed form of user32's LockWindowUpdate (not present here): the layout of the control of
    ''' hwnd is suspended until a call with IntPtr.Zero releases it; one control at a time.
    ''' </summary>
    Public Function LockWindowUpdate(ByVal hwnd As IntPtr) As Int32
        ' The previous control is resumed first, so a new lock never leaves an older control
        ' suspended. IntPtr.Zero makes FromHandle return Nothing, so a call with it only releases
        ' the current lock.
        LockedControl?.ResumeLayout()
        LockedControl = Control.FromHandle(hwnd)
        LockedControl?.SuspendLayout()
        ' Returns 1 in every case, including when hwnd matches no managed control.
        Return 1
    End Function

    ''' <summary>
    ''' Used by EnumWindowCallback to read each window caption into a StringBuilder whose capacity
    ''' sets the maximum length.
    ''' </summary>
    Private Declare Auto Function GetWindowText Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal nMaxCount As Integer) As Integer
    Public Delegate Function EnumWindowsProc(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
    <DllImport("user32.dll", SetLastError:=True)>
    Private Function EnumWindows(ByVal lpEnumFunc As EnumWindowsProc, ByVal lParam As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Buffer that EnumWindowCallback fills during GetEnumerateWindows. A new list is created at
    ''' the start of each enumeration.
    ''' </summary>
    Private Winds As List(Of String)

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Function GetWindowRect(hWnd As IntPtr, ByRef lpRect As RECT) As Boolean
    End Function

    ' Déclaration de la structure RECT pour la position
    Public Structure RECT
        ''' <summary>
        ''' Filled by GetWindowRect in screen coordinates. Width is Right minus Left and height is
        ''' Bottom minus Top; the field order follows the Win32 RECT layout.
        ''' </summary>
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ' Déclarer les fonctions API
    <DllImport("user32.dll", SetLastError:=True)>
    Public Function SetWindowPos(
    ByVal hWnd As IntPtr,
    ByVal hWndInsertAfter As IntPtr,
    ByVal X As Integer,
    ByVal Y As Integer,
    ByVal cx As Integer,
    ByVal cy As Integer,
    ByVal uFlags As UInteger) As Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Function ShowWindow(
    ByVal hWnd As IntPtr,
    ByVal nCmdShow As Integer) As Boolean
    End Function

    <DllImport("user32.dll", SetLastError:=True)>
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function

    Public Sub KillTactileKeyBoard()
        ' Closes the on-screen keyboard by process name. Through KillProcess this is a prefix
        ' match, so any process whose name starts with "osk" is also ended.
        KillProcess("osk")
    End Sub

    Public Sub KillProcess(ProcessName As String)
        For Each UnePr As Process In Process.GetProcesses()
            ' Matching is by prefix and ignores case. A process that cannot be killed (access
            ' denied, already exited) is skipped silently, and the loop goes on.
            If UnePr.ProcessName.StartsWith(ProcessName, StringComparison.InvariantCultureIgnoreCase) Then
                Try : UnePr.Kill() : Catch : End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deletes the file if it exists and hides every error. When File.Delete fails, a garbage
    ''' collection runs so that finalizers can release handles this process still holds, then VB
    ''' Kill tries once more.
    ''' </summary>
    Public Sub KillFile(ByVal FileName As String)
        Try
            If File.Exists(FileName) Then
                Try
                    File.Delete(FileName)
                Catch
                    GC.Collect()
                    Kill(FileName)
                End Try
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Theme defaults read by the grid, planning, tab and menu drawing code. They are mutable
    ''' public fields, so a change affects everything drawn after it.
    ''' </summary>
    Public DefaultForeColorAction As Color = Color.White
    Public DefaultBackColorAction As Color = Color.SteelBlue
    Public DefaultBackColorTitleColumn As Color = Color.DarkGray
    Public DefaultBackColorFixedCell As Color = Color.LightGray
    Public DefaultBackColorFilterBar As Color = Color.Tan
    Public HeaderColor1 As Color = Color.DarkGray
    Public HeaderColor2 As Color = Color.White
    Public HeaderSelector As Color = Color.White
    Public CellDefaultBackColor As Color = Color.White
    Public GroupBackColor As Color = Color.DarkBlue
    Public GroupForeColor As Color = Color.White
    Public CellReadOnlyBackColor As Color = Color.LightGray
    Public CellSelectedBackColor As Color = Color.FromKnownColor(KnownColor.MenuHighlight)
    Public CellSelectedHeaderBackColor As Color = Color.FromKnownColor(KnownColor.GrayText)
    Public DefaultColorArboView As Color = Color.DarkBlue
    Public DefaultColorArboViewExpand As Color = Color.DarkGray
    Public TpDefaultBackColor As Color = Color.LemonChiffon

    Public DefaultBackColorMenu As Color = Color.FromKnownColor(KnownColor.WindowFrame)
    Public DefaultBackColorPolymorphe As Color = Color.White

    Public DefaultBorderLineColorTitle As Color = Color.White
    Public DefaultBorderLineColorCell As Color = Color.DarkGray

    Public DefaultBackColorPlanning As Color = Color.White
    Public DefaultBackColorNWPlanning As Color = Color.LightGray
    Public DefaultLineColorPlanning As Color = Color.Black
    ''' <summary>
    ''' These Font objects are created once when the module loads and are shared by every user of
    ''' the module, so callers must not dispose them.
    ''' </summary>
    Public DefaultFontTitlePlanning As Font = New Font("Arial", 10, FontStyle.Bold)
    Public DefaultFontCommentPlanning As Font = New Font("Arial", 8)
    Public DefaultLinkColorPlanning As Color = Color.DodgerBlue
    Public DefaultBackColorRessourcePlanning As Color = Color.Beige
    Public DefaultBackColorTimeLinePlanning As Color = Color.Beige
    Public DefaultBackColorSurchargePlanning As Color = Color.Red

    Public DefaultFontTitleColumn As String = "Arial Narrow"
    Public DefaultFontSizeTitleColumn As Single = 14
    Public DefaultFontColorTitleColumn As Color = Color.Black
    Public DefaultUnderlineColor As Color = Color.GreenYellow

    Public DefaultFontCreateModeTitle As Font = New Font("Arial Narrow", 32)
    Public DefaultFontCreateModeSubTitle As Font = New Font("Arial Narrow", 14)
    Public DefaultFontColorReadOnlyCell As Color = Color.Black

    Public DefaultFontReadOnlyCell As Font = New Font("Arial Narrow", 12)
    Public DefaultFontGroup As Font = New Font("Arial Narrow", 16, FontStyle.Regular)
    Public DefaultFont3D As Font = New Font("Arial Narrow", 8)

    Public DefaultToolTipTitle As Font = New Font("Arial Narrow", 12)
    Public DefaultToolTipHelp As Font = New Font("Arial Narrow", 9)

    Public DefaultBackColorPolymorpheTitle As Color = Color.Tan
    Public DefaultForeColorPolymorpheTitle As Color = Color.Black
    Public DefaultBackColorTab As Color = Color.SteelBlue
    Public DefaultForeColorTab As Color = Color.White
    Public DefaultBackColorTabHover As Color = Color.LightBlue
    Public DefaultBackColorTabBC As Color = Color.SteelBlue
    Public DefaultFontHeader As String = "Arial Narrow"
    Public DefaultFontSizeHeader As Single = 11
    Public CellDefaultFont As String = "Arial Narrow"
    Public CellDefaultFontSize As Single = 12
    Public FirstLoadPolyReport As Boolean = True
    Public SilenceCopy As Boolean = False
    Friend ShortCutsDeleted As New List(Of String)
    Public GedActive As Boolean = False
    Public BackColorComboPolyList As Color = Color.White
    Public StopSaveConfig As Boolean = True
    Public MnuOnLeft As Boolean = False
    Public CPMnuOnLeft As Boolean = False
    Public LoiAntiFraudeDesactive As Boolean = True

    Public Reports2 As New List(Of Object)
    Public StdFunctions As New StandardFunctions
    Public PMnuHeigt As Short = 100
    Public CPMnuWidth As Short = 100
    Public ShowPolyWaitMsg As Boolean = False
    Public DemoValidation As Boolean = False

    Public UseReadonlyInverse As Boolean = False

    ''' <summary>
    ''' Primary screen size as "WIDTHxHEIGHT", for example "1920x1080".
    ''' </summary>
    Public Function GetScreenDim() As String
        Return My.Computer.Screen.Bounds.Width.ToString & "x" & My.Computer.Screen.Bounds.Height.ToString
    End Function
    ''' <summary>
    ''' A Nothing element gives 0 or "" depending on ResultIsNumeric. In numeric mode, parsable text
    ''' comes back as a Decimal and anything else as the Integer 0: "12.5" gives 12.5D, "abc" gives
    ''' 0. Otherwise the raw attribute text is returned, and a missing attribute is "".
    ''' </summary>
    Public Function GetAttribute(ByVal Elt As XmlElement, ByVal Attribute As String, Optional ByVal ResultIsNumeric As Boolean = False) As Object
        If Elt Is Nothing Then
            Return If(ResultIsNumeric, 0, "")
        End If
        Dim Attr As String = Elt.GetAttribute(Attribute)
        If ResultIsNumeric Then
            If Attr = "" Or IsNumeric(Attr) = False Then
                Return 0
            Else
                Return CDec(Attr)
            End If
        Else
            Return Attr
        End If
    End Function

    ''' <summary>
    ''' Evaluates an expression on the database server. Text with no SELECT, EXEC or UPDATE is
    ''' treated as arithmetic: each "(" becomes "(1.0*" and "SELECT 1.0*" goes in front to force
    ''' decimal division. For example, "(7)/2" becomes "SELECT 1.0*(1.0*7)/2", which gives 3.5
    ''' instead of the integer 3. An empty input returns "".
    ''' </summary>
    Public Function CompileFunction(ByVal FunctionString As String) As Object
        If FunctionString = "" Then
            Return ""
        End If
        Dim St As String = FunctionString
        Try
            If St.ToUpper.IndexOf("SELECT") = -1 And St.ToUpper.IndexOf("EXEC") = -1 And St.ToUpper.IndexOf("UPDATE") = -1 Then
                St = "SELECT 1.0*" & St.Replace("(", "(1.0*")
            End If
            Return General.Pold.GetDataScalar(St, False, True, 30000)
        Catch
            Try
                Return General.Pold.GetDataScalar("SELECT " & FunctionString, False, True, 30000)
            Catch
                Try
                    Return General.Pold.GetDataScalar(GetSQLStringCondition(FunctionString, True), False, True, 30000)
                Catch
                    Return FunctionString
                End Try
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Substitutes placeholders, then runs a result that starts with "SELECT " and flattens the
    ''' returned table to text, with CR between rows and tab between columns. Other results go
    ''' through CompileFunction when WithCompile is set. Any exception during substitution gives "",
    ''' and a cancelled dialog is reported through DetectCancel.
    ''' </summary>
    Public Function ReplaceAccodanceAndExecuteSQL(Pol As Polymorphe, Dr As DataRow, Value As String, Optional Ask As Boolean = False, Optional ByRef DetectCancel As Boolean = False, Optional IdSave As String = Nothing, Optional DefaultValue As Object = Nothing, Optional ReplaceApostrophe As Boolean = False, Optional WithCompile As Boolean = False) As String
        If Value = "" Then
            Return Value
        End If
        Dim St As String
        Try
            St = Isnull(ReplaceAccodance(Pol, Dr, Value, Ask, DetectCancel, IdSave, DefaultValue, ReplaceApostrophe), "").Trim
        Catch
            St = ""
        End Try
        If St IsNot Nothing Then
            If St.ToUpper.StartsWith("SELECT ") Then
                ' If the query returns no table, St keeps the query text itself.
                Dim Dt As DataTable = General.Pold.GetDataQuery(St, "", False, False, False, Nothing, 30000, False, False)
                If Dt IsNot Nothing Then
                    St = GetStringWithDatatable(Dt, vbCr, vbTab)
                End If
            Else
                If WithCompile Then
                    ' With WithCompile, the value from CompileFunction is converted to String by
                    ' the return type, so a numeric 3.5 comes back in its current-culture text
                    ' form.
                    Return CompileFunction(St)
                End If
            End If
        End If
        Return St
    End Function

    ''' <summary>
    ''' Resolves every {token} in Value and returns the rewritten text, or RTF when the input was
    ''' RTF. A token may carry options after ";" (DEFAULT:, MIN:, MAX:, TACTILE:, ACCEPTNULLVALUE:,
    ''' TACTILE_COL_QTY:, TACTILE_LINE_QTY:), and each option value is itself substituted and
    ''' evaluated. Sources are tried in this order: query pick list, keypad, special names,
    ''' clipboard, file and folder dialogs, connection string, CF_ configuration, the Polymorphe and
    ''' its parents, the DataRow, a calendar, an HTTPS fetch, then an input box when Ask is set.
    ''' When the user dismisses a dialog, Cancel is set and Nothing (or "") is returned.
    ''' </summary>
    Public Function ReplaceAccodance(ByVal Pol As Polymorphe, ByVal Dr As DataRow, ByVal Value As String, Optional ByVal Ask As Boolean = False, Optional ByRef Cancel As Boolean = False, Optional ByVal IdSave As String = Nothing, Optional ByVal DefaultValue As Object = Nothing, Optional ByVal ReplaceApostrophe As Boolean = False, Optional WithFormat As Boolean = False, Optional ByVal NotReplaceNothing As Boolean = False, Optional RDatas As List(Of DataRow) = Nothing) As String
        Dim ColName, PolTableName, PolColumnName, ColumnName As String, Result As String = Value
        If Value Is Nothing Then Return Value
        ' Text without "{" has nothing to resolve and is returned as is.
        If Value = "" = True Or Value.IndexOf("{") = -1 Then
            Return Value
        End If
        ' With no row, no Polymorphe and Ask off there is no source, so the text is returned
        ' before RDatas is looked at; RDatas alone therefore has no effect in that case.
        If Dr Is Nothing And Pol Is Nothing And Ask = False Then
            Return Value
        End If
        ' RDatas tokens are replaced first through General.ReplaceAcc. If that removes every "{",
        ' the method returns before the per-token loop.
        If RDatas IsNot Nothing Then
            Value = General.ReplaceAcc(RDatas, Value, False, ReplaceApostrophe, "{", "}", True, False, False)
        End If
        If Value.IndexOf("{") = -1 Then
            Return Value
        End If

        Dim DictParams As New Hashtable
        Dim DefaultAction As Object = Nothing, Mini As Object = Nothing, Maxi As Object = Nothing, KeyboardType As String = Nothing
        Dim ColsTactile As Short = 0, Linetactile As Short = 0
        Dim ColReadOnly As String = "", BracketColReadOnly As String = ""
        Dim Rtb As RichTextBox = Nothing
        ' For RTF, tokens are read from the plain text of a local RichTextBox. Replacement later
        ' goes through Find and SelectedText, so the formatting around each token is kept and
        ' Rtb.Rtf is returned.
        If Value.StartsWith(RTFStart) Then
            Rtb = New RichTextBox
            Rtb.Rtf = Value
            If Rtb.Text.IndexOf("{") < 0 Then
                Return Value
            End If
            Result = Rtb.Text
        Else
            ' Substitution into SELECT text forces ReplaceApostrophe on, so resolved values have
            ' their quotes doubled for SQL string literals.
            If Value.ToLower.StartsWith("select ") Then
                ReplaceApostrophe = True
            End If
        End If
        ' Tokens are taken from Result (the plain text when the input is RTF), while the
        ' replacements are applied to Value or to Rtb.
        Dim ColsAcc As List(Of String) = GetAccodance(Result)
        Dim IsOk As Boolean
        ' The option state is reset for each token, so a DEFAULT or MIN given on one token never
        ' carries over to the next.
        For i As Integer = 0 To ColsAcc.Count - 1
            Dim ReturnValue As Object = Nothing
            IsOk = True
            DefaultAction = Nothing
            Mini = Nothing
            Maxi = Nothing
            KeyboardType = Nothing
            ColReadOnly = ""
            ColsTactile = 0
            Linetactile = 0
            ColName = ColsAcc(i).ToString
            ' A token such as "Name;DEFAULT:GETDATE();MIN:x" gives ColumnName "Name". Each
            ' recognised option is resolved recursively with WithCompile, so DEFAULT:GETDATE()
            ' becomes the server's current date.
            Dim Params() As String = ColName.Split(";")
            If Params.Length > 1 Then
                ColumnName = Params(0)
                For Each P As String In Params
                    ' The Substring offsets equal the prefix lengths: 8 for "DEFAULT:" and
                    ' "TACTILE:", 4 for "MIN:" and "MAX:", 16 for "ACCEPTNULLVALUE:" and
                    ' "TACTILE_COL_QTY:", and 17 for "TACTILE_LINE_QTY:".
                    If P.ToUpper.StartsWith("DEFAULT:") Then
                        DefaultAction = ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(8), False, False, Nothing, Nothing, False, True)
                    End If
                    If P.ToUpper.StartsWith("MIN:") Then 'Uniquement pour les dates
                        Mini = ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(4), False, False, Nothing, Nothing, False, True)
                    End If
                    If P.ToUpper.StartsWith("MAX:") Then 'Uniquement pour les dates
                        Maxi = ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(4), False, False, Nothing, Nothing, False, True)
                    End If
                    If P.ToUpper.StartsWith("TACTILE:") Then 'Uniquement pour le dialogue de saisie
                        KeyboardType = ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(8), False, False, Nothing, Nothing, False, True)
                    End If
                    Try
                        If P.ToUpper.StartsWith("ACCEPTNULLVALUE:") Then 'Uniquement pour le dialogue de saisie
                            ' The SepColumn prefix records that the option was present, even when
                            ' its value is empty. At the prompt stage the input box is then
                            ' skipped, the text after the marker is used, and an empty answer does
                            ' not cancel.
                            ColReadOnly = SepColumn & ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(16), False, False, Nothing, Nothing, False, True)
                        End If
                    Catch

                    End Try
                    Try
                        If P.ToUpper.StartsWith("TACTILE_COL_QTY:") Then 'Uniquement pour le dialogue de saisie
                            ' Assigning the string result to a Short converts it. Non-numeric text
                            ' throws, the Catch hides it, and the value stays 0.
                            ColsTactile = ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(16), False, False, Nothing, Nothing, False, True)
                        End If
                    Catch

                    End Try
                    Try
                        If P.ToUpper.StartsWith("TACTILE_LINE_QTY:") Then 'Uniquement pour le dialogue de saisie
                            Linetactile = ReplaceAccodanceAndExecuteSQL(Pol, Dr, P.Substring(17), False, False, Nothing, Nothing, False, True)
                        End If
                    Catch

                    End Try
                Next
            Else
                ColumnName = ColName
            End If
            ' "YESNO:" is removed only from the display name. The yes/no question is still
            ' detected later from ColName.
            If ColumnName.ToUpper.StartsWith("YESNO:") Then
                ColumnName = ColumnName.Substring(6)
            End If
            ' A token that is itself a query is resolved recursively with Ask on, then shown in a
            ' PolyList pick list. A trailing "$" turns on multi-selection, and the "|" between
            ' chosen values becomes "','" so the result fits an IN ('…') list: "A|B" becomes
            ' "A','B".
            If (ColName.ToUpper.StartsWith("SELECT ") Or ColName.ToUpper.IndexOf("EXEC ") > -1 Or ColName.ToUpper.IndexOf("EXECUTE ") > -1) And IsOk = True Then
                ' A literal is passed for the ByRef Cancel argument, so a cancel inside the nested
                ' resolution is not seen here. An empty nested result makes the whole method
                ' return "".
                Dim St As String = ReplaceAccodance(Pol, Dr, ColName, True, True, IdSave, DefaultAction, True)
                If St = "" Then
                    Return ""
                Else
                    Dim P As New PolyList(Pols)
                    If St.EndsWith("$") Then
                        P.MultiSelect = True
                        St = St.Substring(0, St.Length - 1)
                    End If
                    ' The pick-list Id is IdSave followed by the query text, cut to 300
                    ' characters.
                    P.Pg.Id = IdSave & St
                    If P.Pg.Id.Length > 300 Then P.Pg.Id = P.Pg.Id.Substring(0, 300)
                    P.LoadData(St)
                    If P.ShowDialog = (DialogResult.OK) Then
                        ReturnValue = P.Result.ToString
                        If P.MultiSelect Then ReturnValue = ReturnValue.ToString.Replace("|", "','")
                        IsOk = False
                    Else
                        Cancel = True
                        Return Nothing
                    End If
                End If
            End If

            If ColName.ToUpper.StartsWith("TACTILE:") Then
                ' The first segment after "TACTILE:" is split on commas, and six values are passed
                ' to ShowTactileKey. A token with fewer than six comma-separated parts throws an
                ' index error to the caller.
                Dim Tactile() As String = ColName.Split(";")(0).Substring(8).Split(",")
                ReturnValue = ShowTactileKey(Tactile(0), Tactile(1), Tactile(2), Tactile(3), DefaultAction, Tactile(4), Tactile(5))
            End If

            If ColName.ToUpper = "POLYMORPHEID" And Not Pol Is Nothing Then
                ReturnValue = Pol.Id
                IsOk = False
            End If
            ' If files are on the clipboard, each one is read in turn and only the last file's
            ' content is kept. Otherwise the clipboard text is used. Quotes are doubled for SQL
            ' literals, and failures go only to the status bar.
            If ColName.ToUpper = "DATASFROMCLIPBOARD" Then
                Try
                    Dim F As System.Collections.Specialized.StringCollection = My.Computer.Clipboard.GetFileDropList
                    If F.Count > 0 Then
                        Dim En As System.Collections.Specialized.StringEnumerator = F.GetEnumerator
                        While En.MoveNext
                            ReturnValue = File.ReadAllText(En.Current).Replace("'", "''")
                            IsOk = False
                        End While
                    Else
                        ReturnValue = My.Computer.Clipboard.GetText().Replace("'", "''")
                        IsOk = False
                    End If
                Catch ex As Exception
                    PolyStatusAlert(ex.Message)
                End Try
            End If
            ' Paths of files copied to the clipboard are joined with ";" and the trailing
            ' separator is removed. With no files the value is "", which still counts as resolved.
            If ColName.ToUpper = "FILENAMEFROMCLIPBOARD" Then
                Try
                    Dim F As System.Collections.Specialized.StringCollection = My.Computer.Clipboard.GetFileDropList
                    If F.Count > 0 Then
                        Dim En As System.Collections.Specialized.StringEnumerator = F.GetEnumerator
                        ReturnValue = ""
                        While En.MoveNext
                            Dim S As String = En.Current
                            ReturnValue += S & ";"
                        End While
                        If ReturnValue <> "" Then
                            ReturnValue = ReturnValue.ToString.Substring(0, ReturnValue.ToString.Length - 1)
                        End If
                        IsOk = False
                    Else
                        ReturnValue = ""
                        IsOk = False
                    End If
                Catch ex As Exception
                    PolyStatusAlert(ex.Message)
                End Try
            End If

            ' The path after the prefix is resolved against Pols.CurrentPol and its current row,
            ' not against Pol and Dr, then evaluated by CompileFunction. The file is read with the
            ' system default encoding. A failure shows a message and cancels the whole
            ' substitution.
            If ColName.ToUpper.StartsWith("DATASFROMFILE:") Then
                Try
                    ReturnValue = File.ReadAllText(CompileFunction(ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, ColName.Substring(14), True)), System.Text.Encoding.Default).Replace("'", "''")
                    IsOk = False
                Catch ex As Exception
                    PolyMessage(ex.Message)
                    Cancel = True
                    Return Nothing
                End Try
            End If
            If ColName.ToUpper.StartsWith("DATASFROMOPENFILEDIALOG:") Then
                Try
                    Dim F As New OpenFileDialog
                    ' The text after the prefix is split on "-" into directory and filter. The
                    ' filter is applied only when there are exactly two parts, so a directory or
                    ' filter containing "-" loses the filter.
                    Dim X() As String = ColName.Substring(24).Split("-")
                    If X.Length > 0 Then
                        F.InitialDirectory = CompileFunction(X(0))
                    End If
                    If X.Length = 2 Then F.Filter = X(1)
                    If F.ShowDialog = DialogResult.OK Then
                        ReturnValue = File.ReadAllText(F.FileName, System.Text.Encoding.Default).Replace("'", "''")
                        IsOk = False
                    Else
                        Cancel = True
                        Return Nothing
                    End If
                Catch ex As Exception
                    PolyMessage(ex.Message)
                    Cancel = True
                    Return Nothing
                End Try
            End If
            If ColName.ToUpper.StartsWith("OPENFILEDIALOG:") Then
                Try
                    Dim F As New OpenFileDialog
                    ' The initial directory is evaluated by CompileFunction, so it can be a SQL
                    ' expression. Dismissing the dialog cancels the substitution.
                    F.InitialDirectory = CompileFunction(ColName.Substring(15))
                    With F
                        If .ShowDialog = DialogResult.OK Then
                            ReturnValue = .FileName
                            IsOk = False
                        Else
                            Cancel = True
                            Return Nothing
                        End If
                    End With
                Catch ex As Exception
                    PolyMessage(ex.Message)
                    Cancel = True
                    Return Nothing
                End Try
            End If
            If ColName.ToUpper.StartsWith("OPENDIRECTORY:") Then
                Try
                    ' Same pattern for a folder: the evaluated path preselects the folder, and
                    ' Cancel aborts.
                    Dim F As New FolderBrowserDialog With {.SelectedPath = CompileFunction(ColName.Substring(14))}
                    If F.ShowDialog = DialogResult.OK Then
                        ReturnValue = F.SelectedPath
                        IsOk = False
                    Else
                        Cancel = True
                        Return Nothing
                    End If
                Catch ex As Exception
                    PolyMessage(ex.Message)
                    Cancel = True
                    Return Nothing
                End Try
            End If

            'Fonctions Savefilesdialog:
            If ColName.ToUpper.StartsWith("SAVEFILEDIALOG:") Then
                ' DefaultExt is the part of the filter after its first "|": a filter "Texte|*.txt"
                ' gives "*.txt". A malformed filter is ignored. Unlike the other dialog tokens, an
                ' error here only reaches the status bar and does not cancel.
                Try
                    Dim F As New SaveFileDialog
                    Dim X() As String = ColName.Substring(15).Split("-")
                    If X.Length > 0 Then
                        F.InitialDirectory = CompileFunction(X(0))
                    End If
                    If X.Length = 2 Then
                        Try
                            F.Filter = X(1)
                            F.AddExtension = True
                            F.DefaultExt = X(1).Split("|")(1)
                        Catch
                        End Try
                    End If
                    If F.ShowDialog = DialogResult.OK Then
                        ReturnValue = F.FileName
                        IsOk = False
                    Else
                        Cancel = True
                        Return Nothing
                    End If
                Catch ex As Exception
                    PolyStatusAlert(ex.Message)
                End Try
            End If

            If ColName.ToUpper.StartsWith("OPENTEXTEDITOR:") Then
                Try
                    ' The start text is evaluated, then edited as plain text. EditRTFEditor
                    ' returns the original on Cancel, so leaving the text unchanged counts as a
                    ' cancel.
                    Dim St As String = CompileFunction(ColName.Substring(15))
                    ReturnValue = EditRTFEditor(St, "Valeur pour la variable", True, 0, False)
                    If ReturnValue <> St Then
                        IsOk = False
                    Else
                        Cancel = True
                        Return Nothing
                    End If
                Catch ex As Exception
                    PolyMessage(ex.Message)
                    Cancel = True
                    Return Nothing
                End Try
            End If
            If ColName.ToUpper.StartsWith("OPENRICHTEXTEDITOR:") Then
                Try
                    ' Same as the plain editor, but RTF formatting is kept, so ReturnValue can be
                    ' RTF markup.
                    Dim St As String = CompileFunction(ColName.Substring(19))
                    ReturnValue = EditRTFEditor(St, "Valeur pour la variable", False, 0, False)
                    If ReturnValue <> St Then
                        IsOk = False
                    Else
                        Cancel = True
                        Return Nothing
                    End If
                Catch ex As Exception
                    PolyMessage(ex.Message)
                    Cancel = True
                    Return Nothing
                End Try
            End If

            If ColName.ToUpper = "CONNECTIONSTRING" Then
                ReturnValue = General.Pold.ConnectionString
                IsOk = False
            End If

            ' On a Polymorphe whose main table is LG_GLOBALE_CONFIGURE, {CF_xxx} reads VALEUR for
            ' the row's ID_LG and the variable "xxx". The name is lower-cased and every "cf_" in
            ' it is removed, so {CF_TVA} looks up 'tva'. Dr must hold an ID_LG column.
            If Pol IsNot Nothing AndAlso (ColName.ToUpper.StartsWith("CF_") And Isnull(Pol.TableMain, "").ToUpper = "LG_GLOBALE_CONFIGURE") Then
                Try
                    ReturnValue = General.Pold.GetDataScalar("SELECT VALEUR FROM LG_GLOBALE_CONFIGURE WHERE ID_LG = '" & Dr("ID_LG").ToString.Replace("'", "''") & "' AND VARIABLE = '" & ColName.ToLower.Replace("cf_", "").Replace("'", "''") & "'", False, False, 30000)
                    IsOk = False
                Catch ex As Exception
                    PolyStatusAlert(ex.Message)
                End Try
            End If

            ' Polymorphe lookup. "Table.Column" names the table directly. A bare name is read from
            ' Pol.TableMain, then from each ancestor's TableMain, always through Pol.GetValue.
            ' Options after ";" are dropped for this lookup.
            If IsOk = True And Not Pol Is Nothing Then
                Dim ColName1 As String() = ColName.Split(";")
                Dim P As String = ColName1(0)
                If P.IndexOf(".") = -1 Then
                    PolTableName = Pol.TableMain
                    PolColumnName = P
                    ReturnValue = Pol.GetValue(PolTableName, PolColumnName, ReplaceApostrophe, WithFormat)
                    ' Comparing an Object to Nothing with "=" also treats "" as no value, so an
                    ' empty result goes on to the parent tables too.
                    If ReturnValue = Nothing Then
                        Dim M As Polymorphe = Pol.ParentPolymorphe
                        While M IsNot Nothing
                            PolTableName = M.TableMain
                            ReturnValue = Pol.GetValue(PolTableName, PolColumnName, ReplaceApostrophe, WithFormat)
                            If ReturnValue <> Nothing Then Exit While
                            M = M.ParentPolymorphe
                        End While
                    End If
                Else
                    PolTableName = P.Substring(0, P.IndexOf("."))
                    PolColumnName = P.Substring(P.IndexOf(".") + 1)
                    ReturnValue = Pol.GetValue(PolTableName, PolColumnName, ReplaceApostrophe, WithFormat)
                End If

                ' An empty result leaves IsOk True, so the DataRow, calendar and prompt stages can
                ' still supply a value.
                If ReturnValue = Nothing Then
                    IsOk = True
                Else
                    IsOk = False
                End If

            End If

            If Not Dr Is Nothing Then
                ' The column must exist under the whole token text, so a token carrying ";"
                ' options never matches here. Numeric columns give their text or "" for DBNull,
                ' and Boolean columns give the value, with False for null. Deleted rows are
                ' skipped because reading them throws.
                If Dr.Table.Columns.Contains(ColName) And IsOk Then
                    If Not Dr.RowState = DataRowState.Deleted Then
                        Try
                            If ColumnIsNumeric(Dr.Table.Columns(ColName)) Then
                                ReturnValue = If(IsDBNull(Dr(ColName)), "", Dr(ColName).ToString)
                            ElseIf Dr.Table.Columns(ColName).DataType Is GetType(Boolean) Then
                                ReturnValue = Isnull(Dr(ColName), False)
                            Else
                                ReturnValue = Isnull(Dr(ColName), "").ToString
                            End If
                        Catch
                        End Try
                    End If
                End If
            End If

            ' A token starting with DATE that is still unresolved opens a calendar when Ask is
            ' set. A DATES prefix enables range selection, which gives "first;last", each as
            ' dd/MM/yyyy. The default date is the DEFAULT option, otherwise today.
            If ColName.ToUpper.StartsWith("DATE") And IsOk And ReturnValue Is Nothing And Ask Then
                Dim C3 As New PolyCal3
                C3.MultiSelect = ColName.ToUpper.StartsWith("DATES")
                If IsDate(DefaultAction) Then
                    ' Converting through a "dd/MM/yy" string and back removes the time of day. The
                    ' fixed bounds below parse correctly only under a day-first culture.
                    DefaultAction = CDate(CDate(DefaultAction).ToString("dd/MM/yy"))
                ElseIf IsDate(DefaultValue) Then
                    DefaultValue = CDate(CDate(DefaultValue).ToString("dd/MM/yy"))
                Else
                    DefaultAction = Date.Today
                End If
                Dim Min As Date = CDate("01/01/1900")
                Dim Max As Date = CDate("31/12/2100")
                If IsDate(Mini) Then Min = CDate(CDate(Mini).ToString("dd/MM/yy"))
                If IsDate(Maxi) Then Max = CDate(CDate(Maxi).ToString("dd/MM/yy"))
                C3.LoadData(ColumnName, DefaultAction, DefaultAction, Min, Max, C3.MultiSelect, False)
                C3.DialogResult = DialogResult.None
                ' Cancelling the calendar returns "" rather than Nothing, with Cancel set.
                If C3.ShowDialog = DialogResult.OK Then
                    ReturnValue = C3.FirstSelectedDate.ToString("dd/MM/yyyy")
                    If C3.MultiSelect Then ReturnValue += ";" & C3.LastSelectedDate.ToString("dd/MM/yyyy")
                    IsOk = False
                Else
                    Cancel = True
                    Return ""
                End If
                C3.Dispose()
                C3 = Nothing
            End If

            ' A token that is itself an https URL is replaced by the string the API returns.
            If ColName.ToUpper.StartsWith("HTTPS://") Then
                ReturnValue = SQPZFunctions.Web.Http.GetStringFromAPI(ColName, "")
            End If

            ' Last resort when Ask is set and nothing resolved the token. PolyDyn_ and query
            ' tokens never get this prompt. YESNO tokens show a yes/no box whose answer is "Yes"
            ' or "No", with Yes as the default button only when DEFAULT is "YES"; any other token
            ' opens an input box.
            If Ask And Not ColName.StartsWith("PolyDyn_") And Not ColName.ToUpper.StartsWith("SELECT ") And Not ColName.ToUpper.StartsWith("EXEC ") Then
                If ReturnValue = Nothing And IsOk = True Then
                    If ColName.ToUpper.StartsWith("YESNO:") Then
                        ReturnValue = PolyMessage(ColumnName, "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, If(Isnull(DefaultAction, "").ToUpper = "YES", MessageBoxDefaultButton.Button1, MessageBoxDefaultButton.Button2)).ToString
                    Else
                        If ColReadOnly.StartsWith(SepColumn) Then
                            ReturnValue = ColReadOnly.Substring(1)
                        Else
                            ' The keypad descriptor passed to the input box becomes
                            ' "type;columns;lines", for example "num;3;4".
                            If Not KeyboardType = "" Then KeyboardType &= ";" & ColsTactile.ToString & ";" & Linetactile.ToString
                            ReturnValue = PolyInputBox("Valeur pour la variable " & ColumnName, My.Application.Info.ProductName, DefaultAction, KeyboardType, False)
                        End If
                    End If
                    ' An empty answer cancels the whole substitution unless ACCEPTNULLVALUE was
                    ' given.
                    If ReturnValue = "" And Not ColReadOnly.StartsWith(SepColumn) Then
                        Cancel = True
                        Return Nothing
                    End If
                End If
            End If

            ' Plain-text replacement. An unresolved token is deleted unless NotReplaceNothing is
            ' set. When the first occurrence is at position 0, every occurrence is replaced at
            ' once with the raw value.
            If Rtb Is Nothing Then
                If ReturnValue Is Nothing Then
                    If NotReplaceNothing = False Then
                        Value = Value.Replace("{" & ColName & BracketColReadOnly & "}", "")
                    End If
                Else
                    Dim p As String = "{" & ColName & BracketColReadOnly & "}"
                    Dim Pos As Integer = Value.IndexOf(p)
                    If Pos = 0 Then
                        Value = Value.Replace(p, ReturnValue.ToString)
                        Continue For
                    End If
                    ' Otherwise each occurrence is replaced in turn, based on the text before it
                    ' with spaces and line breaks removed. After "in(" or "in('" the multi-select
                    ' "','" form is kept; anywhere else "','" becomes ",". So for the value
                    ' "A','B", "x IN ('{V}')" gets "A','B", while "'{V}'" gets "A,B".
                    While Pos > 0
                        Dim St As String = Value.Substring(0, Pos).Replace(" ", "").Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "").ToLower
                        Value = Value.Substring(0, Pos) & If(St.EndsWith("in('") Or St.EndsWith("in("), ReturnValue.ToString, ReturnValue.ToString.Replace("','", ",")) & Value.Substring(Pos + p.Length)
                        Pos = Value.IndexOf(p)
                    End While
                End If
            Else
                ' In RTF mode, Find selects the first occurrence of the token, and only that
                ' occurrence is replaced.
                Rtb.Find("{" & ColName & BracketColReadOnly & "}")
                If ReturnValue Is Nothing Then
                    Rtb.SelectedText = ""
                Else
                    Rtb.SelectedText = ReturnValue.ToString
                End If
            End If
        Next
        If Rtb Is Nothing Then
            Return Value
        Else
            Return Rtb.Rtf
        End If
    End Function

    ''' <summary>
    ''' Returns the distinct outermost {…} contents in order of appearance. A depth counter keeps
    ''' nested braces inside their outer token: "a {x} {SELECT {y}} {x}" gives ["x", "SELECT {y}"].
    ''' A "{" that is never closed adds nothing.
    ''' </summary>
    Public Function GetAccodance(ByVal value As String) As List(Of String)
        Dim Ls As New List(Of String)
        If value.IndexOf("{") = -1 Then
            Return Ls
        End If
        value = value.Substring(value.IndexOf("{"))
        Dim N As Integer = 0
        Dim StStart As Integer
        For i As Integer = 0 To value.Length - 1
            Select Case value(i)
                Case "{"
                    N += 1
                    If N = 1 Then
                        StStart = i + 1
                    End If
                Case "}"
                    If N = 1 Then
                        If Not Ls.Contains(value.Substring(StStart, i - StStart)) Then Ls.Add(value.Substring(StStart, i - StStart))
                        N = 0
                    Else
                        N -= 1
                    End If
            End Select
        Next
        Return Ls
    End Function

    ''' <summary>
    ''' Each #id# marker is replaced by the FORMULE text stored under that ID, wrapped in
    ''' parentheses. If "#" remains afterwards, the method calls itself so formulas can refer to
    ''' other formulas: "#A#+1", with A stored as "x*2", becomes "(x*2)+1". When no marker matches,
    ''' the text is returned unchanged.
    ''' </summary>
    Public Function ReplaceFormule(ByVal Formule As String) As String
        ' The pattern is greedy and cannot cross a "}", so it spans from the first "#" to the last
        ' "#" before any "}".
        Dim F As MatchCollection = GetRegexMatchCollection(Formule, "\#[^}]+\#")
        If F.Count = 0 Then
            Return Formule
        End If

        For i As Integer = 0 To F.Count - 1
            If Formule.Contains(F(i).Value) Then
                Dim St As String = F(i).ToString.Replace("#", vbNullString).Trim
                St = General.Pold.GetDataScalar("SELECT FORMULE FROM FORMULE WHERE ID = '" & St.Replace("'", "''") & "'", False, False, 30000)
                Formule = Formule.Replace(F(i).Value, "(" & St & ")")
            End If
        Next
        If Formule.Contains("#") Then
            Return ReplaceFormule(Formule)
        Else
            Return Formule
        End If
    End Function
    ''' <summary>
    ''' The return type is untyped, so callers get the MatchCollection as Object and use it
    ''' late-bound.
    ''' </summary>
    Public Function GetRegexMatchCollection(ByVal Datas As String, ByVal Regex As String)
        Dim R As New Regex(Regex)

        Dim M As MatchCollection = R.Matches(Datas)
        Return M
    End Function
    ''' <summary>
    ''' Shows a translated modal message owned by the active form. The null-reference message text
    ''' is swallowed and returns OK without showing anything. The foreign-key message for
    ''' FK_LG_GLOBALE_ET_GLOBAL is replaced by a hint to create a header before lines.
    ''' </summary>
    Public Function PolyMessage(ByVal Message As String, Optional ByVal Caption As String = "Séquoia PX.NET", Optional ByVal Buttons As MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal MsgIcon As MessageBoxIcon = MessageBoxIcon.Warning, Optional ByVal DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        If Message = "La référence d'objet n'est pas définie à une instance d'un objet." Then
            Return DialogResult.OK
        End If
        If Message.StartsWith("L'instruction INSERT est en conflit avec la contrainte FOREIGN KEY ""FK_LG_GLOBALE_ET_GLOBAL""") Then
            Message = "Vous devez créer une en-tête avant de créer des lignes"
        End If
        Return New PolyMsg(App.Traduction(Message), App.Traduction(Caption), Buttons, MsgIcon, DefaultButton, False, "", "").ShowDialog(Form.ActiveForm)
    End Function
    ''' <summary>
    ''' Returns the typed text on OK and "" on Cancel, so callers cannot tell a cancel from an empty
    ''' answer. Input is masked when PassWord is set, or when the prompt begins with a password
    ''' wording in French or English, in any case.
    ''' </summary>
    Public Function PolyInputBox(ByVal Message As String, Optional ByVal Caption As String = "Polymorphe 3.0", Optional ByVal DefaultResponse As String = Nothing, Optional Tactile As String = "", Optional PassWord As Boolean = False) As String
        Dim Msg As New PolyMsg(App.Traduction(Message), App.Traduction(Caption), MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, True, DefaultResponse, Tactile)
        If PassWord Then Msg.TxtInput.PasswordChar = "*"
        If Message.ToLower Like "valeur pour la variable mot de passe*" Or Message.ToLower Like "mot de passe*" Or Message.ToLower Like "valeur pour la variable password*" Or Message.ToLower Like "password*" Then
            Msg.TxtInput.UseSystemPasswordChar = True
        End If
        If Msg.ShowDialog(Form.ActiveForm) = DialogResult.OK Then
            Return Msg.TxtInput.Text
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Does nothing until StAlert is assigned. Null-reference and BindingSource messages are
    ''' blanked, and the text is cut to 100 characters before translation.
    ''' </summary>
    Public Sub PolyStatusAlert(ByVal Message As String)
        If StAlert IsNot Nothing Then
            If Message.StartsWith("La référence d'objet") Or Message.StartsWith("BindingSource") Or StAlert Is Nothing Then Message = ""
            If Message.Length > 100 Then
                Message = Message.Substring(0, 100)
            End If
            StAlert.Text = App.Traduction(Message)
        End If
    End Sub
    ''' <summary>
    ''' A ForeColor left at its default is Color.Empty, which equals Nothing, so the text turns
    ''' black. StInfos must be assigned, and listeners on Pols are told of the new text.
    ''' </summary>
    Public Sub PolyStatusInfos(ByVal Message As String, Optional ForeColor As Color = Nothing)
        If Message = "La référence d'objet n'est pas définie à une instance d'un objet." Then
            Message = ""
        End If
        StInfos.ForeColor = If(ForeColor = Nothing, Color.Black, ForeColor)
        StInfos.Text = App.Traduction(Message)
        If Pols IsNot Nothing Then Pols.RaiseEventStInfoTextChanged(StInfos.Text)
    End Sub

    ''' <summary>
    ''' Requires StOperations to be assigned. The translated text is also raised as an event on Pols
    ''' when one exists.
    ''' </summary>
    Public Sub PolyStatusOperations(ByVal Message As String)
        StOperations.Text = App.Traduction(Message)
        If Pols IsNot Nothing Then Pols.RaiseEventStStOperationsTextChanged(StOperations.Text)
    End Sub

    ''' <summary>
    ''' Places rtf2 at the end of rtf1 inside a scratch RichTextBox, so each part keeps its own
    ''' formatting, and returns the control's rebuilt RTF.
    ''' </summary>
    Public Function MergeRTF(ByVal rtf1 As String, ByVal rtf2 As String) As String

        ' Créer un RichTextBox temporaire
        Dim tempRTB As RichTextBox = New RichTextBox()
        tempRTB.Rtf = rtf1 ' Charger le premier RTF

        ' Positionner le curseur à la fin
        tempRTB.Select(tempRTB.TextLength, 0) ' Sélectionner la fin du texte

        ' Insérer le deuxième RTF
        tempRTB.SelectedRtf = rtf2 ' Insérer le contenu du second RTF à la fin

        ' Retourner le RTF fusionné
        Return tempRTB.Rtf ' Obtenir le RTF fusionné
    End Function

    ''' <summary>
    ''' Only works when the configured mail client is Outlook. The first path only is attached to
    ''' the item being edited: the open inspector, or else the inline reply in the explorer. Returns
    ''' False in every case, success included.
    ''' </summary>
    Public Function AddMail(ByVal Attachments() As String) As Boolean
        Dim MS As String
        Try

            MS = GetMailSoft()
            If MS = "Microsoft Outlook" Or MS = "Outlook" Or MS = "Microsoft Office Outlook" Then
                Dim OutlookApp As Object = CreateObject("Outlook.Application")
                Dim oMsg As Object = OutlookApp.ActiveInspector?.CurrentItem
                If oMsg Is Nothing Then
                    oMsg = OutlookApp.ActiveExplorer.ActiveInlineResponse
                End If

                If oMsg Is Nothing Then
                    PolyMessage(App.Traduction("Aucun message Outlook en cours de réponse."), "Polymorphe2.0", MessageBoxButtons.OK, MsgIcon:=MessageBoxIcon.Information)
                Else
                    Dim att As Object = oMsg.Attachments
                    att.add(Attachments(0))
                    oMsg.Display
                End If
            Else
                PolyMessage(App.Traduction("Vous devez utilisez Microsoft Outllok pour utiliser cette fonctionnalité."))
            End If
        Catch ex As Exception

            PolyMessage(ex.Message, "GlobalFunctions.AddMail")
            Return False
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Chooses the mail method in this order. A mandatory-SMTP parameter gives "Smtp". A current
    ''' user with SMTP credentials in TIERS gives "smtp". Next comes the default mail client in the
    ''' registry, first for the current user, then for the machine. Last comes the "Messagerie par
    ''' défaut" parameter, defaulting to "Smtp". Callers compare the result with ToLower.
    ''' </summary>
    Private Function GetMailSoft() As String
        If General.Pold.GetParameter("Messagerie smtp Obligatoire", "false").ToLower = "true" Then Return "Smtp"
        If Isnull(General.Pold.GetDataScalar("SELECT DESIGNATION FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND DESIGNATION = USER AND SMTP_USER IS NOT NULL AND SMTP_PWD IS NOT NULL", False, False, 30000), "").ToString.ToLower = General.Pold.Username.ToLower Then Return "smtp"

        Dim ReturnValue As String
        Try
            ' OpenSubKey returns Nothing when the key is absent, so GetValue throws. The Catch
            ' uses that exception to fall back to the machine-wide key.
            ReturnValue = Registry.CurrentUser.OpenSubKey("SOFTWARE\Clients\Mail\", False).GetValue("")
        Catch
            ReturnValue = Registry.LocalMachine.OpenSubKey("SOFTWARE\Clients\Mail\", False)?.GetValue("")
        End Try
        If ReturnValue = Nothing Then
            ReturnValue = General.Pold.GetParameter("Messagerie par défaut", "Smtp")
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' The MemoryStream is not disposed, because GDI+ needs the stream open for the whole life of
    ''' an image built with FromStream. Undecodable bytes give Nothing.
    ''' </summary>
    Public Function GetImageFromBytes(ByVal B As Byte()) As Image
        If B Is Nothing Then
            Return Nothing
        Else
            Try
                Return Image.FromStream(New MemoryStream(B, 0, B.Length))
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function

    ''' <summary>
    ''' Redraws Bmp into a Width×Height bitmap at the given DPI using bicubic interpolation. Decimal
    ''' sizes are rounded to whole pixels when the bitmap is created. Any failure returns the
    ''' original bitmap, including indexed pixel formats, for which Graphics.FromImage throws.
    ''' </summary>
    Public Function GetScalesImage(ByVal Bmp As Bitmap, ByVal Width As Decimal, ByVal Height As Decimal, ByVal Resolution As Integer) As Bitmap

        Try
            Dim p As New Bitmap(Width, Height, Bmp.PixelFormat)
            ' Copy Actual Color of TopLeft Corner

            Dim Clr As Color = Bmp.GetPixel(0, 0)
            p.SetResolution(Resolution, Resolution)
            Dim Mgr As Graphics = Graphics.FromImage(p)
            Mgr.InterpolationMode = InterpolationMode.HighQualityBicubic
            Mgr.DrawImage(Bmp, New Rectangle(0, 0, Width, Height), 0, 0, Bmp.Width, Bmp.Height, GraphicsUnit.Pixel)
            Mgr.Dispose()
            ' Bicubic scaling mixes in the transparent or black edge of the destination.
            ' Repainting the one-pixel border with the source's top-left colour hides that fringe.
            For i As Integer = 0 To p.Width - 1
                p.SetPixel(i, 0, Clr)
                p.SetPixel(i, p.Height - 1, Clr)
            Next i
            For i As Integer = 0 To p.Height - 1
                p.SetPixel(0, i, Clr)
                p.SetPixel(p.Width - 1, i, Clr)
            Next i
            Return p
        Catch
        End Try
        Return Bmp
    End Function

    ''' <summary>
    ''' Copies the top-left Width×Height region at its original scale, with no resizing.
    ''' </summary>
    Public Function GetCutImage(ByVal Bmp As Bitmap, ByVal Width As Decimal, ByVal Height As Decimal) As Bitmap
        Dim ReturnPict As New Bitmap(Width, Height, Bmp.PixelFormat)
        Dim m As Graphics = Graphics.FromImage(ReturnPict)
        Dim Dest As New Rectangle(0, 0, Width, Height)
        m.DrawImage(Bmp, Dest, 0, 0, Width, Height, GraphicsUnit.Pixel)
        Return ReturnPict
    End Function

    ''' <summary>
    ''' SetOutputChannel on the cyan channel makes GDI+ draw only that channel of a CMYK conversion,
    ''' as grayscale intensity.
    ''' </summary>
    Public Function GetGreyImage(ByVal Bmp As Bitmap) As Bitmap
        Dim ReturnPict As New Bitmap(Bmp.Width, Bmp.Height, Bmp.PixelFormat)
        Dim Ia As New ImageAttributes
        Ia.SetOutputChannel(ColorChannelFlag.ColorChannelC, ColorAdjustType.Default)
        Dim B As Graphics = Graphics.FromImage(ReturnPict)
        B.DrawImage(Bmp, New Rectangle(0, 0, Bmp.Width, Bmp.Height), 0, 0, Bmp.Width, Bmp.Height, GraphicsUnit.Pixel, Ia)
        Return ReturnPict
    End Function

    Public Function GetThumbnailImageAbort(Img As Image, width As Integer, height As Integer) As Image

        ' No abort callback is given; GDI+ ignores it but the signature requires the argument.
        Return Img.GetThumbnailImage(width, height, Nothing, Nothing)

    End Function

    ''' <summary>
    ''' Rescales a non-null ICON to 72×72 pixels at 96 DPI and stores it as PNG. GetBuffer returns
    ''' the stream's whole internal buffer, which can be longer than the bytes written; PNG readers
    ''' stop at the image end.
    ''' </summary>
    Public Sub CompressActionImage(ByVal Dr As DataRow)
        If IsDBNull(Dr("ICON")) = False Then
            Dim Bmp As Bitmap = GetScalesImage(GetImageFromBytes(CType(Dr("ICON"), Byte())), 72, 72, 96)
            Dim M As New MemoryStream
            Bmp.Save(M, System.Drawing.Imaging.ImageFormat.Png)
            Dr("ICON") = M.GetBuffer
        End If
    End Sub

    ''' <summary>
    ''' Saves in the image's own format. When that format has no encoder, as with bitmaps built in
    ''' memory, it falls back to GIF. Returns Nothing on failure.
    ''' </summary>
    Public Function GetBytesFromImage(ByVal Img As Image) As Byte()

        Try
            Dim M As New MemoryStream()
            Try
                Img.Save(M, Img.RawFormat)
            Catch
                Img.Save(M, ImageFormat.Gif)
            End Try
            Return M.GetBuffer
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens a link, file or address. A SELECT is run and the first cell of its result becomes the
    ''' link. Text with "@" after its first character gains "mailto:". The "/select," form goes to
    ''' General.FollowHyperlink with "/select" as the first argument.
    ''' </summary>
    Public Sub FollowHyperLink(ByVal HyperLink As String)
        Try
            If HyperLink.StartsWith("SELECT ") And General.Pold IsNot Nothing Then
                Dim Dt As DataTable = General.Pold.GetDataQuery(HyperLink, "", False, False, True, Nothing, 30000, False, False)
                If Dt IsNot Nothing Then
                    ' An empty result throws on Rows(0). That sends control to the fallbacks
                    ' below, with the query text still as the link.
                    HyperLink = Dt.Rows(0)(0)
                End If
            End If
            If HyperLink.IndexOf("@") > 0 And HyperLink.ToLower.StartsWith("mailto:") = False Then
                HyperLink = "mailto:" & HyperLink
            End If

            If HyperLink.StartsWith("/select,") Then
                General.FollowHyperlink("/select", HyperLink)
            Else
                General.FollowHyperlink(HyperLink, "")
            End If
        Catch ex1 As Exception
            ' Fallbacks: Shell runs the link minimized. If that fails and the parent folder
            ' exists, an open dialog on that folder with the file preselected lets the user launch
            ' one or more files. Only when neither path works is the first error shown.
            Dim OK As Boolean = False
            Try
                Try
                    Shell(HyperLink, AppWinStyle.MinimizedFocus)
                    Exit Sub
                Catch ex2 As Exception
                    If System.IO.Directory.Exists(HyperLink.Substring(0, HyperLink.LastIndexOf("\"))) Then
                        Dim O As New OpenFileDialog
                        O.InitialDirectory = HyperLink.Substring(0, HyperLink.LastIndexOf("\"))
                        O.Multiselect = True
                        O.FileName = HyperLink.Substring(HyperLink.LastIndexOf("\") + 1)
                        With O
                            If .ShowDialog = DialogResult.OK Then
                                For Each f As String In .FileNames
                                    Process.Start(f)
                                Next
                            End If
                        End With
                        OK = True
                    End If
                End Try
            Catch ex3 As Exception
                PolyMessage(HyperLink & vbCrLf & ex3.Message, "Séquoia PX.NET")
                OK = True
            End Try
            If OK = False Then
                PolyMessage(HyperLink & vbCrLf & ex1.Message, "Séquoia PX.NET")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Converts a stored value to a colour. DBNull, Nothing and "" give DefaultColor, and "a;b"
    ''' uses "a". A number is read as packed ARGB, so -16777216 is opaque black. "r,g,b" and "r.g.b"
    ''' give RGB, so "255,0,0" is red. Any other text is looked up as a colour name, with "Grey"
    ''' spelled "Gray".
    ''' </summary>
    Public Function GetColor(ByVal Colorname As Object, ByVal DefaultColor As Color) As Color
        Try
            If Colorname Is DBNull.Value Then
                Return DefaultColor
            End If
            If Colorname IsNot Nothing Then
                If Colorname.ToString.Contains(";") Then
                    Colorname = Colorname.ToString.Split(";")(0)
                End If
            End If

            If IsNumeric(Colorname) Then
                Return Color.FromArgb(CInt(Colorname))
            Else
                If Colorname = "" Then
                    Return DefaultColor
                End If
                Colorname = Colorname.ToString.Replace(",", ".").Replace("Grey", "Gray")
                If Colorname.ToString.Contains(".") Then
                    Dim A As String() = Colorname.ToString.Split(".")
                    Return Color.FromArgb(CInt(A(0)), CInt(A(1)), CInt(A(2)))
                Else
                    ' An unknown name is not an error: FromName returns a colour whose ARGB is 0,
                    ' which is transparent black, not DefaultColor.
                    Return Color.FromArgb(Color.FromName(CStr(Colorname)).ToArgb)
                End If
            End If
        Catch ex As Exception
            Return DefaultColor
        End Try
    End Function

    ''' <summary>
    ''' Builds a cell font from CSS-style attributes, based on the grid's default font or the module
    ''' cell default. A "*" in font-size is removed, and the size is multiplied by the grid Zoom, so
    ''' "10*" at zoom 1.5 gives 15. Any error, including a Nothing grid, which throws on the first
    ''' line, returns Arial 10.
    ''' </summary>
    Public Function GetFont(ByVal P As PolyGrid, ByVal N As XmlElement)
        Try
            Dim DefaultFont As Font = P.DefaultPolygridFont
            If DefaultFont Is Nothing Then
                DefaultFont = New Font(CellDefaultFont, CellDefaultFontSize)
            End If
            Dim FontName As String = If(N.GetAttribute("font-family") = "", DefaultFont.Name, N.GetAttribute("font-family"))
            Dim Size As Single = CSng(If(N.GetAttribute("font-size") = "", DefaultFont.Size, N.GetAttribute("font-size")).ToString.Replace("*", ""))
            ' Bold, Italic and Underline use 1, 2 and 4, the same bit values as FontStyle, so
            ' OR-ing them builds the style. A style already set on the default font is inherited.
            Dim Bold As Integer = If(N.GetAttribute("font-weight").ToString.ToLower = "bold" OrElse DefaultFont.Bold, 1, 0)
            Dim Italic As Integer = If(N.GetAttribute("font-style").ToString.ToLower = "italic" OrElse DefaultFont.Italic, 2, 0)
            Dim Underline As Integer = If(N.GetAttribute("text-decoration").ToString.ToLower = "underline" OrElse DefaultFont.Underline, 4, 0)
            If P IsNot Nothing Then
                Size *= P.Zoom
            End If
            Dim FontUni As FontStyle
            ' The If chain gives the same result as Bold Or Italic Or Underline. The final branch
            ' returns Bold, which is 0 (Regular) when no flag is set.
            If Bold > 0 And Italic > 0 And Underline > 0 Then
                FontUni = Bold Or Italic Or Underline
            ElseIf Bold > 0 And Italic > 0 Then
                FontUni = Bold Or Italic
            ElseIf Italic > 0 And Underline > 0 Then
                FontUni = Italic Or Underline
            ElseIf Bold > 0 And Underline > 0 Then
                FontUni = Bold Or Underline
            ElseIf Italic > 0 Then
                FontUni = Italic
            ElseIf Underline > 0 Then
                FontUni = Underline
            Else
                FontUni = Bold
            End If
            Return New Font(FontName, Size, FontUni)
        Catch ex As Exception

        End Try
        Return New Font("Arial", 10)
    End Function

    ''' <summary>
    ''' Non-RTF input and RTF that fails to parse are returned unchanged. Otherwise the plain text
    ''' from the shared box is returned.
    ''' </summary>
    Public Function RtfToText(ByVal RTF As String) As String
        If RTF.StartsWith(RTFStart) = False Then
            Return RTF
        End If
        Try
            Rtb.Rtf = RTF
            Return Rtb.Text
        Catch
            Return RTF
        End Try
    End Function

    ''' <summary>
    ''' Builds a TITLE/IMG table from every POLYMENU3 menu XML. The params of each top-level
    ''' "actions" node are loaded into the action-parameter schema, and the title and icon are kept
    ''' only when exactly one parameter row comes back. Dte is cleared and reused for each action.
    ''' </summary>
    Public Function GetDataTableWithMenuImage() As DataTable
        Dim Dt As New DataTable
        Dt.Columns.Add("TITLE")
        Dt.Columns.Add("IMG", GetType(Byte()))
        Dim Dte As DataTable = TablesDefinition.GetActionParams
        Dim Dtd As DataTable = General.Pold.GetDataQuery("Select ID, Xml FROM POLYMENU3 WHERE XML Is Not NULL", "", False, False, False, Nothing, 30000, False, False)
        For Each dr In Dtd.Rows
            Dim doc As New XmlDocument
            doc.LoadXml(dr("XML"))
            For Each n As XmlElement In doc.ChildNodes(0).SelectNodes("actions")
                Dte.Rows.Clear()
                FillDataTableWithXml(n.SelectSingleNode("params"), Dte)
                If Dte.Rows.Count = 1 Then
                    Dim NewRow As DataRow = Dt.NewRow
                    NewRow("TITLE") = Dte.Rows(0)("TITLE")
                    NewRow("IMG") = Dte.Rows(0)("ICON")
                    Dt.Rows.Add(NewRow)
                End If
            Next
        Next
        Return Dt
    End Function

    ''' <summary>
    ''' Edits the child element named Name under Xml. When it does not exist, a new element seeded
    ''' with the xActionNewPolSec template is built but attached only on OK. With an existing child,
    ''' AppendChild on OK moves that node to the end of Xml.
    ''' </summary>
    Public Sub ActionPolSec(ByVal P As PolyGrid, ByVal Xml As XmlElement, ByVal Name As String)
        Dim Pa As New PolyAction
        Dim S As XmlElement = Xml.SelectSingleNode(Name)
        If S Is Nothing Then
            S = Xml.OwnerDocument.CreateElement(Name)
            Dim Actiox As XmlElement = S.OwnerDocument.ImportNode(General.GetXmlElementFromXElement(App.Xelt("xActionNewPolSec")), True)
            S.AppendChild(Actiox)
        End If
        Pa.LoadData(Name, S.ChildNodes(0), P)
        If Pa.ShowDialog = DialogResult.OK Then
            Xml.AppendChild(S)
        End If
        Pa.Dispose()
    End Sub

    ''' <summary>
    ''' Fixed true and false words in English and French are answered without a query. Any other
    ''' text is wrapped as a condition and run, and only "true", "1", "vrai" or "yes" count as True.
    ''' The whole text is upper-cased first, so token names and string literals reach substitution
    ''' and SQL in upper case.
    ''' </summary>
    Public Function GetSQLCondition(ByVal SQL As String) As Boolean
        SQL = SQL.ToUpper
        If SQL = "TRUE" OrElse SQL = "NOT FALSE" OrElse SQL = "1" OrElse SQL = "NOT 0" OrElse SQL = "VRAI" OrElse SQL = "NOT FAUX" OrElse SQL = "YES" OrElse SQL = "NOT NO" Then
            Return True
        End If
        If SQL = "FALSE" OrElse SQL = "NOT TRUE" OrElse SQL = "0" OrElse SQL = "NOT 1" OrElse SQL = "FAUX" OrElse SQL = "NOT VRAI" OrElse SQL = "NO" OrElse SQL = "NOT YES" Then
            Return False
        End If
        Try
            SQL = General.Pold.GetDataScalar(GetSQLStringCondition(SQL, False), False, False, 30000)
        Catch
        End Try
        ' A failed query leaves the upper-cased condition in SQL. It matches none of the true
        ' words, so the answer is False.
        If SQL = "" Then
            Return False
        Else
            Try
                If SQL.ToLower = "true" Or SQL = "1" Or SQL.ToLower = "vrai" Or SQL.ToLower = "yes" Then
                    Return True
                Else
                    Return False
                End If
            Catch
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Returns "True" or "False" for fixed words. IIF and CASE expressions get "SELECT " in front,
    ''' and any other text becomes SELECT CONVERT(Bit, CASE WHEN … THEN 1 ELSE 0 END); placeholders
    ''' are then filled from the current Polymorphe row. "{QTE} &gt; 5" with QTE 8 becomes "SELECT
    ''' CONVERT(Bit, CASE WHEN 8 &gt; 5 THEN 1 ELSE 0 END)".
    ''' </summary>
    Public Function GetSQLStringCondition(ByVal SQL As String, ByVal Ask As Boolean) As String
        If SQL.ToLower = "true" Or SQL = "1" Or SQL.ToLower = "vrai" Or SQL.ToLower = "yes" Then
            Return "True"
        ElseIf SQL.ToLower = "false" Or SQL = "" Or SQL = "0" Or SQL.ToLower = "faux" Or SQL.ToLower = "no" Then
            Return "False"
        Else
            If SQL.ToUpper.Trim.StartsWith("IIF") Or SQL.ToUpper.Trim.StartsWith("CASE WHEN ") Or SQL.ToUpper.Trim.StartsWith("CASE ") Then
                SQL = "SELECT " & SQL
            End If
            If Not SQL.ToUpper.StartsWith("SELECT ") Then
                SQL = "SELECT CONVERT(Bit, CASE WHEN " & SQL & " THEN 1 ELSE 0 END)"
            End If
            SQL = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentPol?.CurrentDr, SQL, Ask)
            Return SQL
        End If
    End Function

    ''' <summary>
    ''' Only ExecuteAction.Execute counts as True, so ExecuteAndQuit and QuitAction both give False.
    ''' </summary>
    Public Function GetBooleanCondition(ByVal SQL As String, ByVal P As PolyGrid) As Boolean
        If GetExecuteAction(SQL, P) = ExecuteAction.Execute Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Outcome of an action condition. Besides run and skip, "-1", "quit", "exit" or "sortie" stop
    ''' the action, and "-2" runs it and then stops.
    ''' </summary>
    Public Enum ExecuteAction As Integer
        Execute = 0
        NotExecute = 1
        QuitAction = 2
        ExecuteAndQuit = 3
    End Enum

    ''' <summary>
    ''' The same table of fixed words is checked before and after the query, so the SQL can return
    ''' one of the words itself. "CASE WHEN {STOCK}&lt;0 THEN 'quit' ELSE 1 END" gets "SELECT " in
    ''' front and gives QuitAction when stock is negative. Unlike GetSQLCondition, "yes" and "no"
    ''' are not recognised, and any unrecognised result is NotExecute.
    ''' </summary>
    Public Function GetExecuteAction(ByVal SQL As String, Optional ByVal P As PolyGrid = Nothing) As ExecuteAction
        If SQL.ToLower = "true" Or SQL = "1" Or SQL.ToLower = "vrai" Then
            Return ExecuteAction.Execute
        ElseIf SQL.ToLower = "false" Or SQL = "" Or SQL = "0" Or SQL.ToLower = "faux" Then
            Return ExecuteAction.NotExecute
        ElseIf SQL.ToLower = "-1" Or SQL.ToLower = "quit" Or SQL.ToLower = "exit" Or SQL.ToLower = "sortie" Then
            Return ExecuteAction.QuitAction
        ElseIf SQL.ToLower = "-2" Then
            Return ExecuteAction.ExecuteAndQuit
        Else

            If SQL.ToUpper.Trim.StartsWith("IIF") Or SQL.ToUpper.Trim.StartsWith("CASE WHEN ") Or SQL.ToUpper.Trim.StartsWith("CASE ") Then
                SQL = "SELECT " & SQL
            End If
            If Not SQL.ToUpper.StartsWith("SELECT ") Then
                SQL = "SELECT CONVERT(Bit, CASE WHEN " & SQL & " THEN 1 ELSE 0 END)"
            End If
            ' With a grid, placeholders are filled only from the grid's current row, because no
            ' Polymorphe is passed. Without one, the current Polymorphe and its row are used.
            If P IsNot Nothing Then
                SQL = ReplaceAccodance(Nothing, P.CurrentDr, SQL, False)
            Else
                SQL = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentPol?.CurrentDr, SQL, False)
            End If

            SQL = Isnull(General.Pold.GetDataScalar(SQL, False, False, 30000), "")
            If SQL.ToLower = "true" Or SQL = "1" Or SQL.ToLower = "vrai" Then
                Return ExecuteAction.Execute
            ElseIf SQL.ToLower = "false" Or SQL = "" Or SQL = "0" Or SQL.ToLower = "faux" Then
                Return ExecuteAction.NotExecute
            ElseIf SQL.ToLower = "-1" Or SQL.ToLower = "quit" Or SQL.ToLower = "exit" Or SQL.ToLower = "sortie" Then
                Return ExecuteAction.QuitAction
            ElseIf SQL.ToLower = "-2" Then
                Return ExecuteAction.ExecuteAndQuit
            Else
                Return ExecuteAction.NotExecute
            End If
        End If
    End Function

    ''' <summary>
    ''' ANSI shell32 lookup of the program associated with a file, used by FichierAssocie with a
    ''' fixed-size string buffer.
    ''' </summary>
    Private Declare Function FindExecutable Lib "shell32.dll" Alias "FindExecutableA" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As String) As Long
    ''' <summary>
    ''' Places a form from saved bounds. On one screen, a coordinate that is negative or within 50
    ''' px of the working-area edge is reset to 0 so the form stays reachable. With several screens,
    ''' a coordinate is reset only when its sign disagrees with the second screen's offset: a second
    ''' screen at X = -1920 and Left = 200 gives Left 0.
    ''' </summary>
    Public Sub FormSetBounds(F As Form, Left As Integer, Top As Integer, width As Integer, height As Integer, Maximize As Boolean)
        '<=0 vrai mais pas pour le test (ex: left=-908)
        If Screen.AllScreens.Count = 1 Then
            If Left > Screen.AllScreens(0).WorkingArea.Width - 50 Or Left < 0 Then Left = 0
            If Top > Screen.AllScreens(0).WorkingArea.Height - 50 Or Top < 0 Then Top = 0
        Else
            If (Screen.AllScreens(1).WorkingArea.X < 0 And Left > 0) Or (Screen.AllScreens(1).WorkingArea.X > 0 And Left < 0) Then Left = 0
            If (Screen.AllScreens(1).WorkingArea.Y < 0 And Top > 0) Or (Screen.AllScreens(1).WorkingArea.Y > 0 And Top < 0) Then Top = 0
        End If
        ' Width and height are raised to at least 100 px.
        If width < 100 Then width = 100
        If height < 100 Then height = 100
        If Maximize Then
            ' The bounds are set before maximizing, so restoring the window returns it to them.
            F.SetBounds(Left, Top, width, height)
            If F.WindowState <> FormWindowState.Maximized Then F.WindowState = FormWindowState.Maximized
            Exit Sub
        End If

        ' SetBounds is skipped when nothing changed, which avoids a needless layout pass.
        If F.Left <> Left Or F.Top <> Top Or F.Width <> width Or F.Height <> height Then
            F.SetBounds(Left, Top, width, height)
        End If
    End Sub

    Private Function FichierAssocie(ByVal stFichier As String, ByVal stChemin As String) As String
        Dim stTampon As String
        stTampon = Space(250)
        FindExecutable(stFichier, stChemin, stTampon)
        ' The 250-character buffer is filled by FindExecutable and cut at the first null character
        ' to give the executable path.
        stTampon = Left(stTampon, InStr(1, stTampon, vbNullChar) - 1)
        Return stTampon
    End Function

    Public Function GetDefaultPrinter() As String
        ' A new PrinterSettings starts on the system default printer, so its name is that printer.
        Dim OP As New System.Drawing.Printing.PrinterSettings
        Return OP.PrinterName
    End Function

    Public Function PrinterIsExists(ByVal PrinterName As String) As Boolean
        For Each Pr3 As String In Printing.PrinterSettings.InstalledPrinters
            ' The comparison is exact and case-sensitive.
            If PrinterName = Pr3 Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the built-in Windows PDF printer when it is installed (name compared ignoring case),
    ''' otherwise "".
    ''' </summary>
    Public Function GetPrinterPDF() As String
        For Each Imp As String In Printing.PrinterSettings.InstalledPrinters
            If Imp.ToLower = "microsoft print to pdf" Then
                Return Imp
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Removes Nb characters from the end unless Nb is at least the length: ("abcd", 2) gives "ab",
    ''' and ("abcd", 4) returns "abcd" unchanged rather than "".
    ''' </summary>
    Public Function GetRemoveString(ByVal S As String, ByVal Nb As Short) As String
        If S = "" Then
            Return S
        ElseIf Nb > (S.Length - 1) Then
            Return S
        Else
            Return S.Substring(0, S.Length - Nb)
        End If
    End Function

    ''' <summary>
    ''' Joins the numbers with Sep, then removes exactly one trailing character, so it fits
    ''' one-character separators: ({3,5}, ";") gives "3;5". An empty array gives "".
    ''' </summary>
    Public Function IntegerArrayToString(ByVal S As Integer(), ByVal Sep As String)
        Dim St As String = "", L As Integer
        For Each L In S
            St &= L.ToString & Sep
        Next
        If St <> "" Then St = St.Substring(0, St.Length - 1)
        Return St
    End Function

    ''' <summary>
    ''' The config value holds the custom colours as integers separated by ";". One bad entry throws
    ''' in CInt, and the Catch leaves the dialog's colours unchanged.
    ''' </summary>
    Public Sub LoadCustomColorInDialogColor(ByVal o As ColorDialog)
        Try
            Dim St As String = App.GetConfigElement("ColorDialogCustomColors", "")
            If St <> "" Then
                Dim Colrs As String() = St.Split(";")
                Dim A As New ArrayList
                For Each col As String In Colrs
                    Dim i As Integer = CInt(col)
                    A.Add(i)
                Next
                o.CustomColors = A.ToArray(GetType(Integer))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Translates two levels only: top items that are exactly ToolStripMenuItem, and their direct
    ''' children. Deeper submenus and other item types are left as they are.
    ''' </summary>
    Public Sub Traduction_ContextMenuStrip(ByVal Mnu As ToolStripDropDownMenu)
        For Each it As ToolStripItem In Mnu.Items
            If it.GetType Is GetType(ToolStripMenuItem) Then
                it.Text = App.Traduction(it.Text)
                it.ToolTipText = App.Traduction(it.ToolTipText)
                For Each it2 As ToolStripItem In CType(it, ToolStripMenuItem).DropDownItems
                    it2.Text = App.Traduction(it2.Text)
                    it2.ToolTipText = App.Traduction(it2.ToolTipText)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the wait window on a thread-pool thread with its own DoEvents loop, refreshed every
    ''' 200 ms. The caller closes it by setting ShowPolyWaitMsg to False. Progress is clamped to
    ''' 0..100, and the label is repainted only when the message changes.
    ''' </summary>
    Public Sub ShowPolyWait(ByVal Text As String)
        ShowPolyWaitMsg = True
        PolyWaitMsg = Text
        PolyWaitProgress = 0
        Task.Run(
        Sub()
            Dim T As New PolyWait
            T.Text = Text
            T.Show()
            While ShowPolyWaitMsg
                If T.LblInfos.Text <> PolyWaitMsg Then
                    T.LblInfos.Text = PolyWaitMsg
                    T.LblInfos.Refresh()
                End If
                T.PRB.Value = Math.Min(100, If(PolyWaitProgress < 0, 0, PolyWaitProgress))
                Application.DoEvents()
                Thread.Sleep(200)
            End While
            T.Dispose()
        End Sub)
    End Sub

    ''' <summary>
    ''' Launches the remote-support executable from the path in its registry install key. Otherwise
    ''' TV.exe is downloaded into the startup folder if it is not there yet, then launched. A failed
    ''' download shows a message, and the launch is still attempted.
    ''' </summary>
    Public Sub ShowTV()
        Dim stTV As String = GetInstallTV()
        If File.Exists(stTV) Then
            FollowHyperLink(stTV)
            Exit Sub
        End If

        If Not File.Exists(Application.StartupPath & "\TV.exe") Then
            Try
                PolyStatusInfos("Téléchargement en cours, veuillez patienter...")
                My.Computer.Network.DownloadFile("https://downloads.example/CRRuntime/TV.exe", Application.StartupPath & "\TV.exe")
                PolyStatusInfos("Téléchargement terminé.")
            Catch ex As Exception
                PolyMessage(ex.Message)
            End Try
        End If
        FollowHyperLink(Application.StartupPath & "\TV.exe")
        Exit Sub
    End Sub
    Private Function GetInstallTV() As String
        Try
            ' A missing key makes OpenSubKey return Nothing, so GetValue throws, and "" is
            ' returned; File.Exists then fails in ShowTV.
            Return Registry.LocalMachine.OpenSubKey("SOFTWARE\TeamViewer").GetValue("InstallationDirectory").ToString & "\TeamViewer.exe"
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function GetFilesAssociatesDocs(ByVal PriorityPol As Polymorphe, ByRef I() As String, ByVal Dr As DataRow, ByVal Type As String) As String()
        If Dr.Table.Columns.Contains(Type) = False Then Return I
        If Isnull(Dr(Type), "") = "" Then Return I
        Try
            Dim Docs As String = Dr(Type)
            Docs = ReplaceAccodance(PriorityPol, PriorityPol.CurrentDr, Docs)
            Dim Dt As DataTable = General.Pold.GetDataQuery(Docs, "", False, False, False, Nothing, 30000, False, False)
            If Not Dt Is Nothing Then
                For I1 As Integer = 0 To Dt.Rows.Count - 1
                    If Dt.Rows(I1)(0).ToString.Contains("*"c) Then
                        Dim D As String = Dt.Rows(I1)(0).ToString.Substring(0, Dt.Rows(I1)(0).ToString.LastIndexOf("\"))
                        If System.IO.Directory.Exists(D) Then
                            Dim Fs(-1) As String
                            Fs = IO.Directory.GetFiles(D, Dt.Rows(I1)(0).ToString.Substring(Dt.Rows(I1)(0).ToString.LastIndexOf("\") + 1))
                            For Each F As String In Fs
                                ReDim Preserve I(I.Length)
                                I(I.Length - 1) = F
                            Next
                        End If
                    Else
                        ReDim Preserve I(I.Length)
                        I(I.Length - 1) = Dt.Rows(I1)(0).ToString
                    End If
                Next
            Else
                If System.IO.File.Exists(Docs) Then
                    ReDim Preserve I(I.Length)
                    I(I.Length - 1) = Docs
                End If
            End If
        Catch ex3 As Exception
            PolyStatusAlert(ex3.Message)
        End Try
        Return I
    End Function
    Public Function PixelToMM(Value As Integer) As Single
        ' Divides by a fixed factor, so 85 px gives 30.
        Return Value / 2.8333333333333
    End Function

    ''' <summary>
    ''' Rotates (x, y) around the centre of r by angle degrees, clockwise on screen for positive
    ''' angles. With r = (0, 0, 100, 100), the point (100, 50) at 90° becomes (50, 100). An empty r
    ''' returns the point unchanged.
    ''' </summary>
    Public Function GetxyFromRotation(r As RectangleF, x As Decimal, y As Decimal, angle As Decimal) As PointF
        If r = Nothing Then Return New PointF(x, y)
        Dim xc As Decimal = r.Left + (r.Width / 2)
        Dim yc As Decimal = r.Top + (r.Height / 2)
        ' Y is negated to work in a y-up frame, and the angle is negated too. Math.Abs then turns
        ' the result back to screen sign, which holds while the rotated point has y ≥ 0.
        y = y * -1
        yc = yc * -1
        angle = angle * Math.PI / 180 * -1
        Return New PointF(xc + x * Math.Cos(angle) - xc * Math.Cos(angle) - y * Math.Sin(angle) + yc * Math.Sin(angle), Math.Abs(yc + y * Math.Cos(angle) - yc * Math.Cos(angle) + x * Math.Sin(angle) - xc * Math.Sin(angle)))

    End Function

    ''' <summary>
    ''' Negative coordinates are clamped to 0, then checked against the summed widths and heights of
    ''' all screens. Two 1920×1080 screens give a limit of 3840×2160, whatever their layout.
    ''' </summary>
    Public Function TopLeftIsInAllScreens(Left As Integer, Top As Integer) As Boolean
        If Left < 0 Then Left = 0
        If Top < 0 Then Top = 0
        Dim X, Y As Integer
        For i As Integer = 0 To Screen.AllScreens.Length - 1
            X += Screen.AllScreens(i).Bounds.Width
            Y += Screen.AllScreens(i).Bounds.Height
        Next
        Return Left < X And Top < Y
    End Function
    Public Function GetWordOccurenceInText(ByVal Text As String, ByVal Pattern As String) As Integer
        ' Returns the number of characters removed. This equals the number of occurrences only for
        ' a one-character pattern: "abab" with "ab" gives 4.
        Return Text.Length - Text.Replace(Pattern, "").Length
    End Function
    Public Sub DelPrintParameter(ByVal Xml As XmlElement, ByVal ActionNumber As Short)
        ' Deletes the current database user's saved printer choice for this action. The key comes
        ' from GetConfigIdPrinterChoice.
        General.Pold.ExecuteQuery("DELETE POLYCONFIG3 WHERE PARAMETRE = '" & GetConfigIdPrinterChoice(Xml, ActionNumber).Replace("'", "''") & "' AND UTILISATEUR = USER_NAME()", False, 0)
    End Sub

    ''' <summary>
    ''' Key for a saved printer choice: the action's params ID, a dash, then ActionNumber. An ID
    ''' "PRT" with action 2 gives "PRT-2". A Nothing element gives "".
    ''' </summary>
    Friend Function GetConfigIdPrinterChoice(xml As XmlElement, ActionNumber As Short) As String
        If xml Is Nothing Then Return ""
        If xml.OuterXml.StartsWith("subactions") Then
            Return xml.SelectSingleNode("subactions/actions/params/DocumentElement/actionparams/ID").InnerText & "-" & ActionNumber.ToString
        Else
            Return xml.SelectSingleNode("params/DocumentElement/actionparams/ID").InnerText & "-" & ActionNumber.ToString
        End If
    End Function

    ''' <summary>
    ''' Reads CSS-style text-align and vertical-align. An unknown horizontal value falls back to
    ''' alignment by column type, and vertical defaults to middle. LineLimit draws only lines that
    ''' fit completely.
    ''' </summary>
    Public Sub SetStringFormat(ByVal N As XmlElement, ByVal Dt As DataTable, ByVal FieldName As String, ByVal StFormat As StringFormat)
        Select Case N.GetAttribute("text-align").ToLower
            Case "center"
                StFormat.Alignment = StringAlignment.Center
            Case "right"
                StFormat.Alignment = StringAlignment.Far
            Case "left"
                StFormat.Alignment = StringAlignment.Near
            Case Else
                ApplyStandardFormat(Dt, FieldName, StFormat)
        End Select
        Select Case N.GetAttribute("vertical-align").ToLower
            Case "middle"
                StFormat.LineAlignment = StringAlignment.Center
            Case "bottom"
                StFormat.LineAlignment = StringAlignment.Far
            Case "top"
                StFormat.LineAlignment = StringAlignment.Near
            Case Else
                StFormat.LineAlignment = StringAlignment.Center
        End Select
        StFormat.FormatFlags = StringFormatFlags.LineLimit
    End Sub

    ''' <summary>
    ''' Numbers go right and booleans and dates go centred, judged by the full type name. Types not
    ''' listed, such as Double or Int16, and unknown columns go left. A Nothing table leaves the
    ''' format untouched.
    ''' </summary>
    Public Sub ApplyStandardFormat(ByVal Dt As DataTable, ByVal FieldName As String, ByVal St As StringFormat)
        If Dt Is Nothing = False Then
            If FieldName = Nothing Then
                St.Alignment = StringAlignment.Near
                Exit Sub
            End If
            If Dt.Columns.Contains(FieldName) Then
                Select Case Dt.Columns(FieldName).DataType.ToString
                    Case "System.Decimal", "System.Int", "System.Short", "System.Int32", "System.Int64"
                        St.Alignment = StringAlignment.Far
                        Exit Sub
                    Case "System.Boolean", "System.Date", "System.DateTime"
                        St.Alignment = StringAlignment.Center
                        Exit Sub
                End Select
            End If
            St.Alignment = StringAlignment.Near
        End If

    End Sub

    Public Function SQL_GetTable(Optional ByVal JustTable As Boolean = True, Optional ByVal ForQuery As Boolean = True) As String
        ' Lists user tables, plus views when JustTable is False, with a background-colour column
        ' and the row count from partition stats. ForQuery adds the pseudo-tables Inserted and
        ' Deleted and the two catalog names sysobjects and syscolumns, each with its own colour.
        Return "SELECT DISTINCT S.NAME, IIF(S.XTYPE = 'U','White','LightYellow') __BackColor__All, PS.row_count NBL 
                From SYSOBJECTS S LEFT Join sys.dm_db_partition_stats PS ON S.id = PS.object_id
                Where S.XTYPE In ('U','V') " & If(JustTable, "AND XTYPE = 'U' ", "") & If(ForQuery = False, "", "UNION SELECT 'Inserted', 'LightBlue', NULL ") & If(ForQuery = False, "", "UNION SELECT 'Deleted', 'LightBlue', NULL ") & If(ForQuery = False, "", "UNION SELECT 'sysobjects', 'GreenYellow', NULL ") & If(ForQuery = False, "", "UNION SELECT 'syscolumns', 'GreenYellow', NULL ") & "ORDER BY NAME"
    End Function

    Public Function SQL_GetColumn(ByVal Table As String) As String
        ' "BESOIN_PARENT" is read as the columns of BESOIN.
        If Isnull(Table, "").ToUpper = "BESOIN_PARENT" Then Table = "BESOIN"
        ' Type text is built from the schema: "nvarchar(50)", "nvarchar(MAX)" for length -1,
        ' "decimal(18,2)"; integer types also carry a precision, so int shows as "int(10,0)". The
        ' __BackColor__ column colours the DATA_TYPE cell by type family.
        Return "SELECT  COLUMN_NAME, DATA_TYPE + IIF(CHARACTER_MAXIMUM_LENGTH IS NOT NULL, '(' + IIF(CHARACTER_MAXIMUM_LENGTH = -1, 'MAX', CONVERT(Nvarchar(50), CHARACTER_MAXIMUM_LENGTH)) + ')', IIF(NUMERIC_PRECISION Is NOT NULL, '(' + CONVERT(Nvarchar(50), NUMERIC_PRECISION) + ',' + CONVERT(Nvarchar(50), NUMERIC_SCALE) + ')', '')) DATA_TYPE, CONVERT(Bit, IIF(IS_NULLABLE = 'YES', 1, 0)) NULLABLE, COLUMN_DEFAULT, IIF(DATA_TYPE Like 'UniqueIdentifier', 'LightBlue', IIF(DATA_TYPE Like 'Date%' OR DATA_TYPE Like 'SmallDate%', 'LightGreen', IIF(DATA_TYPE Like 'Nvarchar%' AND CHARACTER_MAXIMUM_LENGTH = -1, 'Yellow', IIF(DATA_TYPE Like 'Nvarchar%', 'LightYellow', IIF(DATA_TYPE Like 'Decimal%', 'LightCoral', IIF(DATA_TYPE Like 'Int%', 'LightPink', IIF(DATA_TYPE Like 'Bit%', 'Linen', NULL))))))) __BackColor__DATA_TYPE FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = '" & If(Table, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Prunes an XML tree in place. The loop runs backwards so that removing a node does not shift
    ''' the indexes still to be visited. Text nodes stay. Other non-element nodes and the two named
    ''' elements are removed, empty elements are removed, and attributes valued "false", "" or
    ''' "none" are dropped: &lt;col visible="false" width="80"/&gt; becomes &lt;col width="80"/&gt;.
    ''' </summary>
    Public Sub ClearXml(ByVal Elt As XmlElement)
        For i As Integer = Elt.ChildNodes.Count - 1 To 0 Step -1
            Dim Nod As XmlNode = Elt.ChildNodes(i)
            If Nod.GetType Is GetType(XmlText) Then
                Continue For
            End If
            If Nod.GetType IsNot GetType(XmlElement) Or {"__system__rowheight", "polymenus"}.Contains(Nod.Name.ToLower) Then
                Elt.RemoveChild(Nod)
                Continue For
            End If
            ' Emptiness is tested before the attributes are pruned, so an element that loses all
            ' its attributes in this pass is still kept.
            If Nod.ChildNodes.Count = 0 And Nod.Attributes.Count = 0 And Nod.InnerXml = "" Then
                Elt.RemoveChild(Nod)
            Else
                For j As Integer = Nod.Attributes.Count - 1 To 0 Step -1
                    If {"false", "", "none"}.Contains(Nod.Attributes(j).Value.ToLower) Then
                        Nod.Attributes.Remove(Nod.Attributes(j))
                    End If
                Next
                ClearXml(Nod)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Opens the query editor modally. The text is read before disposal; on OK the edited text is
    ''' returned, otherwise the original.
    ''' </summary>
    Public Function EditQuery(ByVal SQLString As String, ByVal Title As String, Optional ByVal ShowOkCancel As Boolean = False, Optional ByVal OpenReadOnly As Boolean = False, Optional CallPRB As PolyReportBuild = Nothing, Optional CallP As PolyGrid = Nothing) As String
        Dim D As New PolyQueryEditor2(SQLString, Title, CallPRB, CallP) With {.ShowOkCancel = ShowOkCancel}
        D.CurrentPolyQuery.IsReadOnly = OpenReadOnly
        Dim R As DialogResult = D.ShowDialog
        Dim S As String = D.FirstPolyQuery.Text
        D.Dispose()
        GC.Collect()
        If R = DialogResult.OK Then
            Return S
        Else
            Return SQLString
        End If
    End Function

    ''' <summary>
    ''' Opens the same editor in XML mode. On OK the current text is returned, otherwise the
    ''' original.
    ''' </summary>
    Public Function EditXml(ByVal Xml As String, ByVal Title As String, Optional ByVal ShowOkCancel As Boolean = False, Optional ByVal OpenReadOnly As Boolean = False) As String
        Dim D As New PolyQueryEditor2(Xml, Title, Nothing, Nothing)
        D.CurrentPolyQuery.IsXmlData = True
        D.ShowOkCancel = ShowOkCancel
        D.CurrentPolyQuery.IsReadOnly = OpenReadOnly
        If D.ShowDialog = DialogResult.OK Then
            Return D.CurrentPolyQuery.Text
        Else
            Return Xml
        End If
    End Function

    ''' <summary>
    ''' A Nothing MinDate or MaxDate (Date.MinValue) is replaced by the fixed bounds, and a null D
    ''' opens on today. OK returns the first selected Date, Ignore returns DBNull to clear the
    ''' value, and anything else returns D unchanged.
    ''' </summary>
    Public Function EditCal(ByVal Title As String, ByVal D As Object, Optional ByVal MinDate As Date = Nothing, Optional ByVal MaxDate As Date = Nothing, Optional ByVal MultiSelect As Boolean = False, Optional ByVal NoWeekEnd As Boolean = False) As Object
        Dim CR As DialogResult
        Dim Nb As Date
        Dim Calendar As New PolyCal3
        If MinDate = Nothing Then MinDate = CDate("01/01/1900")
        If MaxDate = Nothing Then MaxDate = CDate("31/12/2100")
        If IsDBNull(D) Or D Is Nothing Then
            Calendar.LoadData(Title, Date.Today, Date.Today, MinDate, MaxDate, MultiSelect, NoWeekEnd)
        Else
            Calendar.LoadData(Title, CDate(D), CDate(D), MinDate, MaxDate, MultiSelect, NoWeekEnd)
        End If
        CR = Calendar.ShowDialog
        Nb = Calendar.FirstSelectedDate
        Calendar.Dispose()
        GC.Collect()
        Select Case CR
            Case DialogResult.OK
                Return Nb
            Case DialogResult.Ignore
                Return DBNull.Value
            Case Else
                Return D
        End Select
    End Function

    ''' <summary>
    ''' MaxLength is applied and shown in the title only when it is between 1 and 999999. Leading
    ''' byte-order marks are removed from RTF input, and RTF that fails to load is shown as plain
    ''' text. TextOnly returns plain text; otherwise RTF is returned, except that an empty box gives
    ''' "". Cancel returns the original Value.
    ''' </summary>
    Public Function EditRTFEditor(ByVal Value As String, ByVal Title As String, ByVal TextOnly As Boolean, ByVal MaxLength As Integer, ByVal OpenReadOnly As Boolean) As String
        Dim R As New PolyEditor(TextOnly)
        If MaxLength > 0 And MaxLength < 1000000 Then
            R.RTB.MaxLength = MaxLength
        End If
        R.Text = Title & If(MaxLength > 0 And MaxLength < 1000000, " (" & MaxLength.ToString & " caractères maximum)", "")
        If Value <> "" Then
            If Value.StartsWith(RTFStart) Then
                Try
                    R.RTB.Rtf = Regex.Replace(Value, "^\uFEFF+", "")
                Catch
                    R.RTB.Text = Value
                End Try
            Else
                R.RTB.Text = Value
            End If

        End If
        R.ReadOnly = OpenReadOnly
        R.RTB.SelectionStart = R.RTB.Text.Length
        Try
            ' The zoom comes from the Editor/Zoom config value; unreadable text keeps the default
            ' zoom.
            R.RTB.ZoomFactor = CSng(App.GetConfigElement("Editor/Zoom", "1"))
        Catch
        End Try
        Dim D As DialogResult = R.ShowDialog
        Dim S As String = If(TextOnly, R.RTB.Text, If(R.RTB.Text = "", "", R.RTB.Rtf))
        R.Dispose()
        GC.Collect()
        If D = DialogResult.OK Then
            Return S
        Else
            Return Value
        End If
    End Function

    Public Function EditHtmlEditor(ByVal Value As String, ByVal Title As String, Optional ByVal TextOnly As Boolean = False, Optional ByVal MaxLength As Integer = 0, Optional ByVal OpenReadOnly As Boolean = False) As String
        ' Opens the HTML editor with the value and title. On OK its Result is returned, otherwise
        ' the original value.
        Dim R As New PolyHtmlEditor(Value, Title)
        Dim D As DialogResult = R.ShowDialog
        Dim S As String = R.Result
        R.Dispose()
        GC.Collect()
        If D = DialogResult.OK Then
            Return S
        Else
            Return Value
        End If
    End Function


    ''' <summary>
    ''' The current Polymorphes collection. Many helpers here read Pols.CurrentPol, so it must be
    ''' assigned before they are called.
    ''' </summary>
    Public Property Pols() As Polymorphes
        Get
            Return _Pols
        End Get
        Set(ByVal value As Polymorphes)
            _Pols = value
        End Set
    End Property

    ''' <summary>
    ''' Post runs asynchronously, so the handler returns before the warning dialog appears. Without
    ''' a context, the dialog opens on the raising thread.
    ''' </summary>
    Friend Sub Pold_Warning(sender As Object, e As PolyDataWarning) Handles Pold.Warning
        If UiContext IsNot Nothing Then
            UiContext.Post(Sub() ShowWarningMessage(e), Nothing)
        Else
            ShowWarningMessage(e)
        End If
    End Sub

    ''' <summary>
    ''' When the warning carries the failing query, the user is offered to copy it to the clipboard,
    ''' with No as the default button.
    ''' </summary>
    Private Sub ShowWarningMessage(e As PolyDataWarning)
        If e.Query <> "" Then
            If PolyMessage(e.Message & vbLf & App.Traduction("voulez-vous mettre le texte de votre requête dans le presse papier"), "PolyData", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                CopyToClipboard(e.Query)
            End If
        Else
            PolyMessage(e.Message, e.Title)
        End If
    End Sub

    ''' <summary>
    ''' Collects the non-empty titles of all top-level windows. EnumWindows is synchronous, so the
    ''' callback delegate stays alive for the whole enumeration.
    ''' </summary>
    Public Function GetEnumerateWindows() As List(Of String)
        Winds = New List(Of String)
        EnumWindows(AddressOf EnumWindowCallback, IntPtr.Zero)
        Return Winds
    End Function
    Private Function EnumWindowCallback(ByVal hWnd As IntPtr, ByVal lParam As IntPtr) As Boolean
        ' A 256-character buffer, so longer titles are cut at 255 characters.
        Dim windowTitle As New System.Text.StringBuilder(256)
        GetWindowText(hWnd, windowTitle, windowTitle.Capacity)

        ' Afficher le titre de chaque fenêtre trouvée
        Dim T As String = windowTitle.ToString()
        ' Windows without a caption are skipped.
        If Not String.IsNullOrEmpty(T) Then
            Winds.Add(T)
        End If
        Return True ' Continue l'énumération
    End Function

    ''' <summary>
    ''' Empty text returns True without touching the clipboard. A clipboard error, for example when
    ''' another process holds it, returns False.
    ''' </summary>
    Public Function CopyToClipboard(ByVal Text As String) As Boolean
        If Text = "" Then
            Return True
        End If
        Try
            My.Computer.Clipboard.SetText(Text)
        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Clears cookies and stops navigation before disposing. The forced collection and wait for
    ''' finalizers release the browser resources promptly.
    ''' </summary>
    Public Sub CloseWb(Wb As WebView2)
        If Wb Is Nothing Then
            Exit Sub
        End If
        If Wb.CoreWebView2 IsNot Nothing Then
            Wb.CoreWebView2.CookieManager.DeleteAllCookies()
            Wb.CoreWebView2.Stop()
        End If
        Wb.Dispose()
        Wb = Nothing

        ' Collect garbage aggressively
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()
    End Sub
    ''' <summary>
    ''' Removes pending keyboard messages from the calling thread's queue.
    ''' </summary>
    Public Class KeyboardHelper
        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_KEYUP As Integer = &H101
        Private Const WM_SYSKEYDOWN As Integer = &H104
        Private Const WM_SYSKEYUP As Integer = &H105

        ''' <summary>
        ''' Matches the Win32 MSG layout so PeekMessage can fill it.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)>
        Private Structure MSG
            Public hwnd As IntPtr
            Public message As UInteger
            Public wParam As IntPtr
            Public lParam As IntPtr
            Public time As UInteger
            Public pt As Point
        End Structure

        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function PeekMessage(ByRef msg As MSG, ByVal hWnd As IntPtr, ByVal messageFilterMin As UInteger, ByVal messageFilterMax As UInteger, ByVal [remove] As UInteger) As Boolean
        End Function

        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function TranslateMessage(ByRef msg As MSG) As Boolean
        End Function

        <DllImport("user32.dll", CharSet:=CharSet.Auto)>
        Private Shared Function DispatchMessage(ByRef msg As MSG) As IntPtr
        End Function

        ''' <summary>
        ''' The range from WM_KEYDOWN to WM_SYSKEYUP also includes WM_CHAR, so typed characters are
        ''' discarded as well. Only the calling thread's queue is affected.
        ''' </summary>
        Public Shared Sub ClearKeyboardBuffer()
            Dim msg As MSG
            ' PM_REMOVE (1) takes each pending key message off the queue, where it is dropped.
            While PeekMessage(msg, IntPtr.Zero, WM_KEYDOWN, WM_SYSKEYUP, 1)
            End While
        End Sub
    End Class

    Public Enum PolyGridSelectionMode As Integer
        RowSelect
        CellSelect
    End Enum
    ''' <summary>
    ''' Resolves placeholders and expressions in the addresses, subject and body against Pol,
    ''' without a row. DirectSend is forced off when the address is missing or lacks "@" or ".". The
    ''' method comes from GetMailSoft unless MailingMethod is "smtp". It is declared Async but
    ''' contains no Await, so it runs synchronously. Only the SMTP branch returns True, and only
    ''' after the send is queued; every other branch ends in False even when a message was created.
    ''' </summary>
    Public Async Function SendMail(ByVal Pol As Polymorphe, ByVal MailTo As String, ByVal Subject As String, Optional ByVal Body As String = Nothing, Optional ByVal Attachments() As String = Nothing, Optional ByVal MailFrom As String = Nothing, Optional ByVal DirectSend As Boolean = False, Optional ByVal CC As String = Nothing, Optional ByVal CCi As String = Nothing, Optional ByVal MailingMethod As String = "Default", Optional ByVal TextBrut As Boolean = False, Optional ByVal OriginatorDeliveryReportRequested As Boolean = False, Optional ByVal ReadReceiptRequested As Boolean = False, Optional Importance As String = "") As Task(Of Boolean)
        Dim ToTalMailAdress As String = ReplaceAccodanceAndExecuteSQL(Pol, Nothing, IsNull(MailTo, ""), False, False, Nothing, Nothing, False, True)
        Subject = ReplaceAccodanceAndExecuteSQL(Pol, Nothing, IsNull(Subject, ""), False, False, Nothing, Nothing, False, True)
        Body = ReplaceAccodanceAndExecuteSQL(Pol, Nothing, IsNull(Body, ""), False, False, Nothing, Nothing, False, True)
        CC = ReplaceAccodanceAndExecuteSQL(Pol, Nothing, IsNull(CC, ""), False, False, Nothing, Nothing, False, True)
        CCi = ReplaceAccodanceAndExecuteSQL(Pol, Nothing, IsNull(CCi, ""), False, False, Nothing, Nothing, False, True)
        If ToTalMailAdress = Nothing Then
            DirectSend = False
        ElseIf ToTalMailAdress.LastIndexOf("@") = -1 Or ToTalMailAdress.LastIndexOf(".") = -1 Then
            DirectSend = False
        End If
        Dim St As String = GetMailSoft()
        If MailingMethod.ToLower = "smtp" Then St = "Smtp"
        Try
            Select Case St.ToLower
                Case "microsoft outlook", "outlook", "microsoft office outlook"
                    Dim App As Object
                    Try
                        App = CreateObject("Outlook.Application")
                    Catch
                        ' If the ProgID cannot be created, the COM class is created from its fixed
                        ' CLSID instead.
                        Dim n As Type = Marshal.GetTypeFromCLSID(New Guid("0006F03A-0000-0000-C000-000000000046"))
                        App = Activator.CreateInstance(n)
                    End Try

                    ' Item type 0 is a mail item. Display is called before the fields are set, and
                    ' the new body is placed before the existing Body or HTMLBody, so any content
                    ' shown at display time (such as a signature) stays after the text.
                    Dim m As Object = App.CreateItem(0)
                    If DirectSend = False Then
                        m.Display()
                    End If
                    If ToTalMailAdress <> "" Then m.To = ToTalMailAdress
                    If CC <> "" Then m.CC = CC
                    If CCi <> "" Then m.BCC = CCi
                    If TextBrut Then
                        ' BodyFormat 1 is plain text. For HTML (2), line breaks in the body are
                        ' turned into <br> tags.
                        m.BodyFormat = 1
                    End If
                    If Body <> "" Then
                        If m.BodyFormat = 2 Then
                            Body = Body.Replace(vbCrLf, "<br>")
                            Body = Body.Replace(vbLf, "<br>").Replace(vbCr, "<br>").Replace(ControlChars.Lf, "<br>")
                            m.HTMLBody = "<body><p>" & Body & "</p></body>" & m.HTMLBody
                        Else
                            m.Body = Body & vbCrLf & m.Body
                        End If
                    End If
                    m.Subject = Subject
                    If Not Attachments Is Nothing Then
                        For Each f As String In Attachments
                            If System.IO.File.Exists(f) Then
                                m.Attachments.Add(f)
                            End If
                        Next
                    End If
                    m.OriginatorDeliveryReportRequested = OriginatorDeliveryReportRequested
                    m.ReadReceiptRequested = ReadReceiptRequested
                    ' Importance words are French or digits: "basse"/"0" is low, "haute"/"2" is
                    ' high, and "normal", "1" or empty is normal. Any other text keeps the
                    ' default.
                    If {"normal", "1", ""}.Contains(Importance.ToLower) Then
                        m.Importance = 1 'olImportanceNormal
                    End If
                    If {"basse", "0"}.Contains(Importance.ToLower) Then
                        m.Importance = 0 'olImportanceLow 
                    End If
                    If {"haute", "2"}.Contains(Importance.ToLower) Then
                        m.Importance = 2 'olImportanceHigh
                    End If

                    Try
                        ' The sending account is MailFrom, or else the user's OUTLOOK_COMPTE from
                        ' TIERS. The first account is used unless one has a matching SMTP address,
                        ' compared ignoring case. Any error keeps the default account.
                        If MailFrom = "" Then
                            MailFrom = Isnull(General.Pold.GetDataScalar("SELECT OUTLOOK_COMPTE FROM TIERS WHERE DESIGNATION = USER AND UTILISATEUR_SEQUOIA = 1", False, False, 30000), "")
                        End If
                        Dim oNs As Object = App.GetNamespace("MAPI")
                        Dim P As Object = oNs.Accounts.Item(1)
                        For Each f As Object In oNs.Accounts
                            If f.SmtpAddress.ToLower = MailFrom.ToLower Then
                                P = f
                                Exit For
                            End If
                        Next
                        m.SendUsingAccount = P
                    Catch

                    End Try

                    If DirectSend Then
                        m.Send
                    End If
                    App = Nothing
                Case "thunderbird", "mozilla thunderbird"
                    Dim ThunderMailString As String = ""
                    Dim ThunderCompose As String = ""
                    Try
                        If Not Attachments Is Nothing Then
                            For Each f As String In Attachments
                                If Not f Is Nothing Then
                                    ' Attachment paths containing characters that would break the
                                    ' -compose argument are copied to the name from
                                    ' GetValidFileName, and the command line uses that name. The
                                    ' check uses IndexOf > 0, so a character at position 0 is
                                    ' ignored.
                                    If f.IndexOf("'") > 0 Or f.IndexOf("%") > 0 Or f.IndexOf("#") > 0 Or f.IndexOf("$") > 0 Or f.IndexOf("!") > 0 Or f.IndexOf("?") > 0 Or f.IndexOf(";") > 0 Or f.IndexOf("ß") > 0 Then
                                        System.IO.File.Copy(f, GetValidFileName(f))
                                    End If
                                End If
                            Next
                        End If

                        ' The executable is looked up in the two standard install folders, then in
                        ' a database parameter.
                        If System.IO.File.Exists("C:\Program Files (x86)\Mozilla Thunderbird\thunderbird.exe") Then
                            ThunderMailString = "C:\Program Files (x86)\Mozilla Thunderbird\thunderbird.exe"
                        ElseIf System.IO.File.Exists("C:\Program Files\Mozilla Thunderbird\thunderbird.exe") Then
                            ThunderMailString = "C:\Program Files\Mozilla Thunderbird\thunderbird.exe"
                        Else
                            ThunderMailString = General.Pold.GetParameter("Répertoire ThunderBird", "C:\Program Files\Mozilla Thunderbird\thunderbird.exe")
                        End If
                        ThunderCompose = "to='" & ToTalMailAdress & "'"
                        If CC <> "" Then ThunderCompose &= ",cc='" & CC & "'"
                        If CCi <> "" Then ThunderCompose &= ",bcc='" & CCi & "'"
                        ThunderCompose &= ",subject='" & Subject.Replace("'", " ").Replace("-", " ") & "',body='" & Body.Replace("'", " ") & "'"
                        If Not Attachments Is Nothing Then
                            If Attachments.Length > 0 Then
                                ThunderCompose &= ",attachment='"
                                For Each f As String In Attachments
                                    If Not f Is Nothing Then
                                        ThunderCompose &= "file:///" & GetValidFileName(f) & ","
                                    End If
                                Next
                                ThunderCompose = ThunderCompose.Substring(0, ThunderCompose.Length - 1) & "'"
                            End If
                        End If
                        ' When every attachment was Nothing, the trimming above leaves
                        ' ",attachment='" (13 characters), which is removed here.
                        If ThunderCompose.EndsWith(",attachment='") Then
                            ThunderCompose = ThunderCompose.Substring(0, ThunderCompose.Length - 13)
                        End If
                        Dim ThunderPsi As New ProcessStartInfo(ThunderMailString.Trim().Trim(""""c)) With {.UseShellExecute = False, .WindowStyle = ProcessWindowStyle.Normal}
                        ' Inner double quotes are escaped with a backslash, so the whole compose
                        ' string travels as one quoted argument.
                        ThunderPsi.Arguments = "-compose " & Chr(34) & ThunderCompose.Replace(Chr(34), "\" & Chr(34)) & Chr(34)
                        Process.Start(ThunderPsi)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message & vbCrLf & ThunderMailString & " -compose " & Chr(34) & ThunderCompose & Chr(34), "Erreur ThunderBird")
                    End Try
                Case "lotus", "lotus notes", "ibm notes"
                    Const EMBED_ATTACHMENT As Integer = 1454
                    Dim ns As Object = CreateObject("Notes.NotesSession")
                    Dim username As String = ns.UserName
                    ' The mail file name is the first letter of the user name, then the text after
                    ' its first space, then ".nsf": "Ab Cd" gives "ACd.nsf".
                    Dim mailFile As String = Left(username, 1) & Right(username, Len(username) - InStr(1, username, " ")) + ".nsf"
                    Dim nd As Object = ns.GetDataBase("", mailFile)
                    If Not nd.IsOpen = True Then nd.OPENMAIL

                    Dim D3 As Object = nd.CreateDocument
                    D3.Form = "Memo"
                    D3.Sendto = ToTalMailAdress
                    D3.Subject = Subject
                    D3.Body = Body
                    If Not Attachments Is Nothing Then
                        Dim rtitem = D3.CreateRichTextItem("Attachment")
                        For Each f As String In Attachments
                            If System.IO.File.Exists(f) Then
                                Try
                                    rtitem.EmbedObject(EMBED_ATTACHMENT, "", f, "Attachment")
                                Catch
                                End Try
                            End If
                        Next
                    End If
                    D3.PostedDate = Now()
                    D3.SaveMessageOnSend = True
                    ' A direct send mails the document. Otherwise it opens in the UI workspace for
                    ' the user to finish.
                    If DirectSend Then
                        D3.Send(True)
                    Else
                        Dim D As Object = CreateObject("Notes.NotesUIWorkspace")
                        D.EditDocument(True, D3)
                    End If
                Case "smtp"
                    ' SMTP needs either the current user's personal credentials in TIERS or a row
                    ' in the SMTP table. Without either, a message is shown and False is returned.
                    If General.Pold.GetDataQuery("SELECT SMTP_USER, SMTP_PWD FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND DESIGNATION = USER AND TYPE = 'Personnel' AND SMTP_USER IS NOT NULL AND SMTP_PWD IS NOT NULL", "", False, False, True, Nothing, 30000, False, False) Is Nothing Then
                        If General.Pold.GetDataQuery("SELECT UTILISATEUR SMTP_USER, MOT_PASSE SMTP_PWD, SERVEUR, PORT, EXPEDITEUR FROM SMTP", "", False, False, True, Nothing, 30000, False, False) Is Nothing Then
                            PolyMessage("Vous devez renseigner dans le fichier du personnel votre mail, utiisateur smtp et mot de passe smtp (accessible uniquement en sa) pour pouvoir utiliser le smtp.", , , MessageBoxIcon.Warning)
                            Return False
                        End If
                    End If
                    Dim FSMTP As New SMTP_SendMail

                    Dim SmtcP As New SmtpImapConnect(General.Pold, True)
                    ' The configured signature is appended to the body before the compose dialog
                    ' opens.
                    If Not SmtcP.SmtpSignature = "" Then
                        Body &= vbCrLf & SmtcP.SmtpSignature
                    End If
                    FSMTP.LoadData(ToTalMailAdress, CC, CCi, Subject, Body, Attachments, Importance, OriginatorDeliveryReportRequested, ReadReceiptRequested)
                    If DirectSend = False Then
                        If FSMTP.ShowDialog = DialogResult.Cancel Then
                            Return False
                        End If
                    End If

                    ' The final address, subject, body and attachments are read back from the
                    ' dialog, so user edits apply even when DirectSend skipped the dialog.
                    ToTalMailAdress = FSMTP.MailTo
                    If ToTalMailAdress = Nothing Or ToTalMailAdress.IndexOf("@") = -1 Then
                        PolyMessage("Vous ne pouvez pas envoyer de messsage sans adresse mail", , , MessageBoxIcon.Warning)
                        Return False
                    End If
                    ' Sending runs on a background task that is not awaited. True means queued,
                    ' and a later send failure is not reflected in the result.
                    Task.Run(Sub() SQPZFunctions.Web.Mail.SendMail(SmtcP, ToTalMailAdress, FSMTP.Subject, FSMTP.Body, FSMTP.AttachFiles, FSMTP.CC, FSMTP.CCI, CBool(FSMTP.OriginatorDeliveryReportRequested), CBool(FSMTP.ReadReceiptRequested), FSMTP.Importance, False, False))
                    Return True
                Case Else
                    ' Default client: a mailto link with URI-escaped subject and body. Attachments
                    ' are copied into a fixed subfolder of My Documents, emptied first, and put on
                    ' the clipboard as a file-drop list so the user can paste them into the
                    ' message.
                    Dim S As String = "mailto:" & ToTalMailAdress
                    If Subject <> "" Then S &= "?subject=" & Uri.EscapeDataString(Subject)
                    If Body <> "" Then S &= If(Subject = "", "?", "&") & "body=" & Uri.EscapeDataString(Body)
                    Dim Files As New System.Collections.Specialized.StringCollection
                    Dim D As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Echanges Séquoia"
                    If Not System.IO.Directory.Exists(D) Then
                        System.IO.Directory.CreateDirectory(D)
                    End If
                    For Each f As String In System.IO.Directory.GetFiles(D)
                        System.IO.File.Delete(f)
                    Next
                    For Each f As String In If(Attachments, New String() {})
                        Files.Add(f)
                        System.IO.File.Copy(f, My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Echanges Séquoia\" & f.Substring(f.LastIndexOf("\") + 1), True)
                    Next
                    If Files.Count > 0 Then My.Computer.Clipboard.SetFileDropList(Files)
                    FollowHyperLink(S)
            End Select
        Catch ex As Exception
            ' Errors from any branch end here with a hint about leading or trailing spaces in file
            ' and folder names.
            PolyMessage(ex.Message & vbCrLf & "Pensez a supprimer les espaces en début et fin de fichier ou de répertoire", "GlobalFunctions.SendMail2")
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Picks the printer for a WebView2 print. First comes the user's saved choice for this action,
    ''' stored as "printer¥hexsettings". Next the current user's single entry in _PrintUserParams,
    ''' then the printer already in _DrParam, each only if that printer exists. Last come the report
    ''' XML's printername and printerconfig. If the final printer is not installed, the default
    ''' printer is used and the settings are cleared.
    ''' </summary>
    Public Sub SetWebView2PrinterParams(_DrParam As DataRow, _PrintUserParams As String, Doc As XmlDocument, pDoc As CoreWebView2PrintSettings, XmlAction As XmlElement, ActionNumber As Short)
        If _DrParam Is Nothing Then Exit Sub
        Dim St As String = Isnull(General.Pold.GetConfig(GetConfigIdPrinterChoice(XmlAction, ActionNumber)), "")
        Dim Elt As XmlElement
        If St <> "" = True And St.Contains("¥") Then
            _DrParam("IMP") = St.Split("¥")(0)
            Try
                ' Malformed hex in the saved choice leaves PRINTER_SETTINGS as it was.
                Dim ByteContent As Byte() = GetBytesFromHexString(St.Split("¥")(1))
                _DrParam("PRINTER_SETTINGS") = ByteContent
            Catch
            End Try
        Else
            If _PrintUserParams <> "" Then
                Dim DtPu As DataTable = TablesDefinition.GetPrintsUser
                LoadDatatableWithStringValue(DtPu, _PrintUserParams, SepPgLine, SepPgColumn)
                Dim DrPu As DataRow() = DtPu.Select("UTILISATEUR = '" & General.Pold.Username.Replace("'", "''") & "'")
                ' Exactly one row for the current user is required; zero or several rows fall
                ' through to the next source.
                If DrPu.Length = 1 Then
                    Try
                        If PrinterIsExists(DrPu(0)!IMP) Then
                            _DrParam("IMP") = DrPu(0)!IMP
                            _DrParam("PRINTER_SETTINGS") = DrPu(0)!PRINTER_SETTINGS
                            GoTo NI
                        End If
                    Catch
                    End Try
                End If
            End If

            If Not IsDBNull(_DrParam("PRINTER_SETTINGS")) And Isnull(_DrParam("IMP"), "") <> "" AndAlso PrinterIsExists(_DrParam("IMP")) Then
                GoTo NI
            End If

            Elt = Doc.SelectSingleNode("polyreport/params/printersetting/printername")
            If (Elt IsNot Nothing) AndAlso Elt.InnerXml <> "" Then _DrParam("IMP") = Elt.InnerXml
            Elt = Doc.SelectSingleNode("polyreport/params/printersetting/printerconfig")
            If (Elt IsNot Nothing) AndAlso Elt.InnerXml <> "" Then
                Try
                    _DrParam("PRINTER_SETTINGS") = GetBytesFromHexString(Elt.InnerXml)
                Catch
                    _DrParam("PRINTER_SETTINGS") = DBNull.Value
                End Try
            End If
        End If
' Common exit for every branch: the printer existence check and the assignment to the print
' settings.
NI:
        If Not PrinterIsExists(Isnull(_DrParam("IMP"), "")) Then
            _DrParam("IMP") = GetDefaultPrinter()
            _DrParam("PRINTER_SETTINGS") = DBNull.Value
        End If
        Try
            ' A printer name the print settings reject falls back to the default printer.
            pDoc.PrinterName = _DrParam("IMP")
        Catch ex As Exception
            pDoc.PrinterName = GetDefaultPrinter()
        End Try
        If Not IsDBNull(_DrParam("PRINTER_SETTINGS")) Then
            Try
                Dim ByteContent As Byte() = _DrParam("PRINTER_SETTINGS")
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Async Sub: callers cannot await completion. Navigation starts only after the WebView2 core
    ''' has initialised, and any error, including a failed initialisation, is swallowed.
    ''' </summary>
    Public Async Sub LoadWb(Wb As WebView2, FileName As String)
        Try
            Await Wb.EnsureCoreWebView2Async(Nothing, Nothing)
            Wb.CoreWebView2.Navigate(FileName)
        Catch

        End Try
    End Sub

    Public Enum PasteType As Integer
        None
        Left
        Top
        Right
        Bottom
    End Enum

    ''' <summary>
    ''' Prints the loaded page to the printer chosen by SetWebView2PrinterParams. A ScaleFactor of 2
    ''' is the largest scale WebView2 accepts. CoreWebView2 must already be initialised, and errors
    ''' are written only to the console.
    ''' </summary>
    Public Async Sub PrintWebView2PDF(Wb As WebView2, DrParam As DataRow, PrintUSerParams As String, XmlDoc As XmlDocument, XmlAction As XmlElement, ActionNumber As Short)
        Try
            Dim S As CoreWebView2PrintSettings = Wb.CoreWebView2.Environment.CreatePrintSettings()
            S.ScaleFactor = 2
            SetWebView2PrinterParams(DrParam, PrintUSerParams, XmlDoc, S, XmlAction, ActionNumber)
            Await Wb.CoreWebView2.PrintAsync(S)
        Catch ex As Exception
            Console.WriteLine("Une erreur s'est produite lors de l'impression : " & ex.Message)
        End Try
    End Sub

End Module
