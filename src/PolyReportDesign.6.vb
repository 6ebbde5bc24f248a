' Handles the report designer's actions: closing report tabs, saving, showing a recovery button,
' printing, and mailing or copying the generated PDF. Closing goes through ClosePrb for each tab,
' and may then restart the calling action for a new report. Printing through PrintWebView2PDF
' first runs SetWebView2PrinterParams to pick a printer, then prints asynchronously.
' PrDoc_PrintPage prints one stored page image at a time, using ImpPageNumber and Images as shared
' state. SendMail and AddMail both end in Trace, which runs an optional SQL statement, refreshes
' the caller's data and then calls CopyPDF; all of these read DrParam, and most stop at once when
' it is Nothing.
Imports SQPZFunctions
Imports SQPZFunctions.General
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Net.Http.Headers

Imports System.Security
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging.ColorPalette
Imports Sequoia_PX_NET.PolyReportBuild
Imports System.Xml
Imports System.Drawing.Text
Imports Microsoft.Web.WebView2.Core

Partial Public Class PolyReportDesign
    Inherits UserControl

    'Par rapport à l'action polyreport


    Public Sub TSCloseAll_Click(sender As Object, e As EventArgs) Handles TSCloseAll.Click
        ' Walks from the last index down, so the indexes still to visit stay valid if ClosePrb
        ' removes a tab; the selected tab is skipped.
        For c As Short = Tc.TabPages.Count - 1 To 0 Step -1
            If Not Tc.TabPages(c) Is Tc.SelectedTab Then ClosePrb(Tc.TabPages(c))
        Next
    End Sub

    ''' <summary>
    ''' Stops after the loop if any ClosePrb returned False or CloseApplication is set; otherwise it
    ''' restores the layout and may reopen the action.
    ''' </summary>
    Public Sub TSClosedAll_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click, TSClosedAll.Click
        Dim AllSaved As Boolean = True
        For c As Short = Tc.TabPages.Count - 1 To 0 Step -1
            If Not ClosePrb(Tc.TabPages(c)) Then AllSaved = False
        Next
        If Not AllSaved Or Me.CloseApplication Then Exit Sub
        Pnl_CreateMode.Visible = False
        Sp.Panel2Collapsed = False
        If StartWithAction Then
            If IsNewReport Then
                Tc.TabPages.Clear()
                Create = False
                ' With no parent control, Color.Empty is passed instead of the parent's background
                ' colour.
                Pols.ActionPolyReport(DrAction, "", XmlAction, ActionNumber, If(Parent Is Nothing, Color.Empty, Parent.BackColor), Me)
                Exit Sub
            Else
                If Prb Is Nothing = False Then
                    Prb.Create = False
                    If Prb.Create Then
                        Pnl_CreateMode.Visible = True
                        Sp.Panel2Collapsed = True
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Rechecks BtnRecup after the save, so its visibility matches the stored row.
    ''' </summary>
    Friend Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Prb.Save()
        BtnRecupActive()
    End Sub

    Private Sub BtnRecupActive()
        Try
            If Prb Is Nothing Then
                BtnRecup.Visible = False
                Exit Sub
            End If
            ' The Bit result drives the button: it is shown only when XML_SAVE is not null. On any
            ' error the button is hidden.
            ' Mono leaves a hidden anchored button where it was when its panel is resized: it is put beside BtnSave.
            BtnRecup.Left = BtnSave.Left - BtnRecup.Width - 4
            ' Single quotes in Prb.Id are doubled inside the SQL literal, e.g. O'X becomes O''X.
            BtnRecup.Visible = Pold.GetDataScalar("SELECT CONVERT(Bit, IIF(XML_SAVE IS NULL, 0, 1)) " &
                                                  " FROM POLYREPORT WHERE ID = '" & Prb.Id.Replace("'", "''") & "'")
        Catch
            BtnRecup.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Each tab change rechecks the button for the report that is now selected.
    ''' </summary>
    Private Sub Tc_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Tc.SelectedIndexChanged
        BtnRecupActive()
    End Sub

    ''' <summary>
    ''' Index of the next image PrDoc_PrintPage draws; Images holds the page images, and printing
    ''' expects at least one image from this index onward.
    ''' </summary>
    Dim ImpPageNumber As Integer
    Dim Images As List(Of Image)

    ''' <summary>
    ''' Printer priority: first the workstation config, then the user's entry in _PrintUserParams,
    ''' then the printer already in _DrParam, then the XML printersetting nodes; a final check falls
    ''' back to the default printer.
    ''' </summary>
    Public Sub SetWebView2PrinterParams(_DrParam As DataRow, _PrintUserParams As String, Doc As XmlDocument, pDoc As CoreWebView2PrintSettings)
        If _DrParam Is Nothing Then Exit Sub
        Dim _Imp As String = General.Isnull(Pold.GetConfig(GetConfigIdPrinterChoice(Me.XmlAction, Me.ActionNumber)), "")
        Dim C As XmlElement
        ' The config value holds the printer name and hex settings on either side of "¥", e.g.
        ' "A¥B" gives IMP "A" and settings decoded from "B".
        If Not _Imp = "" And _Imp.Contains("¥") Then
            'Si une imprimante a été configurée sur le poste utilisateur
            'Alors on la prend en compte
            _DrParam("IMP") = _Imp.Split("¥")(0)
            Try
                ' If the hex conversion fails, PRINTER_SETTINGS keeps its previous value.
                Dim Bytes() As Byte = General.GetBytesFromHexString(_Imp.Split("¥")(1))
                _DrParam.Item("PRINTER_SETTINGS") = Bytes
            Catch
            End Try
        Else
            'Sélection de l'imprimante basée sur le nom de l'utilisateur
            If Not _PrintUserParams = "" Then
                Dim PrintUserTable As DataTable = Appli.TablesDefinition.GetPrintsUser
                ' Fills the table from the parameter string, which is split by two separator
                ' characters.
                LoadDatatableWithStringValue(PrintUserTable, _PrintUserParams, "¦", "¶")
                Dim DrPU() As DataRow = PrintUserTable.Select("UTILISATEUR = '" & Pold.Username.Replace("'", "''") & "'")
                ' Only a single matching user row is used; zero or several matches fall through to
                ' the _DrParam/XML step.
                If DrPU.Length = 1 Then
                    Try
                        If PrinterIsExists(DrPU(0).Item("IMP")) Then
                            _DrParam("IMP") = DrPU(0).Item("IMP")
                            _DrParam("PRINTER_SETTINGS") = DrPU(0).Item("PRINTER_SETTINGS")
                            ' Skips the XML fallback; the existence check at Printmethod still
                            ' runs.
                            GoTo Printmethod
                        End If
                    Catch
                    End Try
                End If
            End If

            'Si l'imprimante n'a pas été choisie alors on va la sélectionner depuis le paramétrage XML servant à identifier l'imprimante par défaut pour cette tache
            If Not IsDBNull(_DrParam.Item("PRINTER_SETTINGS")) And Not General.Isnull(_DrParam.Item("IMP"), "") = "" AndAlso PrinterIsExists(_DrParam.Item("IMP")) Then
            Else
                C = Doc.SelectSingleNode("polyreport/params/printersetting/printername")
                If Not C Is Nothing Then
                    If Not C.InnerXml = "" Then
                        _DrParam.Item("IMP") = C.InnerXml
                    End If
                End If
                C = Doc.SelectSingleNode("polyreport/params/printersetting/printerconfig")
                If Not C Is Nothing Then
                    If Not C.InnerXml = "" Then
                        Try
                            Dim Bytes() As Byte = General.GetBytesFromHexString(C.InnerXml)
                            _DrParam.Item("PRINTER_SETTINGS") = Bytes
                        Catch
                            _DrParam.Item("PRINTER_SETTINGS") = DBNull.Value
                        End Try
                    End If
                End If
            End If
        End If

Printmethod:
        ' A missing or uninstalled printer name is replaced by the default printer, and its
        ' settings are dropped along with it.
        If Not PrinterIsExists(General.Isnull(_DrParam.Item("IMP"), "")) Then
            _DrParam("IMP") = GetDefaultPrinter()
            _DrParam.Item("PRINTER_SETTINGS") = DBNull.Value
        End If
        Try
            ' If the IMP value cannot be assigned as a name, the default printer is used.
            pDoc.PrinterName = _DrParam("IMP")
        Catch ex As Exception
            pDoc.PrinterName = GetDefaultPrinter()
        End Try

        If Not IsDBNull(_DrParam.Item("PRINTER_SETTINGS")) Then
            Try
                Dim tBytes() As Byte = _DrParam.Item("PRINTER_SETTINGS")
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Draws one image per page, stretched to the full page bounds. With 3 images, pages use
    ''' indexes 0, 1 and 2; after the third page the index is 3, so HasMorePages is False.
    ''' </summary>
    Private Sub PrDoc_PrintPage(sender As Object, e As PrintPageEventArgs) Handles Pdoc.PrintPage
        PolyStatusInfos("Impression de la page " & ImpPageNumber.ToString)
        Dim img As Image = Images(ImpPageNumber)
        e.Graphics.DrawImage(img, 0, 0, e.PageBounds.Width, e.PageBounds.Height)
        ImpPageNumber += 1
        e.HasMorePages = ImpPageNumber < Images.Count
    End Sub

    Private Sub Pdoc_EndPrint(sender As Object, e As PrintEventArgs) Handles Pdoc.EndPrint
        PolyStatusInfos("Impression terminée")
    End Sub

    ''' <summary>
    ''' The attachments start with FileName given a .pdf extension, then gain the DOC and ATTACH
    ''' files. Subject and body go through ReplaceAccodance and then CompileFunction, and
    ''' TRACE_ENVOI is used before TRACE.
    ''' </summary>
    Public Sub SendMail()
        If DrParam Is Nothing Then Exit Sub
        Dim aAttachment() As String = New String() {IO.Path.ChangeExtension(FileName, ".pdf")}
        aAttachment = GetFilesAssociatesDocs(CallPolymorphe, aAttachment, DrParam, "DOC")
        aAttachment = GetFilesAssociatesDocs(CallPolymorphe, aAttachment, DrParam, "ATTACH")
        Dim Subject As String = CompileFunction(ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, Isnull(DrParam("SUBJECT"), "")))
        Dim Body As String = CompileFunction(ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, Isnull(DrParam("BODY"), "")))
        SendMail(aAttachment, Isnull(DrParam("EMAIL"), ""), Subject, Body, Isnull(DrParam("MAILFROM"), ""), Isnull(DrParam("DIRECTSEND"), False), Isnull(DrParam("CC"), ""), Isnull(DrParam("CCI"), ""),
         False, Isnull(DrParam("TRACE_ENVOI"), Isnull(DrParam("TRACE"), "")), CBool(Isnull(DrParam("ACCUSE_RECEPTION_MAIL"), False)), CBool(Isnull(DrParam("ACCUSE_LECTURE_MAIL"), False)),
         Isnull(DrParam("IMPORTANCE_MAIL"), ""))
    End Sub
    ''' <summary>
    ''' Attachments needs at least one entry; the first is replaced by GetFilename's result, and
    ''' that name is then passed to Trace.
    ''' </summary>
    Public Sub SendMail(Attachments() As String, MailTo As String, Subject As String, Body As String, MailFrom As String, DirectSend As Boolean,
                        CC As String, CCI As String,
                        TextBrut As Boolean, SQLTrace As String,
                        Optional OriginatorDeliveryReportRequested As Boolean = False, Optional ReadReceiptRequested As Boolean = False, Optional Importance As String = "")
        Dim NewFileName As String = GetFilename(Attachments(0))
        Attachments(0) = NewFileName
        GlobalFunctions.SendMail(CallPolymorphe, MailTo, Subject, Body, Attachments, MailFrom, DirectSend, CC, CCI, "Default", TextBrut, OriginatorDeliveryReportRequested, ReadReceiptRequested, Importance)
        Trace(SQLTrace, NewFileName)
    End Sub
    ''' <summary>
    ''' Queues the PDF with GlobalFunctions.AddMail instead of sending it, then runs the same trace
    ''' and copy steps.
    ''' </summary>
    Public Sub AddMail(SQLTrace As String)
        If DrParam Is Nothing Then Exit Sub
        Dim NewFileName As String = GetFilename(IO.Path.ChangeExtension(FileName, ".pdf"))
        GlobalFunctions.AddMail(New String() {NewFileName})
        Trace(SQLTrace, NewFileName)
    End Sub
    ''' <summary>
    ''' An empty SQL skips both the query and the refresh, but CopyPDF still runs. In grid mode each
    ''' selected row is refreshed before the current data; otherwise only the current row is
    ''' refreshed.
    ''' </summary>
    Friend Sub Trace(SQL As String, Filename As String)
        If SQL <> "" Then
            If Not CallPolymorphe Is Nothing Then SQL = ReplaceAccodance(CallPolymorphe, CallPolymorphe?.CurrentDr, SQL)
            Pold.ExecuteQuery(SQL)
            If Not CallPolymorphe Is Nothing Then
                If CallPolymorphe.CurrentPolyGrid.IsGrid Then
                    For Each Drr As DataRow In CallPolymorphe.CurrentPolyGrid.SelectedRowsByCell
                        CallPolymorphe.RefreshData(Drr)
                    Next
                    CallPolymorphe.RefreshCurrentData(CallPolymorphe)
                Else
                    CallPolymorphe.RefreshData(CallPolymorphe.CurrentDr)
                End If
                CallPolymorphe.CurrentPolyGrid.Refresh()
            End If
        End If
        CopyPDF(Filename)
    End Sub
    ''' <summary>
    ''' COPY_PDF is resolved as a template; the folder is the text before the last backslash, e.g.
    ''' C:\Out\Sub\a.pdf gives C:\Out\Sub, and it is created if missing. A path with no backslash
    ''' makes Substring throw, which ends in the status message. An existing target file is
    ''' overwritten.
    ''' </summary>
    Private Sub CopyPDF(ByVal FileName As String)
        If DrParam Is Nothing Then Exit Sub
        Dim CopyPdfTo As String = Isnull(DrParam("COPY_PDF"), "")
        If Not CopyPdfTo = "" Then
            Try
                CopyPdfTo = ReplaceAccodanceAndExecuteSQL(CallPolymorphe, CallPolymorphe?.CurrentDr, CopyPdfTo)
                Dim Directory As String = CopyPdfTo.Substring(0, CopyPdfTo.LastIndexOf("\"))
                If Not System.IO.Directory.Exists(Directory) Then
                    System.IO.Directory.CreateDirectory(Directory)
                End If
                System.IO.File.Copy(FileName, CopyPdfTo, True)
            Catch ex As Exception
                PolyStatusInfos("Erreur de copie du PDF vers " & CopyPdfTo & vbCrLf & ex.Message)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Passes Wb to CloseWb when this control is disposed.
    ''' </summary>
    Private Sub PolyReportDesign_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        CloseWb(Wb)
    End Sub

    ''' <summary>
    ''' Returns the selected tab's third control only when that tab holds exactly three controls;
    ''' otherwise it returns Nothing.
    ''' </summary>
    Public Property Prb As PolyReportBuild
        Get
            If Tc.SelectedTab Is Nothing Then Return Nothing
            If Tc.SelectedTab.Controls.Count = 3 Then
                Return Tc.SelectedTab.Controls(2)
            Else
                Return Nothing
            End If
        End Get
        Set(value As PolyReportBuild)
            Dim NoCurrentPrb As PolyReportBuild = Tc.SelectedTab.Controls(0)
        End Set
    End Property


    ''' <summary>
    ''' As an Async Sub it cannot be awaited, so all outcomes are reported through PolyStatusInfos.
    ''' ScaleFactor is set before the printer parameters are applied, and a failed status is
    ''' reported by its name.
    ''' </summary>
    Private Async Sub PrintWebView2PDF()
        Try
            Dim PrintSettings As Microsoft.Web.WebView2.Core.CoreWebView2PrintSettings = Wb.CoreWebView2.Environment.CreatePrintSettings()
            PrintSettings.ScaleFactor = 2
            SetWebView2PrinterParams(DrParam, PrintUserParams, XmlDoc, PrintSettings)

            Dim Status As CoreWebView2PrintStatus = Await Wb.CoreWebView2.PrintAsync(PrintSettings)
            If Status <> CoreWebView2PrintStatus.Succeeded Then
                PolyStatusInfos("Une erreur s'est produite lors de l'impression : " & Status.ToString)
            End If
        Catch ex As Exception
            ' Gérer les erreurs lors de l'impression, si nécessaire
            PolyStatusInfos("Une erreur s'est produite lors de l'impression : " & ex.Message)
        End Try
    End Sub

End Class
