Imports SQPZFunctions
Imports SQPZFunctions.Appli
Imports SQPZFunctions.Polymorphe
Imports System.Diagnostics
Imports System.Threading.Tasks
Imports Sequoia_PX_NET.RSS
Imports System.Threading
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Xml
Imports Microsoft.VisualBasic.Devices
Imports Microsoft.Win32
Imports Sequoia_PX_NET.RSS.RssFeed
Imports System.Globalization
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms

Public Class StandardFunctions 'Attribute à appeler dans les macros personnalisées
    Friend WithEvents Func As New SQPZFunctions.Appli.StandardFunctions
    Private Language As String
    '-------------------------------------------------------------------------

    <StandardFunctionsAttribute("Copie l'information que vous inscrivez dans le champ data, vous pouvez inscrire un select et/ou utiliser les {}")> Public Sub SQ_CopyDataToClipBoard(Data As String, WithHeader As Boolean, Separator As String)
    End Sub

    <StandardFunctionsAttribute("Vous Pouvez indiquer ToClipBoard dans le champ destination pour copier le fichier dans le presse-papier")> Public Sub SQ_MoveFile(Source As String, Destination As String, OverWrite As Boolean, UserFtp As String, PwdFtp As String, Alert As Boolean)
        SQ_CopyFile(Source, Destination, OverWrite, UserFtp, PwdFtp, Alert, True)
        Try
            IO.File.Delete(Source)
        Catch
        End Try
    End Sub

    <StandardFunctionsAttribute("Vous Pouvez indiquer ToClipBoard dans le champ destination pour copier le fichier dans le presse-papier")> Public Sub SQ_MoveDirectory(Source As String, Destination As String, Alert As Boolean)
        SQPZFunctions.Appli.StandardFunctions.MoveDirectory(Source, Destination, Alert)
    End Sub

    <StandardFunctionsAttribute("Vous Pouvez indiquer ToClipBoard dans le champ destination pour copier le fichier dans le presse-papier")> Public Sub SQ_DeleteFile(Source As String, Alert As Boolean)
        'Remplace le source par ses valeurs des différentes collones
        Try
            Source = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Source)
            SQPZFunctions.Appli.StandardFunctions.DeleteFile(Source, Alert)
        Catch
        End Try
    End Sub

    <StandardFunctionsAttribute("Vous Pouvez indiquer ToClipBoard dans le champ destination pour copier le fichier dans le presse-papier, vous pouvez mettre *.* pour copier tous les fchiers ou *.PDF...Pour les copies vers ftp ou sftp, mettre (s)ftp://votre (s)ftp/nom fichier destination")> Public Sub SQ_CopyFile(Source As String, Destination As String, OverWrite As Boolean, UserFtp As String, PwdFtp As String, Alert As Boolean, DeleteAfterCopy As Boolean)
        'Remplace le source par ses valeurs des différentes collones
        Dim StopliveUpdate = False
        Source = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Source, True, StopliveUpdate)
        If StopliveUpdate Then Return
        Try
            If Destination.ToLower = "toclipboard" Then
                Try
                    Dim Sc As New Specialized.StringCollection
                    Sc.Add(Source)
                    My.Computer.Clipboard.SetFileDropList(Sc)
                    PolyStatusInfos("Fichier copié vers votre presse-papier", Nothing)
                Catch ex As Exception
                    PolyMessage(App.Traduction("Erreur dans Copie vers Presse-papier.") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
                Return
            End If
            StopliveUpdate = False
            'Optimise les recherche de répertoires
            Dim pDestination As String = ""
            Dim DirectoryDestExists As Boolean = IO.Directory.Exists(Destination)
            'Remplace le Destination par ses valeurs des différentes colonnes
            Destination = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Destination, True, StopliveUpdate)
            If Destination.EndsWith("\*.*") Then
                Destination = Destination.Substring(0, Destination.Length - 4)
            End If
            If Destination.ToLower.StartsWith("mes documents") Then
                Destination = Destination.ToLower.Replace("mes documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
            End If
            If Destination.ToLower.StartsWith("my documents") Then
                Destination = Destination.ToLower.Replace("my documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
            End If
            If Not Destination.IndexOf("\") > -1 And Not Destination.ToLower.StartsWith("ftp://") Then
                Destination = Application.StartupPath & "\" & Destination
            End If
            If Destination.LastIndexOf("\") > 0 Then
                If Source.Contains("*") And Not Destination.EndsWith("\") Then Destination &= "\"
                pDestination = Destination.Substring(0, Destination.LastIndexOf("\"))
                If Not IO.Directory.Exists(pDestination) Then
                    IO.Directory.CreateDirectory(pDestination)
                End If
            End If

            Dim TLs As String = Source
            If Source.ToLower.StartsWith("ftp://") And Source.Contains("*") Then
                TLs = SQPZFunctions.Web.Ftp.GetFiles(Source, UserFtp, PwdFtp)
                If TLs = "" Then Return
            End If

            For Each lg In TLs.Split({vbCrLf}, StringSplitOptions.None)
                If StopliveUpdate Then Return
                If lg.StartsWith("ftp.") Then lg = "ftp://" & lg
                If lg.ToLower.StartsWith("mes documents") Then
                    lg = lg.ToLower.Replace("mes documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
                End If
                If lg.ToLower.StartsWith("my documents") Then
                    lg = lg.ToLower.Replace("my documents", My.Computer.FileSystem.SpecialDirectories.MyDocuments)
                End If
                If Not lg.IndexOf("\") > -1 And Not lg.ToLower.StartsWith("ftp://") Then
                    lg = Application.StartupPath & "\" & lg
                End If
                If lg.ToLower.StartsWith("ftp://") Then 'Pour les copies en local vers un ftp ou un sftp
                    ' Si des * sont dans la source elle même, un rebuild de la ligne
                    If Source.Contains("*") Then
                        Destination = pDestination & "\" & lg.Substring(lg.LastIndexOf("/") + 1)
                    End If
                    If OverWrite And IO.File.Exists(Destination) Then IO.File.Delete(Destination)
                    Try
                        My.Computer.Network.DownloadFile(lg, Destination, UserFtp, PwdFtp)
                    Catch ex As Exception
                        PolyMessage("Copie du fichier " & lg & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    If DeleteAfterCopy Then SQPZFunctions.Web.Ftp.DeleteFile(lg, UserFtp, PwdFtp)
                ElseIf Destination.ToLower.StartsWith("ftp://") Then
                    My.Computer.Network.UploadFile(lg, Destination, UserFtp, PwdFtp)
                Else
                    If Not Source.Contains("*") Then
                        IO.File.Copy(lg, If(DirectoryDestExists, pDestination & lg.Substring(lg.LastIndexOf("\")), Destination), OverWrite)
                    Else
                        Dim pSource As String = lg.Substring(0, lg.LastIndexOf("\"))
                        Dim Filtre As String = lg.Substring(lg.LastIndexOf("\") + 1)
                        For Each FL As String In IO.Directory.GetFiles(pSource, Filtre)
                            Destination = pDestination & FL.Substring(FL.LastIndexOf("\"))
                            Try
                                IO.File.Copy(FL, Destination, OverWrite)
                            Catch exd As Exception
                                If Alert Then PolyMessage(exd.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End Try
                        Next
                    End If
                End If
            Next
        Catch es As Exception
            If Alert Then PolyMessage(es.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    <StandardFunctionsAttribute("Exécute la procédure en passant en paramètre l'intégralité du presse-papier")>
    Public Sub SQ_GetClipBoardAndExecuteProcedure(ProcedureName As String, Alert As Boolean)
        Dim Content As String = ""
        If My.Computer.Clipboard.ContainsFileDropList() Then
            Content = IO.File.ReadAllText(My.Computer.Clipboard.GetFileDropList(0))
        ElseIf My.Computer.Clipboard.ContainsText Then
            Content = My.Computer.Clipboard.GetText
        End If
        If Content = "" Then
            PolyMessage(App.Traduction("Votre presse-papier ne contient pas de données"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Try
            Dim i = Pold.ExecuteQuery("EXEC " & ProcedureName & " '" & Content.Replace("'", "''") & "'", Alert)
            PolyStatusInfos("Traitement Terminé. " & i.ToString & " enr. affecté(s).", Nothing)
        Catch ex As Exception
            If Alert Then PolyMessage(App.Traduction("Erreur dans la procédure") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    <StandardFunctionsAttribute("Exécute la procédure en passant en paramètre l'intégralité du contenu du fichier, ATTENTION DE METTRE ¤ comme séparateur dans votre procédure.")>
    Public Sub SQ_GetFileAndExecuteProcedure(Filename As String, ProcedureName As String, Alert As Boolean)
        Dim Separator As String = "¤"
        'Vérifier que le filename ne comporte pas un fchier ftp à récupéerer
        If Filename.ToLower.StartsWith("ftp://") Then
            Dim TmpLocalFilename As String = Application.StartupPath & Filename.Substring(Filename.LastIndexOf("/")).Replace("/", "\")
            Try
                If IO.File.Exists(TmpLocalFilename) Then IO.File.Delete(TmpLocalFilename)
                My.Computer.Network.DownloadFile(Filename, TmpLocalFilename)
                Filename = TmpLocalFilename
            Catch ex As Exception
                PolyMessage(App.Traduction("Erreur de récupération à partir d'un FTP") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
        Else
            If Not IO.File.Exists(Filename) Then
                If Alert Then
                    PolyMessage(App.Traduction("Le fichier ") & Filename &
                            App.Traduction(" n'existe pas.") & vbCrLf &
                            App.Traduction("Si le chemin défini n'est pas correct, vous pouvez le définir dans la table des paramètres (menu Administration), paramètre : ") & Filename & vbCrLf &
                            App.Traduction("Sinon vérifiez que le fichier que vous créez soit bien dirigé vers le bon répertoire."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                Return
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
        'Lit le fichier
        Dim Sr As IO.StreamReader
        Dim Ligne As String
        Dim FullContent As String = ""
        Try
            Sr = New IO.StreamReader(Filename, System.Text.Encoding.Default)

            Ligne = Sr.ReadLine()

            Do Until Ligne = ""
                FullContent += IIf(FullContent.Length = 0, "", Separator) + Ligne
                Ligne = Sr.ReadLine()
            Loop
            Sr.Close()
            Sr = Nothing
        Catch ex As Exception
            If Alert Then
                PolyMessage(App.Traduction("Echec durant la lecture du fichier texte.") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Cursor.Current = Cursors.Arrow
            Return
        End Try
        'Execute la procédure stockée
        Try
            Dim i = Pold.ExecuteQuery("EXEC " & ProcedureName & " '" & FullContent.Replace("'", "''") & "'")
            PolyStatusInfos("Traitement Terminé. " & i.ToString & " enr. affecté(s).", Nothing)
        Catch ex As Exception
            If Alert Then
                PolyMessage(App.Traduction("Echec durant l'exécution de la procédure stockée.") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Cursor.Current = Cursors.Arrow
            Return
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    <StandardFunctionsAttribute("Permet de créer un rendez-vous dans Outlook, et ouvre la fiche de rendez-vous pour la valider.")>
    Public Sub SQ_Outlook_CreateAppointment( _
                            ByVal DStart As DateTime, _
                            ByVal DEnd As DateTime, _
                            ByVal AllDayEvent As Boolean, _
                            ByVal Duration As Integer, _
                            ByVal Subject As String, _
                            ByVal Importance As Short, _
                            ByVal Location As String, _
                            ByVal Categories As String, _
                            ByVal Body As String, _
                            ByVal Display As Boolean, _
                            ByVal Email As String _
                        )
        Dim olApp As Object, olApt As Object
        'CreateObject Outlook
        olApp = CreateObject("Outlook.Application")
        olApt = olApp.CreateItem(1)
        'Write the start date.
        Try
            olApt.Start = DStart
        Catch
        End Try
        'Write the end date.
        Try
            olApt.End = DEnd
        Catch
        End Try
        'Write the duration.
        Try
            olApt.duration = Duration
        Catch
        End Try
        'Write the AllDay Event.
        Try
            olApt.AllDayEvent = AllDayEvent
        Catch
        End Try
        'Write the Subject.
        Try
            olApt.Subject = Subject
        Catch
        End Try
        'Write the importance.
        Try
            olApt.Importance = Importance
        Catch
        End Try
        'Write the Location.
        Try
            olApt.Location = Location
        Catch
        End Try
        'Write the Categories.
        Try
            olApt.Categories = Categories
        Catch
        End Try
        'Write the Body.
        Try
            olApt.Body = Body
        Catch
        End Try
        If Not Email = "" Then
            olApt.MeetingStatus = 1 'olMeeting
            Try
                olApt.Recipients.Add(Email)
            Catch
            End Try
        End If
        If Display Then olApt.Display() Else olApt.Save()
        StInfos.Text = "Le rendez-vous a été créé et évenoyé."
    End Sub

    <StandardFunctionsAttribute("Permet de créer une tâche dans Outlook, et ouvre la fiche de rendez-vous pour la valider.")>
    Public Sub SQ_Outlook_CreateTask(
                            ByVal Companies As String,
                            ByVal ContactNames As String,
                            ByVal Subject As String
                        )
        Dim olApp As Object, olTsk As Object
        'CreateObject Outlook
        olApp = CreateObject("Outlook.Application")
        olTsk = olApp.CreateItem(3)
        olTsk.Companies = Companies
        olTsk.ContactNames = ContactNames
        olTsk.Subject = Subject
        'Display task form.
        olTsk.Display()
    End Sub

    <StandardFunctionsAttribute("Met à jour l'ensemble des contacts de Séquoia dans Outlook.")>
    Public Sub SQ_Outlook_UpdateContacts()
        Dim Dt As DataTable = Pold.GetDataQuery("SELECT * FROM Outlook_UpdateContacts")
        If Dt Is Nothing Then
            PolyMessage(App.Traduction("Assurez-vous que la vue Outlook_UpdateContacts soit présente sur votre base de données"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim CpntLigne As Short
        For Each Dr As DataRow In Dt.Rows
            PolyStatusInfos("Création Fiche " & CpntLigne.ToString & "/" & Dt.Rows.Count.ToString, Nothing)
            Dim Id As String = ""
            Dim CompanyName As String = ""
            Dim FullName As String = ""
            Dim Firstname As String = ""
            Dim BusinessAddressStreet As String = ""
            Dim BusinessAddressPostalCode As String = ""
            Dim BusinessAddressCity As String = ""
            Dim BusinessAddressCountry As String = ""
            Dim BusinessTelephoneNumber As String = ""
            Dim MobileTelephoneNumber As String = ""
            Dim BusinessFaxNumber As String = ""
            Dim Email1Address As String = ""
            Dim BusinessHomePage As String = ""

            Try
                Id = Dr("Id")
            Catch
            End Try
            Try
                CompanyName = Dr("CompanyName")
            Catch
            End Try
            Try
                FullName = Dr("FullName")
            Catch
            End Try
            Try
                Firstname = Dr("Firstname")
            Catch
            End Try
            Try
                BusinessAddressStreet = Dr("BusinessAddressStreet")
            Catch
            End Try
            Try
                BusinessAddressPostalCode = Dr("BusinessAddressPostalCode")
            Catch
            End Try
            Try
                BusinessAddressCity = Dr("BusinessAddressCity")
            Catch
            End Try
            Try
                BusinessAddressCountry = Dr("BusinessAddressCountry")
            Catch
            End Try
            Try
                BusinessTelephoneNumber = Dr("BusinessTelephoneNumber")
            Catch
            End Try
            Try
                MobileTelephoneNumber = Dr("MobileTelephoneNumber")
            Catch
            End Try
            Try
                BusinessFaxNumber = Dr("BusinessFaxNumber")
            Catch
            End Try
            Try
                Email1Address = Dr("Email1Address")
            Catch
            End Try
            Try
                BusinessHomePage = Dr("BusinessHomePage")
            Catch
            End Try

            If Not Id = "" Then AddContactItem(Id, CompanyName, FullName, Firstname, BusinessAddressStreet, BusinessAddressPostalCode, BusinessAddressCity, BusinessAddressCountry, BusinessTelephoneNumber, MobileTelephoneNumber, BusinessFaxNumber, Email1Address, BusinessHomePage, False)
            CpntLigne += 1
        Next
        PolyStatusInfos("Transfert des contacts Terminés", Nothing)
    End Sub

    Private Sub AddContactItem(ByVal Id As String, _
                    ByVal CompanyName As String, _
                    ByVal FullName As String, _
                    ByVal Firstname As String, _
                    ByVal BusinessAddressStreet As String, _
                    ByVal BusinessAddressPostalCode As String, _
                    ByVal BusinessAddressCity As String, _
                    ByVal BusinessAddressCountry As String, _
                    ByVal BusinessTelephoneNumber As String, _
                    ByVal MobileTelephoneNumber As String, _
                    ByVal BusinessFaxNumber As String, _
                    ByVal Email1Address As String, _
                    ByVal BusinessHomePage As String)
        AddContactItem(Id, CompanyName, FullName, Firstname, BusinessAddressStreet, BusinessAddressPostalCode, BusinessAddressCity, BusinessAddressCountry, BusinessTelephoneNumber, MobileTelephoneNumber, BusinessFaxNumber, Email1Address, BusinessHomePage, True)
    End Sub

    Private Sub AddContactItem(ByVal Id As String, _
                    ByVal CompanyName As String, _
                    ByVal FullName As String, _
                    ByVal Firstname As String, _
                    ByVal BusinessAddressStreet As String, _
                    ByVal BusinessAddressPostalCode As String, _
                    ByVal BusinessAddressCity As String, _
                    ByVal BusinessAddressCountry As String, _
                    ByVal BusinessTelephoneNumber As String, _
                    ByVal MobileTelephoneNumber As String, _
                    ByVal BusinessFaxNumber As String, _
                    ByVal Email1Address As String, _
                    ByVal BusinessHomePage As String, _
                    ByVal View As Boolean)
        Dim OlApp As Object = CreateObject("Outlook.Application")
        Dim oitems As Object = OlApp.GetNamespace("MAPI").GetDefaultFolder(10).Items
        Try
            Dim OCt As Object = oitems.Find("[CustomerID]='" & Id & "'")
            If OCt Is Nothing Then
                OCt = OlApp.CreateItem(2)
            End If
            OCt.CustomerID = Id
            OCt.CompanyName = CompanyName
            OCt.FullName = FullName
            OCt.FirstName = Firstname
            OCt.BusinessAddressStreet = BusinessAddressStreet
            OCt.BusinessAddressPostalCode = BusinessAddressPostalCode
            OCt.BusinessAddressCity = BusinessAddressCity
            OCt.BusinessAddressCountry = BusinessAddressCountry
            OCt.BusinessTelephoneNumber = BusinessTelephoneNumber
            OCt.BusinessFaxNumber = BusinessFaxNumber
            OCt.Email1Address = Email1Address
            OCt.MobileTelephoneNumber = MobileTelephoneNumber
            OCt.BusinessHomePage = BusinessHomePage
            If View Then OCt.Display() Else OCt.Save()
        Catch ex As Exception
            PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    <StandardFunctionsAttribute("Imprime le document en fonction du résultat de votre requête.")>
    Public Sub SQ_PrintDoc(Sql As String)
        SQPZFunctions.Appli.StandardFunctions.PrintDocFromSQLString(Pold, Sql)
    End Sub

    Public Sub SQ_MergePDFFiles(SQL As String, Destination As String, OpenDocument As Boolean)
        Dim Docs As DataTable = Pold.GetDataQuery(SQL)
        If Not Docs Is Nothing Then
            Dim field As String
            If Destination = "" Then Destination = "MergePDF.PDF"
            If Not Destination.ToLower.EndsWith(".pdf") Then Destination &= ".PDF"
            If Destination.IndexOf("\") = -1 Then Destination = Application.StartupPath & "\Temp\" & Destination
            Dim TbFiles As New ArrayList
            For Each Dr As DataRow In Docs.Rows
                Try 'Parfois le champ répertoire lui même contient ce qui est inscrit dans fichier
                    field = General.Isnull(Dr(0), "")
                    If Not field = "" Then
                        If File.Exists(field) = False Then
                            Dim FileName As String = field.Substring(field.LastIndexOf("\") + 1)
                            If FileName.StartsWith("*") Then
                                'on applique le filtre
                                Dim FolderSource As String = field.Substring(0, field.LastIndexOf("\"))
                                If Directory.Exists(FolderSource) Then
                                    For Each Fl As String In Directory.GetFiles(FolderSource, FileName)
                                        If Fl.ToLower.EndsWith("pdf") Then TbFiles.Add(Fl)
                                    Next
                                End If
                            Else
                                PolyMessage(App.Traduction("Attention, le fichier ") & field & App.Traduction(" n'existe pas, vous ne pouvez l'imprimer"), "Séquoia PR", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If
                        Else
                            If field.ToLower.EndsWith("pdf") Then
                                TbFiles.Add(field)
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            If TbFiles.Count > 0 Then
                SQPZFunctions.PolyReport.PDF.MergePDFFiles(Destination, TbFiles.ToArray(GetType(String)))
                If OpenDocument Then FollowHyperLink(Destination)
            End If
        End If
    End Sub

    <StandardFunctionsAttribute("Permet d'afficher une boîte de dialogue avec un message.")>
    Public Sub SQ_ViewMessageInMessageBox(Message As String)
        Message = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Message)
        PolyMessage(Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    <StandardFunctionsAttribute("Permet d'afficher une info dans la barre d'état de Séquoia.")>
    Public Sub SQ_ViewMessageInStatusBar(Message As String)
        Message = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Message)
        PolyStatusInfos(Message)
    End Sub

    <StandardFunctionsAttribute("Permet de mettre le cours des devises.")>
    Public Sub SQ_UpdateDevise()
        Cursor.Current = Cursors.WaitCursor
        Dim Url As String = Pold.GetParameter("Adresse Cours Devises", "http://www.ecb.europa.eu/stats/eurofxref/eurofxref-daily.xml")
        Dim FilenameDl As String = Application.StartupPath & "\Devise.xml"
        If IO.File.Exists(FilenameDl) Then IO.File.Delete(FilenameDl)
        My.Computer.Network.DownloadFile(Url, FilenameDl)
        Dim OXmlDoc As New XmlDocument
        OXmlDoc.Load(FilenameDl)
        Try
            Dim XmlChild As XmlNode = OXmlDoc.DocumentElement.ChildNodes(2).ChildNodes(0)
            For Each OElt As XmlNode In XmlChild.ChildNodes
                Dim SXml As String = OElt.OuterXml
                Dim DeviseType As String = SXml.Substring(16, 3)
                Dim DeviseRate As String = SXml.Substring(27, 6)
                Dim RateValue As Double
                If Not Double.TryParse(DeviseRate, NumberStyles.Float, CultureInfo.InvariantCulture, RateValue) Then Continue For
                Pold.ExecuteQuery("UPDATE DEVISE SET TAUX = " & DeviseRate & " WHERE DEVISE = '" & DeviseType.Replace("'", "''") & "'")
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If File.Exists(FilenameDl) Then File.Delete(FilenameDl)
        Cursor.Current = Cursors.Default
        PolyStatusInfos("Traitement Terminé, le taux des devises est à jour.", Nothing)
    End Sub

    <StandardFunctionsAttribute("A Partir d'une requête avec 1 champ IMG et 1 champ FILENAME, la fonction vous permet de créer des images vers un emplacement donné. Formats possibles : jpg, tiff, png, bmp, gif" & vbCrLf &
                                "Vous pouvez inclure une colonne WIDTH, HEIGHT (Vous pouvez inscrire des % EX : 50%) pour redimensionner votre image." & vbCrLf &
                                "Vous pouvez sinon inclure une colonne SIZE en indiquant la taille de votre fichier de sortie en Ko")>
    Public Sub SQ_ExportImage(SQL As String)
        Dim StopliveUpdate = False
        SQL = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, SQL, True, StopliveUpdate)
        If StopliveUpdate Then Return
        'Crée une image vers une procédure donnée
        Dim Dt As DataTable = Pold.GetDataQuery(SQL, "", True, False, True)
        If Dt Is Nothing Then Return
        If Not (Dt.Columns.Contains("IMG") And Dt.Columns.Contains("FILENAME")) Then
            PolyMessage("Votre requête doit comporter au moins un champ IMG de type Image et un champ FILENAME de type Nvarchar", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim Img As Image
        Dim CptLig As Integer
        Dim PathFile As String
        Dim W As Integer, H As Integer
        Dim lgString As String
        Dim LoadImg As Boolean
        For Each Dr As DataRow In Dt.Rows
            Try
                PolyStatusInfos("Export " + CptLig.ToString + "/" + Dt.Rows.Count.ToString + " vers " + Dr("FILENAME"))
                LoadImg = True
                If Not IsDBNull(Dr("IMG")) Then
                    Img = GetImageFromBytes(Dr("IMG"))
                    CptLig += 1
                    'Vérifier si une taille est indiquée
                    If Dt.Columns.Contains("SIZE") Then
                        If IsNumeric(Dr("SIZE")) Then
                            Dim PathImgTemp As String = Application.StartupPath & "\Temp\img." & Dr("FILENAME").ToString.Substring(Dr("FILENAME").ToString.LastIndexOf(".") + 1)
                            SaveImage(Img, PathImgTemp)
                            Dim FileSize As New IO.FileInfo(PathImgTemp)
                            Dim Size As Integer = FileSize.Length
                            'Redimensionne l'image par rapport à la hauteur
                            If (Size > Dr("SIZE")) Then
                                W = ((Img.Width / Size) * Dr("SIZE")) * 1000
                                H = ((Img.Width / Size) * Dr("SIZE")) * 1000
                                LoadImg = False
                            End If
                        End If
                    End If

                    If LoadImg Then
                        'Vérifie si une dimension en W ou H est inscrite
                        If Dt.Columns.Contains("WIDTH") Then
                            'Si oui sur quoi se base ces dimensions 1) %, 2) Px
                            lgString = General.Isnull(Dr("WIDTH"), "0")
                            If lgString.Contains("%") Then  'on recalcule la largeur sur la base d'1/100ème 
                                W = Img.Width * (CSng(lgString.Replace("%", "")) / 100)
                            ElseIf IsNumeric(lgString) Then
                                W = lgString
                            Else
                                W = Img.Width
                            End If
                        End If

                        If Dt.Columns.Contains("HEIGHT") Then
                            'Si oui sur quoi se base ces dimensions 1) %, 2) Px
                            lgString = General.Isnull(Dr("HEIGHT"), "0")
                            If lgString.Contains("%") Then  'on recalcule la hauteur sur la base d'1/100ème 
                                H = Img.Height * (CSng(lgString.Replace("%", "")) / 100)
                            ElseIf IsNumeric(lgString) Then
                                H = lgString
                            Else
                                H = Img.Height
                            End If
                        End If
                    End If
                    Img = GetScalesImage(Img, W, H, Img.HorizontalResolution)
                    'Vérifier que le répertoire de destination existe
                    PathFile = Dr("FILENAME").ToString.Substring(0, Dr("FILENAME").ToString.LastIndexOf("\"))
                    If Not Directory.Exists(PathFile) Then Directory.CreateDirectory(PathFile)
                    SaveImage(Img, Dr("FILENAME"))
                End If
            Catch ex As Exception
                PolyStatusAlert(ex.Message)
            End Try
        Next
        PolyStatusInfos("Traitement Terminé", Nothing)
    End Sub

    <StandardFunctionsAttribute("Recopie la procédure Flash dans le presse-papier avec l'ensemble de ses paramètres")>
    Public Sub SQ_GetFlashProcedure()
        Dim content As String = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, "{SYS_LISTE_ET$}")
        Dim ContentToClipBoard As String = Appli.StandardFunctions.GetFlashProcedure(Pold, content.Split({"','"}, StringSplitOptions.None))
        Windows.Forms.Clipboard.SetText(ContentToClipBoard)
        PolyStatusInfos("Traitement Terminé", Nothing)
    End Sub

    <StandardFunctionsAttribute("Coller la procédure Flash depuis le presse-papier avec l'ensemble de ses paramètres")>
    Public Sub SQ_SetFlashProcedure()
        Dim ContentToClipBoard As String = Windows.Forms.Clipboard.GetText
        Dim Result As Integer = Pold.ExecuteQueries(ContentToClipBoard)
        PolyStatusInfos("Traitement Terminé", Nothing)
        Pols.CurrentPol.RefreshDatas()
    End Sub

    <StandardFunctionsAttribute("Permet de modifier la prcoédure")>
    Public Sub SQ_ModifyFlashProcedure()
        Dim SysListeEt As String = Pols.CurrentDatarow("SYS_LISTE_ET")
        EditQuery(Pold.GetContentObject(SysListeEt).Replace("CREATE PROCEDURE ", "ALTER PROCEDURE "), "Modification procédure " & SysListeEt, False)
    End Sub

    <StandardFunctionsAttribute("Permet de transférer les factures format factur-x vers votre plateforme agréé")>
    Public Sub SQ_PA_UploadInvoices()
    End Sub
    <StandardFunctionsAttribute("Permet de transférer le e-Reporting vers votre plateforme agréé, valeur possible B2C, Import, Export")>
    Public Sub SQ_PA_UploadEReporting(Type As String)
    End Sub

    <StandardFunctionsAttribute("Permet de transférer le e-Reporting fournisseur vers votre plateforme agréé")>
    Public Sub SQ_PA_UploadEReportingSupplier()
    End Sub

    <StandardFunctionsAttribute("Permet de charger les factures depuis votre plateforme agréé")>
    Public Sub SQ_PA_DownloadInvoices()
    End Sub

    <StandardFunctionsAttribute("Permet de récupérer des infos sur la société en lui envoyant son Siren")>
    Public Sub SQ_PA_DownloadInfoSociety(Society As String, No_Siren As String)
        SQPZFunctions.PolyReport.EFacture.GetSocietyInfos(Society, No_Siren, True)
    End Sub

    <StandardFunctionsAttribute("Permet de télécharger les évènements depuis votre plateforme agréé")>
    Public Sub SQ_PA_DownloadEvents()
    End Sub

    Private Sub SaveImage(ByVal Img As Image, Filename As String)
        ' Image.Save hands the path to GDI+ (libgdiplus under Mono, where MONO_IOMAP does not reach).
        Filename = Filename.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Select Case Filename.Substring(Filename.LastIndexOf(".") + 1).ToLower
            Case "png"
                Img.Save(Filename, Imaging.ImageFormat.Png)
            Case "jpg", "jpeg"
                Img.Save(Filename, Imaging.ImageFormat.Jpeg)
            Case "bmp"
                Img.Save(Filename, Imaging.ImageFormat.Bmp)
            Case "tiff", "tif"
                Img.Save(Filename, Imaging.ImageFormat.Tiff)
            Case "gif"
                Img.Save(Filename, Imaging.ImageFormat.Gif)
        End Select
    End Sub
    'Fait l'admin de la base
    '--------------------------------------------------------------------------------------
    Public Function SQ_CreateUser() As Boolean
        If Not Pold.Username.ToLower = "dbo" Then
            PolyMessage(App.Traduction("Vous ne pouvez pas créer d'utilisateur si vous n'êtes pas administrateur"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If
        Dim FrmAddUser As New AddUser
        FrmAddUser.TxtUSer.Text = Pols.CurrentDatarow("DESIGNATION")
        If FrmAddUser.ShowDialog = DialogResult.OK Then
            Dim UserName As String = FrmAddUser.TxtUSer.Text
            Dim Pwd As String = FrmAddUser.TxtPwd.Text
            Dim StrategiePwd As Boolean = FrmAddUser.Ch_Strategie_pwd.Checked
            If General.Isnull(Pold.GetDataScalar("select name from sysusers where name = '" & UserName.Replace("'", "''") & "'"), "") = "" Then
                If Not PolyMessage(App.Traduction("Etes-vous certain de vouloir créer l'utilisateur ") & UserName, "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then Return False
                'Créé le login selon la version
                If Pold.GetDataScalar("SELECT COUNT(*) FROM SYS.SYSLOGINS WHERE NAME = '" & UserName.Replace("'", "''") & "'") = 0 Then
                    If UserName.IndexOf("\") > 0 Then
                        Pold.ExecuteQuery("CREATE LOGIN [" & UserName.Replace("]", "]]") & "] FROM WINDOWS", True)
                    Else
                        Pold.ExecuteQuery("CREATE LOGIN [" & UserName.Replace("]", "]]") & "] WITH PASSWORD = '" & Pwd.Replace("'", "''") & "'," &
                                          "DEFAULT_DATABASE=[" & Pold.Database & "], " &
                                          "CHECK_EXPIRATION=" & IIf(StrategiePwd, "ON", "OFF") & ", " &
                                          "CHECK_POLICY=" & IIf(StrategiePwd, "ON", "OFF"), True)
                    End If
                End If
                'Créé l'utilisateur
                Pold.ExecuteQuery("CREATE USER [" & UserName.Replace("]", "]]") & "] FOR LOGIN [" & UserName.Replace("]", "]]") & "]", True)
                'Définit ces autorisations
                Pold.AuthorizationForUser(UserName)
                'Pour le I de configuration, le lui attribuer
                If Pold.GetDataScalar("SELECT Name FROM sysusers WHERE Name ='" & UserName.Replace("'", "''") & "'") = UserName Then
                    Pold.ExecuteQuery("INSERT POLYCONFIG3(UTILISATEUR, PARAMETRE, XML) SELECT '" & UserName.Replace("'", "''") & "',PARAMETRE, XML 
                                           FROM POLYCONFIG3 
                                           WHERE UTILISATEUR = 'dbo'
                                           AND PARAMETRE NOT IN (SELECT PARAMETRE FROM POLYCONFIG3 WHERE UTILISATEUR = '" & UserName.Replace("'", "''") & "')")
                    Pols.CurrentPol.RefreshCurrentData(Nothing)
                End If
                Pold.ExecuteQuery("ALTER LOGIN [" & UserName.Replace("]", "]]") & "] WITH DEFAULT_DATABASE=[" & Pold.Database & "], DEFAULT_LANGUAGE=[Français], CHECK_EXPIRATION=OFF, CHECK_POLICY=OFF")
                Return True
            Else
                MessageBox.Show("L'utilisateur est déjà créé, vous devez peut-être réinitialiser son mot de passe")
                Return True
            End If
        End If
        Return False
    End Function

    Public Sub SQ_ChangePassword()
        If Not Pold.Username.ToLower = "dbo" Then
            PolyMessage(App.Traduction("Vous ne pouvez pas créer d'utilisateur si vous n'êtes pas administrateur"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim FrmChangePassword As New ChangePassWord
        If FrmChangePassword.ShowDialog = DialogResult.OK Then
            Dim UserName As String = Pols.CurrentDatarow("DESIGNATION")
            Dim Pwd As String = FrmChangePassword.TxtPwd.Text
            If Not General.Isnull(Pold.GetDataScalar("select name from sysusers where name = '" & UserName.Replace("'", "''") & "'"), "") = "" Then
                If PolyMessage(App.Traduction("Etes-vous certain de vouloir modifier le mot de passe de l'utilisateur ") & UserName, "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    If Pold.ExecuteQuery("ALTER LOGIN [" & UserName.Replace("]", "]]") & "] WITH PASSWORD = '" & Pwd.Replace("'", "''") & "'", True) > -2 Then PolyMessage(App.Traduction("Mot de passe modifié avec succès"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                PolyMessage("Vous devez d'abord créer l'utilisateur sur la base de données en cochant Utilisateur Séquoia.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    Public Sub SQ_RestoreDataBaseAs()
        Dim OFileDialog As New OpenFileDialog With {.Filter = "Fchier de Sauvegarde|*.BAK|Tous les Fichiers|*.*"}
        If OFileDialog.ShowDialog = DialogResult.OK Then
            'Récupère les informations de la sauvegarde
            Dim DtInfoBase As DataTable = Pold.GetDataQuery("RESTORE HEADERONLY FROM DISK = N'" & OFileDialog.FileName.Replace("'", "''") & "'", "", True)
            If Not DtInfoBase Is Nothing Then
                Dim DbSource As String = DtInfoBase.Rows(0)("DataBaseName")
                Dim DbCible As String = PolyInputBox("Nom de votre nouvelle base (EX:SQPX_TEST)", "Restauration de Base", DbSource)
                If DbCible.ToLower = Pold.Database.ToLower Then
                    PolyMessage(App.Traduction("Vous ne pouvez pas nommer votre nouvelle base du nom de la base active"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                If Not DbCible = "" Then
                    'Il n'existe pas, on peut restaurer. Récupère le répertoire ou se situe le mdf sur le poste en cours.
                    Dim PathTo As String = Pold.GetDataScalar("SELECT physical_name FROM Sys.DataBase_files", True)
                    If PathTo = "" Then Return
                    PathTo = PathTo.Substring(0, PathTo.LastIndexOf("\"))

                    Dim SQL As String = "RESTORE DATABASE [" & DbCible.Replace("]", "]]") & "]"
                    SQL &= "FILE = N'" & DbSource.Replace("'", "''") & "' FROM  DISK = N'" & OFileDialog.FileName.Replace("'", "''") & "' WITH  FILE = 1,"
                    SQL &= "MOVE N'" & DbSource.Replace("'", "''") & "' TO N'" & PathTo.Replace("'", "''") & "\\" & DbCible.Replace("'", "''") & ".mdf',"
                    SQL &= "MOVE N'" & DbSource.Replace("'", "''") & "_log' TO N'" & PathTo.Replace("'", "''") & "\\" & DbCible.Replace("'", "''") & ".ldf',  NOUNLOAD,  STATS = 10"
                    Pold.ExecuteQuery(SQL, True)
                    PolyMessage(App.Traduction("Restauration de la base de données vers ") & DbCible & App.Traduction(" terminée."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                OFileDialog.Dispose()
            End If
        End If
    End Sub

    Public Sub SQ_GenerateurSaisie()
        GenerateurSaisie(False)
    End Sub

    Public Sub SQ_GenerateurSaisieDemand()
        GenerateurSaisie(True)
    End Sub

    Public Sub GenerateurSaisie(Demand As Boolean)
        If Not Pols.CurrentPol Is Nothing Then
            If Not Pols.CurrentPol.CurrentDt Is Nothing Then
                If Not Pols.CurrentPol.CurrentDt.Columns.Contains("TIERS") Then
                    PolyMessage(App.Traduction("Vous ne pouvez pas utiliser le générateur de saisie si votre polymorphe ne contient pas de champt TIERS"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                Dim FrmGen As New Gen_FSaisie(Demand)
                Dim LPersonnel As String = "{TIERS" & If(Demand, "", "$") & "}"
                FrmGen.LPersonnel = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, LPersonnel)
                FrmGen.ShowDialog()
                FrmGen.Dispose()
            End If
        End If
    End Sub

    Public Sub SQ_PolyPlanning(StartDate As DateTime)
    End Sub

    <StandardFunctionsAttribute("Créé le répertoire GED (clic droit GED)")>
    Public Sub SQ_CreateGED()
        If Not Pols.CurrentPol Is Nothing Then
            SQPZFunctions.Polymorphe.PolymorpheFunctions.GetPathGedAndCreateDirectory(Pols.CurrentPol.Xml, True, GetRDatas(Pols.CurrentPol, Nothing))
        End If
    End Sub

    <StandardFunctionsAttribute("Pour le paramètre RefreshAll, vous pouvez indiquer True pour rafraichir le polymorphe en cours, ou le nom (ID) d'un polymorphe parent.
Inscriver l'ID d'une action à Exécuter après avoir éxécuter la procédure (pratique pour imprimer des étiquettes par exemple)")>
    Public Sub SQ_FlashCB(ControlFunction As String, ExecProcedure As String, RefreshAllData As String, IndependantWindow As Boolean, IdAction As String, SoundSignal As Boolean)
        If Not Pols.CurrentFlash Is Nothing Then
            Pols.CurrentFlash.Dispose()
            Pols.CurrentFlash = Nothing
        End If
        Pols.CurrentFlash = New FlashCB(FlashCB.TypeFlash.CbOnly) With {.ExecProcedure = ExecProcedure, .ControlFunction = ControlFunction, .RefreshAllData = RefreshAllData, .IdSave = "CBOnly", .IdAction = IdAction, .SoundSignal = SoundSignal}
        If IndependantWindow Then
            Pols.CurrentFlash.Show()
        Else
            Pols.CurrentFlash.ShowDialog()
            Pols.CurrentFlash.Dispose()
            Pols.CurrentFlash = Nothing
        End If
    End Sub

    <StandardFunctionsAttribute("Pour le paramètre RefreshAll, vous pouvez indiquer True pour rafraichir le polymorphe en cours, ou le nom (ID) d'un polymorphe parent.
Inscriver l'ID d'une action à Exécuter après avoir éxécuter la procédure (pratique pour imprimer des étiquettes par exemple)")>
    Public Sub SQ_FlashCBQte(ControlFunction As String, ExecProcedure As String, RefreshAllData As String, ViewPrimaryCB As Boolean, IndependantWindow As Boolean, IdAction As String)
        If Not Pols.CurrentFlash Is Nothing Then
            Pols.CurrentFlash.Dispose()
            Pols.CurrentFlash = Nothing
        End If
        Pols.CurrentFlash = New FlashCB(If(ViewPrimaryCB, FlashCB.TypeFlash.PrimaryAndCbAndQty, FlashCB.TypeFlash.CbAndQty)) With {.ExecProcedure = ExecProcedure, .ControlFunction = ControlFunction, .RefreshAllData = RefreshAllData, .IdSave = If(ViewPrimaryCB, "PrimaryAndCbAndQty", "CbAndQty"), .IdAction = IdAction}
        If IndependantWindow Then
            Pols.CurrentFlash.Show()
        Else
            Pols.CurrentFlash.ShowDialog()
            Pols.CurrentFlash.Dispose()
        End If
    End Sub

    Public Sub SQ_Configurateur()
        If Not Pols.CurrentPol Is Nothing Then
            Dim OGrid As PolyGrid = Pols.CurrentPol.CurrentPolyGrid
            Dim Args As Appli.App.Configurateur_InitValue = Appli.App.GetInitValueToConfigurateur(OGrid.Pol.TableMain, OGrid.CurrentDr)
            If Args Is Nothing Then Return
            Dim FrmConf As New Sequoia_PX_NET.Configurateur
            FrmConf.Loaddata(Args.Id, Args.IdNum, Pols.CurrentPol.TableMain)
            FrmConf.ShowDialog()
            FrmConf.Dispose()
        End If
    End Sub

    Public Sub SQ_LoadAppli(AppliId As String, Tag As String)
        Try
            If AppliId IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(AppliId, "^[\w.\-]+$") Then
                PolyMessage("Identifiant d'application incorrect : " & AppliId, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim Rg As RegistryKey = Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Velbetor Informatique").CreateSubKey("Sequoia PX NET")
            Rg?.SetValue("Load_external_appli", General.Crypt(Pold.ConnectionString) & vbCrLf & Tag)
            Dim Pbt As String = Environment.CurrentDirectory & "\temp\appli.bat"
            If File.Exists(Pbt) Then File.Delete(Pbt)
            File.WriteAllText(Pbt, String.Format("explorer shell:appsfolder\{0}!App", AppliId))
            General.FollowHyperlink(Pbt)
        Catch ex As Exception
            PolyMessage(ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#Region "Fonction SQPZ_Config"
    Public Sub SQ_PZConfig()
        Try
            If Not Pols.CurrentDatarow.Table.TableName = "LG_GLOBALE" Then
                PolyMessage("Votre table principale doit-être LG_GLOBALE", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Dim Rg As RegistryKey = Registry.ClassesRoot.OpenSubKey("Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages")
            For Each NCnfg As String In Rg.GetSubKeyNames
                If NCnfg.StartsWith("3e55b3e1-b081-4c6b-8f7b-1509aec932e3") Then
                    Dim PathConf As String = Rg.OpenSubKey(NCnfg).GetValue("PackageRootFolder")
                    If PathConf = "" Then
                        PolyMessage("L'application SQPZ_Config n'est pas installé sur votre poste", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        'Lancement de l'application
                        Dim RgSeq As RegistryKey = Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Velbetor Informatique").CreateSubKey("Sequoia PX NET")
                        PathConf &= "\SQPZ_Config.exe"
                        If File.Exists(PathConf) Then
                            RgSeq.SetValue("Configurateur", General.Crypt(Pold.ConnectionString) & vbCrLf & Pols.CurrentDatarow("ID").ToString)
                            Dim LsWindows = GetEnumerateWindows()
                            Dim WindowFound As Boolean = False

                            For Each Ls In LsWindows
                                If Ls.StartsWith("Configurateur Séquoia") Then
                                    'Cherche si la fenêtre n'est pas masquée, si elle visible, ne lance pas la relance
                                    Dim Handle As IntPtr = FindWindow(Nothing, Ls)
                                    Dim MyRect As RECT
                                    If GetWindowRect(Handle, MyRect) = True Then
                                        If MyRect.Left = -16384 Then
                                            SetWindowPos(Handle, IntPtr.Zero, 10, MyRect.Top, 0, 0, 1)
                                            ShowWindow(Handle, 1)
                                            SetForegroundWindow(Handle)
                                            WindowFound = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next

                            If Not WindowFound Then
                                Dim Pbt As String = Application.StartupPath & "\temp\cf.bat"
                                If File.Exists(Pbt) Then File.Delete(Pbt)
                                File.WriteAllText(Pbt, "explorer shell:appsfolder\3e55b3e1-b081-4c6b-8f7b-1509aec932e3_59k0k9kk2sks4!App")

                                Process.Start(New ProcessStartInfo With {.FileName = Pbt, .WindowStyle = ProcessWindowStyle.Hidden})
                                Thread.Sleep(3000)
                                LsWindows = GetEnumerateWindows()
                            End If
                            'En attente de l'appli extérieure
                            While GetConfExists(LsWindows)
                                Thread.Sleep(50)
                                LsWindows = GetEnumerateWindows()
                            End While
                            'Rafraichir les données du polymorpe
                            Pols.CurrentPol.RefreshCurrentData(Pols.CurrentPol)
                        Else
                            PolyMessage("L'application SQPZ_Config n'est pas installé sur votre poste", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            PolyMessage("Vous ne pouvez pas appeler le configurateur à partir de ce formulaire", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Shared Function GetConfExists(ByVal Ls As Generic.List(Of String))
        For Each WindowTitle As String In Ls
            If WindowTitle.StartsWith("Configurateur Séquoia") Then
                'Cherche si la fenêtre n'est pas masquée, si elle visible, ne lance pas la relance
                Dim Handle As IntPtr = FindWindow(Nothing, WindowTitle)
                Dim MyRect As RECT
                If GetWindowRect(Handle, MyRect) = True Then
                    If MyRect.Left = -16384 Then
                        ShowWindow(Handle, 0)
                        Return False
                    End If
                    Return True
                End If
            End If
        Next
        Return False
    End Function
    Public Sub SQ_SQPZConfig()
        Try
            If Not Pols.CurrentDatarow.Table.TableName = "LG_GLOBALE" Then
                Return
            End If
            Dim PathConf As String = "C:\SQPZConfig\SQPZConfig.exe"
            If Not File.Exists(PathConf) Then
                PolyMessage("L'application SQPZConfig doit être installée dans C:\SQPZConfig sur votre poste", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            Registry.CurrentUser.CreateSubKey("Software").CreateSubKey("Velbetor Informatique").CreateSubKey("Sequoia PX NET").SetValue("Configurateur", General.Crypt(Pold.ConnectionString) & vbCrLf & Pols.CurrentDatarow("ID").ToString)
            Dim LsWindows = GetEnumerateWindows()
            Dim WindowFound As Boolean = False

            For Each Ls In LsWindows
                If Ls.StartsWith("Configurateur Séquoia") Then
                    'Cherche si la fenêtre n'est pas masquée, si elle visible, ne lance pas la relance
                    Dim Handle As IntPtr = FindWindow(Nothing, Ls)
                    Dim MyRect As RECT
                    If GetWindowRect(Handle, MyRect) = True Then
                        If MyRect.Left = -16384 Then
                            SetWindowPos(Handle, IntPtr.Zero, 10, MyRect.Top, 0, 0, 1)
                            ShowWindow(Handle, 1)
                            SetForegroundWindow(Handle)
                            WindowFound = True
                            Exit For
                        End If
                    End If
                End If
            Next
            If Not WindowFound Then
                Pold.SetConfig("SQPZConfig", "run")
                Process.Start(New ProcessStartInfo With {.FileName = PathConf, .WindowStyle = ProcessWindowStyle.Hidden})
                Thread.Sleep(3000)
                LsWindows = GetEnumerateWindows()
            End If
            'En attente de l'appli extérieure
            Do
                Thread.Sleep(250)
            Loop While Pold.GetConfig("SQPZConfig") = "run"
            Pols.CurrentPol.RefreshCurrentData(Pols.CurrentPol)
        Catch ex As Exception
            PolyMessage("Vous ne pouvez pas appeler le configurateur à partir de ce formulaire", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

    Public Sub SQ_CalculBesoinParralele()
        Dim d1 As DateTime = Now


        Dim CptProcess As Short = 0
        Dim CompleteString As String = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, "{LG_GLOBALE.ID$}").Replace("'", "")
        Cursor.Current = Cursors.WaitCursor

        For Each Lg As String In CompleteString.Split(",")
            CptProcess += 1
            Task.Run(
                  Sub()
                      Pold.ExecuteQuery("EXEC Calcul_Besoin_Lg '" & Lg & "', 0,0", True)
                      CptProcess -= 1
                  End Sub)
        Next
        While CptProcess > 0
            'Attendre la fin des traitements
        End While
        PolyStatusInfos("Calcul des besoins en mode parralèle effectué en " & General.GetDifTimeSecond(d1, Now))
        Cursor.Current = Cursors.Default
    End Sub

    Public Sub SQ_NewRecord()
        InitNewDataRow(Pols.CurrentPolyGrid)
    End Sub

    Public Sub SQ_DeleteRecord()
        PolyGrid_DeleteRecord(Pols.CurrentPolyGrid)
    End Sub

    Public Sub SQ_GetApplicationWordToTranslate()
        Dim LstLangue As New PolyList(Pols)
        LstLangue.LoadData("SELECT VALEUR FROM SYS_LISTE WHERE SYS_LISTE = 'Langue'")
        If Not LstLangue.ShowDialog = DialogResult.Cancel Then
            Language = LstLangue.Result.Replace("'", "''")
            Dim Dt = Pold.GetDataQuery("SELECT CONVERT(NVarchar(MAX), XML) XML FROM POLYMENU3 UNION SELECT CONVERT(NVarchar(MAX), XML) FROM POLYMORPHE3")
            Dim Xml As XmlDocument
            For Each Dr As DataRow In Dt.Rows
                Xml = New XmlDocument
                Xml.LoadXml(Dr("XML"))
                AnalyzeFragment(Xml, "TITLE", "Applcation-Titre Menu")
                AnalyzeFragment(Xml, "AIDE", "Applcation-Aide Menu")
                AnalyzeFragment(Xml, "cell", "Application-Polymorphe-cellule")
                AnalyzeFragment(Xml, "column", "Application-Polymorphe-colonne")
            Next
            AnalyzeMnu(Pols.Cmnu)
            AnalyzeMnu(Pols.CmnuCreate)
            AnalyzeMnu(Pols.CmnuTxtSearch)
            Dim Pg As New PolyGrid
            AnalyzeMnu(Pg.Cmnu)
            AnalyzeMnu(Pg.CmnuColumnHeader)
            AnalyzeMnu(Pg.CmnuText)
        End If
    End Sub

    <StandardFunctionsAttribute("Permet d'inscrire les coordonnées spatiales du ou des lignes séletionnées.")>
    Public Function SQ_GetSpatialPosition() As Boolean
        'Vérifie si le polymorphe contient les champs nécéssaires
        If Pols.CurrentPol Is Nothing Then Return False
        If Pols.CurrentPol.CurrentDt Is Nothing Then Return False
        If Pols.CurrentPol.CurrentDt.ExtendedProperties("TableMain") Is Nothing Then Return False
        '-----------------------
        Dim Dt As DataTable = Pols.CurrentPol.CurrentDt.ExtendedProperties("TableMain")
        If Dt.Columns.Contains("ADRESSE") And Dt.Columns.Contains("CP") And Dt.Columns.Contains("VILLE") And Dt.Columns.Contains("COORDONNEES") Then
            Dim Ls As Generic.List(Of DataRow)
            If Pols.CurrentPolyGrid.IsGrid Then
                Ls = Pols.CurrentPol.CurrentPolyGrid.SelectedRows
            Else
                Ls = New Generic.List(Of DataRow) From {Pols.CurrentDatarow}
            End If
            Dim Cpt As Integer = 1
            For Each Dr As DataRow In Ls
                StInfos.Text = "Traitement Coordonnées fiche " & Cpt.ToString & "/" & Ls.Count - 1

                Dim CoordSpatialPos = GetSpatialPosition(General.Isnull(Dr("ADRESSE"), "") + "," + General.Isnull(Dr("CP"), "") + " " + General.Isnull(Dr("VILLE"), "") + " " + If(Dr.Table.Columns.Contains("PAYS"), General.Isnull(Dr("PAYS"), ""), ""))
                If Not CoordSpatialPos = "" Then
                    Pold.ExecuteQuery("UPDATE " & Dt.TableName & " SET COORDONNEES = '" & CoordSpatialPos & "' " & Pold.GetPrimaryWhere(Dr))
                End If
                Cpt = Cpt + 1
            Next
            StInfos.Text = "Traitement Termniné"

        Else
            PolyMessage("Votre Polymorphe doit contenir au minimum les champs ADRESSE, CP, VILLE et COORDONNEES", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return True
    End Function

    Public Function GetSpatialPosition(ByVal Address As String) As String
        Try
            If Address = "" Then Return Nothing
            Address = LattitudeLongitudeString.Replace("{address}", System.Net.WebUtility.UrlEncode(Address)) & "&key=YOUR_GOOGLE_MAPS_API_KEY"
            Dim Returned As String = System.Text.Encoding.UTF8.GetString(SQPZFunctions.Web.Http.GetByteFromAPI(Address))
            'Récupère la chaine avec l'information de la lattitude
            Returned = Returned.Substring(Returned.IndexOf("""location"""))
            Returned = Returned.Substring(Returned.IndexOf("{") + 1)
            Returned = Returned.Substring(0, Returned.IndexOf("}")).Replace(vbCr, "").Replace(vbLf, "")
            Dim Tmp As String = ""
            For Each Car As String In Returned
                If Char.IsDigit(Car) Or Car = "," Or Car = "." Then Tmp &= Car
            Next

            'Formatage pour PostGIS
            Return "POINT(" & Tmp.Replace(",", " ") & ")"
        Catch ex As Exception
            Return ""
        End Try
    End Function

    <StandardFunctionsAttribute("Permet d'afficher le premier enregistrement trouvé dans la liste de recherche.")>
    Public Sub SQ_ApplyFilterInCurrentPol(Filter As String)
        If Not Pols.CurrentPol Is Nothing Then
            Pols.CurrentPol.LoadData(Filter, False, Nothing)
        End If
    End Sub

    <StandardFunctionsAttribute("Filtre les données en fonction des cellules sélectionnées (clic droit Filtrer sur polymorphe)")>
    Public Sub SQ_ApplyFilterSelectedCells()
        If Not Pols.CurrentPol Is Nothing Then
            Pols.CurrentPolyGrid.FilterSelectedValues()
        End If
    End Sub

    <StandardFunctionsAttribute("Réinitialiser tous les Filtres")>
    Public Sub SQ_ReinitFilter()
        If Not Pols.CurrentPol Is Nothing Then
            Pols.CurrentPolyGrid.ReinitFilter()
        End If
    End Sub

    Private Sub AnalyzeMnu(Mnu As ToolStripDropDownMenu)
        For Each Cntl As ToolStripItem In Mnu.Items
            If Cntl.GetType Is GetType(ToolStripMenuItem) Then
                AddWordInTraduction(Cntl.Text, "ContextMenu")
                AddWordInTraduction(Cntl.ToolTipText, "ContextMenu")
                For Each CntlIn As ToolStripItem In DirectCast(Cntl, ToolStripMenuItem).DropDownItems
                    AddWordInTraduction(CntlIn.Text, "ContextMenu")
                    AddWordInTraduction(CntlIn.ToolTipText, "ContextMenu")
                Next
            End If
        Next
    End Sub

    Private Sub AnalyzeFragment(Xml As XmlDocument, Search As String, Type As String)
        For Each XElt As XmlElement In Xml.SelectNodes("descendant::" & Search)
            If Search = "cell" Or Search = "column" Then
                AddWordInTraduction(XElt.GetAttribute("field"), Type)
                AddWordInTraduction(XElt.GetAttribute("title"), Type)
            Else
                AddWordInTraduction(XElt.InnerText, Type)
            End If
        Next
    End Sub

    Private Sub AddWordInTraduction(Word As String, Type As String)
        If Not Word = "" AndAlso Not Word.Contains("{") Then
            Word = Word.Replace("'", "''")
            If Pold.GetDataScalar("SELECT MOT FROM TRADUCTION WHERE MOT = '" & Word & "' AND LANGUE = '" & Language & "'") = "" Then
                Pold.ExecuteQuery("INSERT TRADUCTION(MOT, LANGUE, RESULTAT, TYPE) SELECT '" & Word & "','" & Language & "','" & Word & "','" & Type.Replace("'", "''") & "'")
            End If
        End If
    End Sub

    <StandardFunctionsAttribute("Permet de sauvegarder dans un fichier XML l'ensemble des icônes des menus en vue de les restaurer sous un autre Séquoia")>
    Public Sub SQ_ExportIcons()
        Dim XmlDoc As New XmlDocument
        Dim Str As New StringBuilder
        Str.Append("<Sequoia_Icons>" & vbCrLf)
        Dim ListTitle As New Generic.List(Of String)
        Dim DtToView As DataTable = Pold.GetDataQuery("SELECT XML FROM POLYMENU3 ORDER BY IIF(ID = 'General', 'AAAAAA', ID)")
        For Each Drv As DataRow In DtToView.Rows
            Try
                XmlDoc.LoadXml(Drv("XML"))
                For Each OElt As XmlElement In XmlDoc.FirstChild.SelectNodes("descendant::actionparams")
                    If Not OElt.SelectSingleNode("TITLE") Is Nothing And Not OElt.SelectSingleNode("ICON") Is Nothing Then
                        If Not ListTitle.Contains(OElt.SelectSingleNode("TITLE").InnerText) And Not OElt.SelectSingleNode("TITLE").InnerText = "" Then
                            ListTitle.Add(OElt.SelectSingleNode("TITLE").InnerText)
                            Str.Append(vbTab & "<Elt>" & vbCrLf)
                            Str.Append(vbTab & vbTab & OElt.SelectSingleNode("TITLE").OuterXml & vbCrLf)
                            Str.Append(vbTab & vbTab & OElt.SelectSingleNode("ICON").OuterXml & vbCrLf)
                            Str.Append(vbTab & "</Elt>" & vbCrLf)
                        End If
                    End If
                Next
            Catch
            End Try
        Next
        Str.Append("</Sequoia_Icons>")
        Dim SvFileDialog As New SaveFileDialog With {.FileName = "Icones Sequoia PX " & Pold.Database & ".xml", .Filter = "Fichier xml|*.xml", .DefaultExt = "xml"}
        If SvFileDialog.ShowDialog = DialogResult.OK Then
            IO.File.WriteAllText(SvFileDialog.FileName, Str.ToString, Encoding.Default)
        End If
    End Sub

    <StandardFunctionsAttribute("Permet de restaurer à partir d'un fichier XML l'ensemble des icônes des menus")>
    Public Sub SQ_ImportIcons()
        Dim openFileDialog As New OpenFileDialog With {.Filter = "Fichier XML|*.xml"}
        If Not openFileDialog.ShowDialog = DialogResult.Cancel Then
            Dim StrXml As String = File.ReadAllText(openFileDialog.FileName)
            Dim XmlDocSource As New XmlDocument
            Dim XmlDocDest As New XmlDocument
            Try
                XmlDocSource.LoadXml(StrXml)
            Catch ex As Exception
                PolyMessage("Format de fichier incorrect, " & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End Try
            Dim DtToView As DataTable = Pold.GetDataQuery("SELECT ID, XML FROM POLYMENU3 ORDER BY IIF(ID = 'General', 'AAAAAA', ID)")
            For Each Drv As DataRow In DtToView.Rows
                Try
                    XmlDocDest.LoadXml(Drv("XML"))
                    For Each OEltDest As XmlElement In XmlDocDest.SelectNodes("descendant::actionparams")
                        For Each OElt As XmlElement In XmlDocSource.FirstChild.ChildNodes
                            Dim Encours As Boolean = (OElt.SelectSingleNode("TITLE").InnerText.ToLower = "en cours") And (OEltDest.SelectSingleNode("TITLE").InnerText.ToLower = "en cours")
                            If Not OEltDest.SelectSingleNode("TITLE") Is Nothing And Not OElt.SelectSingleNode("TITLE") Is Nothing And Not OElt.SelectSingleNode("ICON") Is Nothing Then
                                If OEltDest.SelectSingleNode("TITLE").InnerText.ToLower = OElt.SelectSingleNode("TITLE").InnerText.ToLower Then
                                    If OEltDest.SelectSingleNode("ICON") Is Nothing Then
                                        OEltDest.AppendChild(OEltDest.OwnerDocument.ImportNode(General.GetXmlElementFromString("<ICON>" & OElt.SelectSingleNode("ICON").InnerText & "</ICON>"), False))
                                    Else
                                        OEltDest.SelectSingleNode("ICON").InnerText = OElt.SelectSingleNode("ICON").InnerText
                                    End If
                                End If
                            End If
                        Next
                    Next
                    Pold.ExecuteQuery("UPDATE POLYMENU3 Set XML = '" & XmlDocDest.OuterXml.ToString.Replace("'", "''") & "' WHERE ID = '" & Drv("ID").ToString.Replace("'", "''") & "'")
                Catch
                End Try
            Next
            Pols.PMnu.LoadData(Pols.PMnu.Id, Nothing, True, True)
        End If
    End Sub


    <StandardFunctionsAttribute("Permet de Transformer un fchier xml en table, Mettre {DatasFromClipBoard} ou {FilenameFromClipBoard} pour récupérer le contenu ou  le/les fichiers sélectionnés du presse-papier." & vbCrLf &
                                 "    pour le codage, vous avez le choix entre default,utf7,utf8,utf32,ascii,bigendianunicode,unicode ")>
    Public Sub SQ_XmlToTable(FilenameOrContent As String, TableName As String, Codage As String)
        SQPZFunctions.Appli.StandardFunctions.XmlToTable(FilenameOrContent, TableName)
    End Sub

    <StandardFunctionsAttribute("Permet de Transformer un fchier json en table, Mettre {DatasFromClipBoard} ou {FilenameFromClipBoard} pour récupérer le contenu ou  le/les fichiers sélectionnés du presse-papier." & vbCrLf &
                                 "    pour le codage, vous avez le choix entre default,utf7,utf8,utf32,ascii,bigendianunicode,unicode ")>
    Public Sub SQ_JSonToTable(FilenameOrContent As String, TableName As String, Codage As String)
        SQPZFunctions.Appli.StandardFunctions.JsonToTable(FilenameOrContent, TableName)
    End Sub

    <StandardFunctionsAttribute("Permet de dupliquer l'article en cours d'affichage")>
    Public Sub SQ_Duplique_Article()
        If Not Pols Is Nothing Then
            If Not Pols.CurrentPol Is Nothing Then
                If Not Pols.CurrentDatarow Is Nothing Then
                    If Not Pols.CurrentDatarow.Table.Columns.Contains("ARTICLE") Then
                        PolyMessage("Vous devez avoir au moins une colonne ARTICLE dans le formulaire en cours", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    Dim FrmCopie As New Duplique_Article
                    FrmCopie.LoadData(Pols.CurrentDatarow("ARTICLE"))
                    If FrmCopie.ShowDialog = DialogResult.OK Then
                        SQ_ApplyFilterInCurrentPol("ARTICLE = '" & FrmCopie.TxtArticle.Text.Replace("'", "''") & "'")
                    End If
                    FrmCopie.Dispose()
                End If
            End If
        End If
    End Sub

    <StandardFunctionsAttribute("Permet de dupliquer l'article en cours d'affichage")>
    Public Sub SQ_Duplique_Article2()
        If Not Pols Is Nothing Then
            If Not Pols.CurrentPol Is Nothing Then
                If Not Pols.CurrentDatarow Is Nothing Then
                    If Not Pols.CurrentDatarow.Table.Columns.Contains("ARTICLE") Then
                        PolyMessage("Vous devez avoir au moins une colonne ARTICLE dans le formulaire en cours", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    Dim FrmCopie As New Duplique_Article2
                    FrmCopie.LoadData(Pols.CurrentDatarow("ARTICLE"))
                    If FrmCopie.ShowDialog = DialogResult.OK Then
                        SQ_ApplyFilterInCurrentPol("ARTICLE = '" & FrmCopie.TxtArticle.Text.Replace("'", "''") & "'")
                    End If
                    FrmCopie.Dispose()
                End If
            End If
        End If
    End Sub
    <StandardFunctionsAttribute("Permet de restaurer les enregistrements suprpimés sélectionné (uniquement journal des évènements)")>
    Public Sub SQ_RestoreRecord()
        If Not Pols.CurrentPol Is Nothing AndAlso Pols.CurrentPol.TableMain = "SYS_JOURNAL_EVT" Then
            If Pols.CurrentPolyGrid.SelectedRows.Count = 0 Then
                PolyMessage("Vous devez séelctionner au moins une ligne (entière)", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            'Recherche la requête
            Dim XmlDoc As New XmlDocument
            XmlDoc.LoadXml(Pold.GetDataScalar("SELECT XML FROM POLYMORPHE3 WHERE ID = '" & Pols.CurrentPolyGrid.SelectedRows(0)("POLYMORPHE_ID").Replace("'", "''") & "'"))
            Dim StrSql As String = XmlDoc.DocumentElement.SelectSingleNode("head/sql").InnerText
            Dim TbName As String = XmlDoc.DocumentElement.SelectSingleNode("head/tablemain").InnerText
            Dim Dt As DataTable = Pold.GetDataQuery(StrSql, TbName, False, True)
            'Créer les enregistrements et les sauvegarder
            Dim Cpt As Short = 1
            For Each Drv As DataRow In Pols.CurrentPolyGrid.SelectedRows
                Try
                    PolyStatusInfos("Récupération enr " & Cpt.ToString & "/" & Pols.CurrentPolyGrid.SelectedRows.Count.ToString)
                    Dim Val() As String = Drv("ANCIENNE_VALEUR").ToString.Split(";")
                    Dim Dr As DataRow = Dt.NewRow
                    For Each Dc As DataColumn In Dt.Columns
                        Try
                            Dr(Dc.ColumnName) = If(Not Val(Dc.Ordinal) = "", Val(Dc.Ordinal), DBNull.Value)
                        Catch ex As Exception
                            PolyMessage("L'info de la colonne " & Dc.ColumnName & " n'a pas pu être récupérée." & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try
                    Next
                    Dt.Rows.Add(Dr)
                    Pold.SaveDataRow(Dr)
                Catch ex As Exception
                    PolyMessage("Erreur de récupération enregistrment " & General.Isnull(Drv("ANCIENNE_VALEUR"), "") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
                Cpt += 1
            Next
        End If
    End Sub

    <StandardFunctionsAttribute("Permet d'interroger une API format Web et de récupérer la valeur dans Config")>
    Public Sub SQ_API_GetText(SQL As String, IdConfig As String)
        'Remplace les valeurs
        Dim SQL_Replace As String = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, SQL, True, True)
        Pold.SetConfig(IdConfig, General.Isnull(SQPZFunctions.Web.Http.GetStringFromAPI(SQL_Replace, ""), ""))
    End Sub

    <StandardFunctionsAttribute("Permet de poster le contenu d'une requête vers un site, n'oublier pas de mettre FOR JSON AUTO a la fin de la ")>
    Public Sub SQ_API_Post(SQL As String, Url As String, AccessToken As String)
        'Remplace les valeurs
        Dim SQL_Replace As String = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, SQL, True, True)
        SQL_Replace = SQPZFunctions.Web.Http.HttpPost(Url, SQL_Replace, AccessToken)
        PolyMessage(SQL_Replace, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    <StandardFunctionsAttribute("Permet d'appliquer un filtre sur les colonnes du polymorphe en-cours, votre requête doit comporter les deux champs NOM_COLONNE, FILTRE")>
    Public Sub SQ_SetFilter(SQL As String)
        Dim Pg As PolyGrid = Pols.CurrentPolyGrid
        If Not Pg Is Nothing Then
            Dim Dt As DataTable = Pold.GetDataQuery(SQL, LoadSchema:=True)
            If Not Dt Is Nothing Then
                'Créer le filtre
                Dim Lst As New SortedList
                For Each Dr As DataRow In Dt.Rows
                    If Pg.CurrentDt.Columns.Contains(Dr(0)) Then
                        Lst.Add(Dr(0), Dr(1))
                    End If
                Next
                If Lst.Count > 0 Then
                    Pg.CurrentFilter = Lst
                    SetFilter(Pg, GetFilter(Pg))
                End If
            End If
        End If
    End Sub

    <StandardFunctionsAttribute("Vous permet de récupérer vos mail dans TIERS_SUIVI")>
    Public Sub SQ_LoadImapMails()
    End Sub

    <StandardFunctionsAttribute("Vous permet de récupérer la liste des dossiers de votre boite mail")>
    Public Sub SQ_LoadImapFoldersInfos()
    End Sub

End Class
