Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Web.WebView2.Core
Imports SQPZFunctions

Partial Public Class Polymorphes
	Inherits UserControl

	''' <summary>
	''' Opens a view under a key built from Id, Title, the second-pane choice and the parent's key.
	''' An existing tab with the same key is disposed and replaced, so reopening the same view from
	''' the same place never stacks duplicate tabs.
	''' </summary>
	Public Sub LoadPolymorphe(Id As String, Where As String, Link As String, Title As String, PolyDynId As String, IsReadOnly As Boolean,
							  NotInsertedRow As Boolean, NotDeletedRow As Boolean, ViewFilter As Boolean, ViewTotal As Boolean,
							  SecondPanel As Boolean, NotCascadeLock As Boolean,
							  No3D As Boolean, ExportForbidden As Boolean, Optional ColorTab As Color = Nothing)

		''show sur sspanel2
		LockWindowUpdate(Handle)
		''récupération du polymorphe parent
		Dim PolymorphParent As Polymorphe = If(Link <> "", CurrentPol, Nothing)
		' Handlers check _StopEvt, so events raised while the view is torn down and rebuilt are
		' ignored. The GED refresh stays paused until the reload at the end.
		_StopEvt = True
		If _GED IsNot Nothing Then _GED.StopRefresh = True

		' Clears any pending search before the current view is replaced.
		SearchCancel(Nothing, Nothing)
		''memorisation du polymorphe précedent
		OldPol = CurrentPol
		''éventuellement fermeture si mode creation
		If CurrentPol IsNot Nothing AndAlso CurrentPol.Create Then
			Btn_Close_Click(Nothing, Nothing)
		End If

		''création de l'identifiant Idp
		''ajout du suffixe et du prefixe
		Dim Idp As String = Id & "-" & Title & If(My.Computer.Keyboard.ShiftKeyDown() Or SecondPanel, "-SecondPanel", "")

		''Suffixe le Parent pour separer deux meme polymorphes ouverts à partir de sous menu differents
		If Link <> "" And CurrentPol IsNot Nothing Then Idp &= "/" & CurrentPol.Idp

		''Récupération du polymorphe Parent
		If Pols.CurrentPol IsNot Nothing And Link <> "" AndAlso PolymorpheIdExists(Pols.CurrentPol.ParentPolymorphe, Id) Then
			' The Id is already open further up the parent chain. A random suffix makes this key
			' unique, so the loop below cannot match and dispose an existing tab.
			Idp &= Guid.NewGuid().ToString
		End If

		''suppression polymoprphe précedent de meme identifiant s'il est travailliste
		''supression du polymorphe et de la tabbutton à partir du polymorphe
		For Each PT As PolyTab In PTab.Lp
			' Only the first match is removed. Exit For right after Remove stops the enumeration
			' from continuing over the modified list.
			If PT.MainPol?.Idp = Idp Then
				PT.MainPol.Dispose()
				PTab.Lp.Remove(PT)
				GC.Collect()
				Exit For
			End If
		Next

		''création du nouveau polymoprhe
		CurrentPol = New Polymorphe(Id) With {.Idp = Idp}

		''memorisation du speaker corner
		If Id = "SPEAKER_CORNER" Then SpeakerCornerPol = CurrentPol

		' Kept hidden during Build so the half-built layout is not painted. It is made visible
		' right after Build.
		CurrentPol.Visible = False
		' The same handler is wired on the view and both of its grids, so a click on any of them
		' reaches this panel.
		AddHandler CurrentPol.MouseDown, AddressOf Polymorphes_MouseDown
		AddHandler CurrentPol.Gr.MouseDown, AddressOf Polymorphes_MouseDown
		AddHandler CurrentPol.Un.MouseDown, AddressOf Polymorphes_MouseDown
		''quand le polymorphe charge une table
		AddHandler CurrentPol.BeforeLoadData, AddressOf Polymorphe_BeforeLoadData
		''quand une donnée est depositée par un "drag and drop"
		AddHandler CurrentPol.DragDropRow, AddressOf PolymorpheDragDropRow
		''quand une ligne est supprimée de l'une de ses grilles
		AddHandler CurrentPol.Gr.DeleteDatarow, AddressOf Polymorphe_DeleteDatarow
		AddHandler CurrentPol.Un.DeleteDatarow, AddressOf Polymorphe_DeleteDatarow

		' Design pane starts closed. InitCreate reopens it when Id is empty.
		Pnl_CreateMode.Visible = False
		Sp.Panel2Collapsed = True

		''ajout des futurs données du polymorphe
		CurrentPol.ParentPolymorphe = PolymorphParent
		CurrentPol.Link = Link
		' The parent keeps a list of the views it opened.
		If PolymorphParent IsNot Nothing Then PolymorphParent.CallPolymorphe.Add(CurrentPol)

		''ajout dans le bon panel
		AddInSPPanel(CurrentPol, SecondPanel, Title, ColorTab)

		''Construction
		CurrentPol.Build(Id, Where, Nothing, Title, PolyDynId, IsReadOnly, NotInsertedRow, NotDeletedRow, ViewFilter, ViewTotal, NotCascadeLock, No3D, ExportForbidden)

		''Visible
		CurrentPol.Visible = True

		''Chargement du menu des polymorphes dans le menu contextuel
		CPMnu.LoadDtMenu()

		''en cas de mise en mode creation
		If Id = "" Then
			' An empty Id means a new view, so design mode starts at once.
			InitCreate(True)
			Pg_TableMain.Focus()
		Else
			LblSearch.Visible = False
			TxtSearch.SelectAll()
			TxtSearch.Focus()
		End If

		''récupération de la grille courante
		CurrentPol.CurrentPolyGrid = If(CurrentPol.Spc_Pol.Panel1Collapsed, CurrentPol.Un, CurrentPol.Gr)

		''chargement des datas du ged parent
		If _GED IsNot Nothing Then
			_GED.StopRefresh = False
			_GED.LoadData(True)
		End If

		' Releases the redraw lock taken at the start. Windows allows only one locked window at a
		' time.
		LockWindowUpdate(0)
		_StopEvt = False
	End Sub
	''' <summary>
	''' Walks up the parent chain. It returns False once it passes the root.
	''' </summary>
	Private Function PolymorpheIdExists(Pol As Polymorphe, PolymorpheID As String) As Boolean

		If Pol Is Nothing Then Return False

		If Pol.Id = PolymorpheID Then Return True
		Return PolymorpheIdExists(Pol.ParentPolymorphe, PolymorpheID)
	End Function
	''' <summary>
	''' Panel1 is the default. Panel2 is used when the previous view sits in Panel2 or when
	''' SecondPanel is set, and Panel2 is expanded if needed. Tag records "1" or "2" for the pane
	''' chosen.
	''' </summary>
	Public Sub AddInSPPanel(O As Object, SecondPanel As Boolean, Title As String, ColorTab As Color)
		''ajoute le polymorphe dans le panel adequet,polymorphe en cours sur panel1 
		''polymorphe appellé ou ancien polymorphe d'un polymorphe deja afffiché
		''à partir du panel actif

		Dim TargetPanel As Panel = Spc_Double.Panel1

		''si l'ancien pol est dans le panel2 on reste dans la meme deuxieme colonne
		If OldPol IsNot Nothing AndAlso GetActivePanel(OldPol) Is Spc_Double.Panel2 Then
			TargetPanel = Spc_Double.Panel2
		End If

		''Si Appel avec touche shift 
		If SecondPanel Then TargetPanel = Spc_Double.Panel2

		''si le panel2 replié alors l'affiche
		If TargetPanel Is Spc_Double.Panel2 And Spc_Double.Panel2Collapsed Then
			Spc_Double.Panel2Collapsed = False
		End If

		''ajuste taille
		O.SetBounds(0, 0, TargetPanel.Width, TargetPanel.Height)
		O.Dock = DockStyle.Fill
		O.tag = If(TargetPanel Is Spc_Double.Panel1, "1", "2")
		' Clear and Add may run handlers that change CurrentPol. It is restored afterwards so the
		' caller's view stays current.
		Dim TargetPol = CurrentPol
		' Clear removes the previous view from the pane without disposing it, so its tab can bring
		' it back.
		TargetPanel.Controls.Clear()
		TargetPanel.Controls.Add(O)

		''rétablissement polymorphe courant
		CurrentPol = TargetPol

		''memorisation du dernier panel chargé dans le panel2
		LastLoadObject = O

		''Ajout du polymorphe dans la liste des polymorhes affectés par la ribbon
		PTab.AddTab(O, Title, ColorTab)

		''affichage du menu
		If O.GetType = GetType(Polymorphe) Then CPMnu.LoadData(O.Id, Nothing, True, False)
		' Report designers get their own menu, chosen by whether the report is new.
		If O.GetType = GetType(PolyReportDesign) Then
			If O.IsNewReport Then
				CPMnu.LoadData("System__WebViewPolyReport", GetXmlElementFromXElement(Appli.Xelt("xMenuWebViewPolyReport")), True, False)
			Else
				CPMnu.LoadData("System__PolyReport", GetXmlElementFromXElement(Appli.Xelt("xMenuPolyReport")), True, False)
			End If
		End If
	End Sub

	''' <summary>
	''' A nested view reports the pane of its nearest ancestor hosted directly in a pane. At the
	''' root it falls back to its own Parent.
	''' </summary>
	Private Function GetActivePanel(P As Polymorphe) As Panel
		''retourne que le panel actif de la vue du polymorphe
		Return If(p.Parent Is Spc_Double.Panel1 Or p.Parent Is Spc_Double.Panel2, p.Parent,
			If(P.ParentPolymorphe IsNot Nothing, GetActivePanel(P.ParentPolymorphe), P.Parent))
	End Function
	Public Sub PolymorpheDragDropRow(P As PolyGrid, MoveDatarows As List(Of DataRow), TargetDatarow As DataRow, TargetDestination As Short, ByRef DontRefreshCurrentcell As Boolean)
		'' evenement remonté vers une eventuel polymorphe au dessus de lui
		RaiseEvent DragDropRow(P, MoveDatarows, TargetDatarow, TargetDestination, DontRefreshCurrentcell)
	End Sub
	Public Sub RaiseEventStInfoTextChanged(Text As String)

		RaiseEvent StInfosTextChanged(Text)
	End Sub
	Public Sub RaiseEventStStOperationsTextChanged(Text As String)
		RaiseEvent StOperationsTextChanged(Text)

	End Sub

	''' <summary>
	''' Design mode is applied only for the dbo user. For anyone else the view is rebuilt as a
	''' normal grid.
	''' </summary>
	Public Sub InitCreate(Create As Boolean)
		''bascule le polymorphe en mode creation
		If CurrentPol Is Nothing Then Exit Sub
		_StopEvt = True
		Sp.Visible = False
		CurrentPol.Gr.StopRedraw = True
		CurrentPol.Un.StopRedraw = True
		' Read before Create is overwritten. M is True only when the mode is unchanged and the
		' user is dbo, and then leaving design mode skips the rebuild.
		Dim M As Boolean = CurrentPol.Create = Create And Pold.Username = "dbo"
		CurrentPol.Create = Create
		Pnl_CreateMode.Visible = Create
		sp.Panel2Collapsed = Not Create
		CPMnu.LoadData(CurrentPol.Id, Nothing, True, True)
		If Create And Pold.Username = "dbo" Then
			If CurrentPolyGrid?.Pl IsNot Nothing Then
				CurrentPolyGrid.Pl.Dispose()
				CurrentPolyGrid.Pl = Nothing
				For Each P In PlanningS
					P.Dispose()
				Next
				Plannings.Clear()
			End If
			' Clearing Xml and the data makes Build reload the definition. If nothing comes back,
			' the NewPol template is used.
			CurrentPol.Xml = Nothing
			CurrentPol.CurrentDt = Nothing
			CurrentPol.Build()
			If CurrentPol.Xml IsNot Nothing Then
				' Independent copy of the definition as loaded, via InnerXml, so later edits to
				' CurrentPol.Xml do not change it.
				OldXml = New XmlDocument With {.InnerXml = CurrentPol.Xml.InnerXml}
			Else
				CurrentPol.Xml = New XmlDocument
				CurrentPol.Xml.LoadXml(Appli.Xelt("NewPol").ToString)
			End If
			CurrentPol.ModifyCreate = False
			CurrentPol.Gr.ContextMenuStrip = CmnuCreate
			CurrentPol.Un.ContextMenuStrip = CmnuCreate
			InitCreateSPC(CurrentPol)
			If CurrentPol.Spc_Pol.Panel1Collapsed Then
				CurrentPolyGrid = CurrentPol.Un
			Else
				CurrentPolyGrid = CurrentPol.Gr
			End If

			If CurrentPolyGrid.CurrentCell IsNot Nothing Then LoadProperty(CurrentPolyGrid.CurrentCell.Xml)

			''chargement de la liste des tables
			Txt_Id.Text = CurrentPol.Id
			Txt_SQL.Text = CurrentPol.SQL
			' The leading '' row gives an empty choice. xtype 'U' limits the list to user tables.
			Dim DT = Pold.GetDataQuery("SELECT '' Name UNION SELECT name FROM Sysobjects where xtype IN ('U') ORDER BY Name", "", False, False, False, Nothing, 30000, False, False)
			' Format is "LIST:" followed by names, each ending in "|", e.g.
			' "LIST:|Clients|Orders|".
			Dim L = "LIST:"
			For Each Dr As DataRow In DT.Rows
				L += Dr(0) + "|"
			Next
			LoadComboList(Pg_TableMain, "", L, True, False, 0, 0, "")
			Pg_TableMain.SelectedValue = CurrentPol.TableMain

			''chargement des polymorphes
			LoadList()

			'' Chargement de la liste des police
			If Cb_Font.Items.Count = 0 Then
				For Each F In System.Drawing.FontFamily.Families
					Cb_Font.Items.Add(F.Name)
				Next
			End If
			CurrentPol.Gr.VisibilityFieldName = True
			CurrentPol.Un.VisibilityFieldName = True
			Ts_Close.ShortcutKeys = Keys.F8
			' Default is 80% of the width, e.g. Width 1000 gives 800. CInt rounds a fractional
			' default such as 800.8 to 801.
			Sp.SplitterDistance = CInt(Appli.GetConfigElement("polymorphes/splitterdistance", CStr(Width * 0.8)))
			Lbl_NotUsed.Visible = Not PolymorpheIsUsed(CurrentPol.Id)
		Else
			''renvue des anciens boutons
			If Not M Then
				CurrentPol.Xml = Nothing
				CurrentPol.PolySearch = Nothing
				CurrentPol.Gr.Pcbs = Nothing
				CurrentPol.Un.Pcbs = Nothing
				CurrentPol.Gr.Pcls = Nothing
				CurrentPol.Un.Pcls = Nothing
				CurrentPol.Build()
				CurrentPol.Gr.VisibilityFieldName = False
				CurrentPol.Un.VisibilityFieldName = False
				CurrentPol.Gr.ContextMenuStrip = CurrentPol.Gr.Cmnu
				CurrentPol.Un.ContextMenuStrip = CurrentPol.Un.Cmnu
				If CurrentPol.PolT IsNot Nothing Then CurrentPol.PolT.MaximizePolymorphe(False)
			End If
			Ts_Close.ShortcutKeys = 0
		End If
		_StopEvt = False
		Sp.Visible = True

		CurrentPol.AdjustAllSplitter()
		AdjustHorizontalScrollBar(CurrentPolyGrid)
		AdjustVerticalScrollBar(CurrentPolyGrid)
		PolyGridInitPaint(CurrentPol.Gr)
		PolyGridInitPaint(CurrentPol.Un)
		CalculatePolygridTotal(CurrentPol.Gr)
		CurrentPol.Gr.StopRedraw = False
		CurrentPol.Un.StopRedraw = False
		CurrentPol.Gr.Refresh()
		CurrentPol.Un.Refresh()
		' Design and normal mode both start on the first cell.
		CurrentPolyGrid.CurrentCell = GetCellByRowColum(CurrentPolyGrid, 0, 0)

	End Sub
	Private Function CurrentCell() As PolyCell
		Return CurrentPolyGrid.CurrentCell
	End Function
	Private Sub InitCreateSPC(P As Polymorphe)
		''sauvegarde des polymorphes dans la base de données pour chargement séquen par séquen
		Try
			If P.Id = "" Then
				P.Spc_Pol.Panel1Collapsed = False
				P.Spc_Pol.Panel2Collapsed = False
				' Both grids are shown at half height. Height 301 gives 150.5, stored as 150.
				P.Spc_Pol.SplitterDistance = P.Height / 2
			End If
			P.Spc_Left.Panel2Collapsed = True
			P.Spc.Panel2Collapsed = True
			If P.PolT IsNot Nothing Then P.PolT.MaximizePolymorphe(True)
		Catch
		End Try
	End Sub
	Friend Sub LoadList()

		If CurrentPol Is Nothing OrElse CurrentPol.CurrentDt Is Nothing Then Exit Sub

		''ajout du datatable du polymorphe parent
		Dim Dt = Pold.GetDataQuery("SELECT * FROM " & CurrentPol.TableMain, CurrentPol.TableMain, False, True, False, Nothing, 30000, False, False)

		' The full main table travels with the view's data for later lookups.
		If Dt IsNot Nothing Then CurrentPol.CurrentDt.ExtendedProperties("TableMain") = Dt

		If Txt_SQL.Text <> "" Then
			Dim NeedPrimaryKey As Boolean
			Dim Dt1 = Pold.GetDataQuery(ReplaceAccodance(CurrentPol, CurrentDatarow, Txt_SQL.Text, False, NeedPrimaryKey, Nothing, Nothing, False, False, False, Nothing), "", False, True, False, Nothing, 30000, False, False)
			If CurrentPol.CurrentDt Is Nothing Then CurrentPol.CurrentDt = Dt1
			''gestion des autres polymorhes de la collection liés à la selection de la dataview
			''création d'un datatable de la dataview pour enlever les noms de tables

			Dim Dt2 As New DataTable
			Dt2.Columns.Add("name")

			''suppression des fields déjà utilisés
			If CurrentPolyGrid.Xml IsNot Nothing Then
				Dim XmlPol = CurrentPolyGrid.Xml.InnerXml

				''ajout des colonnes supplémentaires dans la liste
				For Each Co As DataColumn In Dt1.Columns
					' A column counts as used if "{Name}" appears anywhere in the grid XML.
					If Not XmlPol.Contains("{" & Co.ColumnName & "}") Then
						''liste des views et des colonnes de base
						Dt2.Rows.Add(Co.ColumnName)
					End If
				Next
			End If

			''chargment du pg avec la liste des polymorhes
			PgPolymorphes.LoadData(GetXmlElementFromXElement(xField), Dt2, True, False, False)

			''pas de mise à jour du pg results
			PgPolymorphes.SelectedZones.Clear()
		End If
	End Sub

	Public Sub LoadProperty(Xml As XmlElement)
		If Xml Is Nothing Then Exit Sub
		' Suppresses handlers while the controls are set, so loading a cell does not write its
		' values back.
		_StopEvt = True
		' A missing attribute comes back as "" and leaves the button unchecked. Flags ignore case,
		' but alignment values below are compared exactly.
		CheckedButton(Btn_ReadOnly, Xml.GetAttribute("readonly").ToString.ToLower = "true")
		CheckedButton(Btn_Required, Xml.GetAttribute("required").ToString.ToLower = "true")
		CheckedButton(Btn_AlwaysActive, Xml.GetAttribute("alwaysactive").ToString.ToLower = "true")
		CheckedButton(Btn_RefreshAll, Xml.GetAttribute("refreshall").ToString.ToLower = "true")
		CheckedButton(Btn_Hypertext, Xml.GetAttribute("hypertext").ToString.ToLower = "true")
		CheckedButton(Btn_3D, Xml.GetAttribute("mixte").ToString.ToLower = "true")
		CheckedButton(Btn_Freeze, Xml.GetAttribute("freeze").ToString.ToLower = "true")
		CheckedButton(Btn_Hidden, Xml.GetAttribute("hidden").ToString.ToLower = "true")
		CheckedButton(Btn_Secure, Xml.GetAttribute("secure").ToString.ToLower = "true")
		CheckedButton(Btn_ReadOnly, Xml.GetAttribute("readonly").ToString.ToLower = "true")
		CheckedButton(Btn_Bold, Xml.GetAttribute("font-weight").ToString.ToLower = "bold")
		CheckedButton(Btn_Italic, Xml.GetAttribute("font-style").ToString.ToLower = "italic")
		CheckedButton(Btn_Underline, Xml.GetAttribute("text-decoration").ToString.ToLower = "underline")
		Cb_Font.SelectedItem = If(Xml.GetAttribute("font-family") = "", CellDefaultFont, Xml.GetAttribute("font-family"))
		If Xml.GetAttribute("font-size") = "" Then
			Cb_Size.Text = CellDefaultFontSize
		ElseIf Cb_Size.Items.Contains(Xml.GetAttribute("font-size")) Then
			Cb_Size.SelectedItem = Xml.GetAttribute("font-size")
		Else
			Cb_Size.Text = Xml.GetAttribute("font-size")
		End If
		CheckedButton(Btn_AlignLeft, Xml.GetAttribute("text-align") = "left")
		CheckedButton(Btn_AlignCenter, Xml.GetAttribute("text-align") = "center")
		CheckedButton(Btn_AlignRight, Xml.GetAttribute("text-align") = "right")
		CheckedButton(Btn_AlignTop, Xml.GetAttribute("vertical-align") = "top")
		CheckedButton(Btn_AlignMiddle, Xml.GetAttribute("vertical-align") = "middle")
		CheckedButton(Btn_AlignBottom, Xml.GetAttribute("vertical-align") = "bottom")
		CheckedButton(Btn_List, Xml.SelectSingleNode("list") IsNot Nothing)
		CheckedButton(Btn_Default, Xml.GetAttribute("defaultvalue") <> "")
		CheckedButton(Btn_BeforeValidation, Xml.GetAttribute("beforevalidation") <> "")
		CheckedButton(Btn_AfterValidation, Xml.GetAttribute("aftervalidation") <> "")
		CheckedButton(Btn_TestValue, Xml.GetAttribute("testvalue") <> "")
		CheckedButton(Btn_Help, Xml.GetAttribute("help") <> "")
		Txt_Width.Text = Xml.GetAttribute("width")
		Txt_Height.Text = Xml.GetAttribute("height")
		Txt_Group.Text = Xml.GetAttribute("group")
		Txt_Hidden.Text = Xml.GetAttribute("hidden")
		Txt_Display.Text = Xml.GetAttribute("display")
		Txt_Title.Text = Xml.GetAttribute("title")
		CheckedButton(Btn_Merge, Xml.GetAttribute("merge").ToString.ToLower = "true")
		CheckedButton(Btn_Tactile, Xml.GetAttribute("tactilekey") <> "")
		CheckedButton(Btn_CellColor, Xml.GetAttribute("cellcolor").ToString.ToLower = "true")
		_StopEvt = False
	End Sub
	''' <summary>
	''' True when there is no cell to edit, so every editor returns early.
	''' </summary>
	Private Function TestCellIsNothing() As Boolean
		''tsst si cellule courante puis modification si oui
		If CurrentPol Is Nothing Then Return True
		If CurrentPolyGrid Is Nothing Then Return True
		If CurrentPolyGrid.CurrentCell Is Nothing Then Return True
		Return False
	End Function

	''' <summary>
	''' Gray means checked and White unchecked. Click handlers read the state back from BackColor.
	''' </summary>
	Private Sub CheckedButton(Btn As Button, Checked As Boolean)
		If Checked Then
			Btn.BackColor = Color.Gray
		Else
			Btn.BackColor = Color.White
		End If
	End Sub

	Private Sub CheckIcon(sender As Object)
		If sender.BackColor = Color.White Then
			sender.BackColor = Color.Gray
		Else
			sender.BackColor = Color.White
		End If
	End Sub

	Private Sub Btn_Boolean_Click(sender As Object, e As EventArgs) Handles Btn_Merge.Click, Btn_Hidden.Click, Btn_Freeze.Click,
	Btn_CellColor.Click, Btn_Hypertext.Click, Btn_Secure.Click, Btn_Required.Click, Btn_RefreshAll.Click, Btn_AlwaysActive.Click, Btn_ReadOnly.Click

		If TestCellIsNothing() Then Exit Sub
		CheckIcon(sender)
		' The attribute name comes from the button name, e.g. Btn_AlwaysActive becomes
		' "alwaysactive". Renaming a button changes the attribute it writes.
		Dim ProName As String = sender.Name.Replace("Btn_", "").ToString.ToLower
		ApplyProperty(ProName, If(sender.BackColor = Color.White, "false", "true"))
		' alwaysactive and readonly are kept exclusive. Setting one clears the other.
		If sender Is Btn_AlwaysActive And Btn_AlwaysActive.BackColor = Color.Gray Then
			ApplyProperty("readonly", "false")
		End If
		If sender Is Btn_ReadOnly And Btn_ReadOnly.BackColor = Color.Gray Then
			ApplyProperty("alwaysactive", "false")
		End If
	End Sub

	Private Sub Btn_BackColor_Click(sender As Object, e As EventArgs) Handles Btn_BackColor.Click
		If TestCellIsNothing() Then Exit Sub
		' Ctrl+click removes the colour instead of opening the dialog.
		If My.Computer.Keyboard.CtrlKeyDown Then
			ApplyProperty("backcolor", Nothing)
		Else
			GetBackColor_Color(CurrentCell.PolyStructure.BackColor, "backcolor")
		End If
	End Sub

	Private Sub Btn_Color_Click(sender As Object, e As EventArgs) Handles Btn_Color.Click
		If TestCellIsNothing() Then Exit Sub
		If My.Computer.Keyboard.CtrlKeyDown Then
			ApplyProperty("color", Nothing)
		Else
			GetBackColor_Color(CurrentCell.PolyStructure.ForeColor, "color")
		End If
	End Sub

	Private Function GetBackColor_Color(C As Color, Pr As String)
		Using CD As New ColorDialog
		LoadCustomColorInDialogColor(CD)
		CD.FullOpen = True
		CD.Color = C
		If CD.ShowDialog = DialogResult.OK Then
			ApplyProperty(Pr, CD.Color.ToArgb)
			If Pr = "color" Then CurrentCell.PolyStructure.ForeColor = CD.Color Else CurrentCell.PolyStructure.BackColor = CD.Color
		End If
		''sauvegarde des couleurs personnalisées
		Appli.SetConfigElement("ColorDialogCustomColors", IntegerArrayToString(CD.CustomColors, ";"))

		Return CD.Color
		End Using
	End Function

End Class
