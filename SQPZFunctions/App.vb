Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace Appli

    Partial Public Module App

#Region "Configuration locale"

        Private _Config As XmlDocument
        Private ReadOnly ConfigLock As New Object

        Private ReadOnly Property ConfigFile As String
            Get
                Return Path.Combine(General.UserRegistryKey, "config.xml")
            End Get
        End Property

        ''' <summary>
        ''' Configuration de l'utilisateur (racine &lt;config&gt;, sans déclaration) ; lue dans le fichier local tant que SetConfig ne l'a pas chargée de la base.
        ''' </summary>
        Public Property Config As XmlDocument
            Get
                SyncLock ConfigLock
                    If _Config Is Nothing Then
                        _Config = NewConfig(Nothing)
                        Try
                            If File.Exists(ConfigFile) Then _Config = NewConfig(File.ReadAllText(ConfigFile))
                        Catch ex As Exception
                        End Try
                    End If
                    Return _Config
                End SyncLock
            End Get
            Set(value As XmlDocument)
                _Config = value
            End Set
        End Property

        Private Function NewConfig(Xml As String) As XmlDocument
            Dim Doc As New XmlDocument
            Dim Root As XmlElement = General.GetXmlElementFromString(Xml)
            If Root Is Nothing OrElse Root.Name <> "config" Then
                Doc.AppendChild(Doc.CreateElement("config"))
            Else
                Doc.AppendChild(Doc.ImportNode(Root, True))
            End If
            Return Doc
        End Function

        ''' <summary>
        ''' Charge la configuration de l'utilisateur enregistrée dans la base (POLYCONFIG3 'Config') ; sans connexion ou sans copie en base, garde la configuration locale.
        ''' </summary>
        Public Sub SetConfig()
            Dim S As String = ""
            Try
                If General.Pold IsNot Nothing Then S = CStr(General.Isnull(General.Pold.GetConfig("Config"), ""))
            Catch ex As Exception
            End Try
            If S <> "" Then Config = NewConfig(S)
        End Sub

        Public Sub SaveConfig()
            Dim Xml As String
            SyncLock ConfigLock
                Xml = Config.OuterXml
            End SyncLock
            Try
                File.WriteAllText(ConfigFile, Xml)
            Catch ex As Exception
                General.ShowMsg(ex.Message, General.TypeMessage.InformationTips)
            End Try
            Try
                If General.Pold IsNot Nothing Then General.Pold.SetConfig("Config", Xml)
            Catch ex As Exception
            End Try
        End Sub

        Private Function ConfigPath(Key As String) As String
            Return String.Join("/", Key.Split("/"c).Where(Function(s) s <> "").Select(Function(s) XmlConvert.EncodeLocalName(s)))
        End Function

        ''' <summary>
        ''' Valeur rangée au chemin Key (segments quelconques séparés par "/") ; DefaultValue en texte si elle n'existe pas.
        ''' </summary>
        Public Function GetConfigElement(Key As String, DefaultValue As Object) As String
            SyncLock ConfigLock
                Dim P As String = ConfigPath(Key)
                Dim N As XmlNode = If(P = "", Nothing, Config.DocumentElement.SelectSingleNode(P))
                If N Is Nothing OrElse N.SelectSingleNode("*") IsNot Nothing Then Return If(DefaultValue Is Nothing, Nothing, CStr(DefaultValue))
                Return N.InnerText
            End SyncLock
        End Function

        Public Sub SetConfigElement(Key As String, Value As Object)
            SyncLock ConfigLock
                Dim P As String = ConfigPath(Key)
                If P = "" Then Return
                CreateXmlElement(P, Config.DocumentElement).InnerText = If(Value Is Nothing OrElse IsDBNull(Value), "", CStr(Value))
            End SyncLock
        End Sub

        ''' <summary>
        ''' Crée sous Parent les éléments manquants du chemin "a/b/c" et rend le dernier.
        ''' </summary>
        Public Function CreateXmlElement(Path As String, Parent As XmlElement) As XmlElement
            Dim E As XmlElement = Parent
            For Each Name As String In Path.Split("/"c)
                If Name = "" Then Continue For
                Dim C As XmlElement = TryCast(E.SelectSingleNode(Name), XmlElement)
                If C Is Nothing Then C = E.AppendChild(E.OwnerDocument.CreateElement(Name))
                E = C
            Next
            Return E
        End Function

#End Region

#Region "Traduction"

        Private Trads As New Dictionary(Of String, String)

        ''' <summary>
        ''' Charge les traductions (table TRADUCTION) de la langue de l'utilisateur (config "Langue" de la base, ou Language) ; aucune en français ou sans base.
        ''' </summary>
        Public Sub LoadTraduction(Optional Language As String = "")
            Dim D As New Dictionary(Of String, String)
            Try
                If General.Pold IsNot Nothing Then
                    If Language = "" Then Language = CStr(General.Isnull(General.Pold.GetConfig("Langue"), ""))
                    If Language <> "" AndAlso Not Language.StartsWith("Fran", StringComparison.OrdinalIgnoreCase) Then
                        Dim Dt As DataTable = General.Pold.GetDataQuery("SELECT MOT, LANGUE, RESULTAT FROM TRADUCTION", "", False, False, True)
                        If Dt IsNot Nothing Then
                            For Each Dr As DataRow In Dt.Rows
                                If String.Equals(CStr(General.Isnull(Dr("LANGUE"), "")), Language, StringComparison.OrdinalIgnoreCase) AndAlso CStr(General.Isnull(Dr("RESULTAT"), "")) <> "" Then D(CStr(General.Isnull(Dr("MOT"), ""))) = CStr(Dr("RESULTAT"))
                            Next
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Trads = D
        End Sub

        ''' <summary>
        ''' Traduction d'un texte de l'interface ; le texte lui-même quand il n'y en a pas.
        ''' </summary>
        Public Function Traduction(Text As String) As String
            Dim R As String = Nothing
            If Text IsNot Nothing AndAlso Trads.TryGetValue(Text, R) Then Return R
            Return Text
        End Function

#End Region

#Region "Xelt"

        Private XeltRoot As XElement

        ''' <summary>
        ''' Modèle XML nommé (descriptions de grilles, menus, squelettes) de la ressource Xelt.xml ; une copie à chaque appel, Nothing si le nom est inconnu.
        ''' </summary>
        Public Function Xelt(Name As String) As XElement
            If XeltRoot Is Nothing Then XeltRoot = XElement.Parse(General.GetStringOfResource("Xelt.xml"))
            Dim X As XElement = XeltRoot.Elements("xelt").FirstOrDefault(Function(e) String.Equals(CStr(e.Attribute("name")), Name, StringComparison.OrdinalIgnoreCase))
            If X Is Nothing OrElse X.Elements.FirstOrDefault Is Nothing Then Return Nothing
            Return New XElement(X.Elements.First)
        End Function

#End Region

#Region "Démarrage"

        ''' <summary>
        ''' Après la connexion : traductions et configuration de l'utilisateur de la nouvelle base.
        ''' </summary>
        Public Sub InitDefaultValues()
            Trads = New Dictionary(Of String, String)
            SetConfig()
        End Sub

        Public Function GetComputerFont() As List(Of String)
            Using F As New Drawing.Text.InstalledFontCollection
                Return F.Families.Select(Function(x) x.Name).ToList
            End Using
        End Function

        ''' <summary>
        ''' Les fonctions propres au client sont dans sa base : rien à vérifier côté bibliothèque.
        ''' </summary>
        Public Sub VerifPersoFunctions()
        End Sub

        ''' <summary>
        ''' Télécharge les données de mise à jour (paramètre "Adresse Mise à jour Données", fichier UpdateDataForSequoia_x_y_z.xml)
        ''' et ajoute leurs lignes aux tables ; sans adresse ou en cas d'échec, ne fait rien.
        ''' </summary>
        Public Sub DownloadXmlDataForSequoia()
            Try
                Dim Url As String = General.Pold.GetParameter("Adresse Mise à jour Données", "")
                If Url = "" Then Return
                Dim Ds As New DataSet
                Using W As New Net.WebClient
                    Ds.ReadXml(New StringReader(W.DownloadString(Url.TrimEnd("/"c) & "/UpdateDataForSequoia_" & General.Version.Replace(".", "_") & ".xml")), XmlReadMode.ReadSchema)
                End Using
                For Each Dt As DataTable In Ds.Tables
                    For Each Dr As DataRow In Dt.Rows
                        General.Pold.SaveDataRow(Dr, False)
                    Next
                Next
            Catch ex As Exception
            End Try
        End Sub

        Public Function InstallService(ConnectionString As String, Optional Flag As Boolean = False) As Task
            Throw New PlatformNotSupportedException(Traduction("L'installation du service n'est pas disponible sur ce poste."))
        End Function

        Public Function InstallAPI(ConnectionString As String) As Task
            Throw New PlatformNotSupportedException(Traduction("L'installation de l'API n'est pas disponible sur ce poste."))
        End Function

#End Region

#Region "Actions"

        ''' <summary>
        ''' Vrai quand l'utilisateur ou l'un de ses groupes a NON_VISIBLE (inversé si une ligne a INVERSE) dans la table de GetMenuVisibility.
        ''' </summary>
        Public Function GetActionVisibility(Dt As DataTable) As Boolean
            If Dt Is Nothing OrElse Dt.Rows.Count = 0 Then Return False
            Dim Hidden As Boolean = Dt.Select("UTILISATEUR IN (" & General.Pold.UserAndGroups & ") AND NON_VISIBLE = 1").Length > 0
            If Dt.Select("INVERSE = 1").Length > 0 Then Return Not Hidden
            Return Hidden
        End Function

        ''' <summary>
        ''' Même règle pour un élément &lt;actions&gt; : sa table menuvisibility ; sans élément, l'action est cachée.
        ''' </summary>
        Public Function GetActionVisibility(Action As XmlElement) As Boolean
            If Action Is Nothing Then Return True
            Dim Dt As DataTable = TablesDefinition.GetMenuVisibility
            XmlUtilities.FillDataTableWithXml(Action.SelectSingleNode("menuvisibility"), Dt)
            Return GetActionVisibility(Dt)
        End Function

        ''' <summary>
        ''' Exécute une "Fonction Système" : PARAMETERS nomme une fonction publique sans argument obligatoire de App ou de General.
        ''' </summary>
        Public Sub Action_SystemFunctions(Dr As DataRow)
            Dim Name As String = CStr(General.Isnull(Dr("PARAMETERS"), "")).Split("¶"c)(0).Trim
            For Each T As Type In {GetType(App), GetType(General)}
                Dim M = T.GetMethods(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static).FirstOrDefault(Function(x) x.Name.Equals(Name, StringComparison.OrdinalIgnoreCase) AndAlso x.GetParameters.All(Function(p) p.IsOptional))
                If M IsNot Nothing Then
                    M.Invoke(Nothing, M.GetParameters.Select(Function(p) p.DefaultValue).ToArray)
                    Return
                End If
            Next
            General.ShowMsg(Traduction("Fonction système inconnue : ") & Name, General.TypeMessage.Err_Message)
        End Sub

        ''' <summary>
        ''' Journal des modifications (SYS_JOURNAL_EVT) : champ préfixé de l'Id du polymorphe et de la clé de la ligne.
        ''' </summary>
        Public Sub InsertJournalEvt(PolymorpheId As String, Field As String, OldValue As String, NewValue As String, Dr As DataRow)
            Dim Key As String = ""
            Try
                If Dr IsNot Nothing Then Key = General.Pold.GetPrimaryWhere(Dr)
            Catch ex As Exception
            End Try
            Dim Nom As String = If(PolymorpheId, "") & " : " & Field & If(Key = "", "", " (" & Key & ")")
            General.Pold.ExecuteQuery("INSERT SYS_JOURNAL_EVT (NOM_CHAMP, ANCIENNE_VALEUR, NOUVELLE_VALEUR, CREATEUR) SELECT @p0, @p1, @p2, USER", False, 0,
                                      {Nom, If(OldValue, ""), If(NewValue, "")})
        End Sub

#End Region

#Region "Copier / coller des polymorphes et polyreports"

        Private Function CopyItem(Table As String, Id As String) As XElement
            Dim Xml As String = CStr(General.Isnull(General.Pold.GetDataScalar("SELECT XML FROM " & Table & " WHERE ID = @p0", Parameters:={Id}), ""))
            If Xml = "" Then Return Nothing
            Return New XElement("item", New XAttribute("table", Table), New XAttribute("id", Id), Xml)
        End Function

        ''' <summary>
        ''' Texte à copier d'un polymorphe (avec son menu et, si WithChildren, ses polymorphes attachés) ou d'un polyreport (avec ses sous-états).
        ''' </summary>
        Public Function GetCopyPoly(Type As String, Id As String, WithChildren As Boolean, Extra As Object) As String
            Dim Root As New XElement("sequoia_copypolymorphes", New XAttribute("type", Type.ToLower))
            Dim Done As New List(Of String)
            Dim Todo As New Queue(Of String)
            Todo.Enqueue(Id)
            Dim Table As String = If(Type.ToLower = "polyreport", "POLYREPORT", "POLYMORPHE3")
            While Todo.Count > 0
                Dim I As String = Todo.Dequeue
                If Done.Contains(I.ToUpper) Then Continue While
                Done.Add(I.ToUpper)
                Dim It As XElement = CopyItem(Table, I)
                If It Is Nothing Then Continue While
                Root.Add(It)
                If Table = "POLYMORPHE3" Then
                    Dim Mnu As XElement = CopyItem("POLYMENU3", "#Polymorphe#" & I)
                    If Mnu IsNot Nothing Then Root.Add(Mnu)
                End If
                If Not WithChildren Then Continue While
                Dim Doc As XmlElement = General.GetXmlElementFromString(It.Value)
                If Doc Is Nothing Then Continue While
                If Table = "POLYREPORT" Then
                    For Each S As XmlElement In Doc.SelectNodes("descendant::subreport")
                        If S.GetAttribute("reportname") <> "" Then Todo.Enqueue(S.GetAttribute("reportname"))
                    Next
                Else
                    For Each A As XmlElement In Doc.SelectNodes("head/attachpol//actionlist/DocumentElement/actionlist")
                        Dim Act As String = If(A.SelectSingleNode("ACTION")?.InnerText, "").ToLower
                        If (Act = "polymorphe" OrElse Act = "polymorphe secondaire") AndAlso A.SelectSingleNode("PARAMETERS") IsNot Nothing Then Todo.Enqueue(A.SelectSingleNode("PARAMETERS").InnerText.Split("¶"c)(0))
                    Next
                End If
            End While
            Return Root.ToString
        End Function

        ''' <summary>
        ''' Insère les définitions copiées par GetCopyPoly ; un Id déjà pris reçoit le suffixe _COPIE (sauf Overwrite). Rend l'Id du premier élément, "" en cas d'échec.
        ''' </summary>
        Public Function UpdatePolys(Type As String, Content As String, Overwrite As Boolean) As String
            Dim Root As XElement
            Try
                Root = XElement.Parse(Content)
            Catch ex As Exception
                Return ""
            End Try
            If Root.Name <> "sequoia_copypolymorphes" OrElse CStr(Root.Attribute("type")) <> Type.ToLower Then Return ""
            Dim Result As String = ""
            Try
                For Each It As XElement In Root.Elements("item")
                    Dim Table As String = CStr(It.Attribute("table"))
                    If Not {"POLYMORPHE3", "POLYMENU3", "POLYREPORT"}.Contains(Table) Then Continue For
                    Dim Id As String = CStr(It.Attribute("id"))
                    If Overwrite Then
                        General.Pold.ExecuteQuery("DELETE " & Table & " WHERE ID = @p0", False, 0, {Id})
                    Else
                        Dim Base As String = Id
                        Dim N As Integer = 1
                        While CInt(General.Pold.GetDataScalar("SELECT COUNT(*) FROM " & Table & " WHERE ID = @p0", Parameters:={Id})) > 0
                            Id = Base & "_COPIE" & If(N = 1, "", N.ToString)
                            N += 1
                        End While
                    End If
                    If General.Pold.ExecuteQuery("INSERT " & Table & "(ID, XML) SELECT @p0, @p1", True, 0, {Id, It.Value}) < 0 Then Return ""
                    If Result = "" Then Result = Id
                Next
            Catch ex As Exception
                General.ShowMsg(ex.Message, General.TypeMessage.Err_Message)
                Return ""
            End Try
            Return Result
        End Function

#End Region

#Region "Tiers, TVA, SIRET, configurateur"

        ''' <summary>
        ''' Paramètre "Contrôle TVA SIREN Tiers" : contrôle des numéros saisis sur les tiers.
        ''' </summary>
        Public ReadOnly Property ControlTvaSiren As Boolean
            Get
                Return General.IsTrue(General.Pold.GetParameter("Contrôle TVA SIREN Tiers", "False"))
            End Get
        End Property

        Public Function UpdatePolymorpheTiers(Dr As DataRow, NewValue As String, FieldName As String) As Task(Of Boolean)
            Dim Ok As Boolean = True
            If NewValue <> "" Then
                If FieldName.ToUpper.StartsWith("SIRET") OrElse FieldName.ToUpper.StartsWith("SIREN") Then
                    Ok = IsValidSiret(NewValue)
                    If Not Ok Then General.ShowMsg(Traduction("Erreur dans le numéro de SIRET."), General.TypeMessage.Err_Message)
                ElseIf FieldName.ToUpper.Contains("TVA") Then
                    Dim R = IsValidVatNumber(NewValue)
                    Ok = R.Item1
                    If Not Ok Then General.ShowMsg(R.Item2, General.TypeMessage.Err_Message)
                End If
            End If
            Return Task.FromResult(Ok)
        End Function

        ''' <summary>
        ''' SIRET (14 chiffres) ou SIREN (9 chiffres) avec sa clé de Luhn.
        ''' </summary>
        Public Function IsValidSiret(Value As Object) As Boolean
            Dim S As String = CStr(General.Isnull(Value, "")).Replace(" ", "")
            If Not Regex.IsMatch(S, "^(\d{9}|\d{14})$") Then Return False
            Dim Sum As Integer = 0
            For i As Integer = 0 To S.Length - 1
                Dim D As Integer = AscW(S(S.Length - 1 - i)) - 48
                If i Mod 2 = 1 Then D *= 2 : If D > 9 Then D -= 9
                Sum += D
            Next
            Return Sum Mod 10 = 0 OrElse (S.StartsWith("356000000") AndAlso S.Sum(Function(c) AscW(c) - 48) Mod 5 = 0)
        End Function

        ''' <summary>
        ''' Numéro de TVA intracommunautaire : forme du pays et, pour la France, clé calculée sur le SIREN.
        ''' </summary>
        Public Function IsValidVatNumber(Value As Object) As (Boolean, String)
            Dim S As String = CStr(General.Isnull(Value, "")).Replace(" ", "").Replace(".", "").Replace("-", "").ToUpper
            Dim Forms As New Dictionary(Of String, String) From {
                {"AT", "U\d{8}"}, {"BE", "[01]\d{9}"}, {"BG", "\d{9,10}"}, {"CY", "\d{8}[A-Z]"}, {"CZ", "\d{8,10}"}, {"DE", "\d{9}"}, {"DK", "\d{8}"},
                {"EE", "\d{9}"}, {"EL", "\d{9}"}, {"ES", "[A-Z0-9]\d{7}[A-Z0-9]"}, {"FI", "\d{8}"}, {"FR", "[A-Z0-9]{2}\d{9}"}, {"HR", "\d{11}"},
                {"HU", "\d{8}"}, {"IE", "\d[A-Z0-9+*]\d{5}[A-Z]{1,2}"}, {"IT", "\d{11}"}, {"LT", "(\d{9}|\d{12})"}, {"LU", "\d{8}"}, {"LV", "\d{11}"},
                {"MT", "\d{8}"}, {"NL", "\d{9}B\d{2}"}, {"PL", "\d{10}"}, {"PT", "\d{9}"}, {"RO", "\d{2,10}"}, {"SE", "\d{12}"}, {"SI", "\d{8}"},
                {"SK", "\d{10}"}, {"XI", "(\d{9}|\d{12})"}}
            If S.Length < 4 OrElse Not Forms.ContainsKey(S.Substring(0, 2)) OrElse Not Regex.IsMatch(S.Substring(2), "^" & Forms(S.Substring(0, 2)) & "$") Then
                Return (False, Traduction("Erreur dans le numéro de TVA Intracommunautaire."))
            End If
            If S.StartsWith("FR") AndAlso IsNumeric(S.Substring(2, 2)) Then
                Dim Siren As Long = CLng(S.Substring(4))
                If CInt(S.Substring(2, 2)) <> (12 + 3 * (Siren Mod 97)) Mod 97 Then Return (False, Traduction("Erreur dans la clé du numéro de TVA Intracommunautaire."))
            End If
            Return (True, "")
        End Function

        ''' <summary>
        ''' Dépôt sur la plateforme de facturation (grille ET_GLOBAL_PA_EXPORT) : rien de particulier ici, la validation ordinaire suit.
        ''' </summary>
        Public Function UpdatePolymorphDepotPlateform(Dr As DataRow, NewValue As String, FieldName As String) As Boolean
            Return False
        End Function

        Public Class Configurateur_InitValue
            Public Id As Object
            Public IdNum As Integer
        End Class

        ''' <summary>
        ''' Paramètre "Configurateur Ouverture Automatique".
        ''' </summary>
        Public ReadOnly Property ConfigurateurAutoOpen As Boolean
            Get
                Return General.IsTrue(General.Pold.GetParameter("Configurateur Ouverture Automatique", "False"))
            End Get
        End Property

        ''' <summary>
        ''' Ligne de LG_GLOBALE (Id) ou de BESOIN (IdNum) à ouvrir dans le configurateur ; Nothing pour une autre table ou une ligne sans ID.
        ''' </summary>
        Public Function GetInitValueToConfigurateur(TableMain As String, Dr As DataRow) As Configurateur_InitValue
            If Dr Is Nothing OrElse Not Dr.Table.Columns.Contains("ID") OrElse IsDBNull(Dr("ID")) Then Return Nothing
            Select Case TableMain
                Case "LG_GLOBALE"
                    Return New Configurateur_InitValue With {.Id = New Guid(Dr("ID").ToString)}
                Case "BESOIN"
                    Return New Configurateur_InitValue With {.IdNum = CInt(Dr("ID"))}
            End Select
            Return Nothing
        End Function

#End Region

#Region "Raccourcis de PolyData (appelés sans qualification)"

        Public Function GetDataScalar(SQL As String, Optional NoMessage As Boolean = False, Optional ThrowError As Boolean = False, Optional Timeout As Integer = 30000) As Object
            Return General.Pold.GetDataScalar(SQL, NoMessage, ThrowError, Timeout)
        End Function

        Public Function ExecuteQuery(SQL As String, Optional Alert As Boolean = False, Optional Timeout As Integer = 0) As Integer
            Return General.Pold.ExecuteQuery(SQL, Alert, Timeout)
        End Function

        Public Function GetConfig(Key As String) As String
            Return General.Pold.GetConfig(Key)
        End Function

        Public Sub SetConfig(Key As String, Value As Object)
            General.Pold.SetConfig(Key, Value)
        End Sub

#End Region

    End Module

End Namespace
