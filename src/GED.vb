' Shows the files and subfolders stored on disk for the record currently selected in Pols, as rows
' of the Dt table, and handles opening, copying, pasting, drag and drop, renaming, deleting and
' folder creation. LoadData finds the record's root folder through GetPathGEDAndCreateDirectory
' and stores it in DirGED. AddFiles then lists one folder, DirActive, at a time. Two marker values
' in NOM_COMPLET stand in for folder rows: "..." for the parent link and "opendir..." for a
' subfolder. Every file operation ends by calling Pg_GedRefresh, which rebuilds the listing of
' DirActive and keeps the current cell.
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports SQPZFunctions
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Logging

Public Class GED

    ''' <summary>
    ''' Rows are built here by ScrutDir and AddFiles. Files hold their full path in NOM_COMPLET, and
    ''' folder rows hold one of the two marker strings instead.
    ''' </summary>
    Public Dt As DataTable
    Public Dto As DataTable
    ''' <summary>
    ''' Root folder for the record loaded by LoadData. When AddFiles lists this folder, it adds no
    ''' "..." row, so the user cannot navigate above it.
    ''' </summary>
    Private DirGED As String
    ''' <summary>
    ''' Folder currently listed. Paste, create, rename, delete-folder and refresh all build their
    ''' paths from it.
    ''' </summary>
    Private DirActive As String
    ''' <summary>
    ''' Record last loaded. LoadData compares against it to skip reloading when the selection has
    ''' not changed.
    ''' </summary>
    Private ActiveDr As DataRow
    ''' <summary>
    ''' While True, LoadData returns at once and the listing stays as it is.
    ''' </summary>
    Public StopRefresh As Boolean
    Public DontViewElNavigator As Boolean

    Public Sub New()
        Dt = Appli.TablesDefinition.GetGED
        Dto = Appli.TablesDefinition.GetGED

        StopRefresh = False
        DontViewElNavigator = False

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Pg.GED = True
        Pg.NotInsertedRow = True
        Pg.NotDeletedRow = True
        Pg.SelectionMode = PolyGridSelectionMode.RowSelect
        Pg.Id = "Ged"
        ' The parameter is read as text with default "false" and converted with CBool. Any stored
        ' text must therefore be a valid Boolean string.
        DontViewElNavigator = CBool(GlobalFunctions.Pold.GetParameter("GED:Ne pas afficher ElNavigator", "false"))
        Pg.LoadData(Appli.App.Xelt("xGed"), Dt, True, True, False)
    End Sub


    ''' <summary>
    ''' Passing WithRefresh = True forgets the last record, so the same record is reloaded instead
    ''' of being skipped.
    ''' </summary>
    Public Sub LoadData(WithRefresh As Boolean)
        If StopRefresh Then Exit Sub

        If WithRefresh Then ActiveDr = Nothing
        ' When there is no current record, the listing is emptied rather than left showing another
        ' record's files.
        If Pols Is Nothing Then
            Dt.Rows.Clear()
            Refresh()
            Exit Sub
        End If
        If Pols.CurrentPol Is Nothing Then
            Dt.Rows.Clear()
            Refresh()
            Exit Sub
        End If
        If Pols.CurrentDatarow Is Nothing Then
            Dt.Rows.Clear()
            Refresh()
            Exit Sub
        End If
        ' Skips the reload when the record is unchanged, deleted or detached, or when its main
        ' table name starts with SYS or POLY in any letter case.
        If ActiveDr Is Pols.CurrentDatarow _
                OrElse Pols.CurrentDatarow.RowState = DataRowState.Deleted _
                OrElse Pols.CurrentDatarow.RowState = DataRowState.Detached _
                OrElse Pols.CurrentPol.TableMain.ToUpper.StartsWith("SYS") _
                OrElse Pols.CurrentPol.TableMain.ToUpper.StartsWith("POLY") Then
            Exit Sub
        End If
        ActiveDr = Pols.CurrentDatarow
        Dt.Rows.Clear()
        DirGED = GetPathGEDAndCreateDirectory(Pols.CurrentPolyGrid, True)
        AddFiles(DirGED, 0)


        AddHandler Pg.Cmnu_GED.Opening, AddressOf Cmnu_GED_Opening
        ' Only ET_GLOBAL and LG_GLOBALE records fill Pn. The key column is ID for ET_GLOBAL and
        ' ID_ET for LG_GLOBALE, and the value must be a Guid. Panel2 is shown only when Pn has
        ' more than one row.
        If New String() {"ET_GLOBAL", "LG_GLOBALE"}.Contains(Pols.CurrentPol.TableMain) And Not DontViewElNavigator Then
            Pn.LoadData(CType(Pols.CurrentDatarow(If(Pols.CurrentPol.TableMain = "ET_GLOBAL", "ID", "ID_ET")), Guid))
            Sp.Panel2Collapsed = Not Pn.RowCount > 1
        Else
            Sp.Panel2Collapsed = True
        End If

        Pg.Refresh()
    End Sub


    ''' <summary>
    ''' Rebuilds Dt for one folder: a "..." row first when below the root, then files from ScrutDir,
    ''' then one "opendir..." row per subfolder. Every caller passes Indent 0, so names get no
    ''' leading spaces.
    ''' </summary>
    Private Sub AddFiles(Dir As String, Indent As Short)
        Dim Dr As DataRow
        Dt.Rows.Clear()
        DirActive = Dir
        ' Only the last path segment goes in the title. For example, "C:\GED\Client" shows
        ' "Client".
        Me.Text = "GED Séquoia PX.NET : " & Dir.Substring(Dir.LastIndexOf("\") + 1)
        If Not Directory.Exists(Dir) Then
            Pg.Refresh()
            Exit Sub
        End If
        If DirActive <> DirGED Then
            Dr = Dt.NewRow
            Dr("NOM_COMPLET") = "..."
            Dr("NOM") = "..."
            Dr("__ForeColor__NOM") = "Gray"
            Dr("__Font__NOM") = "Arial,12,Underline"
            Dr("__ReadOnly__All") = True
            Dt.Rows.Add(Dr)
        End If
        ScrutDir(Dir, Indent, Dt)

        For Each SubDir As String In Directory.GetDirectories(Dir)
            Dr = Dt.NewRow
            Dr("NOM_COMPLET") = "opendir..."
            ' For folder rows, NOM holds the bare folder name. Navigation, rename and delete
            ' append this name to DirActive, so it must stay unpadded when Indent is 0.
            Dr("NOM") = New String(" "c, Indent * 5) + IO.Path.GetFileName(SubDir)
            Dr("__ForeColor__NOM") = "Gray"
            Dr("__Font__NOM") = "Arial,12,Underline"
            Dr("ICONE") = GetBytesFromImage(My.Resources.Open)
            ' If counting files fails, for example on an unreadable folder, the size column is
            ' left empty and the row is still added.
            Try
                Dr("TAILLE") = GetNbFiles(SubDir)
                Dr("__Format__TAILLE") = "0 'Fic'"
            Catch
            End Try
            Dt.Rows.Add(Dr)
        Next
        If Pg.CurrentDt.Rows.Count > 0 Then
            Pg.CurrentCell = GetCellByRowColum(Pg, 0, 0)
        End If
    End Sub


    ''' <summary>
    ''' Counts files recursively through all subfolders. A folder with 2 files and one subfolder
    ''' holding 3 files gives 5.
    ''' </summary>
    Private Function GetNbFiles(Dir As String) As Integer
        GetNbFiles = Directory.GetFiles(Dir).Length
        For Each SubDir As String In Directory.GetDirectories(Dir)
            GetNbFiles += GetNbFiles(SubDir)
        Next
    End Function

    ''' <summary>
    ''' Known extensions map to built-in images. Any other file gets the icon Windows associates
    ''' with it, scaled to 24x24. Fully transparent pixels are repainted with CellDefaultBackColor.
    ''' If extraction fails, b stays Nothing, and if the conversion throws, the function returns
    ''' Nothing.
    ''' </summary>
    Private Function GetIcon(File As String) As Byte()
        Dim b As Bitmap
        Dim Extension As String
        Dim Color As Color
        Dim x As Short
        Dim Y As Integer

        Try
            ' With no dot in the name, LastIndexOf returns -1, so the whole name is taken as the
            ' extension.
            Extension = File.Substring(File.LastIndexOf(".") + 1)
            b = Nothing
            Select Case Extension.ToLower
                Case "pdf"
                    b = My.Resources.PDF
                Case "xls", "xlsx", "csv"
                    b = My.Resources.Excel
                Case "doc", "docx"
                    b = My.Resources.Word
                Case "txt"
                    b = My.Resources.Text
                Case "bmp", "jpg", "jpeg", "png", "tiff", "tif"
                    b = My.Resources.Icone_image
                Case "msg"
                    b = My.Resources.icon_mail
                Case Else
                    Try
                        b = Icon.ExtractAssociatedIcon(File).ToBitmap
                        b = GetThumbnailImageAbort(b, 24, 24)
                        Color = System.Drawing.Color.FromArgb(0, 0, 0, 0)
                        For x = 0 To 23
                            For Y = 0 To 23
                                If b.GetPixel(x, Y) = Color Then b.SetPixel(x, Y, CellDefaultBackColor)
                            Next
                        Next
                    Catch
                    End Try
            End Select

            Return GetBytesFromImage(b)
        Catch
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Adds one row per file in Dir to Dtx. Names starting with "~" are skipped.
    ''' </summary>
    Private Sub ScrutDir(Dir As String, Indent As Short, Dtx As DataTable)
        Dim fi As FileInfo
        Dim Dr As DataRow

        For Each File As String In Directory.GetFiles(Dir, "*.*")
            fi = New FileInfo(File)
            If Not fi.Name.StartsWith("~") Then
                Dr = Dtx.NewRow
                Dr("NOM_COMPLET") = fi.FullName
                ' Splits at the last dot. "rapport.v2.pdf" gives NOM "rapport.v2" and EXTENSION
                ' "pdf". A name whose only dot is first, such as ".config", has IndexOf 0, so it
                ' is kept whole with an empty extension.
                If fi.Name.IndexOf(".") > 0 Then
                    Dr("NOM") = New String(" "c, Indent * 5) + fi.Name.Substring(0, fi.Name.LastIndexOf("."))
                    Dr("EXTENSION") = fi.Name.Substring(fi.Name.LastIndexOf(".") + 1)
                Else
                    Dr("NOM") = New String(" "c, Indent * 5) + fi.Name
                    Dr("EXTENSION") = ""
                End If
                Dr("DATE_CREATION") = fi.CreationTime
                Dr("DATE_MODIFICATION") = fi.LastWriteTime
                ' Size is stored in thousands of bytes, so 2500 bytes become 2.5. The format then
                ' displays it with no decimals and the suffix Ko.
                Dr("TAILLE") = fi.Length / 1000
                Dr("__Format__TAILLE") = "0 'Ko'"
                Dr("ICONE") = GetIcon(File)
                Dtx.Rows.Add(Dr)

            End If
        Next

    End Sub


    Private Sub GED_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Saves the splitter position so GED_Load can restore it next time.
        Appli.App.SetConfigElement("Ged_SplitterDistance", CStr(Sp.SplitterDistance))
        _GED = Nothing
    End Sub

    ''' <summary>
    ''' The marker value decides the action. "..." moves up one level by cutting at the last
    ''' backslash, so "C:\GED\A\B" becomes "C:\GED\A". "opendir..." moves into DirActive plus the
    ''' row's NOM. Any other row opens its file.
    ''' </summary>
    Private Sub Pg_GedFollowHyperLink() Handles Pg.GedFollowHyperLink
        Select Case Pg.CurrentDr("NOM_COMPLET")
            Case "..."
                AddFiles(DirActive.Substring(0, DirActive.LastIndexOf("\")), 0)
            Case "opendir..."
                AddFiles(DirActive + "\" + Pg.CurrentDr("NOM"), 0)
            Case Else
                FollowHyperLink(CStr(Pg.CurrentDr("NOM_COMPLET")))
        End Select
    End Sub

    ''' <summary>
    ''' Starts with every action disabled except Paste, which depends on the clipboard holding a
    ''' file list. Actions are then re-enabled by row kind. The "..." row gets nothing more, folder
    ''' rows get rename and delete, and file rows get all four.
    ''' </summary>
    Private Sub Cmnu_GED_Opening(sender As Object, e As CancelEventArgs)
        Pg.TsGED_Copy.Enabled = False
        Pg.TsGED_Delete.Enabled = False
        Pg.TSGed_Rename.Enabled = False

        Pg.TsGED_Paste.Enabled = My.Computer.Clipboard.ContainsFileDropList

        If Pg.CurrentDr Is Nothing Then Exit Sub
        If Pg.CurrentDr.RowState = DataRowState.Deleted _
            Or Pg.CurrentDr.RowState = DataRowState.Detached Then
            Exit Sub
        End If

        Select Case Pg.CurrentDr("NOM_COMPLET")
            Case "..."
            Case "opendir..."
                Pg.TSGed_Rename.Enabled = True
                Pg.TsGED_Delete.Enabled = True
            Case Else
                Pg.TsGED_Copy.Enabled = True
                Pg.TsGED_Delete.Enabled = True
                Pg.TsGED_Paste.Enabled = True
                Pg.TSGed_Rename.Enabled = True

        End Select
    End Sub

    ''' <summary>
    ''' Asks once for all selected rows, then deletes each one on its own. "..." rows are skipped,
    ''' folder rows are removed with all their contents, and file rows are deleted by full path. An
    ''' error on one row is shown and the loop continues with the next. The listing is refreshed
    ''' once at the end.
    ''' </summary>
    Friend Sub Pg_GedDelete() Handles Pg.GedDelete
        If Pg.SelectedRows Is Nothing Then Exit Sub
        If Pg.SelectedRows.Count = 0 Then Exit Sub
        ' TopMost is switched off so the message box is not hidden behind this window, and
        ' switched back on afterwards.
        Me.TopMost = False
        If PolyMessage("Etes-vous sûr de vouloir supprimer " + If(Pg.SelectedRows.Count > 1, "les éléments séletionnés", "l'élément sélectionné " + Pg.CurrentDr("NOM")), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            For Each Dr As DataRow In Pg.SelectedRows
                Try
                    If Dr("NOM_COMPLET") <> "..." Then

                        If Dr("NOM_COMPLET") = "opendir..." Then
                            My.Computer.FileSystem.DeleteDirectory(DirActive + "\" + Dr("NOM"), DeleteDirectoryOption.DeleteAllContents)
                        Else
                            File.Delete(CStr(Dr("NOM_COMPLET")))
                        End If
                    End If
                Catch ex As Exception
                    PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End Try
            Next
            Pg_GedRefresh()
        End If
        Me.TopMost = True
    End Sub

    Friend Sub Pg_GedCopy() Handles Pg.GedCopy
        Dim Sc As StringCollection = GetSelectedFileList()

        If Sc.Count > 0 Then
            My.Computer.Clipboard.SetFileDropList(Sc)
        End If
    End Sub

    ''' <summary>
    ''' Both marker values end with "...", so this one test keeps folder and parent rows out of the
    ''' list. Only full file paths remain.
    ''' </summary>
    Public Function GetSelectedFileList() As StringCollection
        GetSelectedFileList = New StringCollection

        For Each Dr As DataRow In Pg.SelectedRows
            If Dr("NOM_COMPLET").ToString.EndsWith("...") Then Continue For
            GetSelectedFileList.Add(CStr(Dr("NOM_COMPLET")))
        Next
    End Function

    Friend Sub Pg_GedPaste() Handles Pg.GedPaste
        ' Outlook content is checked before plain file lists, so clipboard data carrying both
        ' formats is handled as Outlook items.
        If My.Computer.Clipboard.ContainsData("FileGroupDescriptor") Then
            PasteOutlook(Nothing)
        ElseIf My.Computer.Clipboard.ContainsFileDropList AndAlso My.Computer.Clipboard.GetFileDropList.Count > 0 Then
            Dim sDraggedFiles = New String(My.Computer.Clipboard.GetFileDropList.Count - 1) {}
            My.Computer.Clipboard.GetFileDropList.CopyTo(sDraggedFiles, 0)
            PasteFiles(sDraggedFiles)
        End If
        Pg_GedRefresh()
    End Sub

    ''' <summary>
    ''' Has two paths. With drag data from an Outlook attachment, it reads the file name from the
    ''' descriptor stream and writes the dropped contents to DirActive. Otherwise, including every
    ''' clipboard paste where e is Nothing, it saves each item selected in the running Outlook
    ''' explorer as a .msg file named after its subject.
    ''' </summary>
    Private Sub PasteOutlook(e As DragEventArgs)
        Dim Outlook As Object
        Dim Path As String
        Dim msStream As MemoryStream

        Outlook = CreateObject("Outlook.Application", "")

        If e IsNot Nothing AndAlso e.Data.GetDataPresent("RenPrivateItem") AndAlso e.Data.GetData("FileContents") IsNot Nothing Then
            msStream = CType(e.Data.GetData("FileGroupDescriptor"), MemoryStream)
            Dim strBuffer As New StringBuilder("")
            Dim bfSubject() As Byte
            ReDim bfSubject(700)
            Try
                ' The name is read byte by byte from offset 76 until the first zero byte, one
                ' character per byte, within the 700 bytes read.
                msStream.Read(bfSubject, 0, 700)
                Dim startpos As Integer = 76
                Dim pos As Integer = startpos
                While (bfSubject(pos) <> 0)
                    strBuffer.Append(Convert.ToChar(bfSubject(pos)))
                    pos += 1
                End While
                Path = DirActive & "\" & strBuffer.ToString

                msStream = CType(e.Data.GetData("FileContents", True), MemoryStream)
                Dim fs As New FileStream(Path, FileMode.Create)
                msStream.CopyTo(fs)
                fs.Flush()
                fs.Close()
            Finally
                If msStream IsNot Nothing Then
                    msStream.Close()
                End If
            End Try

        Else
            For Each item In Outlook.ActiveExplorer.Selection
                ' Colons are replaced by spaces after GetValidFileName, so a subject such as "RE:
                ' Devis" gives "RE  Devis.msg".
                Path = DirActive + "\" + General.GetValidFileName(CStr(item.Subject)).Replace(":", " ") + ".msg"
                ' If a file with the same name exists, the user is asked before it is deleted.
                ' Declining skips only this item, but a failed delete stops the whole loop.
                If File.Exists(Path) Then
                    Me.TopMost = False
                    If PolyMessage("Attention, vous avez un fichier qui porte le même nom," _
                                   + vbLf + Path.Substring(Path.LastIndexOf("\") + 1) + ", voulez-vous le remplacer", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.Yes Then
                        Continue For
                    End If
                    Try
                        File.Delete(Path)
                    Catch ex As Exception
                        PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Sub
                    End Try
                    Me.TopMost = True
                End If
                Try
                    item.SaveAs(Path)
                Catch ex As Exception
                    PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End Try

            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies each source path into DirActive under its own name. An existing folder or file of
    ''' that name is removed first, after the user confirms. Declining skips that source, while a
    ''' failed removal stops the remaining copies. Because the target was cleared, the copy calls
    ''' pass False for overwrite.
    ''' </summary>
    Private Sub PasteFiles(Files() As String)
        Dim PathCible As String
        For Each PathSource As String In Files
            PathCible = Path.Combine(DirActive, Path.GetFileName(PathSource))
            If Directory.Exists(PathCible) Then
                Me.TopMost = False
                If PolyMessage("Attention, vous avez un répertoire qui porte le même nom," _
                               + vbLf + PathCible + ", voulez-vous le remplacer", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.Yes Then
                    Continue For
                End If
                Try
                    Directory.Delete(PathCible, True)
                Catch ex As Exception
                    PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit For
                End Try
                Me.TopMost = True
            ElseIf File.Exists(PathCible) Then
                Me.TopMost = False
                If PolyMessage("Attention, vous avez un fichier qui porte le même nom," _
                               + vbLf + PathCible.Substring(PathCible.LastIndexOf("\") + 1) + ", voulez-vous le remplacer", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) <> DialogResult.Yes Then
                    Continue For
                End If
                Try
                    File.Delete(PathCible)
                Catch ex As Exception
                    PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit For
                End Try
                Me.TopMost = True
            End If
            Try
                If Directory.Exists(PathSource) Then
                    My.Computer.FileSystem.CopyDirectory(PathSource, PathCible, False)
                Else
                    ' DirActive is recreated if it has disappeared since it was listed, so
                    ' File.Copy has a folder to write into.
                    If Not Directory.Exists(DirActive) Then Directory.CreateDirectory(DirActive)
                    File.Copy(PathSource, PathCible, False)
                End If

            Catch ex As Exception
                Me.TopMost = False
                PolyMessage("Erreur lors la copie." + vbLf + ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Me.TopMost = True
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Public entry point for drops onto the form. Outlook data is tried before FileDrop. Any
    ''' exception, including one raised by the refresh, is ignored.
    ''' </summary>
    Public Sub DragDropEvent(e As DragEventArgs)
        Try
            If e.Data.GetDataPresent("FileGroupDescriptor") Then
                PasteOutlook(e)
            ElseIf e.Data.GetDataPresent("FileDrop") Then
                PasteFiles(CType(e.Data.GetData("FileDrop"), String()))
            End If
            Pg_GedRefresh()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Records the current column and row, or 0 when there is no current cell, then relists
    ''' DirActive and restores that position.
    ''' </summary>
    Friend Sub Pg_GedRefresh() Handles Pg.GedRefresh
        Dim C As Short = CShort(If(Pg.CurrentCell?.Column, 0))
        Dim L As Short = CShort(If(Pg.CurrentCell?.Row, 0))
        AddFiles(DirActive, 0)
        Pg.CurrentCell = GetCellByRowColum(Pg, L, C)
        Pg.Refresh()
    End Sub

    ''' <summary>
    ''' An empty or cancelled name creates nothing. A name that already exists is reported, and the
    ''' method returns without refreshing.
    ''' </summary>
    Private Sub Pg_GedCreateDir() Handles Pg.GedCreateDir
        Dim str As String
        Me.TopMost = False
        str = PolyInputBox("Nom de votre nouveau répertoire", "Polymorphe 3.0", Nothing, "", False)
        Me.TopMost = True
        If str <> "" Then
            If Directory.Exists(DirActive + "\" + str) Then
                PolyMessage("Dossier déjà existant", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If

            Directory.CreateDirectory(DirActive + "\" + str)
        End If
        Pg_GedRefresh()
    End Sub

    Private Sub Pg_GedOpenExplorer() Handles Pg.GedOpenExplorer
        FollowHyperLink(DirActive)
    End Sub

    ''' <summary>
    ''' NewValue is the edited name without its extension. For folder rows it is the new folder
    ''' name. For file rows the old EXTENSION is appended again, so "note" on a pdf row becomes
    ''' "note.pdf". An existing target name is reported instead of renamed. The listing is refreshed
    ''' in every case.
    ''' </summary>
    Public Sub Pg_GedRename(NewValue As String)
        If NewValue <> "" And NewValue <> Pg.CurrentDr("NOM") Then
            ' This matches both marker values. The "..." row cannot reach this point through the
            ' menu, because Opening keeps rename disabled for it.
            If Pg.CurrentDr("NOM_COMPLET").ToString.EndsWith("...") Then
                If Directory.Exists(DirActive + "\" + NewValue) Then
                    Me.TopMost = False
                    PolyMessage("Ce répertoire existe déjà, vous devez le modifier", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Me.TopMost = True
                Else
                    My.Computer.FileSystem.RenameDirectory(DirActive + "\" + Pg.CurrentDr("NOM"), NewValue)
                End If
            ElseIf File.Exists(DirActive + "\" + NewValue + "." + Pg.CurrentDr("EXTENSION")) Then
                Me.TopMost = False
                PolyMessage("Ce nom de fichier existe déjà, vous devez le modifier", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Me.TopMost = True
            Else
                My.Computer.FileSystem.RenameFile(CStr(Pg.CurrentDr("NOM_COMPLET")), NewValue + "." + Pg.CurrentDr("EXTENSION"))
            End If
        End If
        Pg_GedRefresh()
    End Sub

    Private Sub Pg_MouseDown(sender As Object, e As MouseEventArgs) Handles Pg.MouseDown
        If e.Button = MouseButtons.Right Then
            Pg_MouseDown(sender, New MouseEventArgs(MouseButtons.Left, e.Clicks, e.X, e.Y, e.Delta))
        End If
    End Sub

    Private Sub GED_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' GedActive is kept equal to whether this form is the active window.
        GedActive = True
    End Sub

    Private Sub GED_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        GedActive = False
    End Sub

    Private Sub GED_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The default is two thirds of the form height, for example 400 for a height of 600. The
        ' stored value must convert with CInt.
        Sp.SplitterDistance = CInt(Appli.App.GetConfigElement("Ged_SplitterDistance", CStr(Height / 3 * 2)))
    End Sub
End Class
