' Drives the control's notification timer, its context menu for administration, and a few
' properties. SQLNotification reads the current database user's unvalidated MESSAGE rows, shows
' MSG: text at once and leaves a POL: or POD: string in MsgNotification. Tps_SC_Tick later splits
' that string on "¥" to open a form or show a PolyNotif popup. TestActionForUser counts due
' follow-ups on a background task into NewAction, which the timer uses with NewMessage to blink or
' reset BtnAction. Menu handlers run administrative SQL through Pold, and TSAdmin_Click swaps that
' connection between the stored user and sa, keeping SQPZFunctions.General.Pold and the local Pold
' pointing at the same object.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Microsoft.SqlServer
Imports Microsoft.VisualBasic.FileIO
Imports SQPZFunctions
Imports Microsoft.Web.WebView2.Core
Imports System.Security.Claims

Partial Public Class Polymorphes
    Inherits UserControl

    ''' <summary>
    ''' Each tick first consumes any pending MsgNotification, then updates the action indicator. A
    ''' POD: message or any other message returns early, so the indicator is left alone on that
    ''' tick.
    ''' </summary>
    Public Sub Tps_SC_Tick(sender As Object, e As EventArgs) Handles Tps_SC.Tick
        If MsgNotification <> "" Then
            ' Field layout: part 0 is the prefixed text, part 1 the sender and part 2 the original
            ' message (POD: only). The message must have at least 4 characters, or Substring
            ' throws.
            Dim parts() As String = MsgNotification.Split("¥")
            Dim PolType = parts(0).Substring(0, 4)
            Select Case PolType
                Case "POL:"
                    ' Arguments after "POL:" may be separated by ";" or ",". For example,
                    ' "POL:Clients;X;Y;Z" gives args {Clients,X,Y,Z}, so the call is
                    ' LoadPolymorphe("Clients","Z",,"Y") and then LoadData("X"). "POL:Clients;X"
                    ' gives LoadPolymorphe("Clients","X",,Nothing).
                    Dim args() As String = parts(0).Substring(4).Replace(";", ",").Split(",")
                    LoadPolymorphe(args(0), If(args.Length > 3, args(3), If(args.Length > 1, args(1), Nothing)),, If(args.Length > 2, args(2), Nothing))
                    If Pols.CurrentPol IsNot Nothing AndAlso Pols.CurrentPol.PolySearch IsNot Nothing Then
                        Dim tps = Now
                        ' Loops until the loaded form reports LoadDataComplete or 30 seconds have
                        ' passed. On timeout it forces the flag to True so later waits on the same
                        ' search do not stall again.
                        Do While Pols.CurrentPol.PolySearch.LoadDataComplete = False
                            If tps < Now.AddSeconds(-30) Then
                                Pols.CurrentPol.PolySearch.LoadDataComplete = True
                                Exit Do
                            End If
                        Loop
                    End If
                    ' With four or more arguments, the second one is loaded as data only after the
                    ' form is open. The first call used the fourth argument in its place.
                    If args.Length > 3 Then Pols.CurrentPol.LoadData(args(1))
                Case "POD:"
                    Dim Pdn As New PolyNotif
                    ' Text after "POD:" is shown in the popup. PolsArgs keeps the original message
                    ' without its prefix, i.e. the POL-style arguments.
                    Pdn.Lbl.Text = parts(0).Substring(4)
                    Pdn.User = parts(1)
                    Pdn.PolsArgs = parts(2).Substring(4)
                    ' Places the popup 5 pixels from the right and bottom, computed from the
                    ' control's Width and Height.
                    Pdn.Location = PointToScreen(New Point(Width - Pdn.Width - 5,
                                                                    Height - Pdn.Height - 5))
                    Pdn.Show(Me)
                    MsgNotification = ""
                    Exit Sub
                Case Else
                    Dim pd As New PolyNotif
                    pd.Lbl.Text = parts(0)
                    pd.User = parts(1)
                    pd.Location = PointToScreen(New Point(Width - pd.Width - 5,
                                                                    Height - pd.Height - 5))
                    pd.Show(Me)
                    MsgNotification = ""
                    Exit Sub
            End Select
            ' Only the POL: branch reaches this point, so it clears the notification and falls
            ' through to the indicator update.
            MsgNotification = ""
        End If

        ' The Tag check assigns the green image once, not on every quiet tick.
        If NewMessage = False And NewAction = 0 Then
            If BtnAction.Tag <> "Vert" Then
                BtnAction.BackgroundImage = My.Resources.Tache_Vert
                BtnAction.Tag = "Vert"
            End If
        Else
            'RefreshDatasNewMessage est à true si passage par lecture ou création d'un message
            '- Reset de RefreshDatasNewMessage juste après Lecture
            '- Création de RefreshDatasNewMessage après avoir lu la valeur
            ' donc création à false et donc après lecture remise à False pour attendre un nouveau message)
            If NewMessage AndAlso RefreshDatasNewMessage AndAlso CurrentPol IsNot Nothing Then
                ' A new message on the speaker corner form, or on a form whose parent is that
                ' form, only refreshes it. The jump skips the blinking and still resets
                ' RefreshDatasNewMessage.
                If CurrentPol Is SpeakerCornerPol Then
                    SpeakerCornerPol.RefreshDatas()
                    NewMessage = False
                    GoTo NextTestAction
                ElseIf CurrentPol.ParentPolymorphe IsNot Nothing AndAlso CurrentPol.ParentPolymorphe Is SpeakerCornerPol Then
                    CurrentPol.ParentPolymorphe.RefreshDatas()
                    NewMessage = False
                    GoTo NextTestAction
                End If
            End If
            Try
                ' The "Rouge" tag stops the tooltip being reset on every tick while actions are
                ' pending. Clearing the tag lets the green branch take over once NewAction returns
                ' to 0.
                If NewAction > 0 Then
                    If BtnAction.Tag <> "Rouge" Then
                        Tp.SetToolTip(BtnAction, Appli.Traduction("Vous avez des actions non réalisées."))
                        BtnAction.Tag = "Rouge"
                    End If
                Else
                    Tp.SetToolTip(BtnAction, Appli.Traduction("Vous n'avez aucune action en cours."))
                    BtnAction.Tag = ""
                End If
            Catch ex As Exception

            End Try
            ' BtnShared flips on each tick, so the image alternates between red and black and the
            ' button blinks for as long as a message or action is pending.
            BtnAction.BackgroundImage = If(BtnShared, My.Resources.Tache_Rouge, My.Resources.Tache_Noir)
            BtnShared = Not BtnShared
NextTestAction:
            ' Reset after each pass, so a speaker corner refresh happens once per new message, not
            ' on every tick.
            RefreshDatasNewMessage = False
        End If
    End Sub
    Private Sub RefreshSCPol()
        If Pols.SpeakerCornerPol IsNot Nothing Then
            Pols.SpeakerCornerPol.RefreshDatas()
        End If
    End Sub
    ''' <summary>
    ''' Counts this user's follow-ups whose reminder date is now or earlier and whose SOLDE is null
    ''' or 0. The count runs on the thread pool so the query, given a 30000 timeout, does not hold
    ''' up the caller. Any failure is swallowed and leaves NewAction unchanged.
    ''' </summary>
    Public Sub TestActionForUser()
        Dim act = Sub()
                      Try
                          NewAction = Pold.GetDataScalar("SELECT COUNT(*) FROM TIERS_SUIVI WHERE UTILISATEUR = USER AND DATE_RAPPEL <= GetDate() AND ISNULL(SOLDE,0) = 0", False, False, 30000)
                      Catch
                      End Try
                  End Sub
        Task.Run(act)
    End Sub
    Private Sub TxtSearch_GotFocus(sender As Object, e As EventArgs) Handles _
     Pnl_Right.GotFocus, TxtSearch.GotFocus, Me.GotFocus
        ' Focusing the side panel, the search box or the control itself closes any open submenu.
        HideSubMenu(0)
    End Sub
    Private Sub Pnl_Right_Click(sender As Object, e As EventArgs) Handles Pnl_Right.Click
        HideSubMenu(0)
    End Sub
    Public Sub SQLNotification()
        ' Newest rows come first. Because each POL: or POD: row overwrites MsgNotification, the
        ' oldest pending one is what the timer ends up showing, while every row read is marked as
        ' validated.
        Dim DTnotif = Pold.GetDataQuery("SELECT ID, MESSAGE, VALIDE, CREATEUR FROM MESSAGE 
                                                 WHERE UTILISATEUR = USER AND ISNULL(VALIDE,0) = 0 AND LEFT(MESSAGE,4) IN ('MSG:','POL:','POD:')                                                 
                                                 ORDER BY DATE_CREATION DESC", "MESSAGE")
        For Each drNotif As DataRow In DTnotif.Rows
            Try
                Dim Message As String = Isnull(drNotif("MESSAGE"), "")
                If Message.ToUpper.StartsWith("MSG:") Then
                    PolyMessage(Message.Substring(4), "Séquoia PX.NET")
                ElseIf Message.ToUpper.StartsWith("POL:") Then
                    MsgNotification = Message
                ElseIf Message.ToUpper.StartsWith("POD:") Then
                    ' Builds the three "¥"-separated fields that Tps_SC_Tick expects: popup text,
                    ' creator and the full original message.
                    MsgNotification = "POD:" + drNotif("CREATEUR") + " veux afficher un Polymorphe, cliquez pour visualiser." + "¥" + drNotif("CREATEUR") + "¥" + Message
                Else
                    MsgNotification = "Vous avez un message de " + drNotif("CREATEUR") + "¥" + drNotif("CREATEUR")
                End If
                ' Marks the row as handled so the next call does not read it again. If an
                ' exception occurs before the save, the row stays unvalidated and is picked up
                ' next time.
                drNotif("VALIDE") = True
                Pold.SaveDataRow(drNotif)
            Catch ex As Exception

            End Try
        Next
    End Sub
    Private Sub Cmnu_Opening(sender As Object, e As CancelEventArgs) Handles Cmnu.Opening
        ' The admin switch is hidden only when connected directly as dbo with no stored user to
        ' return to. Most other admin items need a dbo connection.
        TSAdmin.Visible = Not (Pold.Username = "dbo" And CurrentUser = "")
        TSMenuProg.Enabled = Pold.Username = "dbo"
        TSDeleteMenu.Enabled = PMnu.Id <> "General"
        TSInstallService.Enabled = Pold.Username = "dbo"
        TSInstallApi.Enabled = Pold.Username = "dbo"
        ' A restart is offered only when the server name starts with this computer's name or
        ' Pold.IpIsServer is true, because the restart script runs on this machine.
        TSRestartSQLServer.Enabled = Pold.Username = "dbo" And (Pold.Server.ToLower.StartsWith(My.Computer.Name.ToLower, StringComparison.CurrentCultureIgnoreCase) Or Pold.IpIsServer)
        TSCopyBase.Enabled = Pold.Username = "dbo"
        TSReinitPwdSa.Enabled = Pold.Username = "dbo"
    End Sub
    Private Sub PBox_Sequoia_MouseDown(sender As Object, e As MouseEventArgs) Handles PBox_Sequoia.MouseDown
        Dim p As New Point(e.X, e.Y)
        p = PointToScreen(p)
        ' e.X is relative to the picture box but is converted with the control's PointToScreen.
        ' For a right-hand menu, the box sits at Width - PBox_Sequoia.Width, and subtracting
        ' Cmnu.Width makes the menu end at the click. For example, Width 1000, box 50, click at 10
        ' and menu 200 give an x of 760 before conversion.
        If MnuOnLeft = False Then p.X = p.X - Cmnu.Width + Width - PBox_Sequoia.Width
        Cmnu.Show(p)
    End Sub
    Private Sub TSAssist_Click(sender As Object, e As EventArgs) Handles TSAssist.Click
        HideSubMenu(0)
        ShowTV()
    End Sub
    Private Sub TSNewMenu_Click(sender As Object, e As EventArgs) Handles TSNewMenu.Click
' Execution jumps back to this label when the title already exists. An empty answer cancels.
AskName:
        Dim Id As String = PolyInputBox("Titre de votre Menu", "Polymorphe 3.0")
        If Id = "" Then Exit Sub
        ' Reserved names are rejected case-insensitively.
        If Id.ToLower = "programmation" Or Id.ToLower = "nouveautés" Then
            PolyMessage("Votre menu ne peut pas s'appeler Programmation ni Nouveautés. Ce sont des menus réservés.")
            Exit Sub
        End If
        If Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMENU3 WHERE ID = '" + Id.Replace("'", "''") + "'") > 0 Then
            PolyMessage(Appli.Traduction("Titre de Menu déjà existant, vous devez le modifier"))
            GoTo AskName
        End If
        ' Single quotes are doubled to fit the SQL literal. A new menu starts with an empty
        ' polymenus XML document.
        Pold.ExecuteQuery("INSERT POLYMENU3(ID, XML) SELECT '" + Id.Replace("'", "''") + "','<polymenus></polymenus>'")
        Appli.SaveConfig()
        LoadMenuAndConfig()
        ' After reloading, the new menu is opened by matching its text among items tagged "Perso".
        For Each mn In Cmnu.Items
            If mn.Tag = "Perso" AndAlso mn.Text = Id Then Menus_Click(mn, Nothing)
        Next
    End Sub
    Private Sub TSDeleteMenu_Click(sender As Object, e As EventArgs) Handles TSDeleteMenu.Click
        If PolyMessage("Etes-vous certain de vouloir supprimer le menu " + PMnu.Id + " ?", "Séquoia PX.NET",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
            Exit Sub
        End If
        ' Removes the menu currently shown; the Opening handler disables this item for "General".
        Pold.ExecuteQuery("DELETE POLYMENU3 WHERE ID = '" + PMnu.Id.Replace("'", "''") + "'")
        Appli.SaveConfig()
        LoadMenuAndConfig()
    End Sub
    Private Sub TSReinitPwdSa_Click(sender As Object, e As EventArgs) Handles TSReinitPwdSa.Click
        If PolyMessage("Etes-vous certain de vouloir réinitialiser le mot de passe SA", "Séquoia PX.NET",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
            Exit Sub
        End If
        Dim frm As New ChangePassWord
        If frm.ShowDialog() = DialogResult.OK Then
            ' The sa login is enabled before its password is set, then the application restarts.
            Pold.ExecuteQuery("ALTER LOGIN [sa] ENABLE")
            Pold.ExecuteQuery("ALTER LOGIN [sa] WITH PASSWORD=N'" + frm.TxtPwd.Text.Replace("'", "''") + "'")
            PolyMessage("Le mot de Passe a été modifié, Sequoia va redémarrer", "Séquoia PX.NET")
            Application.Restart()
        End If
    End Sub
    Private Sub TSRestartSQLServer_Click(sender As Object, e As EventArgs) Handles TSRestartSQLServer.Click
        If PolyMessage("Etes-vous certain de vouloir redémarrer SQL Serveur" + vbCrLf +
                            "l'ensemble des utilisateurs seront déconnectés pendant quelques secondes.", "Séquoia PX.NET",
                            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then
            Exit Sub
        End If
        ' SHUTDOWN stops the server, so the service has to be started again by the script written
        ' below.
        Pold.ExecuteQuery("SHUTDOWN")
        Dim PathBat As String = Application.StartupPath + "\Temp\" + "startsqlserver.bat"
        ' The script checks for admin rights with fltmc and, if they are missing, relaunches
        ' itself elevated through a temporary VBScript before running net start.
        Dim contentbat As String = "fltmc > nul 2>&1 || (title Wait the dialog BOX...&echo createobject^(""Shell.application""^).shellexecute ""%windir%\system32\cmd.exe"",""/c "" ^& chr^(34^) ^& ""%~$PATH:0"" ^& chr^(34^),"""",""runas"",1 > ""%temp%\GetAdmin.vbs""&""%temp%\GetAdmin.vbs""&exit)
net start ""SQL Server ("
        ' The service name is "SQL Server (instance)". For example, "HOST\SQLEXPRESS" gives
        ' SQLEXPRESS, and a name without a backslash gives MSSQLSERVER.
        If Pold.Server.Contains("\") Then
            contentbat += Pold.Server.Substring(Pold.Server.IndexOf("\") + 1)
        Else
            contentbat += "MSSQLSERVER"
        End If
        ' Closes the parenthesis and the quote opened in the net start line.
        File.WriteAllText(PathBat, contentbat + ")""")
        FollowHyperLink(PathBat)
    End Sub
    ''' <summary>
    ''' Toggles between the user's own login and sa. Entering: the current credentials are stored in
    ''' CurrentUser and CurrentUserPassword, and sa is connected with the dialog's password.
    ''' </summary>
    Private Sub TSAdmin_Click(sender As Object, e As EventArgs) Handles TSAdmin.Click
        If Not (SQPZFunctions.General.Pold.Username = "dbo" And CurrentUser = "") Then
            If CurrentUser = "" Then
                Dim frm As New Pwd_Form
                If frm.ShowDialog() <> DialogResult.OK Then Exit Sub
                Appli.SaveConfig()
                CurrentUser = Pold.Username
                CurrentUserPassword = Pold.PassWord
                SQPZFunctions.General.Pold = New PolyData(Pold.Server, Pold.Database, "sa", frm.Mt.Text)
                Pold = SQPZFunctions.General.Pold
                ' An empty Username means the sa connection failed. In that case control falls
                ' through and reconnects with the credentials just stored, so the user stays on
                ' their own login.
                If Pold.Username <> "" Then
                    LoadMenuAndConfig()
                    TSAdmin.Text = "Revenir en " + CurrentUser
                    ParentForm.Text = "Séquoia PX:NET" + Pold.Database.Replace("SQPX_", "") + ", serveur : " + Pold.Server + ", utilisateur : " + Pold.Username + "(" + CurrentUser + ") - Version " + SQPZFunctions.General.Version
                    ApplyUserUnlockRight()
                    Exit Sub
                End If
            End If
            ' Leaving admin mode, or after a failed sa login: restores the stored login and clears
            ' it, so the next click enters admin mode again.
            SQPZFunctions.General.Pold = New PolyData(Pold.Server, Pold.Database, CurrentUser, CurrentUserPassword)
            Pold = SQPZFunctions.General.Pold
            CurrentUser = ""
            CurrentUserPassword = ""
            LoadMenuAndConfig()
            LoadColor()
            TSAdmin.Text = "Passer en Mode Administrateur"
            ParentForm.Text = "Séquoia PX.NET " + Pold.Database.Replace("SQPX_", "") + ", serveur : " + Pold.Server + ", utilisateur : " + Pold.Username + " - Version " + SQPZFunctions.General.Version
            ApplyUserUnlockRight()
        End If
    End Sub
    Private Sub ApplyUserUnlockRight()
        ' dbo always has the right. Otherwise the DEVERROUILLER flag of the user's TIERS row
        ' decides.
        Dim UserUnlock = If(Pold.Username = "dbo", True, Pold.GetDataScalar("SELECT ISNULL(DEVERROUILLER,0) FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND DESIGNATION = USER"))
        If UserUnlock = Nothing Then
            ' When the flag lookup compares equal to Nothing, the right requires exactly one
            ' 'Déverrouiller' authorization row for the user.
            UserHasUnlockRight = (Pold.GetDataScalar("SELECT COUNT(*) FROM TIERS_AUTORISATIONS TS INNER JOIN TIERS T ON TS.TIERS = T.TIERS WHERE T.UTILISATEUR_SEQUOIA = 1 AND T.DESIGNATION = USER AND TS.VALEUR = 'Déverrouiller'") = 1 Or (Pold.Username = "dbo"))
        Else
            UserHasUnlockRight = UserUnlock
        End If
    End Sub
    Private Sub ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem2.Click
        If PolyMessage("Etes-vous certain de vouloir réinitialiser la taille des fenêtres", "Séquoia PX.NET", MessageBoxButtons.YesNo) = DialogResult.Yes And Appli.Config IsNot Nothing Then
            Try
                ' Clears every stored window dimension. A missing config node makes RemoveAll
                ' throw, and that is ignored.
                CType(Appli.Config.ChildNodes(0).SelectSingleNode("windowsdim"), XmlElement).RemoveAll()
            Catch
            End Try
        End If
    End Sub
    Private Sub TSCB_Click(sender As Object, e As EventArgs) Handles TSCB.Click
        FollowHyperLink(Application.StartupPath)
    End Sub

    Public Sub AddVoiceCommand(Phrase As String, N As Xml.XmlElement)
    End Sub
    Public ReadOnly Property CurrentDatarow As DataRow
        Get
            ' Returns Nothing when no form is current.
            Return If(CurrentPol Is Nothing, Nothing, CurrentPol.CurrentDr)
        End Get
    End Property
    Public Function CurrentPanel(o As Object) As Panel
        ' Only an object whose exact type is Polymorphe uses the active panel; anything else
        ' returns its late-bound parent.
        If o.GetType Is GetType(Polymorphe) Then
            Return GetActivePanel(o)
        Else
            Return o.parent
        End If
    End Function
    Public ReadOnly Property StopEvt As Boolean
        Get
            'si personnalisation elements on arrete traitement par polymorphe
            Return _StopEvt
        End Get
    End Property
    Private _CurrentPolyGrid As PolyGrid
    Public Property CurrentPolyGrid() As PolyGrid
        Get
            Return _CurrentPolyGrid
        End Get
        Set(ByVal value As PolyGrid)
            _CurrentPolyGrid = value
        End Set
    End Property
    Public ReadOnly Property ConnectionString() As String
        Get
            Return Pold.ConnectionString
        End Get
    End Property
    Public Property Tactile() As Boolean
        Get
            Return _Tactile
        End Get
        Set(ByVal Value As Boolean)
            TSTactile.Checked = Value
            ' Turning touch mode off also turns off the touch keyboard.
            If Value = False And TactileKeyboard = True Then
                TactileKeyboard = False
            End If
            ' Stored before DefaultRowHeight is computed, since that line reads the Tactile
            ' getter: 50 pixels in touch mode, 30 otherwise.
            _Tactile = Value
            DefaultRowHeight = IIf(Tactile, 50, 30)
            ' Pushes the mode to each tab's main form, then persists it in the config.
            For Each Tb As PolyTab In PTab.Lp
                If Tb.MainPol IsNot Nothing Then
                    Tb.MainPol.Tactile = Value
                End If
            Next
            'On met à jour cet élément dans Config
            Appli.SetConfigElement("Tactile", Value.ToString)
        End Set
    End Property
    Public Property TactileKeyboard() As Boolean
        Get
            Return _TactileKeyboard
        End Get
        Set(ByVal Value As Boolean)
            _TactileKeyboard = Value
            'On met à jour cet élément dans Config
            Appli.SetConfigElement("TactileKeyboard", Value.ToString)
        End Set
    End Property
    Public Sub PositioningMenuLeftRight()
        ' The menu item's caption always offers the opposite side from where the panel is docked.
        If MnuOnLeft Then
            TSMenuOnLeft.Text = "Menu à droite de l'écran"
            Pnl_Right.Dock = DockStyle.Left
        Else
            TSMenuOnLeft.Text = "Menu à gauche de l'écran"
            Pnl_Right.Dock = DockStyle.Right
        End If
    End Sub
    Private Sub TSCopieBase_Click(sender As Object, e As EventArgs) Handles TSCopyBase.Click
        If PolyMessage("Etes-vous sûre de vouloir lancer la copie de la base, l'opération peut durer quelques minutes...",
                        "Séquoia PX.NET", MessageBoxButtons.YesNo) = DialogResult.Yes Then
            PolyMessage(CopyBaseSQL(Pold.Server, Pold.Database, Pold.PassWord))
        End If
    End Sub

    Private Sub TS_APIKey_Click(sender As Object, e As EventArgs) Handles TS_APIKey.Click
        ' The key needs the "API Adresse" parameter to be set.
        If Pold.GetParameter("API Adresse") = "" Then
            PolyMessage("L'adresse de votre serveur API n'a pas été renseigné (Paramètres)." + vbCrLf +
                            "Demandez à votre administrateur de la renseigner.")
            Exit Sub
        End If
        Dim user As String
        Dim pwd As String
        ' dbo can pick any user. The current password is reused only for dbo itself; otherwise it
        ' is asked for, and dbo maps to the sa login.
        If Pold.Username = "dbo" Then
            Dim Lstuser = New PolyList(Nothing) With {.Text = "Pour quel utilisateur souhaitez-vous obtenir la clé"}
            Lstuser.LoadData("SELECT 'dbo' Nom, 0 INACTIF UNION SELECT DESIGNATION, INACTIF FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND DESIGNATION <> 'dbo'")
            If Lstuser.ShowDialog() <> DialogResult.OK Then Exit Sub
            user = Lstuser.Result
            If user = Pold.Username Then pwd = Pold.PassWord Else pwd = PolyInputBox("Mot de passe de l'utilisateur", "Polymorphe 3.0", , "", True)
            Dim Pd As New PolyData(Pold.Server, Pold.Database, If(user = "dbo", "sa", user), pwd)
            If Pd Is Nothing Then
                PolyMessage("Mot de passe incorrect")
                Exit Sub
            End If
            ' An empty Username means the login with that password failed.
            If Pd.Username = "" Then
                PolyMessage("Mot de passe incorrect")
                Exit Sub
            End If
        Else
            user = Pold.Username
            pwd = Pold.PassWord
        End If
        ' Deleting first keeps one ETIQUETTE row per user. The key encrypts server, database, user
        ' and password joined by "Ð".
        Pold.ExecuteQuery("DELETE ETIQUETTE WHERE UTILISATEUR = '" + user.Replace("'", "''") + "'")
        Pold.ExecuteQuery("INSERT ETIQUETTE (UTILISATEUR, COMMENTAIRE) SELECT '" + user.Replace("'", "''") +
            "', '" + SQPZFunctions.General.Crypt(Pold.Server + "Ð" + Pold.Database + "Ð" + user + "Ð" + pwd, "").Replace("'", "''") + "'")
        Action(General.GetXmlElementFromXElement(Appli.Xelt("xSQPZ_Mobility")), "Cmnu")
    End Sub

End Class
