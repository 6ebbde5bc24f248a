' Paginates a report whose layout comes from an XML definition into the Dt table, where each row
' is a placed element with PAGE, X, Y, W, H, YH, ELT, VALUE, PLAN and PR columns. LoadSection21
' measures a section against the cursor _y and either advances it or, when the section crosses
' LimitHDispo, opens a page with NewPage21. It then moves the whole keep-unit block
' (MoveObjectInNewPage) or splits the overflowing rows with SeparateObjectBetweenTwoPage.
' NewPage21 closes the old page through AddPageFooter21, resets _y, bumps the page counters and
' reloads page headers, after which NewPageRepeatGroup re-emits repeated group headers.
' BuildNewPage, OnRepeatGroup and RepeatSections are shared flags that keep these calls from
' re-entering one another.
Option Explicit On

Imports SQPZFunctions


Partial Public Class PolyReportBuild : Inherits UserControl

#Region "Variables"

#End Region

#Region "Gestion du Multi-Pages"
	''' <summary>
	''' OnCompletePage is "" for an ordinary break, or "B"/"A" followed by a section's
	''' sectiononcompletepage value when LoadSection21 forces a page before or after such a section.
	''' The footer is added only for "", B1–B4, A3 and A4, and page headers are reloaded only for
	''' "", B2 and B4.
	''' </summary>
	Private Sub NewPage21(Optional OnCompletePage As String = "")
		' BuildNewPage is still set only if loading headers or footers here triggered another
		' break, meaning those sections cannot fit on a page, so the method stops instead of
		' recursing forever.
		If BuildNewPage Then
			GlobalFunctions.PolyMessage("Votre état est mal paramétré car des groupes répétés à chaque page dépasse la hauteur de la page." & vbCrLf & "Revoyez le paramétrage de votre état.", "Séquoia PX.NET",
										MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Throw New ApplicationException("Polyreport_Error")
		End If
		BuildNewPage = True
		' Emptied so that NewPageRepeatGroup emits each repeated group header once on the fresh
		' page.
		RepeatSections.Clear()

		If CurrentPage >= 1 AndAlso {"", "B1", "B2", "B3", "B4", "A3", "A4"}.Contains(OnCompletePage) Then AddPageFooter21(OnCompletePage)
		_y = MgTop

		CurrentPage += 1
		PageNumber += 1
		TotalPageCount += 1
		MulitColumnStartY = _y

		If {"", "B2", "B4"}.Contains(OnCompletePage) Then
			For Each XmlH As System.Xml.XmlElement In Doc.SelectNodes("polyreport/pageheader")
				LoadSection21(XmlH, PolyReports(0), 0)
			Next XmlH
		End If

		BuildNewPage = False
	End Sub

	''' <summary>
	''' AnalyseLastPage runs first so an empty or header-only last page is dropped before any footer
	''' is drawn for it.
	''' </summary>
	Private Sub AddPageFooter21(Optional OnCompletePage As String = "")
		AnalyseLastPage()
		' Rows left with H = -1 (open height) are stretched to the page bottom, e.g. Y = 500 and
		' LimitHDispo = 800 give H = 300 and YH = 800.
		For Each DrSrc As System.Data.DataRow In Dt.Select("H = -1 AND PRINT_BOTTOM = 0")
			DrSrc("H") = LimitHDispo - DrSrc("Y")
			DrSrc("YH") = DrSrc("Y") + DrSrc("H")
		Next DrSrc

		' With VB precedence this reads as (rows on PageNumber AndAlso code in "", A3, A4) Or code
		' Like "B*", so "B" codes always get a footer.
		If Dt.Select("PAGE = " & PageNumber.ToString).Length > 0 AndAlso {"", "A3", "A4"}.Contains(OnCompletePage) Or OnCompletePage Like "B*" Then ' onne affiche le pie page donc que si elle contient des données
			_y = LimitHDispo
			SaveHDispo = HDispo
			' HDispo is raised temporarily so footer content placed below LimitHDispo never counts
			' as overflowing, then it is restored.
			HDispo = 1000000000
			For Each XmlH As System.Xml.XmlElement In Doc.SelectNodes("polyreport/pagefooter")
				LoadSection21(XmlH, PolyReports(0), 0)
			Next XmlH
			HDispo = SaveHDispo
		End If

        If ReinitPageCount Then ' alors réinitialisation page
            ' The total is written back into already built pages before the counters drop to 0;
            ' the next NewPage21 increments them to 1.
            ReplaceTotalPageCount()
            TotalPageCount = 0
            PageNumber = 0
        End If
	End Sub

    ''' <summary>
    ''' A page with no rows only rolls back CurrentPage and TotalPageCount. A page holding nothing
    ''' but pageheader/pagefooter rows loses those rows and one TotalPageCount, while CurrentPage
    ''' stays. A page with any other row is left untouched.
    ''' </summary>
    Private Sub AnalyseLastPage()
        Dim A = Dt.Select("PAGE = " & CurrentPage.ToString)
        If A.Length = 0 Then CurrentPage -= 1
        For Each Rw As System.Data.DataRow In A
            If Not {"pageheader", "pagefooter"}.Contains(CType(Rw("ELT"), System.Xml.XmlElement).ParentNode.Name) Then Exit Sub
        Next Rw
        TotalPageCount -= 1
        For I = A.Length - 1 To 0 Step -1
            Dt.Rows.Remove(A(I))
        Next I
    End Sub

    ''' <summary>
    ''' Does nothing on page 1. Groups listed in Except are skipped because their headers travel
    ''' with the keep-unit block being moved, and RepeatSections stops a header from being loaded
    ''' twice on one page.
    ''' </summary>
    Private Sub NewPageRepeatGroup(Except As List(Of System.Xml.XmlElement))
        If CurrentPage <> 1 Then
            For Each PrG As PolyReportGroup In PrMain.Groups
                If PrG.RepeatOnEachPage And Not Except.Contains(PrG.Elt) Then
                    For Each XmlH As System.Xml.XmlElement In PrG.Elt.SelectNodes("headers/header")
                        If Not RepeatSections.Contains(XmlH) Then
                            RepeatSections.Add(XmlH)
                            LoadSection21(XmlH, PrMain, 0)
                        End If
                    Next XmlH
                End If
            Next PrG
        End If
    End Sub

#End Region

#Region "Chargement de la section"
    ''' <summary>
    ''' HMax starts at the section's height attribute and grows to the lowest visible child measured
    ''' from YMem. For example, YMem = 100 and a child at Y = 130 with H = 50 give 80, which beats a
    ''' height of 60. A hidden section gets HMax = 0 and draws nothing.
    ''' </summary>
    Private Sub LoadSection21(Section As System.Xml.XmlElement, Pr As PolyReport, Optional DecalX As Decimal = 0)
        SetPrintY(Section)
        FinishDrawRectangleAndLine21(Section)
        Dim YMem As Decimal = _y 'pour repositionnement x si pas de saut de page
        Dim HMax As Decimal = GetAttribute(Section, "height", True) * ImpZoom
        Dim HM As Decimal
        Dim OncompletePage As String = CType(GetAttribute(Section, "sectiononcompletepage", False), String)
        Dim EmptySection = True ' pour delete si empty section
        Dim RectF As RectangleF

        If ElementIsHidden21(Section, Pr, Pr.DrPrint) Then
            HMax = 0
        Else
            'foltariage vertical avant section
            If OncompletePage <> "" Then
                NewPage21("B" & OncompletePage)
                YMem = _y
            Else
                Dim SaveCurrentPage = CurrentPage
                ' YMem is refreshed only if the page-break-before actually opened a page.
                PageBreakInElt(Section, PageBreakType.Before)
                If SaveCurrentPage < CurrentPage Then YMem = _y
            End If

            For Each E As System.Xml.XmlElement In Section.ChildNodes
                'test si masqué
                If Not ElementIsHidden21(E, Pr, Pr.DrPrint) Then
                    If {"cell", "line", "rectangle", "image", "chart", "polygrid"}.Contains(E.Name) Then
                        RectF = GetCellRectPrint21(E, Pr, DecalX, Nothing)
                        If RectF.Height + (RectF.Y - CSng(YMem)) > HMax Then HMax = RectF.Height + (RectF.Y - CSng(YMem))
                        ' A default (empty) rectangle means the child produced nothing, so it does
                        ' not make the section non-empty.
                        If RectF <> Nothing Then EmptySection = False
                    ElseIf E.Name = "subreport" Then
                        Dim TopSubReport As Decimal = GetAttribute(E, "top", True) * ImpZoom
                        HM = LoadSubReport21(E, Pr, GetPrintBottom(Section))
                        If HM + TopSubReport > HMax Then HMax = HM + TopSubReport
                        If HM > 0 Then EmptySection = False
                        ' Loading a subreport moves _y, so it is put back to the section top for
                        ' the following children.
                        _y = YMem ' l'ajustement de hauter se fera avec section sectioncolomn 
                    ElseIf E.Name = "drawing" Then
                        Dim TopDrawing As Decimal = GetAttribute(E, "top", True) * ImpZoom
                        Rectf = LoadDrawing(E, Pr)
                        If Rectf.Height + (Rectf.Y - CSng(Ymem)) > HMax Then Hmax = Rectf.Height + (Rectf.Y - CSng(Ymem))
                        If Rectf <> Nothing Then EmptySection = False
                    End If
                End If
            Next E

            ' A section flagged deleteemptysection with no produced child takes no space at all.
            If GetAttribute(Section, "deleteemptysection", False).ToLower = "true" And EmptySection Then
                HMax = 0
            Else
                ' The report's back color is written into the section element itself, so the check
                ' below picks it up.
                If Pr.BackColor <> "" Then Section.SetAttribute("backcolor", Pr.BackColor)
                If Section.GetAttribute("backcolor") <> "" Then
                    If Pr Is PrMain Then
                        ' The main report's background spans the full usable width, while a
                        ' subreport's uses its own Left and Width scaled by _Zoom. The row is
                        ' stored on plan 99.
                        RectF = New RectangleF(CSng(MgLeft), CSng(YMem), CSng(WDispo), CSng(HMax))
                    Else
                        RectF = New RectangleF(CSng(MgLeft + Pr.Left * _Zoom), CSng(YMem), CSng(Pr.Width * _Zoom), CSng(HMax))
                    End If
                    LoadInDt21(Section, RectF, 99, Nothing, Pr, False, 0, 0, 0, 0)
                End If
            End If
        End If
        '//////////////////     FOLTARIAGE VERTICAL APRES SECTION //////////////////////
        If (YMem + HMax) > LimitHDispo AndAlso Not ContinueOverPage(Section, Pr) Then
            Dim LibKeep As Decimal = GetyKeepUnit(Section, Pr)
            ' While set, ContinueOverPage returns True, so headers re-emitted during the break
            ' cannot trigger nested breaks.
            OnRepeatGroup = True
            NewPage21(If(OncompletePage = "", "", "B" & OncompletePage))
            ' The whole keep-unit block is moved only if it fits in 80% of HDispo. For example,
            ' HMax = 100, YMem = 700, LibKeep = 500 and _y = 50 give 350, which is under 800 for
            ' HDispo = 1000. Otherwise the overflowing rows are split across pages.
            If LibKeep > 0 And HDispo * 0.8 > HMax + (YMem - LibKeep) + _y Then
                If OncompletePage = "" Then NewPageRepeatGroup(GetExceptRepeatGroup(Section, GetEltKeepUnit21(Section, Pr)))
                _y = MoveObjectInNewPage(LibKeep, HMax)
            Else
                Dim Cpt As Int16 = 0
                ' Each pass re-emits repeated headers, leaves a 2-unit gap and splits the previous
                ' page's overflow. If the remainder still overflows, another page is opened, and
                ' after 21 pages the layout is treated as looping.
                Do
                    If OncompletePage = "" Then NewPageRepeatGroup(New List(Of System.Xml.XmlElement))
                    _y += 2
                    If SeparateObjectBetweenTwoPage(Pr) Then Exit Do
                    NewPage21(If(OncompletePage = "", "", "B" & OncompletePage))
                    Cpt += 1
                    If Cpt = 21 Then ' on a bouclé une vingtaine de page vide -> erreur de paramétrage
                        GlobalFunctions.PolyMessage("Votre état est mal paramétré car des en-têtes de groupes sont répétés sur chaque page et provoque un bouclage." & vbCrLf & "Revoyez le paramétrage de votre état.", "Séquoia PX.NET",
                                                    MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Throw New ApplicationException("Polyreport_Error")
                    End If
                Loop
            End If
            OnRepeatGroup = False
        Else
            ' pour retested le changement de page au cas ou il y a eu un ou column
            If (HMax <> 0) Then
                Dim SaveCurrentPage = CurrentPage
                If OncompletePage <> "" Then
                    NewPage21("A" & OncompletePage)
                Else
                    PageBreakInElt(Section, PageBreakType.After)
                End If
                ' _y advances only if the after-break kept the same page. backplaninaftersection
                ' leaves _y at the section top so the next section overlays it.
                If SaveCurrentPage = CurrentPage Then
                    If GetAttribute(Section, "backplaninaftersection", "false") = "true" Then
                        _y = YMem
                    Else
                        _y += HMax
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Returning True means no overflow break is taken here. That holds while a page is being
    ''' built, while repeated groups are emitted, for page headers and footers, or when
    ''' LastMultiColumn is false. Without a keep unit the result is False, so the section breaks.
    ''' </summary>
    Private Function ContinueOverPage(Section As System.Xml.XmlElement, Pr As PolyReport) As Boolean
        If BuildNewPage Or OnRepeatGroup Or {"pageheader", "pagefooter"}.Contains(Section.Name) Or Not LastMultiColumn Then Return True
        ' return true si pas nécéssaire tester le retour en début de page

        ' return false si la section ne continue pas sur la page classique du cad .Xel instancié est égal à la dernière Section/Group d'un "polyreport/Page/Groups[@keepunit="true"]"
        Dim EltKeep As System.Xml.XmlElement = GetEltKeepUnit21(Section, Pr)
        If EltKeep IsNot Nothing Then
            If EltKeep.Name = "group" Then
                ' For a group keep unit, the innermost nested group is reached, and the break
                ' waits until that group's last section.
                While EltKeep.SelectSingleNode("group") IsNot Nothing
                    EltKeep = DirectCast(EltKeep.SelectSingleNode("group"), System.Xml.XmlElement)
                End While
                Return Not (Section Is GetLastSectionOfGroup(EltKeep))
            Else
                ' For a section keep unit, the break happens on the keep unit itself or on its
                ' last child that has no sectiononcompletepage.
                If EltKeep Is Section Then Return False
                Return Not (Section Is GetLastChildWithoutCompletePage(EltKeep))
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Searches footers, then details, then headers, and only then recurses into the nested group.
    ''' It returns Nothing if none of them holds a qualifying child.
    ''' </summary>
    Private Function GetLastSectionOfGroup(Group As System.Xml.XmlElement) As System.Xml.XmlElement
        ' uniquement sur footer, alors details, header et enfin group
        If Group Is Nothing Then Return Nothing

        Dim Efooters = DirectCast(Group.SelectSingleNode("footers"), System.Xml.XmlElement)
        Dim Xdetaults As System.Xml.XmlElement
        Dim XHeaders As System.Xml.XmlElement

        Xdetaults = GetLastChildWithoutCompletePage(Efooters)
        If Xdetaults IsNot Nothing Then Return Xdetaults

        Xdetaults = GetLastChildWithoutCompletePage(DirectCast(Group.SelectSingleNode("details"), System.Xml.XmlElement))
        If Xdetaults IsNot Nothing Then Return Xdetaults

        XHeaders = GetLastChildWithoutCompletePage(DirectCast(Group.SelectSingleNode("headers"), System.Xml.XmlElement))
        If XHeaders IsNot Nothing Then Return XHeaders

        Return GetLastSectionOfGroup(DirectCast(Group.SelectSingleNode("group"), System.Xml.XmlElement))
    End Function

    Private Function GetLastChildWithoutCompletePage(Elt As System.Xml.XmlElement) As System.Xml.XmlElement
        If Elt Is Nothing Then Return Nothing
        ' Scans children from last to first and returns the first one without a
        ' sectiononcompletepage attribute.
        For C = Elt.ChildNodes.Count - 1 To 0 Step -1
            If CType(Elt.ChildNodes(C), System.Xml.XmlElement).GetAttribute("sectiononcompletepage") = "" Then Return DirectCast(Elt.ChildNodes(C), System.Xml.XmlElement)
        Next C
        Return Nothing
    End Function

    Private Function GetEltKeepUnit21(Elt As System.Xml.XmlElement, Pr As PolyReport) As System.Xml.XmlElement
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////
        'Retourne le group/Sectionn keep le plus proche
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////
        Dim R As System.Xml.XmlElement = Nothing
        ' Climbing to the root overwrites R at each keepunit ancestor, so R ends as the outermost
        ' one.
        While Elt.Name <> "polyreport"
            If Elt.GetAttribute("keepunit").ToLower = "true" Then R = Elt
            Elt = DirectCast(Elt.ParentNode, System.Xml.XmlElement)
        End While

        ' Inside a subreport the search restarts from the subreport element in the parent report,
        ' and that result replaces R.
        If Pr.EltParentReport IsNot Nothing Then
            Return GetEltKeepUnit21(Pr.EltParentReport, Pr.ParentReport)
        Else
            Return R
        End If
    End Function

    ''' <summary>
    ''' Collects repeatoneachpage elements from EltStart up through its ancestors, ending with
    ''' EltStop. If a parent cannot be cast to an element, the walk stops.
    ''' </summary>
    Private Function GetExceptRepeatGroup(EltStart As System.Xml.XmlElement, EltStop As System.Xml.XmlElement)
        Dim R As New List(Of System.Xml.XmlElement)
        While EltStart IsNot EltStop
            If GetAttribute(EltStart, "repeatoneachpage", False) = "true" Then R.Add(EltStart)
            Try
                EltStart = DirectCast(EltStart.ParentNode, System.Xml.XmlElement)
            Catch
                Exit While
            End Try
        End While
        If GetAttribute(EltStop, "repeatoneachpage", False) = "true" Then R.Add(EltStop)
        Return R
    End Function

    ''' <summary>
    ''' Runs after NewPage21, so CurrentPage - 1 is the page being cut at LimitHDispo and _y is the
    ''' top of the body on the new page.
    ''' </summary>
    Private Function SeparateObjectBetweenTwoPage(Pr As PolyReport) As Boolean
        '** SeparateObjectBetweenTwoPage *******************************************************************
        ' controle que la section à afficher n'est pas séparé sur deux page, le cas échéant on décalle
        ' les éléments restant sur la page suivante

        ' return true 
        '	sature pas copié du précédent Write
        ' return false
        '	sature copié du précédent Write-> frame_break
        '************************************************************************************************
        Dim Elt As System.Xml.XmlElement
        Dim Line() As String, TxtRtf As String
        Dim HMax As Decimal = 0
        Dim SaveHMaxAftercutObjects As Decimal ' hauteur de la section de haut de section à bas de section après traitement des objects coupés
        Dim ShiftTop As Decimal = 0 'valeur entre element du bas de la precedente section et le saut de page

        ' HBase is the lowest bottom that still fits on the previous page, or LimitHDispo if
        ' nothing fits.
        Dim HBaseRows = Dt.Select("PAGE = " & (CurrentPage - 1).ToString & " And YH <= " & LimitHDispo.ToString, "YH DESC")
        Dim HBase As Decimal
        If HBaseRows.Length > 0 Then
            HBase = CDec(HBaseRows(0)("YH"))
        Else
            HBase = LimitHDispo
        End If

        For Each DR As System.Data.DataRow In Dt.Select("PAGE = " & (CurrentPage - 1).ToString & " And Y < " & LimitHDispo.ToString & " And YH > " & LimitHDispo.ToString) 'selection des objets à couper

            Elt = DirectCast(DR("ELT"), System.Xml.XmlElement)

            If Elt.Name = "polygrid" Then
                'on va simuler l'affichage du reste de la page precedente dans un nouveau polygrid
                Dim Pg = DirectCast(DR("VALUE"), PolyGrid)
                ' The grid is clipped to the page bottom and redrawn to find its last printed row.
                ' The rows after it are copied into a new grid of unlimited height placed at _y,
                ' and its measured height becomes the new row.
                DR("H") = LimitHDispo - DR("Y") + 2
                DR("YH") = DR("Y") + DR("H")
                Pg.Height = DR("H")
                Using G = CreateGraphics()
                    GlobalPolymorphe.RefreshPolyGrid(Pg, G, True, 0, 0, 1, 1)
                End Using
                Dim DtP = Pg.CurrentDt.Copy
                For C2 = 0 To Pg.IndexOfLastPrintDatarow
                    DtP.Rows.RemoveAt(0)
                Next C2
                Dim PG2 As New PolyGrid With {.Left = DR("X"), .Top = _y, .Width = Pg.Width, .Height = 1000000000, .AutoColumnsWidth = Pg.AutoColumnsWidth, .ViewTotal = Pg.ViewTotal}
                PG2.LoadData(DtP, Pg.ViewFilter, Pg.ViewColumnHeader, Pg.ViewRowHeader, 0)
                Using G2 = CreateGraphics()
                    PG2.Height = GlobalPolymorphe.RefreshPolyGrid(PG2, G2, True, 0, 0, 1, 1)
                End Using
                LoadInDt21(Elt, New RectangleF(PG2.Left, _y, PG2.Width, PG2.Height), DR("PLAN"), PG2, DirectCast(DR("PR"), PolyReport), False, 0, 0, 0, 0)
            ElseIf Elt.Name = "cell" And SQPZFunctions.General.Isnull(DR("VALUE"), "").ToString <> "" And Not (GetAttribute(Elt, "keepunit", False) = "true" And HDispo > (DR("H") + _y)) Then

                TxtRtf = DR("VALUE")
                If TestOneLine(TxtRtf, DR("W")) = False Then
                    If TxtRtf.StartsWith("{\rtf1") = False Then
                        RTB.Text = CStr(DR("VALUE"))
                        TxtRtf = RTB.Rtf
                    End If
                    ' PrintRTF21 returns "¥"-separated fields. Field 2 is the text kept on this
                    ' page, and field 3, passed to GetCellRectPrint21, becomes a new last row in
                    ' Dt.
                    Line = RTBP.PrintRTF21(TxtRtf, Nothing, New RectangleF(DR("X"), DR("Y"), DR("W"), LimitHDispo - DR("Y")), True).Split("¥")
                    'traitement dans dt
                    DR("VALUE") = Line(2) ' le texte affichable
                    DR("H") = LimitHDispo - DR("Y") ' on ajuste la hauteur du dr dans dt
                    DR("YH") = DR("Y") + DR("H")
                    GetCellRectPrint21(Elt, PrMain, 0, Line(3)) ' creation tag (ratio fontsize etc..)

                    Dim NewDr = Dt.Rows(Dt.Rows.Count - 1)
                    NewDr("X") = DR("X")
                    HMax = -99999999
                    ' Rows below the cut that overlap the cell horizontally move to the new page.
                    ' The first is placed at the new row's bottom, e.g. NewDr YH = 150 and Y = 820
                    ' give an offset of 670, so Y becomes 150.
                    Dim FindDr = Dt.Select("PAGE = " & (CurrentPage - 1).ToString & " And Y >= " & LimitHDispo.ToString & " And X <=" & ((DR("X") + DR("W")).ToString) & " And X + W >= " & DR("X").ToString, "Y")
                    For Each Dr2 In FindDr
                        If DirectCast(Dr2("ELT"), System.Xml.XmlElement).ParentNode.Name <> "pagefooter" Then
                            If HMax = -99999999 Then HMax = Dr2("Y") - NewDr("YH")
                            Dr2("PAGE") = CurrentPage
                            Dr2("Y") -= HMax
                            Dr2("YH") = Dr2("Y") + Dr2("H")
                        End If
                    Next Dr2
                Else
                    ' A single-line cell is not cut, and ShiftTop widens the moved band so that
                    ' the whole cell moves down.
                    If LimitHDispo - DR("Y") > ShiftTop Then ShiftTop = LimitHDispo - DR("Y")
                End If
            ElseIf {"rectangle", "line", "subreport"}.Contains(Elt.Name) Then
                ' The shape keeps only its part above HBase, minus 1 unit, and its remaining
                ' height is added at _y on the new page on plan 9.
                HMax = DR("YH") - HBase
                DR("H") = HBase - DR("Y") - 1
                DR("YH") = DR("Y") + DR("H")
                LoadInDt21(Elt, New RectangleF(DR("X"), _y, DR("W"), HMax), 9, Nothing, DirectCast(DR("PR"), PolyReport), False, 0, 0, 0, 0)
            End If
        Next DR

        'classement decalage Y pour overflow
        HMax = -99999999
        ' Rows from LimitHDispo - ShiftTop down move to the new page, with the first landing at
        ' _y. For example, LimitHDispo = 800, ShiftTop = 30 and _y = 120 give an offset of 650, so
        ' a cell at 770 moves to 120. -99999999 marks the offset as not yet computed.
        For Each DR As System.Data.DataRow In Dt.Select("PAGE = " & (CurrentPage - 1).ToString & " And Y >= " & (LimitHDispo - ShiftTop).ToString, "Y")
            If DirectCast(DR("ELT"), System.Xml.XmlElement).ParentNode.Name <> "pagefooter" Then
                If HMax = -99999999 Then HMax = DR("Y") - _y
                DR("PAGE") = CurrentPage
                DR("Y") -= HMax
                DR("YH") = DR("Y") + DR("H")
            End If
        Next DR

        'coupure de page HF
        SaveHMaxAftercutObjects = _y

        Try
            ' _y moves to the lowest bottom on the new page. With no rows, the index fails and _y
            ' is kept.
            _y = CType(Dt.Select("PAGE = " & CurrentPage.ToString, "YH DESC")(0)("YH"), Decimal)
        Catch

        End Try

        'reajustement hauteur colonne minscule
        For Each DR As System.Data.DataRow In Dt.Select("PAGE = " & (CurrentPage - 1).ToString & " And H = -1")
            ' Open-height rows end at the cut and continue on the new page with H = -1 again,
            ' except in sections repeated on each page.
            DR("H") = LimitHDispo - DR("Y")
            DR("YH") = DR("Y") + DR("H")
            If SectionIsRepeatOnEachPage(CType(DR("ELT"), System.Xml.XmlElement), Pr) = False Then
                LoadInDt21(DirectCast(DR("ELT"), System.Xml.XmlElement), New RectangleF(DR("X"), SaveHMaxAftercutObjects, DR("W"), -1), 9, Nothing, DirectCast(DR("PR"), PolyReport), False, 0, 0, 0, 0)
            End If
        Next DR

        ' Succeeds only if nothing on the new page reaches past LimitHDispo. Otherwise
        ' LoadSection21 opens another page and splits again.
        Return Dt.Select("PAGE = " & (CurrentPage).ToString & " And YH > " & LimitHDispo.ToString).Length = 0

    End Function


End Class
