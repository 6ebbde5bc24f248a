' Runs the report designer's menu commands, printing, export, keyboard routing and preview
' closing. PolyMenu sends each action string either to the WebView2 path (when IsNewReport) or to
' the PolyReportBuild held in Prb, and it does nothing while Create is set. CmdKey routes keys in
' the same two ways: to WbKey in WebView2 viewing, or to Prb after skipping focused editors.
' Refresh, detach and F8 re-run XmlAction through Pols.Action with MenuOrigin. Closing saves the
' WebView2 zoom, returns to the previous view, then closes Wb and disposes the builder.
Imports System.Collections.Specialized
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Win32
Imports SQPZFunctions
Imports SQPZFunctions.PolyReport

Partial Public Class PolyReportDesign
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Passed with XmlAction to Pols.Action whenever the report is rebuilt (refresh, detach, F8),
    ''' so the rebuilt report keeps the same origin.
    ''' </summary>
    Public MenuOrigin As String


    ''' <summary>
    ''' Returns the child selected by name, first appending an empty element when the lookup finds
    ''' nothing; for example name "Font" on an empty Elt appends &lt;Font/&gt; and returns it.
    ''' Appending through InnerXml re-parses all of Elt's content, so child nodes fetched from Elt
    ''' before the append are no longer the ones in the document.
    ''' </summary>
    Private Function GetEltProperty(ByVal Elt As XmlElement, ByVal name As String) As XmlElement
        If Elt.SelectSingleNode(name) Is Nothing Then
            Elt.InnerXml &= "<" & name & "/>"
        End If
        Return Elt.SelectSingleNode(name)
    End Function

    ''' <summary>
    ''' Builds "style;width;color;radius" from the four BORDURE_* columns suffixed with Index, with
    ''' defaults "aucun", 1 and "black" through General.Isnull, and an empty radius when null. For
    ''' example, Index 2 with style "Plein", width 2, null color and radius 3.14 gives
    ''' "solid;2;black;3.1" (the decimal separator follows the current culture).
    ''' </summary>
    Private Function GetBorderProperty(ByVal Dr As DataRow, ByVal Index As Short) As String
        Return ("" & TradProperty(General.Isnull(Dr("BORDURE_STYLE" & Index.ToString), "aucun")) & ";" & General.Isnull(Dr("BORDURE_EP" & Index.ToString), 1).ToString & ";") + (General.Isnull(Dr("BORDURE_COULEUR" & Index.ToString), "black") + ";") &
            (If(IsDBNull(Dr("BORDURE_ARRONDI" & Index.ToString)), "", Math.Round(Dr("BORDURE_ARRONDI" & Index.ToString), 1).ToString))
    End Function

    ''' <summary>
    ''' Translates alignment and border-style words in both directions, French to English and
    ''' English to French, ignoring case. For example "Droite" gives "right" and "right" gives
    ''' "droite", so applying it twice yields the lowercased original. Unknown words come back
    ''' unchanged with their casing. Value must not be Nothing, since ToLower is called on it.
    ''' </summary>
    Private Function TradProperty(ByVal Value As String) As String
        Select Case Value.ToLower
            Case "gauche"
                Return "left"
            Case "centre"
                Return "center"
            Case "droite"
                Return "right"
            Case "haut"
                Return "top"
            Case "milieu"
                Return "middle"
            Case "bas"
                Return "bottom"
            Case "aucun"
                Return "none"
            Case "plein"
                Return "solid"
            Case "pointillé"
                Return "dot"
            Case "tiret"
                Return "dash"
            Case "tiret point"
                Return "dashdot"
            Case "tiret point point"
                Return "dashdotdot"
            Case "left"
                Return "gauche"
            Case "center"
                Return "centre"
            Case "right"
                Return "droite"
            Case "top"
                Return "haut"
            Case "middle"
                Return "milieu"
            Case "bottom"
                Return "bas"
            Case "none"
                Return "aucun"
            Case "solid"
                Return "plein"
            Case "dot"
                Return "pointillé"
            Case "dash"
                Return "tiret"
            Case "dashdot"
                Return "tiret point"
            Case "dashdotdot"
                Return "tiret point point"
            Case Else
                Return Value
        End Select
    End Function
    ''' <summary>
    ''' Opens a full colour dialog loaded with the custom colours and preset to the selected
    ''' element's attribute, falling back to black. It returns the chosen colour as an ARGB integer
    ''' string, such as "-65536" for opaque red, and returns Nothing on cancel, so callers must
    ''' check before writing the attribute.
    ''' </summary>
    Private Function ShowColor(ByVal Att As String) As String
        Dim ColorDialog As New ColorDialog
        GlobalFunctions.LoadCustomColorInDialogColor(ColorDialog)
        ColorDialog.FullOpen = True
        ColorDialog.Color = GlobalFunctions.GetColor(GetFirstSelectedAttribute(Att), Color.Black)
        If ColorDialog.ShowDialog = DialogResult.OK Then
            Return ColorDialog.Color.ToArgb.ToString
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gives Nothing when no cell is current; otherwise reads the attribute from Prb's current
    ''' element.
    ''' </summary>
    Private Function GetFirstSelectedAttribute(ByVal Att As String) As String
        If Prb.CurrentCell Is Nothing Then
            Return Nothing
        Else
            Return Prb.CurrentElement.GetAttribute(Att)
        End If
    End Function

    ''' <summary>
    ''' Mirrors Prb's undo and redo stacks on the buttons; call it after each change to that
    ''' history.
    ''' </summary>
    Private Sub RefreshUndoRedo()
        Btn_Undo.Enabled = Prb._Undo.Count > 0
        Btn_Redo.Enabled = Prb._Redo.Count > 0
    End Sub

    ''' <summary>
    ''' Does nothing when both Prb and Wb are Nothing, and ignores every command in design mode.
    ''' Actions are matched in lower case, and unknown ones fall through to the empty Case Else.
    ''' </summary>
    Public Sub PolyMenu(ByVal Action As String)
        If (Prb Is Nothing) And (Wb Is Nothing) Then Exit Sub
        If Not Create Then
            ' gestion de la saisie en direct
            Select Case Action.ToLower
                ' New-format reports print through WebView2 to PDF; older ones print through Prb
                ' with its stored parameters.
                Case "__polyreport__print"
                    If IsNewReport Then
                        PrintWebView2PDF()
                    Else
                        Prb.Print(Prb._DrParam, Prb._PrintUserParams, 1, False)
                    End If
                ' Range printing runs on a background task through PrintDoc, so this returns at
                ' once.
                Case "__polyreport__printrange"
                    PrintDoc(True)
                Case "__polyreport__printselection"
                    ' Shows the WebView2 print dialog, then calls Trace with the report's TRACE
                    ' value, or an empty string.
                    If IsNewReport Then
                        Wb.CoreWebView2.ShowPrintUI()
                        Trace(General.Isnull(DrParam("TRACE"), ""), "")
                    Else
                        Prb.Print("", True, False)
                    End If
                Case "__polyreport__modifydocument"
                    ' Only the "dbo" user may toggle Prb between design and viewing; other users
                    ' get a warning.
                    If Pold.Username = "dbo" Then
                        Prb.Create = Not Prb.Create
                    Else
                        PolyMessage(Appli.App.Traduction("Cette Action n'est accessible qu'en Administrateur"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    End If
                Case "__polyreport__parameter"
                    SetPrintParameter()
                ' Clears the printer settings that SetPrintParameter stores under the same
                ' Id-ActionNumber key.
                Case "__polyreport__delparam"
                    Appli.App.SetConfigElement(PDF.GetStringIdPrint(Id & "-" & ActionNumber.ToString), "")
                Case "__polyreport__lastpage"
                    Prb.LastPage()
                Case "__polyreport__firstpage"
                    Prb.FirstPage()
                Case "__polyreport__nextpage"
                    Prb.TS_NextPage_Click(Nothing, Nothing)
                Case "__polyreport__previouspage"
                    Prb.TS_PreviousPage_Click(Nothing, Nothing)
                Case "__polyreport__pagenumber"
                    Prb.TS_PageNumber_Click()

                Case "__polyreport__exportpdf", "__polyreport__exportxls", "__polyreport__exportdoc", "__polyreport__exporthtm"
                    ExportTo(Action.ToLower)
                Case "__polyreport__send"
                    If IsNewReport Then
                        SendMail()
                    Else
                        Prb.SendMail()
                    End If
                Case "__polyreport__addmail"
                    If IsNewReport Then
                        AddMail(General.Isnull(DrParam("TRACE_ENVOI"), ""))
                    Else
                        Prb.AddMail(General.Isnull(Prb._DrParam("TRACE_ENVOI"), ""))
                    End If
                ' Saves the current zoom before the web view is closed, then re-runs the action so
                ' the report is rebuilt.
                Case "__polyreport__refresh"
                    If Wb IsNot Nothing Then
                        Appli.App.SetConfigElement("WebView2_ZoomFactor", Wb.ZoomFactor)
                    End If
                    CloseWb(Wb)
                    Pols.Action(XmlAction, MenuOrigin)

                Case "__print__parameter"
                    SetPrintParameter()
                Case "__print__delparam"
                    Appli.App.SetConfigElement(PDF.GetStringIdPrint(Id & "-" & ActionNumber.ToString), "")
                ' Flips the PolyReport_IndependantWindow setting. When turning it off, the action
                ' is re-run before the separate window is disposed and cleared. When turning it
                ' on, the current preview is closed first and the action is then re-run.
                Case "__polyreport__detach"
                    If CStr(General.Isnull(GlobalFunctions.Pold.GetConfig("PolyReport_IndependantWindow"), "")).ToLower = "true" Then
                        GlobalFunctions.Pold.SetConfig("PolyReport_IndependantWindow", "false")
                        GlobalFunctions.Pols.Action(XmlAction, MenuOrigin)
                        GlobalFunctions.Pols.BfPolyReport.Dispose()
                        GlobalFunctions.Pols.BfPolyReport = Nothing
                    Else
                        GlobalFunctions.Pold.SetConfig("PolyReport_IndependantWindow", "true")
                        Btn_ClosePreview.PerformClick()
                        GlobalFunctions.Pols.Action(XmlAction, MenuOrigin)
                    End If

                ' Puts the report file on the clipboard as a file-drop list, so it pastes as a
                ' file rather than as text.
                Case "__polyreport__copy"
                    Dim filePaths As New StringCollection From {
                    FileName
                }
                    My.Computer.Clipboard.SetFileDropList(filePaths)
                    GlobalFunctions.StInfos.Text = Appli.App.Traduction("Le fichier a été copié dans votre presse-papier.")
                Case Else

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Fire-and-forget: Prb.Print runs on a thread-pool task that is not awaited, so exceptions
    ''' raised inside it do not reach the menu handler.
    ''' </summary>
    Private Sub PrintDoc(ByVal Range As Boolean)
        Task.Run(Sub()
                     Prb.Print(DrParam, PrintUserParams, 1, Range)
                 End Sub)
    End Sub

    ''' <summary>
    ''' Loads the saved settings for key Id-ActionNumber into a print dialog. On OK it serializes
    ''' them to Base64, stores them under PDF.GetStringIdPrint of that key and refreshes the title.
    ''' Cancel leaves the stored value unchanged, and save errors are reported in a message.
    ''' </summary>
    Public Sub SetPrintParameter()
        Dim currIdPrint As String = Id + "-" + ActionNumber.ToString
        Dim pdlg As New PrintDialog With {
                .PrinterSettings = PrinterSettingsSerializer.GetMyPrinterSettings(currIdPrint)
            }

        If pdlg.ShowDialog = DialogResult.OK Then
            Try
                Dim sSaveString As String = PrinterSettingsSerializer.ToBase64(PrinterSettingsSerializer.Capture(pdlg.PrinterSettings))
                Appli.App.SetConfigElement(PDF.GetStringIdPrint(currIdPrint), sSaveString)

                SetTitle()
            Catch ex As Exception
                PolyMessage(String.Format("Erreur lors de la sauvegarde des paramètres: {0}", ex.Message), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Prints the report to a PDF file through Prb, then asks the user through the ExportTo form
    ''' what to do with it; any exception is shown as a message.
    ''' </summary>
    Private Sub ExportTo(ByVal Action As String)
        If Prb IsNot Nothing Then
            Dim Ext As String = "pdf"
            Dim Typ As String = "Document PDF"
            ' The name comes from PDFNAME, or "export.pdf" when that is null, passed through
            ' Prb.GetFilename.
            Dim fi As String = Prb.GetFilename(General.Isnull(Prb._DrParam("PDFNAME"), "export.pdf"))
            ' Swaps the last three characters for the extension; this assumes a three-letter
            ' extension, so "rapport.xls" becomes "rapport.pdf".
            fi = fi.Substring(0, fi.Length - 3) & Ext
            KillFile(fi)

            Try
                Dim StartTime As DateTime = DateTime.Now
                Prb.Print(fi, False, True)
                ' Reports the elapsed generation time, measured from StartTime, in the status bar.
                GlobalFunctions.StInfos.Text = "Export généré en " & General.GetDifTimeSecond(StartTime, Now).ToString
                Dim FrmExport As New ExportTo
                ' The dialog result picks what happens next: OK copies the file to the clipboard,
                ' Yes opens it, No saves a copy, and Retry opens a mail.
                Select Case FrmExport.ShowDialog
                    Case DialogResult.OK
                        Dim filePaths As New StringCollection From {
                            fi
                        }
                        My.Computer.Clipboard.SetFileDropList(filePaths)
                        PolyMessage(Appli.App.Traduction("Le fichier a été copié dans votre presse-papier."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Case DialogResult.Yes
                        FollowHyperLink(fi)

                    Case DialogResult.No
                        ' Proposes only the file name, the text after the last backslash, and the
                        ' copy overwrites an existing target.
                        Dim fid As New SaveFileDialog() With {
                        .Filter = Typ & "|*." & Ext,
                        .AddExtension = True,
                        .FileName = fi.Substring(fi.LastIndexOf("\") + 1),
                        .DefaultExt = Ext
                        }
                        If fid.ShowDialog = DialogResult.OK Then
                            File.Copy(fi, fid.FileName, True)
                        End If
                        fid.Dispose()
                    Case DialogResult.Retry
                        ' The mail routine takes attachments as an array, so the single export
                        ' goes in a one-element array.
                        Dim fichiers(0) As String
                        fichiers(0) = fi
                        GlobalFunctions.SendMail(GlobalFunctions.Pols.CurrentPol, "", "", Nothing, fichiers, Nothing, False, Nothing, Nothing, "Default", False, False, False, "")
                End Select
                FrmExport.Dispose()
                FrmExport = Nothing
            Catch ex As Exception
                PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows Lbl_NotUsed when PolyReportIsUsedInAction reports that the report is not used.
    ''' </summary>
    Friend Sub PolyReportIsUsed(ByVal ID As String)
        Lbl_NotUsed.Visible = Not PolyReportIsUsedInAction(ID)
    End Sub

    Public Function PolyReportIsUsedInAction(ByVal ID As String) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns True when a key was handled. In WebView2 viewing every key goes to WbKey. Otherwise
    ''' it returns False while the property grid, the font or size boxes, or Pg's editor has focus,
    ''' so typing there is not taken as a report shortcut; all other keys go to Prb.CmdKey.
    ''' </summary>
    Public Function CmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If IsNewReport And Not Create Then
            Return WbKey(keyData)
        Else
            If Prb Is Nothing Then Return False
            If Pg.Focused Then Return False
            If Cb_Font.Focused Then Return False
            If Cb_Size.Focused Then Return False
            ' tous les champs sous Pg
            If (Pg.Txt IsNot Nothing) AndAlso (Pg.Txt.Focused) Then Return False

            Return Prb.CmdKey(msg, keyData)
        End If
    End Function

    ''' <summary>
    ''' The result of WbKey is discarded here, since KeyDown only needs the side effects.
    ''' </summary>
    Private Sub Wb_KeyDown(sender As Object, e As KeyEventArgs)
        WbKey(e.KeyData)
    End Sub

    ''' <summary>
    ''' The keys must match exactly, so Ctrl+Alt+Shift+O matches nothing and returns False. Escape
    ''' closes the preview. F8, for "dbo" only, leaves the independent window if the setting is on,
    ''' then clears the tabs, reloads the data in design mode and sets Create. Ctrl+Alt+Q is
    ''' forwarded to Pols as Alt+Q.
    ''' </summary>
    Private Function WbKey(keyData As System.Windows.Forms.Keys)
        Select Case keyData
            Case Keys.Escape
                Btn_ClosePreview_Click(Nothing, Nothing)
                Return True
            Case Keys.F8
                If Pold.Username <> "dbo" Then Return False
                If General.Isnull(GlobalFunctions.Pold.GetConfig("PolyReport_IndependantWindow"), "").ToString.ToLower = "true" Then
                    GlobalFunctions.Pold.SetConfig("PolyReport_IndependantWindow", "false")
                    GlobalFunctions.Pols.Action(XmlAction, MenuOrigin)
                    GlobalFunctions.Pols.BfPolyReport.Dispose()
                    GlobalFunctions.Pols.BfPolyReport = Nothing
                End If
                Tc.TabPages.Clear()
                Me.LoadData(Me.Id, Me.Filter, True, True, Me.DrParam, Me.PrintUserParams)
                Me.Create = True

                Return True
            Case Keys.Control Or Keys.Alt Or Keys.Q
                GlobalFunctions.Pols.CmdKey(Nothing, Keys.Alt Or Keys.Q)
                Return True
            Case Keys.Control Or Keys.Alt Or Keys.O
                Call TS_OpenPolyReport_Click(Nothing, Nothing)
                Return True
            Case Keys.Control Or Keys.Alt Or Keys.C
                Call Ts_CopyPolyReport_Click(Nothing, Nothing)
                Return True
            Case Keys.Control Or Keys.Alt Or Keys.V
                Call Ts_PastePolyReport_Click(Nothing, Nothing)
                Return True
            Case Keys.Control Or Keys.Alt Or Keys.Insert
                Call TS_NewPolyReport_Click(Nothing, Nothing)
                Return True
            Case Else
                Return False
        End Select

    End Function
    ''' <summary>
    ''' An Alt-press in the report list stores the selected rows in DrsDragDrop and starts a copy
    ''' drag carrying only the marker string, so the drop target reads the rows from DrsDragDrop. No
    ''' drag starts when nothing is selected.
    ''' </summary>
    Private Sub Pgl_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PgPolyreports.MouseDown
        If My.Computer.Keyboard.AltKeyDown Then
            DrsDragDrop = PgPolyreports.SelectedRowsByCell
            If DrsDragDrop IsNot Nothing Then PgPolyreports.DoDragDrop("Sequoia_DrsDragDrop", DragDropEffects.Copy)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the wheel to Prb only when e.X is outside Prb's horizontal span, and in design mode
    ''' only when it is also not right of Pg's left edge. For example, with Prb.Left 200 and Width
    ''' 600, e.X 100 is forwarded unless design mode is on and Pg.Left is below 100.
    ''' </summary>
    Private Sub PolyReportDesign_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        If Prb Is Nothing Then Exit Sub
        If Not (e.X >= Prb.Left And e.X <= Prb.Left + Prb.Width) Then
            If Not (e.X > Pg.Left And Prb.Create) Then
                Prb.PolyReportBuild_MouseWheel(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the builder that was showing at the start, so it is the one disposed at the end even
    ''' if Prb changes during the view switch.
    ''' </summary>
    Private Sub Btn_ClosePreview_Click(sender As Object, e As EventArgs) Handles Btn_ClosePreview.Click
        Dim ClosedPrb As PolyReportBuild = Prb
        If Wb IsNot Nothing Then
            Appli.App.SetConfigElement("WebView2_ZoomFactor", Wb.ZoomFactor)
        End If
        ' When hosted in the main panel, returns to the calling Polymorphe's object if there is
        ' one; otherwise it closes the tab. Outside that panel, only the second panel is hidden.
        If Me.Parent Is Pols.Spc_Double.Panel1 Then
            If Me.CallPolymorphe IsNot Nothing Then ' si on arrive de la page d'impression d'un Polymorphe
                GlobalFunctions.Pols.ViewObjectInPols(GlobalFunctions.Pols.PTab.CurrentPTab.CurrentPol)
                GlobalFunctions.Pols.PTab.CurrentPTab.CurrentObject = Nothing
            Else ' Si on arrive de quelque part sans être passé par un polymorphe
                GlobalFunctions.Pols.PTab.CloseTab(Pols.PTab.CurrentPTab, False)
            End If
        Else
            GlobalFunctions.Pols.ViewOrNotSecondPanel(False)
        End If
        CloseWb(Wb)
        If ClosedPrb IsNot Nothing Then
            ClosedPrb.Dispose()
        End If

    End Sub

End Class
