' Lays out and paginates a report inside a user control, in both design (Create) and preview
' modes. The constructor stores the call parameters and reads both zoom factors from
' configuration. Init resets all page counters and lists, gets the main report through GetSr, and
' calls AdjustPage, which sets the zoom, picks the printer, and derives margins, header and footer
' heights and the usable area. In preview mode it then calls LoadDataMainReport21, which walks the
' data rows through LoadDataWithPR21 to fill Dt with one row per placed section. AdjustPage has to
' run first, because the row layout reads WDispo and _Zoom.
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Xml
Imports SQPZFunctions

Partial Public Class PolyReportBuild
    Inherits UserControl

    Friend WithEvents PDoc As New Drawing.Printing.PrintDocument

    Friend WithEvents RTB As New PolyReportRTB
    Friend WithEvents Vs As VScrollBar, Hs As HScrollBar
    ''' <summary>
    ''' Backing value for the Create property. It selects design layout (a wider canvas, the saved
    ''' zoom, no data load) or preview layout.
    ''' </summary>
    Private _Create As Boolean = False
    Friend _TopRecord As Integer = 0
    ''' <summary>
    ''' Zoom used in design mode when the "polyreport/zoom" configuration value is missing or not
    ''' numeric.
    ''' </summary>
    Public EcrZoom As Decimal = 3.7795275591D
    ''' <summary>
    ''' Zoom that AdjustPage always uses outside design mode, whatever zoom was configured.
    ''' </summary>
    Public ImpZoom As Decimal = 3.93700787401575D
    Private ReadOnly _Hrl As Short = 20
    Private ReadOnly _Vrl As Short = 20
    Private ReadOnly _HeightSectionTitle As Short = 15

    Friend Dt As Data.DataTable = PolyReportTableDefinition.GetPolyReportBuild()
    Private ReadOnly DtWait As Data.DataTable = PolyReportTableDefinition.GetPolyReportWaitElement()
    Private ReadOnly _CreateObject As Boolean = False   ' Si on est en mode creation de champ, on ne peux créer qu'un seul champ à la fois
    Private SoM As New SizeOrMove

    Private ReadOnly RTBP As New PolyRtbPrint
    ''' <summary>
    ''' Extra width in pixels added to the design canvas in AdjustMarge, beyond the page width.
    ''' </summary>
    Private ReadOnly _Ps As Short = 1500

    Private YSectionDragDrop As Decimal = -1
    Friend PolyReports As New Generic.List(Of PolyReport)

    Private ReadOnly _FtBase As New Drawing.Font("Arial", 10)
    Friend _Ft As New Drawing.Font("Arial", 10)
    Private ReadOnly _FtS As New Drawing.Font("Arial", 7)
    Private ReadOnly _BrB As New SolidBrush(Color.Black)
    Private ReadOnly _BrBl As New SolidBrush(Color.Blue)
    Private ReadOnly _BrW As New SolidBrush(Color.White)
    ''' <summary>
    ''' The undo and redo histories hold untyped objects, so whatever pops them must know what type
    ''' each entry is.
    ''' </summary>
    Friend _Undo As New Stack(Of Object), _Redo As New Stack(Of Object)
    Private ReadOnly ocrs() As String = {"cell", "rectangle", "subreport", "line", "image", "chart", "polygrid", "drawing"}
    Private ReinitPageCount As Boolean = False
    Private LastMultiColumn As Boolean = False   ' Dernière sous colonne détaillée, permet de déterminer si nbimpaire (en première, on réinitialise orimpaire)
    Private OnRepeatGroup As Boolean = False
    Private BuildNewPage As Boolean = False
    Private ReadOnly RepeatSections As New List(Of XmlElement)
    ''' <summary>
    ''' A line-feed attribute value matches by membership in these lists, in English or French. The
    ''' combined values appear in both the After and Before lists.
    ''' </summary>
    Private ReadOnly LineFeedValuesAfter() As String = {"after", "before and after", "beforeafter", "après", "avant et après"}
    Private ReadOnly LineFeedValuesBefore() As String = {"before", "before and after", "beforeafter", "avant", "avant et après"}
    ''' <summary>
    ''' Short rather than Boolean so that it can tell stopping while idle (1) from a user cancel
    ''' (2).
    ''' </summary>
    Private StopDoc As Short = 0                'Valeur 1 = sortir immédiatement de BuildNewPage lorsque le moteur est en veille. Valeur 2 = l'impression du rapport en cours a été interrompue par l'utilisateur
    Public Sub New(PrD As PolyReportDesign, ByVal Id As String, ByVal CallPol As Polymorphe, ByVal Filter As String, Create As Boolean, Optional DrParam As Data.DataRow = Nothing, Optional PrintUserParams As String = Nothing, Optional __XmlAction As XmlElement = Nothing, Optional __ActionNumber As Short = Nothing)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        _XmlAction = __XmlAction
        _ActionNumber = __ActionNumber
        ' Assigning a ReadOnly field is legal here only because this runs inside the constructor.
        If _FtBase Is Nothing Then _FtBase = New Drawing.Font("Arial", 10)
        _Ft = _FtBase
        Controls.Add(RTB)

        ' Everything below is skipped when Pold is Nothing, which leaves the control without its
        ' list, string formats, zoom values or scroll bars.
        If Pold IsNot Nothing Then
            _Prd = PrD
            Me._Id = Id
            Me.CallPol = CallPol
            _Filter = Filter
            _DrParam = DrParam
            _PrintUserParams = PrintUserParams
            Lb = New PolyList(Me) With {.IsComboBox = True, .MultiSelect = True}
            _STFormatSection = New StringFormat(StringFormatFlags.LineLimit) With {.LineAlignment = StringAlignment.Center}
            _STFormatCell = New StringFormat(StringFormatFlags.LineLimit)
            ' The configured zoom comes back as a string and is used only when it parses as a
            ' number. Otherwise EcrZoom is used, and the same fallback pattern gives 1 for zoom2.
            Dim ConfigZoom As String = SQPZFunctions.Appli.App.GetConfigElement("polyreport/zoom", EcrZoom)
            If IsNumeric(CType(ConfigZoom, String)) Then
                _ZoomSave = CType(ConfigZoom, Decimal)
            Else
                _ZoomSave = EcrZoom
            End If
            ConfigZoom = SQPZFunctions.Appli.App.GetConfigElement("polyreport/zoom2", "1")
            If IsNumeric(CType(ConfigZoom, String)) Then
                _Zoom2 = CType(ConfigZoom, Decimal)
            Else
                _Zoom2 = 1
            End If
            DoubleBuffered = True
            Vs = New VScrollBar() With {.Dock = DockStyle.Right}
            Hs = New HScrollBar() With {.Dock = DockStyle.Bottom}
            ' Set last, because the Create property may rely on the fields set above.
            Me.Create = Create
        End If
    End Sub


    Private Sub PrNew_ProgressChanged(Message As String, Progress As Integer)
        ' An empty message keeps the current wait text, so callers can update the progress alone.
        PolyWaitMsg = If(Message = "", PolyWaitMsg, Message)
        PolyWaitProgress = Progress
    End Sub

    Public Sub Init()
        Try
            PolyReports.Clear()
            Dt.Rows.Clear()
            OnRepeatGroup = False
            LastMultiColumn = False
            BuildNewPage = False
            CurrentPage = 0
            PageNumber = 0
            TotalPageCount = 0
            ReinitPageCount = False
            ' Each counter and flag is reset before the main report is fetched, so the control can
            ' be built again without leftover pages or rows.
            PrMain = GetSr(Id, Nothing)
            AdjustPage()
            ListImg = New Generic.Dictionary(Of XmlElement, Bitmap)   ' liste des images associés à des champs image
            If Create = False Then
                LoadDataMainReport21()
            End If
            Vs.Value = 0
            Hs.Value = 0
            If Create = True Then
                Location = New Point(0, 0)
            Else
                Zoomx(_Zoom2)
            End If
        Catch ex As ApplicationException
            BuildNewPage = False
            Exit Sub
        End Try
    End Sub

    Public Sub AdjustPage()
        If Create = True Then
            _Zoom = _ZoomSave
            ' In design mode _Zoom2 is forced to 1, so the configured second zoom only affects
            ' preview.
            _Zoom2 = 1
        Else
            _Zoom = ImpZoom
        End If
        ' The printer is chosen before the margins, so the defaultfont in _Ft is settled before
        ' any later measuring.
        SetPrinterParams(GetPDoc)
        AdjustMarge()
        HeightPgHeader = 0
        HeightPgFooter = 0

        ' Heights from every pageheader and pagefooter node in the document add up, subreports
        ' included, and are converted to pixels here.
        For Each n In Doc.SelectNodes("descendant::pageheader")
            HeightPgHeader += GetDecimalAtt(n, "height") * _Zoom
        Next

        For Each n In Doc.SelectNodes("descendant::pagefooter")
            HeightPgFooter += GetDecimalAtt(n, "height") * _Zoom
        Next

        WDispo = Width - MgLeft - MgRight
        ' Example: Height 1169, margins 40 and 40, header 80 and footer 60 give HDispo = 1169 - 80
        ' - 80 - 60 = 949. LimitHDispo is then 40 + 80 + 949 = 1069.
        HDispo = Height - MgTop - MgBottom - HeightPgFooter - HeightPgHeader
        LimitHDispo = MgTop + HeightPgHeader + HDispo
        OWidth = Width
        OHeight = Height
    End Sub

    Public Sub AdjustMarge()
        Dim n As XmlElement

        ' marges
        n = CType(Doc.SelectSingleNode("polyreport/params/printersetting/marge"), XmlElement)
        ' Margins are stored in report units and multiplied by the current _Zoom. If the marge
        ' node is missing, the result depends on how GetDecimalAtt handles Nothing.
        MgLeft = GetDecimalAtt(n, "left") * _Zoom
        MgTop = GetDecimalAtt(n, "top") * _Zoom
        MgRight = GetDecimalAtt(n, "right") * _Zoom
        MgBottom = GetDecimalAtt(n, "bottom") * _Zoom

        ' dimenssions
        n = CType(Doc.SelectSingleNode("polyreport/params/printersetting/page"), XmlElement)
        If Create Then
            ' In design mode only the width changes. It adds the ruler width and _Ps and removes
            ' both side margins. The height is left to the rest of the code.
            Width = CInt(_Vrl + (GetDecimalAtt(n, "width") * _Zoom) - MgLeft - MgRight + _Ps)
        Else
            If n IsNot Nothing Then
                Width = CInt(GetDecimalAtt(n, "width") * _Zoom)
                Height = CInt(GetDecimalAtt(n, "height") * _Zoom)
            Else
                ' With no page node, a page of 210 by 297 report units is used, scaled by _Zoom.
                Width = CInt(210 * _Zoom)
                Height = CInt(297 * _Zoom)
            End If
        End If
    End Sub

    Public Function GetPDoc() As PrintDocument
        Return PDoc
    End Function
    ''' <summary>Traiter les paramètres d'impression propre au poly report (attribu "params/printersetting" des états)</summary>
    Public Sub SetPrinterParams(pDoc As PrintDocument)
        ' Without a parameter row there is nowhere to store the choice, so the printer and the
        ' default font are left as they are.
        If _DrParam Is Nothing Then Exit Sub
        If Doc.SelectSingleNode("polyreport/params") IsNot Nothing Then
            Dim Ft = GlobalPolymorphe.GetFontFromString(CType(Doc.SelectSingleNode("polyreport/params"), XmlElement).GetAttribute("defaultfont"))
            If Ft IsNot Nothing Then
                _Ft = Ft
            Else
                _Ft = _FtBase
            End If
        End If
        ' The order of precedence is: a saved printer choice for this action, then the user's row
        ' in _PrintUserParams, then the report's own printersetting, then the system default
        ' printer.
        Dim PrinterChoice = CType(Isnull(Pold.GetConfig(GetConfigIdPrinterChoice(XmlAction, ActionNumber)), ""), String)
        ' A saved choice has the form "name¥hex". If the hex part fails to decode, the printer
        ' name is kept and the earlier settings stay.
        If PrinterChoice <> "" And PrinterChoice.Contains("¥") Then
            _DrParam("IMP") = PrinterChoice.Split("¥")(0)
            Try
                Dim b() As Byte = GetBytesFromHexString(PrinterChoice.Split("¥")(1))
                _DrParam("PRINTER_SETTINGS") = b
            Catch ex As Exception
            End Try

        Else
            Dim UserPrinterSet As Boolean = False
            If _PrintUserParams <> "" Then
                Dim Dt As Data.DataTable = Appli.TablesDefinition.GetPrintsUser()
                GlobalPolymorphe.LoadDatatableWithStringValue(Dt, _PrintUserParams, "¦", "¶")
                ' Single quotes in the user name are doubled so that the DataTable filter stays
                ' valid. A match counts only when exactly one row is found.
                Dim Drs() As Data.DataRow = Dt.Select("UTILISATEUR = '" & Pold.Username.Replace("'", "''") & "'")
                If Drs.Length = 1 Then
                    Try
                        If PrinterIsExists(CType(Drs(0)("IMP"), String)) Then
                            _DrParam("IMP") = Drs(0)("IMP")
                            _DrParam("PRINTER_SETTINGS") = Drs(0)("PRINTER_SETTINGS")
                            UserPrinterSet = True
                        End If
                    Catch
                    End Try
                End If
            End If
            ' The report's printersetting is used when no user printer was applied and either the
            ' settings are null, the name is empty, or the named printer does not exist. "And"
            ' evaluates both sides here.
            If Not UserPrinterSet AndAlso (Not (Not (IsDBNull(_DrParam("PRINTER_SETTINGS"))) And Isnull(_DrParam("IMP"), "") <> "") OrElse Not (PrinterIsExists(_DrParam("IMP")))) Then
                Dim n As XmlElement = CType(Doc.SelectSingleNode("polyreport/params/printersetting/printername"), XmlElement)
                If n IsNot Nothing AndAlso n.InnerXml <> "" Then
                    _DrParam("IMP") = n.InnerXml
                End If
                n = CType(Doc.SelectSingleNode("polyreport/params/printersetting/printerconfig"), XmlElement)
                If n IsNot Nothing AndAlso n.InnerXml <> "" Then
                    Try
                        _DrParam("PRINTER_SETTINGS") = GetBytesFromHexString(n.InnerXml)
                    Catch
                        _DrParam("PRINTER_SETTINGS") = DBNull.Value
                    End Try
                End If
            End If
        End If

        ' Last fallback: a printer that cannot be found is replaced by the default one, and its
        ' stored settings are cleared because they belong to another printer.
        If Not PrinterIsExists(CType(Isnull(_DrParam("IMP"), ""), String)) Then
            _DrParam("IMP") = GetDefaultPrinter()
            _DrParam("PRINTER_SETTINGS") = DBNull.Value
        End If
        Try
            ' If the name is rejected by PrinterSettings, the default printer is set directly,
            ' without touching _DrParam.
            pDoc.PrinterSettings.PrinterName = _DrParam("IMP")
        Catch ex As Exception
            pDoc.PrinterSettings.PrinterName = GetDefaultPrinter()
        End Try
    End Sub


    Private Sub LoadDataMainReport21()
        If PrMain Is Nothing Then Exit Sub
        Dim d1 As DateTime = DateTime.Now
        ' Data is loaded before the wait message is shown. The order after that matters: the rows
        ' are laid out, the last footer is closed, and then the total page count is replaced once
        ' every page is known.
        PrMain.LoadData(_Filter, Create, _TopRecord)
        ShowPolyWait("Chargement des données de votre état, veuillez patientez...")
        LoadDataWithPR21(PrMain)
        AddPageFooter21("")
        PrintBottomPage21()
        ReplaceTotalPageCount()

        ' Sections marked hidden keep H = -1 while layout runs, and are removed from Dt here.
        ' Going backwards keeps the earlier indexes in Drs valid.
        Dim Drs() As Data.DataRow = Dt.Select("H = -1")     ' Detruire les sections masquées
        For i = Drs.Length - 1 To 0 Step -1
            Drs(i).Table.Rows.Remove(Drs(i))
        Next

        CurrentPage = 1
        ShowPolyWaitMsg = False
        PolyStatusOperations("Préparation de votre état en " + GetDifTimeSecond(d1, Now))
    End Sub

    ''' <summary>
    ''' Initialisation des sections détaillées
    ''' Appelle successivement LoadSection qui met en mémoire l'ensemble des infos nécessaire au traitement
    ''' ligne après ligne de toutes les informations d'un rapport fils sur la page en cours d'impression (Dt). 
    ''' Elément original conforme (attribu "src" des états)
    ''' Enregistrement du rapport fils au niveau du contenu de la ligne détaillée charger
    ''' Enregistrement ligne courante
    ''' </summary>
    Private Sub LoadDataWithPR21(Pr As PolyReport)
        ' A report with no data or no groups adds nothing. The same method also runs for child
        ' reports, where the page reset and progress below are skipped.
        If Pr.Datas Is Nothing OrElse Not GroupesIsExists(Pr) Then Exit Sub
        For j As Integer = 0 To Pr.Datas.Rows.Count - 1
            Pr.DrPrint = Pr.Datas.Rows(j)
            If Pr Is PrMain Then
                ' Only the main report starts a page on its first row and reports progress as a
                ' percentage of rows.
                RepeatSections.Clear()
                If j = 0 Then NewPage21("")
                PolyWaitProgress = j / Pr.Datas.Rows.Count * 100
            End If
            ' The groups for the previous row are closed before the groups for the current row are
            ' opened. After the loop, CloseGroup with the row count closes whatever is still open.
            If j > 0 Then CloseGroup(Pr, j)
            OpenGroup(Pr)
            Dim DtSr As XmlElement = CType(Pr.Doc.SelectSingleNode("//details"), XmlElement)
            PageBreakInQuery(Pr.DrPrint, PageBreakType.Before, DtSr)
            If DtSr IsNot Nothing And ElementIsHidden21(DtSr, Pr, Pr.DrPrint) = False Then
                SetPrintY(DtSr)                     ' metre à jour la postion de l'élément dans le rapport
                PageBreakInElt(DtSr, PageBreakType.Before)
                Dim cw As Decimal = GetDecimalAtt(DtSr, "columnwidth")
                ' A columnwidth of 0 means a single column, so each child section is laid out at
                ' its normal horizontal position.
                If cw = 0 Then
                    LastMultiColumn = True
                    ' si pas de multicolonnage
                    For Each n As XmlElement In DtSr
                        LoadSection21(n, Pr, Nothing)
                    Next
                Else
                    Dim Y As Decimal = _y
                    ' Example: WDispo 700, cw 50 and _Zoom 3.937 give 700 / 196.85 = 3.55, which
                    ' floors to 3 columns.
                    Dim NbColumn As Short = CType(Math.Floor(If(Pr Is PrMain, WDispo, Pr.Width * _Zoom) / (cw * _Zoom)), Short)
                    Dim MaxHeight As Decimal = Nothing
                    For i As Short = 1 To NbColumn
                        ' Each column starts at the same Y. Column i is shifted right by cw × (i -
                        ' 1) × _Zoom.
                        _y = Y
                        LastMultiColumn = i = NbColumn
                        For Each n As XmlElement In DtSr
                            LoadSection21(n, Pr, cw * (i - 1) * _Zoom)
                        Next
                        If _y - Y > MaxHeight Then MaxHeight = _y - Y
                        ' On the last data row the column loop stops early, which leaves the
                        ' remaining columns empty.
                        If j = Pr.Datas.Rows.Count - 1 Then Exit For
                        If i < NbColumn Then
                            ' Advancing j here uses up rows from the outer loop, so the 3 columns
                            ' of the example take 3 data rows.
                            j += 1
                            Pr.DrPrint = Pr.Datas.Rows(j)
                        End If
                    Next i
                    ' After the columns, Y moves down by the tallest column. This applies only if
                    ' _y did not move back, for example after a page break.
                    If _y >= Y Then _y = Y + MaxHeight
                End If
                PageBreakInElt(DtSr, PageBreakType.After)
            End If
            PageBreakInQuery(Pr.DrPrint, PageBreakType.After, DtSr)
        Next
        CloseGroup(Pr, Pr.Datas.Rows.Count)
        ReplaceCalc(Pr)
    End Sub


End Class
