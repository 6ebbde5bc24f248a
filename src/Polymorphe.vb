' Builds and runs a composite data view: a multi-row grid (Gr) and a single-record form (Un) share
' one DataTable, whose query, main table, key and layout come from an XML definition read from
' POLYMORPHE3 or passed in. Build reads that definition, fills the data through LoadData and
' creates nested Polymorphe instances or graphs in four side and bottom panels from
' head/attachpol. Each child filters its rows on its parent's current row through its Link.
' Refreshes run both ways: LoadData and RefreshCurrentData reload attached children, and a child's
' refresh calls its parent's RefreshCurrentData with itself, so the parent skips reloading that
' child. Data calls depend on Build having set Xml, because TableMain, SQL and PrimaryKey are read
' from that document.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports SQPZFunctions
''' <summary>
''' POLYMORPHE : Récupère et affiche une structure REPORTING qui regroupes les éléments suivants :
'''              - un POLYGRID ou une liste de POLYGRID formant un menu polymorphe
'''              - une liste d'actions ou groupes d'actions permettant d'agir sur les données
'''              - une liste vers d'autres polymorphe indépendante 
'''              - une "MINI DEF-XML" facilitant la customisation des POLYGRID (sans avoir de fichier def externe)
''' </summary>
<Serializable()>
Public Class Polymorphe
#Region "Déclarations"
    ''' <summary>
    ''' Set by SetActivePolSec on the first ancestor that is not an attached panel; it holds the
    ''' polymorphe that was last activated below that ancestor, or Nothing when the target is the
    ''' ancestor itself.
    ''' </summary>
    Public ActivePolSec As Polymorphe
    Public Undo As Stack(Of UndoRedo)
    Public Redo As Stack(Of UndoRedo)
    ''' <summary>
    ''' Build fills it from a configuration value chosen by TableMain (ET_GLOBAL, TIERS or ARTICLE);
    ''' for any other table it keeps its previous value.
    ''' </summary>
    Public TypeET_TIERS_ART As String
    Public Id As String   'Nom du polymorphe 
    ''' <summary>
    ''' Build sets it on an attached child as the child's Id, then "/", then the parent's Idp, so a
    ''' child POL_DETAIL under a parent whose Idp is DEFAULT gets "POL_DETAIL/DEFAULT". Build uses
    ''' it as the key of the saved permanent filter.
    ''' </summary>
    Public Idp As String  'Nom du polymorphe complété avec le chemin relatif vers le parent 'Ex : Celui d'un polymorphe attaché à la 4ème colonne du polymorphe attaché à l'action "Navigation" du Polymorphe par defaut : "DEFAULT_DEFAULT/NAVIGATION/POL_DETAIL"
    Public SecondPanel As Boolean      'Indique si le polymorphe est présent dans les Spc_Left ou Spc_Right
    Public No3D As Boolean
    ''' <summary>
    ''' Created by Build only when a dynamic-field id is given, hosted in PnlPolyDyn and disposed on
    ''' the next rebuild; GetValue reads its current row when asked for the table name "polydyn".
    ''' </summary>
    Friend PolyDyn As Polymorphe        'Reference vers le polymorphe dans la gestion des champs dynamique (Polydyn)
    Public PolyDyn_ParentPolymorphe As Polymorphe
    ''' <summary>
    ''' Build sets it to Nothing at the start and refills it with each "Polymorphe Secondaire" child
    ''' built from head/attachpol; Tactile walks this list.
    ''' </summary>
    Public ChildPolymorphe As List(Of Polymorphe) 'Refrence vers les polymorphe secondaire/ventilé
    Public ChildDetachPolymorphe As List(Of Polymorphe) 'Reference vers les polymorphe secondaire/ventilé détaché
    ''' <summary>
    ''' Every instance in this list is disposed when this polymorphe is disposed.
    ''' </summary>
    Public CallPolymorphe As New List(Of Polymorphe)  'Reference vers les polymorphe appelant
    Public ParentPolymorphe As Polymorphe 'Reference vers le polymorphe appelant
    ''' <summary>
    ''' ControlVisibility substitutes the child's current-row values into it; when the resulting SQL
    ''' condition holds, the panel that holds the child is collapsed.
    ''' </summary>
    Public HiddenChildPolymorpheCondition As String 'Condition de non affichage d'un polymorphe enfant (Ex d'un sous panel "TIERS" d'un ET si tiers=null)
    ''' <summary>
    ''' Pairs separated by ¦, each written as parent column ¶ child column; GetLinkFilter turns
    ''' every pair into an equality test on the parent's current row.
    ''' </summary>
    Public Link As String       'Critère de filtrage des polymorphe enfants (Sous-panel)
    Public _Title As String     'Titre d'un polymorphe enfant (Action Titre) ou d'un polymorphe detaché(fenétré)
    Public IsAttachPolymorphe As Boolean
    Private _Create As Boolean = False
    ''' <summary>
    ''' Raised while AdjustAllSplitter and ViewAttachPolymorphe move splitters and lowered when they
    ''' finish, so code that reads it can tell these changes apart from user moves.
    ''' </summary>
    Public _StopEvt As Boolean
    ''' <summary>
    ''' A lookup list, created by Build only for a top-level polymorphe that has no grid columns;
    ''' its rows load on a background task, and it is disposed together with this control.
    ''' </summary>
    Private WithEvents Search As PolyList
    Public DontSaveNewValue As Boolean
    Public MassModification As Boolean = False
    Private _Tactile As Boolean
    ''' <summary>
    ''' Build sets it when the definition holds at least one polygrid/pivots child; LoadData and
    ''' GetSQL then reshape the rows through BuildPivot, except while Create is on.
    ''' </summary>
    Friend _Pivot As Boolean = False
    Private _RefreshFrequency As Short = 0
    ''' <summary>
    ''' Exists only while RefreshFrequency is positive; its Tick handler reloads whichever views are
    ''' visible.
    ''' </summary>
    Friend WithEvents TpsRefresh As Timer
    ''' <summary>
    ''' Raised at the start of every LoadData, before the link check and the query, so a handler can
    ''' still change Where or other values that GetSQL reads.
    ''' </summary>
    Public Event BeforeLoadData(ByVal P As Polymorphe) 'Evenement avant chargement des données par LoadData
    Public LoadFrom3DOrMenu As Boolean = False
    ''' <summary>
    ''' Passed up unchanged from the main grid and from every attached child, so one handler on the
    ''' top polymorphe sees drops from all nested grids; the ByRef flag a handler sets travels back
    ''' down to the grid that raised the drop.
    ''' </summary>
    Public Event DragDropRow(ByVal P As PolyGrid, ByVal MoveDatarows As List(Of DataRow), ByVal TargetDatarow As DataRow, ByVal TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Leaves Gr and Un unlinked and Id empty; only the overload that takes an id wires the two
    ''' views to this polymorphe.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub

    Public Sub New(ByVal Id As String)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Id = Id
        ' Gr is the multi-row grid and Un the single-record view. Both point back to this
        ' instance, and Gr also holds Un.
        Gr.IsGrid = True
        Gr.Pol = Me
        Un.IsGrid = False
        Un.Pol = Me
        Gr.Un = Un
        ' Touch mode follows the global toggle at creation time; the Tactile setter widens the
        ' splitters to match.
        Tactile = GlobalFunctions.Pols.TSTactile.Checked
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub


    ''' <summary>
    ''' Rebuilds with the current settings, NotCascadeLock, No3D and ExportForbidden included.
    ''' </summary>
    Public Sub Build()
        Build(Id, Where, Nothing, _Title, PolyDynID, IsReadOnly, NotInsertedRow, NotDeletedRow, ViewFilter, ViewTotal, NotCascadeLock, Gr.No3D, ExportForbidden)
    End Sub

    ''' <summary>
    ''' Rebuilds from the given document instead of reading POLYMORPHE3, and keeps every other
    ''' current setting.
    ''' </summary>
    Public Sub Build(ByVal Xml As XmlDocument)
        Build(Id, Where, Xml, _Title, PolyDynID, IsReadOnly, NotInsertedRow, NotDeletedRow, ViewFilter, ViewTotal, NotCascadeLock, Gr.No3D, ExportForbidden)
    End Sub


    ''' <summary>
    ''' Steps run in order: clear the old panels, push the flags to both views, optionally create
    ''' the dynamic-field view, load the XML definition, run the query, then create the attached
    ''' children. When no definition is found, or a secondary id is rejected, control jumps to
    ''' SuiteFinBuild and only the final repaint runs.
    ''' </summary>
    Public Sub Build(ByVal PolymorpheID As String, ByVal Where As String, ByVal xmlstructure As XmlDocument, ByVal Title As String, ByVal PolyDynId As String, ByVal NIsReadOnly As Boolean, ByVal NotInsertedRow As Boolean, ByVal NotDeletedRow As Boolean, ByVal ViewFilter As Boolean, ByVal ViewTotal As Boolean, ByVal NotCascadeLock As Boolean, ByVal No3D As Boolean, ByVal ExportForbidden As Boolean)
        Dim SearchLoaded As Boolean = True
        'Construction d'un polymorphe (action d'affichage d'un polymorphe)
        ClearSecondPol()
        ' Children from a previous build were disposed by ClearSecondPol; the list is created
        ' again only when an attached child is added below.
        ChildPolymorphe = Nothing
        'Parametre 2 grilles du polymorphe
        Un.ViewFilter = False
        Un.ViewRowHeader = False
        Un.ViewColumnHeader = False
        '---------------------------------------------
        '----- Appel de la Blue Def (Lie au polymorphe)
        _Title = Title
        Gr.No3D = No3D
        Un.No3D = No3D
        Id = PolymorpheID
        Me.Where = Where
        Gr.Id = Id
        Un.Id = Id
        If Gr.Pcbs IsNot Nothing Then Gr.Pcbs.Clear()
        If Un.Pcbs IsNot Nothing Then Un.Pcbs.Clear()
        ' Zoom is saved per polymorphe, per view and per screen size; when nothing is saved it
        ' defaults to 1.
        Gr.Zoom = CSng(Appli.App.GetConfigElement("polymorphe/" & PolymorpheID & "/gr/zoom/" & GlobalFunctions.GetScreenDim(), "1"))
        Un.Zoom = CSng(Appli.App.GetConfigElement("polymorphe/" & PolymorpheID & "/un/zoom/" & GlobalFunctions.GetScreenDim(), "1"))
        'Paramètres indépendant de la BD (En provenancede la SEQUOIAPZ.DLL)
        Me.NotInsertedRow = NotInsertedRow
        Me.NotDeletedRow = NotDeletedRow
        Me.ExportForbidden = ExportForbidden
        Me.IsReadOnly = NIsReadOnly
        ' These copies are the baseline that LoadDataAttachPolymorpheRefresh restores once the
        ' parent's current cell is no longer read-only.
        OriginalNotInsertedRow = Me.NotInsertedRow
        OriginalNotDeletedRow = Me.NotDeletedRow
        OriginalIsReadOnly = Me.IsReadOnly
        Me.ViewFilter = ViewFilter
        Me.ViewTotal = ViewTotal
        Me.NotCascadeLock = NotCascadeLock
        '----- Gestion des champs dynamques PolyDyn
        If PolyDynId <> "" Then
            ' Makes sure the current user has a POLYDYN row for this polymorphe before the
            ' dynamic-field view is built; a row is inserted only when the lookup finds none.
            If GlobalFunctions.Pold.GetDataScalar("SELECT POLYMORPHE_ID FROM POLYDYN WHERE UTILISATEUR = USER_NAME() AND POLYMORPHE_ID = '" & Id.Replace("'", "''") & "'") Is Nothing Then GlobalFunctions.Pold.ExecuteQuery("INSERT POLYDYN(POLYMORPHE_ID) SELECT '" & PolymorpheID.Replace("'", "''") & "'", False, 0)
            ' Any previous dynamic-field view is disposed and removed, so a rebuild never stacks
            ' two of them in the panel.
            If PolyDyn IsNot Nothing Then PolyDyn.Dispose() : PolyDyn = Nothing : PnlPolyDyn.Controls.Clear()
            PolyDyn = New Polymorphe(PolyDynId)
            PolyDyn.Un.IsPolydyn = True
            PolyDyn.PolyDyn_ParentPolymorphe = Me
            PolyDyn.Dock = DockStyle.Fill
            ' The dynamic-field view is built with an empty Where and no dynamic view of its own.
            ' It forbids inserts and deletes and takes this polymorphe's No3D.
            PolyDyn.Build(PolyDynId, "", Nothing, "", "", False, True, True, False, False, False, No3D, False)
            PnlPolyDyn.Controls.Add(PolyDyn)
            PnlPolyDyn.Visible = True
            PnlPolyDyn.Height = PolyDyn.Height
        End If
        '----- Chargement des paramètres XML de la Mini Def du Polymorphe
        Dim XmlString As String = ""
        ' A passed document wins: the stored definition is read only when the caller gives none.
        If Id <> "" And xmlstructure Is Nothing Then
            XmlString = CStr(GlobalFunctions.Pold.GetDataScalar("SELECT XML FROM POLYMORPHE3 WHERE ID = '" & PolymorpheID.Replace("'", "''") & "'"))
        End If
        If XmlString <> "" Or xmlstructure IsNot Nothing Then
            '-----Initialisation des composants XML qui constitue la Mini Def
            If Xml Is Nothing And xmlstructure Is Nothing Then
                Xml = New XmlDocument
                ' The stored definition is parsed here. Pivot mode is switched on when its
                ' polygrid/pivots node has at least one child.
                Xml.LoadXml(XmlString)
                If Xml.ChildNodes(0).SelectSingleNode("polygrid/pivots") IsNot Nothing Then _Pivot = Xml.ChildNodes(0).SelectSingleNode("polygrid/pivots").ChildNodes.Count > 0
            ElseIf xmlstructure Is Nothing Then
                Xml = New XmlDocument
                Xml.LoadXml(Appli.App.Xelt("NewPol").ToString)
            Else
                ' A passed document is used as it is, and _Pivot keeps its previous value.
                Xml = xmlstructure
            End If
            '----- Chargement des données du polymorphe
            CurrentDt = GlobalFunctions.Pold.GetDataQuery(GlobalFunctions.ReplaceAccodance(Me, CurrentDr, SQL, False, False), TableMain, False, True)
            ' With no main table, inserting and deleting are forbidden, and the saved originals
            ' are set as well, so a later restore keeps them off.
            If TableMain = "" Then NotInsertedRow = True : OriginalNotInsertedRow = True : NotDeletedRow = True : OriginalNotDeletedRow = True
            If TableMain = "ET_GLOBAL" Then TypeET_TIERS_ART = GlobalFunctions.Pold.GetConfig("Type_En_Cours")
            If TableMain = "TIERS" Then TypeET_TIERS_ART = GlobalFunctions.Pold.GetConfig("Tiers_Type")
            If TableMain = "ARTICLE" Then TypeET_TIERS_ART = GlobalFunctions.Pold.GetConfig("Article_Type")
            ' The grid half is hidden when the definition has no grid column. The form half is
            ' hidden when the definition has no row cell, or in mass modification.
            Spc_Pol.Panel1Collapsed = Xml.DocumentElement.SelectSingleNode("polygrid/columns/column") Is Nothing
            Spc_Pol.Panel2Collapsed = Xml.DocumentElement.SelectSingleNode("polyrows/row/cell") Is Nothing Or MassModification
            ' Only a top-level polymorphe (no parent, not a dynamic-field view) without grid
            ' columns gets a lookup list. Its data loads on a thread-pool task, and any error
            ' there is swallowed.
            If Spc_Pol.Panel1Collapsed And ParentPolymorphe Is Nothing And PolyDyn_ParentPolymorphe Is Nothing Then
                If Search Is Nothing Then
                    Search = New PolyList(Me)
                    Search.InitSearch(Me)
                End If
                System.Threading.Tasks.Task.Run(Sub()
                                                    Try
                                                        SearchLoaded = False
                                                        Search.LoadData(Search.SQLSearch)
                                                        Search.Pg.ExportForbidden = ExportForbidden
                                                        SearchLoaded = True
                                                    Catch

                                                    End Try
                                                End Sub)
            End If
            ' No attached child exists yet at this point, because ClearSecondPol emptied the
            ' panels, so the child reload inside LoadData finds nothing; children load in their
            ' own Build below.
            LoadData(Where)
            'Lancement du flashing du champ avec date de changement
            GlobalPolymorphe.StartFlashing(Gr)
            GlobalPolymorphe.StartFlashing(Un)
            'Gestion des filtres permanents
            If Not Spc_Pol.Panel1Collapsed Then
                Try
                    ' The configuration value, keyed by Idp, is the id of a POLYCONFIG3 row whose
                    ' VALEUR holds the saved filter. A missing or zero id means no filter, and any
                    ' error leaves the grid unfiltered.
                    Dim CP As Integer = CInt(General.Isnull(GlobalFunctions.Pold.GetConfig("FilterStartɎ" & Idp.Replace("'", "''")), 0))
                    If CP > 0 Then GlobalPolymorphe.RestoreFilterSaved(Gr, CStr(GlobalFunctions.Pold.GetDataScalar("SELECT VALEUR FROM POLYCONFIG3 WHERE ID = " & CP.ToString)))
                Catch

                End Try
            End If
        Else
            If PolymorpheID <> "" Then
                GlobalFunctions.StInfos.Text = Appli.App.Traduction("Le Polymorphe ") & PolymorpheID & Appli.App.Traduction(" N'existe pas.")
            End If
            GoTo SuiteFinBuild
        End If
        ' When the form half is shown, the splitter uses its saved position, or else half the
        ' control height, for example 300 for a height of 600.
        If Xml.DocumentElement.SelectSingleNode("polyrows/row/cell") IsNot Nothing Then
            Dim Ss As String = Appli.App.GetConfigElement("polymorphe/splitter_spc_pol/" & Id.ToLower, "")
            If Ss = "" Then Ss = CStr(Spc_Pol.Height / 2)
            Spc_Pol.SplitterDistance = CInt(Ss)
        End If
        '----- Gestion des attaches polymorphe (Sous-panel)
        Dim X As XmlElement = CType(Xml.DocumentElement.SelectSingleNode("head/attachpol"), XmlElement)
        Dim IsOk As Boolean
        Dim Y As XmlElement
        ' Each child element of head/attachpol names its target panel (LT, LB, BL or BR, see
        ' AddPanelSecondaire), and its first child holds the title parameter and an action list.
        ' Mass modification shows no attached panels.
        If X IsNot Nothing And MassModification = False Then
            For Each X1 As XmlElement In X.ChildNodes
                IsOk = True
                ' The optional hidden element supplies the condition later stored in the child's
                ' HiddenChildPolymorpheCondition.
                Y = CType(X1.SelectSingleNode("hidden"), XmlElement)
                Dim HiddenCode As String = ""
                If Y IsNot Nothing Then
                    Try
                        HiddenCode = XmlUtilities.GetValidXml(Y.InnerText)
                        IsOk = True
                    Catch

                    End Try
                End If
                If IsOk = True Then
                    Y = CType(X1.ChildNodes(0), XmlElement)
                    Dim Action As DataTable = Appli.TablesDefinition.GetActionListDatatable
                    Dim MyTitle As String = ""
                    If Y.SelectSingleNode("params/DocumentElement/actionparams/TITLE") IsNot Nothing Then
                        MyTitle = Y.SelectSingleNode("params/DocumentElement/actionparams/TITLE").InnerXml
                    End If
                    XmlUtilities.FillDataTableWithXml(CType(Y.SelectSingleNode("actionlist"), XmlElement), Action)
                    For Each R As DataRow In Action.Rows
                        Dim CodeOk As GlobalFunctions.ExecuteAction = GlobalFunctions.ExecuteAction.Execute
                        ' An action with no condition always runs; any other action runs only when
                        ' GetExecuteAction, evaluated against the grid, returns Execute. Actions
                        ' with empty PARAMETERS are skipped.
                        If Not IsDBNull(R("CONDITION")) Then CodeOk = GlobalFunctions.GetExecuteAction(CStr(R("CONDITION")), Gr)
                        If General.Isnull(R("PARAMETERS"), "") <> "" And CodeOk = GlobalFunctions.ExecuteAction.Execute Then
                            Select Case R("ACTION")
                                Case "Polymorphe Secondaire"
                                    Dim PolyParam As DataTable = Appli.TablesDefinition.GetPolymorpheParams
                                    GlobalPolymorphe.LoadDatatableWithStringValue(PolyParam, CStr(R("PARAMETERS")))
                                    ' The parameters are parsed into the polymorphe-parameter
                                    ' table, and only its first row is used.
                                    If PolyParam.Rows.Count >= 1 Then
                                        Dim PolymorpheID2 As String = CStr(General.Isnull(PolyParam.Rows(0)("POLYMORPHEID"), ""))
                                        ' An id that still contains the ¥ separator is rejected
                                        ' with a message, and the whole build jumps to
                                        ' SuiteFinBuild, so later attach entries are not built.
                                        If PolymorpheID2.Contains("¥") Then GlobalFunctions.PolyMessage(Appli.App.Traduction("inconnu sec ") + R("PARAMETERS"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) : GoTo SuiteFinBuild
                                        Dim PSFILTER As String = CStr(General.Isnull(PolyParam.Rows(0)("FILTER"), ""))
                                        Dim PSDYNFILTER As String = CStr(General.Isnull(PolyParam.Rows(0)("DYNAMICFILTER"), ""))
                                        Dim ISREADONLY As Boolean = CBool(General.Isnull(PolyParam.Rows(0)("READONLY"), False))
                                        Dim NotInsertedRow1 As Boolean = CBool(General.Isnull(PolyParam.Rows(0)("INSERTFORBIDDEN"), False))
                                        Dim NotDeletedRow1 As Boolean = CBool(General.Isnull(PolyParam.Rows(0)("DELETEFORBIDDEN"), False))
                                        Dim ViewColumnsVisibility As DataTable = Appli.TablesDefinition.GetMenuVisibility
                                        Dim ViewInsertVisibility As DataTable = Appli.TablesDefinition.GetMenuVisibility
                                        Dim ViewDeleteVisibility As DataTable = Appli.TablesDefinition.GetMenuVisibility
                                        ' After splitting on ¥, index 1 is the link (read through
                                        ' GetInfoWithParameters), and indexes 2, 3 and 4, when
                                        ' present, hold per-user visibility tables for columns,
                                        ' inserts and deletes.
                                        Dim RiskParams() As String = R("PARAMETERS").ToString.Split("¥")
                                        If RiskParams.Length > 2 Then GlobalPolymorphe.LoadDatatableWithStringValue(ViewColumnsVisibility, RiskParams(2))
                                        If RiskParams.Length > 3 Then GlobalPolymorphe.LoadDatatableWithStringValue(ViewInsertVisibility, RiskParams(3))
                                        If RiskParams.Length > 4 Then GlobalPolymorphe.LoadDatatableWithStringValue(ViewDeleteVisibility, RiskParams(4))
                                        ' A child becomes read-only, insert-forbidden or
                                        ' delete-forbidden when any row of the matching table
                                        ' names the current user or one of the user's groups with
                                        ' NON_VISIBLE = 1. A flag that is already true is never
                                        ' cleared.
                                        If Not ISREADONLY Then ISREADONLY = (ViewColumnsVisibility.Select("UTILISATEUR IN (" & GlobalFunctions.Pold.UserAndGroups & ") AND NON_VISIBLE = 1").Length > 0)
                                        If Not NotInsertedRow1 Then NotInsertedRow1 = (ViewInsertVisibility.Select("UTILISATEUR IN (" & GlobalFunctions.Pold.UserAndGroups & ") AND NON_VISIBLE = 1").Length > 0)
                                        If Not NotDeletedRow1 Then NotDeletedRow1 = (ViewDeleteVisibility.Select("UTILISATEUR IN (" & GlobalFunctions.Pold.UserAndGroups & ") AND NON_VISIBLE = 1").Length > 0)
                                        ' A read-only parent always makes its children read-only.
                                        If NIsReadOnly = True Then ISREADONLY = True
                                        Dim NotCascadeLock1 As Boolean = CBool(General.Isnull(PolyParam.Rows(0)("NOTCASCADELOCK"), False))
                                        ' FILTERHIDDEN is stored the other way round from
                                        ' ViewFilter, so it is negated; a missing value gives
                                        ' False, and the filter row is shown.
                                        Dim ViewFilter1 As Boolean = CBool(Not General.Isnull(PolyParam.Rows(0)("FILTERHIDDEN"), False))
                                        Dim ViewTotal1 As Boolean = CBool(General.Isnull(PolyParam.Rows(0)("VIEWTOTALBAR"), False))
                                        ' No3D is this method's own parameter, so once one child
                                        ' turns it on, every later child in the loop also gets it.
                                        If No3D = False Then No3D = CBool(General.Isnull(PolyParam.Rows(0)("NO3D"), False))
                                        Dim PolS As New Polymorphe(PolymorpheID2)
                                        AddHandler PolS.DragDropRow, AddressOf Pol_DragDropRow
                                        PolS.ParentPolymorphe = Me
                                        PolS.Link = GlobalPolymorphe.GetInfoWithParameters(CStr(R("PARAMETERS")), 1)
                                        PolS.HiddenChildPolymorpheCondition = HiddenCode
                                        ' The child's path is its own Id followed by the parent's
                                        ' path, as in the example on Idp.
                                        PolS.Idp = PolS.Id & "/" & Idp
                                        PolS.IsAttachPolymorphe = True
                                        PolS.Dock = DockStyle.Fill
                                        If ChildPolymorphe Is Nothing Then ChildPolymorphe = New List(Of Polymorphe)
                                        ChildPolymorphe.Add(PolS)
                                        ' The child is placed in its panel before its own Build
                                        ' runs; that Build recurses, so each child creates its own
                                        ' attached panels.
                                        AddPanelSecondaire(X1.Name.ToString, PolS)
                                        ' PolyDynId is passed as Nothing, which VB compares equal
                                        ' to "", so children never get a dynamic-field view.
                                        ' PSFILTER becomes the child's Where, which GetLinkFilter
                                        ' then joins with the link.
                                        PolS.Build(PolS.Id, PSFILTER, Nothing, MyTitle, Nothing, ISREADONLY, NotInsertedRow1, NotDeletedRow1, ViewFilter1, ViewTotal1, NotCascadeLock1, No3D, ExportForbidden)
                                    End If
                                Case "Graphique"
                                    ' A graph uses the same panel positions but has no link;
                                    ' LoadDataAttachPolymorpheRefresh refreshes it through
                                    ' RefreshGraph.
                                    Dim Graph As New PolyGraph
                                    Graph.LoadData(R, Nothing)
                                    Graph.Dock = DockStyle.Fill
                                    AddPanelSecondaire(X1.Name, Graph)
                            End Select
                        End If
                    Next
                End If
            Next
        End If
        Dim Pg As PolyGrid = Gr
        If CurrentDt IsNot Nothing Then
            Dim Dt As DataTable = CType(CurrentDt.ExtendedProperties("TableMain"), DataTable)
            If Dt IsNot Nothing Then
                ' The body runs twice, first for Gr and then for Un, and exits once Pg has become
                ' Un. Each column whose view format starts with aes-256 tags the same column of
                ' the main table with an extended property named after that format, and the
                ' property is added only once.
                Do
                    For Each Col As PolyCellStructure In Pg.Columns
                        If Col.Format.ToLower.StartsWith("aes-256") And Dt.Columns.Contains(Col.FieldNameWithoutAccodance) AndAlso Not Dt.Columns(Col.FieldNameWithoutAccodance).ExtendedProperties.Contains(Col.Format.ToLower) Then
                            Dt.Columns(Col.FieldNameWithoutAccodance).ExtendedProperties.Add(Col.Format.ToLower, "")
                        End If
                    Next
                    If Pg IsNot Gr Then Exit Do
                    Pg = Un
                Loop
            End If
            ' Collapses the panels that stayed empty now that all children are placed.
            ViewAttachPolymorphe()
        End If
        'Ajustement du Splitter des colonnes Left/Right 
        AdjustAllSplitter()
        GlobalPolymorphe.AdjustVerticalScrollBar(Gr)
' Reached both at the normal end and by the early jumps, so both views are always repainted.
SuiteFinBuild:
        GlobalPolymorphe.PolyGridInitPaint(Gr)
        GlobalPolymorphe.PolyGridInitPaint(Un)
    End Sub


    ''' <summary>
    ''' The name is upper-cased, so "lt" matches LT. LT and LB go to Spc_Right and reopen Spc's
    ''' second panel; BL and BR go to Spc_Bottom and reopen Spc_Left's second panel. Any other name
    ''' adds nothing and returns Nothing.
    ''' </summary>
    Private Function AddPanelSecondaire(ByVal Name As String, ByVal o As Object) As Panel
        '---------------------------------------------
        '----- Gestion des attaches polymorphe (Sous-panel)
        Select Case Name.ToUpper
            Case "LT"
                Spc_Right.Panel1.Controls.Add(CType(o, Control))
                Spc.Panel2Collapsed = False
                Return Spc_Right.Panel1
            Case "LB"
                Spc_Right.Panel2.Controls.Add(CType(o, Control))
                Spc.Panel2Collapsed = False
                Return Spc_Right.Panel2
            Case "BL"
                Spc_Bottom.Panel1.Controls.Add(CType(o, Control))
                Spc_Left.Panel2Collapsed = False
                Return Spc_Bottom.Panel1
            Case "BR"
                Spc_Bottom.Panel2.Controls.Add(CType(o, Control))
                Spc_Left.Panel2Collapsed = False
                Return Spc_Bottom.Panel2
            Case Else
                Return Nothing
        End Select
    End Function


    ''' <summary>
    ''' Nested polymorphes in the four attach panels adjust their own splitters recursively, while
    ''' the flag stays raised around the whole pass.
    ''' </summary>
    Public Sub AdjustAllSplitter()
        _StopEvt = True
        AdjustSplitter(Spc)
        AdjustSplitter(Spc_Left)
        AdjustSplitter(Spc_Right)
        AdjustSplitter(Spc_Bottom)
        AdjustSplitter(Spc_Pol)
        AnalyseAdjustSplitter(Spc_Right.Panel1)
        AnalyseAdjustSplitter(Spc_Right.Panel2)
        AnalyseAdjustSplitter(Spc_Bottom.Panel1)
        AnalyseAdjustSplitter(Spc_Bottom.Panel2)
        _StopEvt = False
    End Sub

    ''' <summary>
    ''' Only a Polymorphe in the first position is followed; graphs and empty panels are skipped.
    ''' </summary>
    Private Sub AnalyseAdjustSplitter(ByVal Pnl As Panel)
        If Pnl.Controls.Count <> 0 AndAlso Pnl.Controls(0).GetType Is GetType(Polymorphe) Then
            CType(Pnl.Controls(0), Polymorphe).AdjustAllSplitter()
        End If
    End Sub

    ''' <summary>
    ''' Skipped when either side is collapsed. The position is the value saved by Spc_MouseUp for
    ''' this Id and splitter name, or else half the size along the split axis; for example, a
    ''' Horizontal container 500 high gives 250. SplitContainer rejects out-of-range distances, and
    ''' that exception is swallowed.
    ''' </summary>
    Private Sub AdjustSplitter(ByVal Sp As SplitContainer)
        If Not (Sp.Panel1Collapsed Or Sp.Panel2Collapsed) Then
            Dim N As String = Appli.App.GetConfigElement("polymorphe/" & Id & "/splitter_" & Sp.Name, "")
            If Not IsNumeric(N) Then N = CStr(If(Sp.Orientation = Orientation.Horizontal, Sp.Height, Sp.Width) / 2)
            Try
                Sp.SplitterDistance = CInt(N)
            Catch

            End Try
        End If
    End Sub


    Public Sub ViewAttachPolymorphe()
        _StopEvt = True
        ' Each attach panel collapses when it is empty. The outer panel paired with each container
        ' (Spc_Left's second panel for Spc_Bottom, Spc's second panel for Spc_Right) collapses
        ' when both of that container's panels are empty.
        Spc_Bottom.Panel2Collapsed = Spc_Bottom.Panel2.Controls.Count = 0
        Spc_Bottom.Panel1Collapsed = Spc_Bottom.Panel1.Controls.Count = 0
        Spc_Right.Panel2Collapsed = Spc_Right.Panel2.Controls.Count = 0
        Spc_Right.Panel1Collapsed = Spc_Right.Panel1.Controls.Count = 0
        Spc_Left.Panel2Collapsed = Spc_Bottom.Panel1.Controls.Count + Spc_Bottom.Panel2.Controls.Count = 0
        Spc.Panel2Collapsed = Spc_Right.Panel1.Controls.Count + Spc_Right.Panel2.Controls.Count = 0
        _StopEvt = False
    End Sub


    ''' <summary>
    ''' Disposes the children that Build placed in the four attach panels, so a rebuild starts from
    ''' empty panels.
    ''' </summary>
    Public Sub ClearSecondPol()
        ClearControl(Spc_Bottom.Panel1)
        ClearControl(Spc_Bottom.Panel2)
        ClearControl(Spc_Right.Panel1)
        ClearControl(Spc_Right.Panel2)
    End Sub


    ''' <summary>
    ''' A lone child is disposed before the panel is emptied; when a panel holds more than one
    ''' control, they are only removed.
    ''' </summary>
    Private Shared Sub ClearControl(ByVal P As Panel)
        If P.Controls.Count = 1 Then
            P.Controls(0).Dispose()
        End If
        P.Controls.Clear()
    End Sub
#End Region

#Region "Gestion des données "

    ''' <summary>
    ''' Flow: drop any outside filter, raise BeforeLoadData, short-circuit a linked child whose
    ''' parent has no usable row, query through GetSQL, reshape for pivot, reposition the current
    ''' cell, then refresh totals, title, attached and detached children, the menu and the
    ''' navigation panel. DontRefreshChildPolymorphe names a child that started this reload, so it
    ''' is not reloaded again.
    ''' </summary>
    Public Sub LoadData(ByVal Where As String, Optional MaintainPos As Boolean = False, Optional DontRefreshChildPolymorphe As Polymorphe = Nothing)
        ' A filter applied from outside (FilterFromPols) is dropped before the reload.
        If Gr.FilterFromPols Then
            Gr.Bs.Filter = ""
            Gr.FilterFromPols = False
        End If
        RaiseEvent BeforeLoadData(Me)
        GlobalPolymorphe.LoadGroups(Gr)
        ' A linked child shows nothing when its parent has no current row, or when that row is
        ' Detached: rows are cleared, both cells reset, and its own children cleared recursively,
        ' without any query. When CurrentDt is still Nothing, the query runs anyway.
        If Link <> "" And ParentPolymorphe IsNot Nothing Then
            Dim NotOk As Boolean = False
            If ParentPolymorphe.CurrentDr Is Nothing Then
                NotOk = True
            ElseIf ParentPolymorphe.CurrentDr.RowState = DataRowState.Detached Then
                If Gr.Bs IsNot Nothing AndAlso Gr.Bs.DataSource IsNot Nothing Then CType(Gr.Bs.DataSource, DataTable).Rows.Clear()
                CurrentDr = Nothing
                NotOk = True
            End If
            If NotOk And CurrentDt IsNot Nothing Then
                CurrentDt.Rows.Clear()
                Gr.CurrentCell = Nothing
                Un.CurrentCell = Nothing
                GlobalPolymorphe.AdjustVerticalScrollBar(Gr)
                Refresh()
                LoadDataAttachPolymorphe(Nothing)
                Exit Sub
            End If
        End If
        'Chargement des données
        Dim SQL1 As String = CStr(GetSQL(Where, False))
        If CurrentDt IsNot Nothing Then CurrentDt.Rows.Clear()
        ' Outside pivot mode the rows go into the existing CurrentDt, whose rows were just
        ' cleared; in pivot mode no target table is passed, and the returned table is reshaped by
        ' BuildPivot.
        Dim Dt As DataTable = GlobalFunctions.Pold.GetDataQuery(SQL1, TableMain, True, , , If(_Pivot, Nothing, CurrentDt))
        If PrimaryKey <> "" Then
            ' A key name that is not a column, or duplicate key values, raise an error that is
            ' swallowed, and the table is left without a key.
            Try
                CurrentDt.PrimaryKey = {CurrentDt.Columns(PrimaryKey)}
            Catch

            End Try
        End If
        ' The raw structure is kept in _CurrentDtPivot. Clearing _CurrentDt lets the line after
        ' this block adopt the pivoted table.
        If _Pivot And Create = False And Dt IsNot Nothing Then
            _CurrentDtPivot = Dt.Clone
            _CurrentDt = Nothing
            Dt = BuildPivot(Dt)
            Gr.CurrentDt = Dt
        End If
        If _CurrentDt Is Nothing Then _CurrentDt = Dt
        If _CurrentDt IsNot Nothing Then
            ' A decimal helper column is added once per table, and its name marks it as internal.
            If Not _CurrentDt.Columns.Contains("__system__rowheight") Then _CurrentDt.Columns.Add("__system__rowheight", GetType(Decimal))
            Gr.Bs.DataSource = Dt
            If Dt IsNot Nothing Then
                If Gr.Bs.Count > 0 Then
                    ' With MaintainPos the column is kept and the row clamped; for example, row 7
                    ' before a reload that returns 5 rows lands on row 4.
                    If MaintainPos AndAlso Gr.CurrentCell IsNot Nothing Then
                        ' The kept row is the last one when the reload has fewer rows.
                        Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Gr, Math.Min(Gr.CurrentCell.Row, Gr.Bs.Count - 1), Gr.CurrentCell.Column)
                        Gr.CurrentDr = CType(Gr.Bs(Gr.CurrentCell.Row), DataRowView).Row
                    Else
                        Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Gr, 0, 0)
                        Gr.CurrentDr = CType(Gr.Bs(0), DataRowView).Row
                    End If
                    GlobalPolymorphe.BuildSelectedZoneByCurrentCell(Gr)
                Else
                    Gr.CurrentCell = Nothing
                    Gr.CurrentDr = Nothing
                    Gr.SelectedZones.Clear()
                End If
            End If
            ' The form always follows the grid's current row, including Nothing when the result is
            ' empty.
            Un.CurrentDr = Gr.CurrentDr
            GlobalPolymorphe.PolyGridInitPaint(Gr)
            GlobalPolymorphe.PolyGridInitPaint(Un)
            GlobalPolymorphe.AdjustVerticalScrollBar(Gr)
            ' The form shares the grid's binding source only while its half is visible.
            If Not Spc_Pol.Panel2Collapsed Then
                GlobalPolymorphe.AdjustVerticalScrollBar(Un)
                Un.Bs = Gr.Bs
                Un.SelectFirstCell()
            End If
            GlobalPolymorphe.CalculatePolygridTotal(Gr)
            RefreshPolyTitle()
            ' Children are reloaded against the new current row, except
            ' DontRefreshChildPolymorphe.
            LoadDataAttachPolymorphe(DontRefreshChildPolymorphe)
            If ChildDetachPolymorphe IsNot Nothing Then
                ' Detached children reload through RefreshDatas, which keeps their scroll
                ' position, filter and current cell.
                For Each P As Polymorphe In ChildDetachPolymorphe
                    P.RefreshDatas()
                Next
            End If
            RefreshCPmnu()
            Refresh()
            ' The globally current polymorphe is reloaded with its own Where when it is a child of
            ' this one and not the excluded caller.
            If GlobalFunctions.Pols.CurrentPol.ParentPolymorphe Is Me And GlobalFunctions.Pols.CurrentPol IsNot DontRefreshChildPolymorphe Then GlobalFunctions.Pols.CurrentPol.LoadData(GlobalFunctions.Pols.CurrentPol.Where)
            ' For ET_GLOBAL and LG_GLOBALE the navigation panel is loaded with the current row's
            ' ID or ID_ET; a missing column or a value that is not a Guid is ignored.
            If GlobalFunctions.ElNav IsNot Nothing And CurrentDr IsNot Nothing Then
                Try
                    If TableMain = "ET_GLOBAL" Then GlobalFunctions.ElNav.LoadData(CType(CurrentDr("ID"), Guid))
                    If TableMain = "LG_GLOBALE" Then GlobalFunctions.ElNav.LoadData(CType(CurrentDr("ID_ET"), Guid))
                Catch

                End Try
            End If
            GlobalPolymorphe.ArboViewPrepare(Gr)
        End If
    End Sub

    Private Function BuildPivot(ByVal Dt As DataTable) As DataTable
        Dim P As XmlElement = CType(Xml.ChildNodes(0).SelectSingleNode("polygrid/pivots"), XmlElement)
        If P Is Nothing Then Return Dt
        Dim DTResult As DataTable = Dt.Clone
        Dim LastValue As String = ""
        Dim ColMem As String
        Dim Col, Col2 As XmlElement
        Dim I As Short
        Dim Val() As String
        Dim X As XmlElement
        Dim Dr() As DataRow
        Dim DrM As DataRow
        Dim X1 As Integer
        Dim P1 As String
        Dim X2 As Short
        Dim Dr1() As DataRow
        Dim Dr1N As DataRow
        Dim X3 As Integer
        Dim Col3 As XmlElement
        '----- Initialisation du dataTable pivot
        Col = CType(Gr.Xml.SelectSingleNode("columns"), XmlElement)
        DTResult.Rows.Clear()
        ' The loop runs backwards, so removing a node does not shift the ones still to be checked.
        For I = CShort(Col.ChildNodes.Count - 1) To 0 Step -1
            If Col.ChildNodes(I).Name.StartsWith("@@") Then Col.RemoveChild(Col.ChildNodes(I))
        Next
        For Each Col2 In P.ChildNodes
            If DTResult.Columns.Contains(Col2.Name) Then
                ColMem = Col2.GetAttribute("mappage")
                ' Mappage lists the value fields separated by ¦, and any ¶ characters are stripped
                ' from each name.
                If ColMem <> "" Then
                    ' Sorting by the pivot column makes equal values adjacent, so comparing with
                    ' LastValue yields each distinct value once. NULL values make no column.
                    LastValue = ""
                    Dr = Dt.Select("", Col2.Name)
                    For X1 = 0 To Dr.Length - 1
                        DrM = Dr(X1)
                        If Not IsDBNull(DrM(Col2.Name)) AndAlso LastValue <> DrM(Col2.Name) Then
                            LastValue = CStr(DrM(Col2.Name))
                            Val = ColMem.Split("¦")
                            For Each P1 In Val
                                Try
                                    P1 = P1.Replace("¶", "").Replace("¦", "")
                                    ' A column that already exists makes Columns.Add throw, and
                                    ' the Catch skips it, so each value-field pair is created
                                    ' once.
                                    DTResult.Columns.Add("@@" & LastValue & "@@" & P1)
                                    X = CType(Col.SelectSingleNode("column[@field='{" & P1 & "}']"), XmlElement)
                                    If X IsNot Nothing Then
                                        Col3 = CType(X.CloneNode(True), XmlElement)
                                        Col.AppendChild(Col3)
                                        Col3.SetAttribute("field", "{@@" & LastValue & "@@" & P1 & "}")
                                    End If
                                Catch

                                End Try
                            Next
                        End If
                    Next
                End If
            End If
        Next
        ' Template columns that carry a pivot attribute are removed, and only their generated
        ' copies, whose field starts with {@@, are kept; the loop runs backwards for the same
        ' reason as above.
        For X2 = CShort(Col.ChildNodes.Count - 1) To 0 Step -1
            If CType(Col.ChildNodes(X2), XmlElement).GetAttribute("pivot") <> "" And Not CType(Col.ChildNodes(X2), XmlElement).GetAttribute("field").StartsWith("{@@") Then Col.RemoveChild(Col.ChildNodes(X2))
        Next
        ' Rows are rebuilt only when at least one pivot column was generated.
        If DTResult.Columns.Count > Dt.Columns.Count Then
            LastValue = ""
            ' Sorting on __Pivot, the key that GetSQL builds from every non-pivot column, puts the
            ' rows of one output row next to each other. The first row of each group is imported,
            ' and every row of the group writes its values into the last imported row.
            Dr1 = Dt.Select("", "__Pivot")
            For X3 = 0 To Dr1.Length - 1
                Dr1N = Dr1(X3)
                If LastValue <> Dr1N("__Pivot") Then
                    LastValue = CStr(Dr1N("__Pivot"))
                    DTResult.ImportRow(Dr1N)
                End If
                DrM = DTResult.Rows(DTResult.Rows.Count - 1)

                For Each Col3 In P.ChildNodes
                    If DTResult.Columns.Contains(Col3.Name) Then
                        ColMem = Col3.GetAttribute("mappage")
                        If ColMem <> "" Then
                            Val = ColMem.Split("¦")
                            For X5 As Integer = 0 To Val.Length - 1
                                P1 = Val(X5)
                                P1 = P1.Replace("¶", "").Replace("¦", "")
                                ' Each source row fills only the column named by its own pivot
                                ' value; a NULL pivot value writes nothing.
                                If Not IsDBNull(Dr1N(Col3.Name)) Then DrM.Item("@@" & Dr1N(Col3.Name) & "@@" & P1) = Dr1N(P1)
                            Next
                        End If
                    End If
                Next
            Next
        End If
        Return DTResult
    End Function

    ''' <summary>
    ''' Puts the grid on its first row and cell, or clears the current cell, row and selection when
    ''' the table is empty; a Nothing table only repaints and adjusts the scroll bar.
    ''' </summary>
    Private Sub InitPg(ByVal P As PolyGrid, ByVal Dt As DataTable)
        GlobalPolymorphe.PolyGridInitPaint(P)
        If Dt IsNot Nothing Then
            If Dt.Rows.Count > 0 Then
                P.CurrentCell = GlobalPolymorphe.GetCellByRowColum(P, 0, 0)
                P.CurrentDr = Dt.Rows(0)
                GlobalPolymorphe.BuildSelectedZoneByCurrentCell(P)
            Else
                P.CurrentCell = Nothing
                P.CurrentDr = Nothing
                P.SelectedZones.Clear()
            End If
        End If
        GlobalPolymorphe.AdjustVerticalScrollBar(P)
    End Sub

    ''' <summary>
    ''' Only child polymorphes show a title strip, and it is hidden when its Build leaves no label
    ''' text.
    ''' </summary>
    Public Sub RefreshPolyTitle()
        If ParentPolymorphe IsNot Nothing Then
            PolT.Libs = ""
            PolT.Build(Me, Me)
            PolT.Visible = (PolT.Libs <> "")
            PolT.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when there is no SQL, and the raw text when it is not a SELECT. Otherwise it
    ''' wraps the source as "SELECT [TOP n] R.* FROM (source) R WHERE filter", fills the {}
    ''' placeholders from CurrentDr, then appends the original ORDER BY.
    ''' </summary>
    Public Function GetSQL(ByVal Where As String, ByVal WithoutTop1 As Boolean) As Object
        If SQL = "" Then Return ""
        If Not General.SQLIsSelect(SQL) Then Return SQL
        '----- Mise en place du SQL : 2 parties/ Source SQL + where de filtrage et tri
        Dim J As Integer = SQL.ToUpper.LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase)
        '----- Initialisation du SQL de regroupement
        Dim SqlPivot As String = ""
        ' In pivot mode an extra __Pivot column joins every non-pivot grid column with '-', giving
        ' BuildPivot one key per output row.
        If _Pivot And Create = False Then
            GlobalPolymorphe.PolyGridInitPaint(Gr)
            For Each Pgs As PolyCellStructure In Gr.Columns
                If Pgs.Pivot Is Nothing Then 'Si pas de pivot alors
                    If SqlPivot = "" Then SqlPivot = ", CONCAT("
                    SqlPivot &= "R.[" & Pgs.FieldNameWithoutAccodance & "],'-',"
                End If
            Next
            If SqlPivot <> "" Then SqlPivot = GlobalFunctions.GetRemoveString(SqlPivot, 5) & ",'') __Pivot"
        End If
        '----- Mise en place de la partie 1 du sql (Top 1 si le polygrid est vide pour connaitre l'ensemble des champs utilisés
        Dim SQL2 As String = "SELECT " & If(Create, "TOP 10", If((Spc_Pol.Panel1Collapsed And Not WithoutTop1), "TOP 1", "")) & " R.*" & SqlPivot & " FROM (" & SQL.Substring(0, If(J = -1, SQL.Length, J)) & ")"

        '----- Mise en place de la partie 2 du sql (Filtre sur les composants Xml et les liens des polymorphe enfants
        Dim xs As String = GetLinkFilter(Where)
        SQL2 &= If(xs = "", " R", " R WHERE " & xs)
        ' A dynamic-field view's SQL can refer to {PolymorpheID}, which is replaced here by its
        ' owner's Id.
        If PolyDyn_ParentPolymorphe IsNot Nothing Then SQL2 = SQL2.Replace("{PolymorpheID}", PolyDyn_ParentPolymorphe.Id)
        '----- Mise en place de l'order by
        Dim Oby As String = ""
        ' Table qualifiers are removed, because columns are now reached through the alias R; for
        ' example, "ORDER BY T.NAME" becomes "ORDER BY NAME". The clause is upper-cased, and the
        ' regex has a 30-second timeout.
        If J > -1 Then Oby = Regex.Replace(SQL.ToUpper.Substring(J), "\b\w+\.", "", RegexOptions.IgnoreCase, New TimeSpan(0, 0, 30))

        '----- Substitution des {} par les champs puis ajout de l'orderBy
        SQL2 = GlobalFunctions.ReplaceAccodance(Me, CurrentDr, SQL2)
        SQL2 &= If(J > 0, vbCrLf & Oby, "")
        Return SQL2
    End Function

    ''' <summary>
    ''' Refreshes all four attach panels. The excepted child keeps its data, but still has its
    ''' visibility and read-only state updated.
    ''' </summary>
    Public Sub LoadDataAttachPolymorphe(ByVal PolymorpheExcept As Polymorphe)
        LoadDataAttachPolymorpheRefresh(Spc_Bottom.Panel1, PolymorpheExcept)
        LoadDataAttachPolymorpheRefresh(Spc_Bottom.Panel2, PolymorpheExcept)
        LoadDataAttachPolymorpheRefresh(Spc_Right.Panel1, PolymorpheExcept)
        LoadDataAttachPolymorpheRefresh(Spc_Right.Panel2, PolymorpheExcept)
    End Sub

    Private Sub LoadDataAttachPolymorpheRefresh(ByVal Ctrl As Control, ByVal PolymorpheExcept As Polymorphe)
        If Ctrl.Controls.Count > 0 Then
            If Ctrl.Controls(0).GetType Is GetType(Polymorphe) Then
                Dim Pol As Polymorphe = CType(Ctrl.Controls(0), Polymorphe)
                ControlVisibility(Pol)
                If Pol IsNot PolymorpheExcept Then Pol.LoadData(Pol.Where)
                ' Under Mono the Refresh that ends LoadData repaints only the view's direct children, not its grids.
                Pol.Gr.Invalidate() : Pol.Un.Invalidate()

                ' When this polymorphe's current cell is read-only, the child is locked
                ' completely; otherwise it gets back the flags captured by its own Build.
                If GlobalPolymorphe.Is__ReadOnly__(CurrentPolyGrid, CurrentDr, CurrentPolyGrid?.CurrentCell) Then
                    Pol.NotInsertedRow = True
                    Pol.NotDeletedRow = True
                    Pol.IsReadOnly = True
                Else
                    Pol.NotInsertedRow = Pol.OriginalNotInsertedRow
                    Pol.NotDeletedRow = Pol.OriginalNotDeletedRow
                    Pol.IsReadOnly = Pol.OriginalIsReadOnly
                End If
            End If
            If Ctrl.Controls(0).GetType Is GetType(PolyGraph) Then
                CType(Ctrl.Controls(0), PolyGraph).RefreshGraph()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies ControlVisibility to P and then, depth first, to every child in ChildPolymorphe.
    ''' </summary>
    Friend Sub TestControlVisibilityAll(ByVal P As Polymorphe)
        ControlVisibility(P)
        If P.ChildPolymorphe IsNot Nothing Then
            For Each P1 As Polymorphe In P.ChildPolymorphe
                TestControlVisibilityAll(P1)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Shows or hides an attached child by collapsing its half of the SplitContainer that holds it.
    ''' The condition is filled with the child's current-row values and evaluated as SQL, and true
    ''' means hidden. Any error, for example a parent that is not a SplitContainer, is swallowed and
    ''' leaves visibility as it was.
    ''' </summary>
    Private Sub ControlVisibility(ByVal P As Polymorphe)
        If P.HiddenChildPolymorpheCondition <> "" And P.ParentPolymorphe IsNot Nothing Then
            Try
                Dim SplitC As Control = P.Parent
                Dim SpcCtrl As SplitContainer = Nothing
                Try
                    SpcCtrl = CType(SplitC.Parent, SplitContainer)
                Catch
                    SpcCtrl = Nothing
                End Try
                Dim Hide As Boolean
                Dim StringWhere As String = GlobalFunctions.ReplaceAccodance(P, P.CurrentDr, P.HiddenChildPolymorpheCondition, , False, , , , , , Nothing)
                If SpcCtrl.Panel1.Controls.Count = 0 Then SpcCtrl.Panel1Collapsed = True
                If SpcCtrl.Panel2.Controls.Count = 0 Then SpcCtrl.Panel2Collapsed = True
                ' A true condition hides the child; a false one shows it again.
                If GlobalFunctions.GetSQLCondition(StringWhere) Then
                    If SpcCtrl Is Nothing Then
                        P.Visible = False
                    Else
                        If SpcCtrl.Panel1 Is SplitC Then SpcCtrl.Panel1Collapsed = True Else SpcCtrl.Panel2Collapsed = True
                    End If
                Else
                    If SpcCtrl Is Nothing Then
                        P.Visible = True
                    Else
                        If SpcCtrl.Panel1 Is SplitC Then SpcCtrl.Panel1Collapsed = False Else SpcCtrl.Panel2Collapsed = False
                    End If
                End If
                ' The container counts as hidden when each of its panels is collapsed or empty;
                ' the parent's outer panel paired with Spc_Bottom or Spc_Right then follows that
                ' state.
                Hide = (SpcCtrl.Panel1Collapsed Or SpcCtrl.Panel1.Controls.Count = 0) And (SpcCtrl.Panel2Collapsed Or SpcCtrl.Panel2.Controls.Count = 0)
                If SpcCtrl Is P.ParentPolymorphe.Spc_Bottom Then P.ParentPolymorphe.Spc_Left.Panel2Collapsed = Hide
                If SpcCtrl Is P.ParentPolymorphe.Spc_Right Then P.ParentPolymorphe.Spc.Panel2Collapsed = Hide
            Catch

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks up a field for placeholder substitution. It tries this polymorphe's main table first,
    ''' then the "polydyn" table, then asks the parent chain; it returns Nothing when no level has
    ''' the field or an error occurs. ReplaceApostrophe doubles quotes, and WithFormat applies the
    ''' grid column's display format.
    ''' </summary>
    Public Function GetValue(ByVal TableName As String, ByVal FieldName As String, ByVal ReplaceApostrophe As Boolean, Optional ByVal WithFormat As Boolean = False) As Object
        Try
            If TableName = Nothing Then TableName = ""
            Dim RW As String = ""
            Dim S As String
            If TableMain = TableName AndAlso CurrentDt IsNot Nothing Then
                Dim RealFieldName As String
                Dim Sels As Boolean = False
                ' A trailing $ asks for the field's values from every selected grid row, instead
                ' of the current row only.
                If FieldName.EndsWith("$") Then
                    RealFieldName = FieldName.Substring(0, FieldName.Length - 1)
                    Sels = True
                Else
                    RealFieldName = FieldName
                End If
                If CurrentDt.Columns.Contains(RealFieldName) And CurrentDr IsNot Nothing Then
                    If Sels = True And Gr.Visible Then
                        'Gestion de {?Libs}
                        Dim Column As DataColumn = CurrentDt.Columns(RealFieldName)
                        ' Strings, Guids and dates are quoted between items. For example, values a
                        ' and b give a','b, and the outer quotes are left to the surrounding text;
                        ' numbers 1 and 2 give 1,2.
                        Dim Cote As Boolean = Column.DataType Is GetType(String) Or Column.DataType Is GetType(Guid) Or Column.DataType Is GetType(DateTime)
                        For Each Dr As DataRow In Gr.SelectedRowsByCell
                            S = General.Isnull(Dr(Column.ColumnName), "").ToString
                            If ReplaceApostrophe Then S = S.Replace("'", "''")
                            Try
                                If WithFormat Then S = CStr(GlobalPolymorphe.GetFormattingValue(S, GlobalPolymorphe.GetPolyCellStructureByName(Gr, "{" & Column.ColumnName & "}"), Gr, CurrentDr))
                            Catch

                            End Try
                            RW &= S
                            RW &= If(Cote, "'", "")

                            RW &= "," & If(Cote, "'", "")
                        Next
                        ' The trailing separator is cut: three characters with quotes, one
                        ' without.
                        Return RW.Substring(0, Len(RW) - If(Cote, 3, 1))
                    End If
                    ' Booleans come back as 1 or 0 so they drop straight into SQL.
                    If CurrentDt.Columns(RealFieldName).DataType.ToString = "System.Boolean" Then
                        Return If(CBool(General.Isnull(CurrentDr(RealFieldName), False)), 1, 0)
                    End If
                    S = General.Isnull(CurrentDr(RealFieldName), "").ToString
                    If ReplaceApostrophe Then S = S.Replace("'", "''")
                    Try
                        If WithFormat Then S = CStr(GlobalPolymorphe.GetFormattingValue(S, GlobalPolymorphe.GetPolyCellStructureByName(Gr, "{" & RealFieldName & "}"), Gr, CurrentDr))
                    Catch

                    End Try
                    Return S
                End If
            End If
            ' The table name "polydyn" reads from the dynamic-field view's current row, with the
            ' same Boolean and quote rules.
            If TableName.ToLower = "polydyn" And PolyDyn IsNot Nothing Then
                If PolyDyn.CurrentDt IsNot Nothing AndAlso (PolyDyn.CurrentDt.Columns.Contains(FieldName) And PolyDyn.CurrentDr IsNot Nothing) Then
                    If PolyDyn.CurrentDt.Columns(FieldName).DataType.ToString = "System.Boolean" Then
                        Return If(CBool(General.Isnull(PolyDyn.CurrentDr(FieldName), False)), 1, 0)
                    Else
                        S = CStr(General.Isnull(PolyDyn.CurrentDr(FieldName), ""))
                        If ReplaceApostrophe Then S = S.Replace("'", "''")
                        Return S
                    End If
                End If
            End If
        Catch

        End Try
        ' Fields that are not found here, and errors, are resolved by the parent with the same
        ' arguments.
        If ParentPolymorphe IsNot Nothing Then Return ParentPolymorphe.GetValue(TableName, FieldName, ReplaceApostrophe, WithFormat)
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the {} placeholders of Value from Dr and this polymorphe; a null Value is treated as
    ''' "".
    ''' </summary>
    Public Function ReplaceAccodance(ByVal Dr As DataRow, ByVal Value As Object) As String
        Return GlobalFunctions.ReplaceAccodance(Me, Dr, CStr(General.Isnull(Value, "")))
    End Function

    ''' <summary>
    ''' Full reload that keeps the grid's scroll position, current cell and filter, then lets the
    ''' parent refresh its current row; all errors are swallowed.
    ''' </summary>
    Public Sub RefreshDatas()
        Try
            'Sauvegarde du scroll
            Dim ValVs As Integer = Gr.Vs.Value
            Dim ValHs As Integer = Gr.Hs.Value
            Dim AncR As Integer = 0
            Dim AncC As Integer = 0
            If Gr.CurrentCell IsNot Nothing Then
                AncR = Gr.CurrentCell.Row
                AncC = Gr.CurrentCell.Column
            End If
            'Lancement du chargement des données
            Dim OldFilter As String = Gr.Bs.Filter
            ' The grid filter is saved before the reload and put back afterwards.
            LoadData(Where)
            Gr.Bs.Filter = OldFilter
            'Repositionnement du scroll
            If AncR > Gr.Bs.Count - 1 Then AncR = Gr.Bs.Count - 1
            If AncR < 0 And Gr.Bs.Count > 0 Then AncR = 0
            If Gr.Visible Then
                ' A scroll value is restored only when it fits the new maximum, and negative
                ' values become 0.
                If ValVs <= Gr.Vs.Maximum Then Gr.Vs.Value = If(ValVs < 0, 0, ValVs)
                If ValHs <= Gr.Hs.Maximum Then Gr.Hs.Value = If(ValHs < 0, 0, ValHs)
                Gr.CurrentCell = Nothing
                Gr.CurrentCell = GlobalPolymorphe.GetCellByRowColum(Gr, AncR, AncC)
                GlobalPolymorphe.BuildSelectedZoneByCurrentCell(Gr)
                Gr.Refresh()
            End If
            ' The parent refreshes its own current row and passes this instance, so it does not
            ' reload it again.
            If ParentPolymorphe IsNot Nothing Then ParentPolymorphe.RefreshCurrentData(Me)
            GlobalPolymorphe.VerifySysCouleur(Me)
            If TableMain = "PLANNING_TACHES" And Gr.Pl IsNot Nothing Then
                Gr.Pl.Pp.TestSurcharge()
                Gr.Pl.Pp.LoadLinks()
                Gr.Pl.Refresh()
            End If
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the single row Dr from the database and merges it into CurrentDt through
    ''' GetDataQuery's target table. A Nothing or Detached row is ignored.
    ''' </summary>
    Public Sub RefreshData(ByVal Dr As DataRow)
        If Dr IsNot Nothing Then
            If Dr.RowState <> DataRowState.Detached Then
                Dim SQL1 As String = CStr(GetSQL(Where, True))
                Dim S1 As String
                ' The ORDER BY is cut, because the query is wrapped again as a derived table
                ' filtered by Dr's primary-key condition.
                If Me.SQL.LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                    S1 = "SELECT R.* FROM (" & SQL1.Substring(0, SQL1.LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase)) & ")R " & GlobalFunctions.Pold.GetPrimaryWhere(Dr)
                    GlobalFunctions.Pold.GetDataQuery(S1, "", , , , CurrentDt)
                Else
                    S1 = "SELECT R.* FROM (" & SQL1 & ")R " & GlobalFunctions.Pold.GetPrimaryWhere(Dr)
                    GlobalFunctions.Pold.GetDataQuery(S1, "", , , , CurrentDt)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without a main table or a primary key a row cannot be re-read alone, so the whole view
    ''' reloads with its position kept. Otherwise only the current row is re-read, and the call
    ''' climbs the parent chain, with each level passing itself so its parent skips it.
    ''' </summary>
    Public Sub RefreshCurrentData(Optional ByVal ChildPolymorphe As Polymorphe = Nothing)
        If TableMain = "" Or PrimaryKey = "" Then LoadData(Where, True, ChildPolymorphe) : Exit Sub
        'Refresh de la donnée affichées dans le polymorphe et ses polymorphes liés (enfants + liens)
        RefreshData(CurrentDr)
        Refresh()
        Try
            If TableMain = "PLANNING_TACHES" And Gr.Pl IsNot Nothing Then
                Gr.Pl.Pp.TestSurcharge()
                Gr.Pl.Refresh()
            End If
        Catch

        End Try
        If ParentPolymorphe IsNot Nothing Then ParentPolymorphe.RefreshCurrentData(Me)
        GlobalPolymorphe.CalculatePolygridTotal(Gr)
        LoadDataAttachPolymorphe(ChildPolymorphe)
        RefreshPolyTitle()
        RefreshCPmnu()
        GlobalPolymorphe.VerifySysCouleur(Me)
    End Sub

    ''' <summary>
    ''' The global context menu is pointed at this polymorphe and rebuilt; nothing happens when the
    ''' global container is not set.
    ''' </summary>
    Friend Sub RefreshCPmnu()
        If GlobalFunctions.Pols IsNot Nothing Then
            GlobalFunctions.Pols.CPMnu.Pol = Me
            GlobalFunctions.Pols.CPMnu.LoadDtMenu()
            GlobalFunctions.Pols.CPMnu.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Adds the parent-link conditions to where. For example, Link "ID¶ID_ET¦" with the parent
    ''' row's ID = 5 gives "ID_ET = '5'", and with where "A=1" the result is "A=1 AND ID_ET = '5'".
    ''' Without a parent, where is returned unchanged.
    ''' </summary>
    Private Function GetLinkFilter(ByVal where As String) As String
        If ParentPolymorphe Is Nothing Then Return where
        Dim W As String = ""
        Dim W1() As String = Link.Split("¦")
        For Each S1 As String In W1
            If S1 <> "" Then
                Dim S2() As String = S1.Split("¶")
                Try
                    ' A missing column, a malformed pair or a parent with no current row shows a
                    ' message, and that pair is skipped.
                    W &= S2(1).Trim & " = '" & ParentPolymorphe.CurrentDr(S2(0).Trim).ToString.Replace("'", "''") & "' AND "
                Catch Ex As Exception
                    GlobalFunctions.PolyMessage(Appli.App.Traduction("Erreur dans les paramètres de liaisons Polymorphe Secondaire.") & vbCrLf & Ex.Message)
                End Try
            End If
        Next
        If W = "" Then Return where
        W = W.Substring(0, W.Length - 5)
        If where = "" Then Return W Else Return where & " AND " & W
    End Function

#End Region

#Region "Sauvegarde des données XML"

    ''' <summary>
    ''' Compacts the definition with three ClearXml passes and reports how many characters were
    ''' removed. It then updates the POLYMORPHE3 row with this Id, or inserts one when the count is
    ''' not 1, and finally passes the document to SetPolymorphePZ.
    ''' </summary>
    Public Sub SaveXml()
        Dim OldL As Integer = Xml.OuterXml.Length
        GlobalFunctions.ClearXml(CType(Xml.ChildNodes(0), XmlElement))
        GlobalFunctions.ClearXml(CType(Xml.ChildNodes(0), XmlElement))
        GlobalFunctions.ClearXml(CType(Xml.ChildNodes(0), XmlElement))
        GlobalFunctions.StInfos.Text = (OldL - Xml.OuterXml.Length).ToString & " caractères gagnés par l'optimiseur."
        If GlobalFunctions.Pold.GetDataScalar("SELECT COUNT(*) FROM POLYMORPHE3 WHERE ID = '" & Id.Replace("'", "''") & "'") = 1 Then
            GlobalFunctions.Pold.ExecuteQuery("UPDATE POLYMORPHE3 SET XML = '" & Xml.InnerXml.ToString.Replace("'", "''") & "', DATE_MODIFICATION = GETDATE() WHERE ID = '" & Id.Replace("'", "''") & "'", True, 0)
        Else
            GlobalFunctions.Pold.ExecuteQuery("INSERT POLYMORPHE3(ID, XML, DATE_MODIFICATION) SELECT '" & Id.Replace("'", "''") & "','" & Xml.InnerXml.Replace("'", "''") & "', GETDATE()", True, 0)
        End If
        SQPZFunctions.Polymorphe.PolymorpheFunctions.SetPolymorphePZ(Id, Xml)
    End Sub

    ''' <summary>
    ''' Key is an XPath relative to the root element. An empty Attribute returns the inner text, and
    ''' a missing document or node returns Nothing.
    ''' </summary>
    Friend Function GetElement(ByVal Key As String, ByVal Attribute As String) As String
        If Xml Is Nothing Then Return Nothing
        Dim X As XmlElement = CType(Xml.DocumentElement.SelectSingleNode(Key), XmlElement)
        If X Is Nothing Then Return Nothing
        If Attribute <> "" Then Return X.GetAttribute(Attribute)
        Return X.InnerText
    End Function

    ''' <summary>
    ''' A missing node is created through CreateXmlElement before it is written; unlike GetElement,
    ''' a document must already be loaded.
    ''' </summary>
    Friend Sub SetElement(ByVal Key As String, ByVal Attribute As String, ByVal Value As String)
        Dim X As XmlElement = CType(Xml.DocumentElement.SelectSingleNode(Key), XmlElement)
        If X Is Nothing Then X = Appli.App.CreateXmlElement(Key, Xml.DocumentElement)
        If Attribute <> "" Then
            X.SetAttribute(Attribute, Value)
        Else
            X.InnerText = Value
        End If
    End Sub

    ''' <summary>
    ''' Moves columns between the two views' definitions and rebuilds from the edited document. For
    ''' the grid, every column's XML is removed from its parent node. For the form, the selected
    ''' cells are copied as column elements into polygrid/columns, which is created when missing,
    ''' and only copies whose field starts with "{" are added. Filters are reset first.
    ''' </summary>
    Friend Sub TopOrBottom(ByVal P As PolyGrid)
        P.TSReinitFilter_Click(Nothing, Nothing)
        Dim X As XmlElement
        Dim B As Boolean = P.IsGrid

        Dim E() As XmlElement
        If B Then
            Dim Arr As New ArrayList
            For Each Pcs As PolyCellStructure In P.Columns
                Arr.Add(Pcs.Xml)
            Next
            E = CType(Arr.ToArray(GetType(XmlElement)), XmlElement())
        Else
            E = P.SelectedXlmElements
        End If
        For Each X0 As XmlElement In E
            If X0 IsNot Nothing Then
                If P.IsGrid Then
                    If X0.ParentNode IsNot Nothing Then X0.ParentNode.RemoveChild(X0)
                Else
                    X = CType(Xml.ChildNodes(0).SelectSingleNode("polygrid"), XmlElement)
                    If X Is Nothing Then X = CType(Xml.ChildNodes(0).AppendChild(Xml.CreateElement("polygrid")), XmlElement)
                    If X.SelectSingleNode("columns") Is Nothing Then
                        X = CType(X.AppendChild(Xml.CreateElement("columns")), XmlElement)
                    Else
                        X = CType(X.SelectSingleNode("columns"), XmlElement)
                    End If
                    Dim Y As XmlElement = Xml.CreateElement("column")
                    Y.InnerXml = X0.InnerXml
                    For Each X1 As XmlAttribute In X0.Attributes
                        Y.SetAttribute(X1.Name, X1.Value)
                    Next

                    If Y.GetAttribute("field").StartsWith("{") Then X.AppendChild(Y)
                End If
            End If
        Next
        Build(Xml)

        If B Then
            GlobalFunctions.Pols.Refresh()
            If GlobalFunctions.Pols.CurrentPol.Un.Visible Then GlobalFunctions.Pols.CurrentPol.Un.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves the mouse coordinate at release along the split axis (Y for Horizontal, X otherwise),
    ''' under the same key that AdjustSplitter reads.
    ''' </summary>
    Private Sub Spc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Spc_Left.MouseUp, Spc.MouseUp, Spc_Bottom.MouseUp, Spc_Pol.MouseUp, Spc_Right.MouseUp
        Dim Sp As SplitContainer = DirectCast(sender, SplitContainer)
        Appli.App.SetConfigElement("polymorphe/" & Id & "/splitter_" & Sp.Name, CStr(If(Sp.Orientation = Orientation.Horizontal, e.Y, e.X)))
    End Sub
#End Region

    ''' <summary>
    ''' Removes the edit controls of both views through DestroyTxt.
    ''' </summary>
    Public Sub ClearLB()
        GlobalPolymorphe.DestroyTxt(Un)
        GlobalPolymorphe.DestroyTxt(Gr)
    End Sub

    ''' <summary>
    ''' Handles DragDropRow of each attached child and raises it again from this level.
    ''' </summary>
    Private Sub Pol_DragDropRow(ByVal P As PolyGrid, ByVal MoveDatarows As List(Of DataRow), ByVal TargetDatarow As DataRow, ByVal TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
        RaiseEvent DragDropRow(P, MoveDatarows, TargetDatarow, TargetDestination, DontRefreshCurrentcell)
    End Sub

    Private Sub Gr_DragDropRow(ByVal MoveDatarows As List(Of DataRow), ByVal TargetDatarow As DataRow, ByVal TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean) Handles Gr.DragDropRow
        RaiseEvent DragDropRow(Gr, MoveDatarows, TargetDatarow, TargetDestination, DontRefreshCurrentcell)
    End Sub

    ''' <summary>
    ''' Climbs attached children up to the first polymorphe that is not attached, and records the
    ''' target there; the record is cleared when the target is that polymorphe itself.
    ''' </summary>
    Friend Sub SetActivePolSec(ByVal TargetPolymorphe As Polymorphe, ByVal P As Polymorphe)
        If P.IsAttachPolymorphe Then SetActivePolSec(TargetPolymorphe, P.ParentPolymorphe) : Exit Sub
        If Not P Is TargetPolymorphe Then P.ActivePolSec = TargetPolymorphe Else P.ActivePolSec = Nothing
    End Sub

    ''' <summary>
    ''' The timer stops during the refresh so ticks cannot pile up, and restarts only while data is
    ''' loaded. A view being edited (Txt set) is not refreshed.
    ''' </summary>
    Private Sub TpsRefresh_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TpsRefresh.Tick
        TpsRefresh.Stop()
        If CurrentDt IsNot Nothing Then
            If Un.Visible And Un.Txt Is Nothing Then RefreshCurrentData(Me)
            If Gr.Visible And Gr.Txt Is Nothing Then RefreshDatas()
            TpsRefresh.Start()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the instances listed in CallPolymorphe, then releases the table, the definition and
    ''' the lookup list, swallowing errors at each step.
    ''' </summary>
    Private Sub Polymorphe_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        '----- Destruction des polymorphes appelants
        For Each P As Polymorphe In CallPolymorphe
            If P IsNot Nothing Then P.Dispose()
        Next
        '----- Destruction du CurrentDt et du XML
        Try
            If CurrentDt IsNot Nothing Then CurrentDt.Rows.Clear()
            CurrentDt = Nothing
            Xml = Nothing
        Catch

        End Try
        '----- Destruction du Search
        Try
            If Search IsNot Nothing Then If Search.Pg IsNot Nothing AndAlso Search.Pg.CurrentDt IsNot Nothing Then Search.Pg.CurrentDt.Rows.Clear()
            If Search IsNot Nothing Then Search.Dispose()
            Search = Nothing
        Catch

        End Try
    End Sub
#Region "PROPRIETES ETENDUES"
#Region "PROPRIETES PROPRES A XML"

    Public Property Xml() As XmlDocument
    Public Property CurrentDr() As DataRow

    ''' <summary>
    ''' Assigning through the property keeps both views on the same table, while writes to
    ''' _CurrentDt skip them.
    ''' </summary>
    Public Property CurrentDt() As DataTable
        Set(ByVal value As DataTable)
            _CurrentDt = value
            Gr.CurrentDt = value
            Un.CurrentDt = value
        End Set
        Get
            Return _CurrentDt
        End Get
    End Property
    Private _ModifyCreate As Boolean
    ''' <summary>
    ''' Before Build loads a document this returns Nothing, which VB string comparisons treat as "".
    ''' </summary>
    Public Property TableMain() As String
        Get
            Return GetElement("head/tablemain", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/tablemain", "", Value)
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return GetElement("head/sql", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/sql", "", Value)
        End Set
    End Property

    Public Property SQLSearch() As String
        Get
            Return GetElement("head/sqlsearch", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/sqlsearch", "", Value)
        End Set
    End Property

    Public Property [PrimaryKey]() As String
        Get
            Return GetElement("head/primarykey", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/primarykey", "", Value)
        End Set
    End Property

    Public Property Libs() As String
        Get
            Return GetElement("head/libs", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/libs", "", Value)
        End Set
    End Property

    Public Property [Ged]() As String
        Get
            Return GetElement("head/ged", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/ged", "", Value)
        End Set
    End Property

    Public Property [GedPath]() As String
        Get
            Return GetElement("head/gedpath", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/gedpath", "", Value)
        End Set
    End Property

    Public Property [PhotoPath]() As String
        Get
            Return GetElement("head/photopath", "")
        End Get
        Set(ByVal Value As String)
            SetElement("head/photopath", "", Value)
        End Set
    End Property
#End Region

    Public Property ModifyCreate() As Boolean
        Get
            Return _ModifyCreate
        End Get
        Set(ByVal value As Boolean)
            _ModifyCreate = value
        End Set
    End Property
    ''' <summary>
    ''' Pushes the mode to both views and stops their flashing timers. In pivot mode it reloads,
    ''' because GetSQL and LoadData skip pivoting while Create is on. The global tab strip is hidden
    ''' in Create mode.
    ''' </summary>
    Public Property Create() As Boolean
        Get
            Return _Create
        End Get
        Set(ByVal Value As Boolean)
            _Create = Value
            Gr.Create = Value
            Un.Create = Value
            If Gr.Flashing IsNot Nothing Then Gr.Flashing.Stop() : Gr.Flashing = Nothing
            If Un.Flashing IsNot Nothing Then Un.Flashing.Stop() : Un.Flashing = Nothing
            If _Pivot Then LoadData(Where)
            GlobalFunctions.Pols.PTab.Visible = Not Create
        End Set
    End Property

    Private _CurrentPolyGrid As PolyGrid
    Private _CurrentDt As DataTable
    Private _CurrentDtPivot As DataTable
    ''' <summary>
    ''' Setting it also makes the owner global current, or the owner's parent for a dynamic-field
    ''' view, together with the grid.
    ''' </summary>
    Public Property CurrentPolyGrid As PolyGrid
        Get
            Return _CurrentPolyGrid
        End Get
        Set(value As PolyGrid)
            _CurrentPolyGrid = value
            If GlobalFunctions.Pols IsNot Nothing Then
                GlobalFunctions.Pols.CurrentPol = If(PolyDyn_ParentPolymorphe, Me)
                GlobalFunctions.Pols.CurrentPolyGrid = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing when there is no dynamic-field view; Build() passes it back, and VB's &lt;&gt; ""
    ''' treats Nothing as empty.
    ''' </summary>
    Public ReadOnly Property PolyDynID As String
        Get
            Return If(PolyDyn Is Nothing, Nothing, PolyDyn.Id)
        End Get
    End Property

    Public Property PolySearch As PolyList
        Get
            Return Search
        End Get
        Set(value As PolyList)
            Search = value
        End Set
    End Property

    Public Property [Where]() As String
    ''' <summary>
    ''' Read from the grid and written to both views.
    ''' </summary>
    Public Property IsReadOnly() As Boolean
        Get
            Return Gr.IsReadOnly
        End Get
        Set(ByVal Value As Boolean)
            Gr.IsReadOnly = Value
            Un.IsReadOnly = Value
        End Set
    End Property

    Private _OriginalNotDeletedRow As Boolean
    ''' <summary>
    ''' Set by Build from the caller's flags, and by the empty-TableMain rule;
    ''' LoadDataAttachPolymorpheRefresh restores NotDeletedRow from it.
    ''' </summary>
    Public Property OriginalNotDeletedRow As Boolean
        Get
            Return _OriginalNotDeletedRow
        End Get
        Set(value As Boolean)
            _OriginalNotDeletedRow = value
        End Set
    End Property

    Private _OriginalNotInsertedRow As Boolean
    Public Property OriginalNotInsertedRow As Boolean
        Get
            Return _OriginalNotInsertedRow
        End Get
        Set(value As Boolean)
            _OriginalNotInsertedRow = value
        End Set
    End Property

    Private _OriginalIsReadOnly As Boolean
    Public Property OriginalIsReadOnly As Boolean
        Get
            Return _OriginalIsReadOnly
        End Get
        Set(value As Boolean)
            _OriginalIsReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Read from the grid and written to both views.
    ''' </summary>
    Public Property NotInsertedRow() As Boolean
        Get
            Return Gr.NotInsertedRow
        End Get
        Set(ByVal Value As Boolean)
            Gr.NotInsertedRow = Value
            Un.NotInsertedRow = Value
        End Set
    End Property

    ''' <summary>
    ''' Also applied to the lookup list's grid when one exists.
    ''' </summary>
    Public Property ExportForbidden() As Boolean
        Get
            Return Gr.ExportForbidden
        End Get
        Set(ByVal Value As Boolean)
            Gr.ExportForbidden = Value
            Un.ExportForbidden = Value
            If Search IsNot Nothing Then Search.Pg.ExportForbidden = Value
        End Set
    End Property

    Public Property NotDeletedRow() As Boolean
        Get
            Return Gr.NotDeletedRow
        End Get
        Set(ByVal Value As Boolean)
            Gr.NotDeletedRow = Value
            Un.NotDeletedRow = Value
        End Set
    End Property
    ''' <summary>
    ''' Applies to the grid only; Build always turns the form's filter off.
    ''' </summary>
    Public Property ViewFilter() As Boolean
        Get
            Return Gr.ViewFilter
        End Get
        Set(ByVal Value As Boolean)
            Gr.ViewFilter = Value
        End Set
    End Property
    Public Property ViewTotal() As Boolean
        Get
            Return Gr.ViewTotal
        End Get
        Set(ByVal Value As Boolean)
            Gr.ViewTotal = Value
        End Set
    End Property

    ''' <summary>
    ''' Splitters become 12 pixels wide in touch mode and 3 otherwise, and the setting spreads to
    ''' nested polymorphes in the four panels and in ChildPolymorphe. A panel holding a graph fails
    ''' the cast, which is swallowed.
    ''' </summary>
    Public Property Tactile() As Boolean
        Get
            Return _Tactile
        End Get
        Set(ByVal Value As Boolean)
            _Tactile = Value
            Dim NewSpcWidth As Short = If(_Tactile, 12S, 3S)
            Spc.SplitterWidth = NewSpcWidth
            Spc_Bottom.SplitterWidth = NewSpcWidth
            Spc_Left.SplitterWidth = NewSpcWidth
            Spc_Pol.SplitterWidth = NewSpcWidth
            Spc_Right.SplitterWidth = NewSpcWidth
            If Spc_Right.Panel1.Controls.Count = 1 Then
                Try
                    CType(Spc_Right.Panel1.Controls(0), Polymorphe).Tactile = Value
                Catch

                End Try
            End If
            If Spc_Right.Panel2.Controls.Count = 1 Then
                Try
                    CType(Spc_Right.Panel2.Controls(0), Polymorphe).Tactile = Value
                Catch

                End Try
            End If
            If Spc_Bottom.Panel1.Controls.Count = 1 Then
                Try
                    CType(Spc_Bottom.Panel1.Controls(0), Polymorphe).Tactile = Value
                Catch

                End Try
            End If
            If Spc_Bottom.Panel2.Controls.Count = 1 Then
                Try
                    CType(Spc_Bottom.Panel2.Controls(0), Polymorphe).Tactile = Value
                Catch

                End Try
            End If
            If ChildPolymorphe IsNot Nothing Then
                For Each P As Polymorphe In ChildPolymorphe
                    P.Tactile = Value
                Next
            End If
            Refresh()
        End Set
    End Property

    Public Property NotCascadeLock() As Boolean
        Get
            Return Gr.NotCascadeLock
        End Get
        Set(ByVal Value As Boolean)
            Gr.NotCascadeLock = Value
            Un.NotCascadeLock = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is in seconds; for example, 30 gives a 30000 ms interval. Zero or a negative value
    ''' stops and disposes the timer.
    ''' </summary>
    Public Property RefreshFrequency() As Short
        Get
            Return _RefreshFrequency
        End Get
        Set(ByVal Value As Short)
            _RefreshFrequency = Value
            If Value > 0 Then
                TpsRefresh = New Timer With {.Interval = Value * 1000}
                TpsRefresh.Start()
            Else
                If TpsRefresh IsNot Nothing Then
                    TpsRefresh.Stop()
                    TpsRefresh.Dispose()
                    TpsRefresh = Nothing
                End If
            End If
        End Set
    End Property

    Private _InsertWithoutOrder As Boolean
    ''' <summary>
    ''' Applies to the grid only, and only when the grid exists.
    ''' </summary>
    Public Property InsertWithoutOrder As Boolean
        Get
            Return _InsertWithoutOrder
        End Get
        Set(ByVal Value As Boolean)
            _InsertWithoutOrder = Value
            If Gr IsNot Nothing Then Gr.InsertWithoutOrder = Value
        End Set
    End Property
#End Region


End Class
