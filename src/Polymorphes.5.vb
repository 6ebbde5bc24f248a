' Runs report actions and finds report files for the Polymorphe user control. LoadPolyReport reads
' a report definition row and branches on the report mode: preview builds a PolyReportDesign and
' shows it in a shared independent window or in a panel, while print, mail and PDF export each
' build a PolyReportBuild from the same ID, FILTER and action. Previews reuse the BfPolyReport
' window across calls and set NoData and ShowPolyWaitMsg. IsProgramInstalled searches registry
' uninstall entries by display name, and GetFileName picks a report path from the configured
' directory or a per-database client folder.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.IO
Imports System.Runtime.InteropServices

Imports System.Xml
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms

Imports System.Data

Imports SQPZFunctions



Partial Public Class Polymorphes
    Inherits System.Windows.Forms.UserControl

    ' Accès au menu spécifique du Polymorphe

    Private CurrentUser As String
    Private CurrentUserPassword As String


#Region "Etats"

    ''' <summary>
    ''' Drp must have an ID column, and the columns read after that depend on Ppm, for example COPY
    ''' for print or EMAIL for mail.
    ''' </summary>
    Public Sub LoadPolyReport(Drp As DataRow, NewTab As Boolean, Create As Boolean, Ppm As PolyReportMode, SecondPanel As Boolean, PrintUserParams As String, MenuOrigin As String, XmlAction As XmlElement, ActionNumber As Short, ColorTab As Color)
        ' A null ID shows a warning and returns before any mode is handled.
        If IsDBNull(Drp("ID")) Then
            PolyMessage("Auncun etat a été défini dans votre action", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If


        Select Case Ppm
            Case PolyReportMode.Preview

                Dim PrR As New PolyReportDesign(XmlAction, ActionNumber)
                PrR.StartWithAction = True
                'If it is preview from CPMnu and not GMnu, Then pass Pols.CurrentPol (Polymorphe's form), else nothing.
                PrR.MenuOrigin = MenuOrigin
                PrR.CallPolymorphe = If(MenuOrigin = "CPMnu", Pols.CurrentPol, Nothing)

                PrR.IsNewReport = IsNewReport

                ' A null FILTER is passed as an empty string, and a False result means the report
                ' has no data, which leads to the Else branch.
                If PrR.LoadData(CStr(Drp("ID")), CStr(General.Isnull(Drp("FILTER"), "")), NewTab, Create, Drp, PrintUserParams) Then
                    ' The previous CurrentPol is stored in OldPol before the preview is shown.
                    OldPol = CurrentPol
                    PolyStatusAlert("")
                    ' si on a choisi l'affichage en fenetre indépendante
                    If Pold.GetConfig("PolyReport_IndependantWindow") = "true" Then
                        ' si fenetre indépendante non lancée
                        If BfPolyReport Is Nothing Then
                            ' The window is created only once; later previews replace its PrPRev
                            ' instead of opening another window.
                            BfPolyReport = New BaseFormPolyReport(Pols, PrR, False)
                        Else
                            ' si il y a une fenetre indépendante déjà chargée
                            BfPolyReport.PrPRev = PrR
                        End If
                        BfPolyReport.TopMost = True

                        BfPolyReport.Show()
                    Else
                        ' In panel mode the report ID is passed along with the panel choice and
                        ' tab color.
                        AddInSPPanel(PrR, SecondPanel, CStr(Drp("ID")), ColorTab)
                        PrR.Visible = True
                        PrR.Focus()
                    End If

                    ' Zoom is applied only to existing reports, and Prb may be Nothing, hence the
                    ' null-conditional call.
                    If IsNewReport = False Then
                        PrR.Prb?.Zoomx(PrR.Prb.Zoom2)
                        If PrR.Prb IsNot Nothing Then PrR.Prb.Focus()
                    End If


                Else
                    NoData = True
                    PolyStatusAlert("Votre état ne comporte pas de données.")
                End If
                ' The wait message is cleared whether or not data was found.
                ShowPolyWaitMsg = False

            Case PolyReportMode.Print
                ' Defaults are one copy, not assembled, and they are kept when COPY is empty.
                Dim NumberOfCopies As Short = 1, AssCopies As Boolean = False
                Dim PrBd As New PolyReportBuild(Nothing, CStr(Drp("ID")), Pols.CurrentPol, CStr(General.Isnull(Drp("FILTER"), "")), False, Drp, Nothing, XmlAction, ActionNumber)
                If General.Isnull(Drp("COPY"), "") <> "" Then
                    Try
                        ' COPY holds an expression that is evaluated at run time; if evaluation or
                        ' the conversion to Short fails, the count stays 1, so an expression
                        ' giving "3" prints three copies.
                        NumberOfCopies = CShort(CompileFunction(CStr(Drp("COPY"))))
                    Catch
                    End Try
                    ' ASSCOPY is read only when COPY is set.
                    AssCopies = CBool(General.Isnull(Drp("ASSCOPY"), False))
                End If
                PrBd.Print(Drp, PrintUserParams, NumberOfCopies, AssCopies)
                PrBd.Dispose()


            Case PolyReportMode.SendMail
                Dim PrBd As New PolyReportBuild(Nothing, CStr(Drp("ID")), Pols.CurrentPol, CStr(General.Isnull(Drp("FILTER"), "")), False, Drp, Nothing, XmlAction, ActionNumber)

                ' The exported PDF always comes first in the attachment list, named "export.pdf"
                ' when PDFNAME is null.
                Dim Files As New List(Of String) From {CStr(General.Isnull(Drp("PDFNAME"), "export.pdf"))}
                If General.Isnull(Drp("DOC"), "") <> "" Then
                    Dim Dir As String
                    ' DOC holds one entry per line, and CRLF and CR are changed to LF first so
                    ' every line ending splits the same way.
                    For Each file As String In Drp("DOC").ToString.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf)

                        If file.Contains("*"c) Then
                            ' contient un filtre 
                            Dir = file.Substring(0, file.LastIndexOf("\"))
                            ' A wildcard entry whose directory does not exist adds no files and
                            ' raises no error.
                            If Directory.Exists(Dir) Then
                                For Each s As String In Directory.GetFiles(Dir, file.Substring(file.LastIndexOf("\") + 1))
                                    Files.Add(s)
                                Next
                            End If
                        Else
                            ' contient un fichier unique
                            Files.Add(file)
                        End If
                    Next
                End If

                ' Every mail field falls back to an empty string or False when its column is null.
                PrBd.SendMail(Files.ToArray, CStr(General.Isnull(Drp("EMAIL"), "")), CStr(General.Isnull(Drp("SUBJECT"), "")), CStr(General.Isnull(Drp("BODY"), "")), CStr(General.Isnull(Drp("MAILFROM"), "")), CBool(General.Isnull(Drp("DIRECTSEND"), False)), CStr(General.Isnull(Drp("CC"), "")), CStr(General.Isnull(Drp("CCI"), "")), False, CStr(General.Isnull(Drp("TRACE"), "")), CBool(General.Isnull(Drp("ACCUSE_RECEPTION_MAIL"), False)), CBool(General.Isnull(Drp("ACCUSE_LECTURE_MAIL"), False)), CStr(General.Isnull(Drp("IMPORTANCE_MAIL"), "")))

                PrBd.Dispose()

            Case PolyReportMode.ExportPDF
                Dim PrBd As New PolyReportBuild(Nothing, CStr(Drp("ID")), Pols.CurrentPol, CStr(General.Isnull(Drp("FILTER"), "")), False, Drp, Nothing, XmlAction, ActionNumber)

                ' PDFNAME goes through ReplaceAccodanceAndExecuteSQL with the current Polymorphe
                ' and row, so it can depend on the record, and it defaults to Temp\Export.PDF
                ' under the startup path.
                Dim Export As String = ReplaceAccodanceAndExecuteSQL(CurrentPol, CurrentDatarow, CStr(General.Isnull(Drp("PDFNAME"), Application.StartupPath & "\Temp\Export.PDF")), False, False, Nothing, Nothing, False, True)
                ' A bare name such as "Invoice" becomes StartupPath\Temp\Invoice, and FTP targets
                ' are left unchanged.
                If Not Export.Contains("\") And Not Export.Contains(IO.Path.DirectorySeparatorChar) And Not Export.ToLower.StartsWith("ftp://") Then Export = Application.StartupPath & "\Temp\" & Export
                ' The extension check ignores case, so "Invoice" ends up as Invoice.PDF while
                ' "a.pdf" stays as it is.
                If Not Export.ToLower.EndsWith(".pdf") And Not Export.ToLower.StartsWith("ftp://") Then Export &= ".PDF"
                PrBd.Print(Export, False, True)

        End Select


    End Sub
    ''' <summary>
    ''' Searches the WOW6432Node uninstall key of HKLM first and then HKCU, matching any part of
    ''' DisplayName without regard to case, so "viewer" matches "PDF Viewer 2".
    ''' </summary>
    Public Shared Function IsProgramInstalled(programName As String) As Boolean
        Dim UninstallPath As String = "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
        Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(UninstallPath)
        If key IsNot Nothing Then
            Dim DName As String
            For Each subkeyName As String In key.GetSubKeyNames()
                ' Subkeys without a string DisplayName give Nothing and are skipped.
                DName = TryCast(key.OpenSubKey(subkeyName).GetValue("DisplayName"), String)
                If DName IsNot Nothing AndAlso DName.IndexOf(programName, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Return True
                End If
            Next

        End If
        ' This is reached only when no HKLM entry matched or the key was missing.
        UninstallPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        key = Registry.CurrentUser.OpenSubKey(UninstallPath)
        If key IsNot Nothing Then
            Dim DName As String
            For Each subkeyName As String In key.GetSubKeyNames()
                DName = TryCast(key.OpenSubKey(subkeyName).GetValue("DisplayName"), String)
                If DName IsNot Nothing AndAlso DName.IndexOf(programName, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    Return True
                End If
            Next

        End If
        Return False
    End Function

#End Region

#Region "Fichiers"
    ' Recherche de fichier dans un répertoire connu ou un des réponsoires clients spéciaux
    Private Function GetFileName(FileName As String) As String
        ' The configured report directory is tried first and is returned only if the file exists
        ' there.
        Dim S As String = Pold.GetParameter("Répertoire Etats", "") & "\" & FileName
        If File.Exists(S) Then Return S
        ' If the client folder for the current database exists, its path is returned without
        ' checking that the file is in it.
        If Directory.Exists("C:\Clients SEQUOIA PX\" & Pold.Database & "\Etats") Then
            Return "C:\Clients SEQUOIA PX\" & Pold.Database & "\Etats\" & FileName
        End If
        ' When neither place applies, the configured path is returned even though no file exists
        ' there.
        Return S
    End Function

#End Region

End Class
