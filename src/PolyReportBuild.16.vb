' Implements part of a report designer: keyboard handling for an inline rich-text cell editor with
' a field-name autocomplete list, properties that switch the control between design and preview
' mode, and the classes that load and query a report definition. PolyReport's constructor reads
' the report XML from the POLYREPORT table, rescales its font sizes once, and builds an ORDER BY
' from the nested group elements. LoadData then wraps the stored SQL in a derived table R, adds an
' optional TOP and a filter whose {…} placeholders ReplaceFilter resolves, and appends that ORDER
' BY. Each PolyReportGroup holds one group element's settings and points back to its report.
Imports Microsoft.Data.SqlClient
Imports Sequoia_PX_NET.GlobalFunctions
Imports SQPZFunctions
Imports System.Windows.Forms

Partial Public Class PolyReportBuild
    Inherits System.Windows.Forms.UserControl

    Private Const HDispoUnlimited As Decimal = 1000000000

#Region "Variables"

    Private Enum PageBreakType
        Before
        After
    End Enum
    Private Enum SizeOrMove
        None
        LeftTop
        Left
        LeftBottom
        Top
        Bottom
        RightTop
        Right
        RightBottom
        Move
        RedimSection
        RedimLastSection
        RedimColumn
        RedimColumnRight
    End Enum

    Public Delegate Sub DoSaveEventEventHandler()
    Public Delegate Sub ObjectSelectionEventHandler(Elt As System.Xml.XmlElement)
    Public Delegate Sub OpenSubReportEventHandler(Id As String, Create As Boolean, Elt As System.Xml.XmlElement)

#End Region

#Region "Events"

#Region "RTB_KeyUp"

    ''' <summary>
    ''' Bare Control and Alt presses do nothing here. Every other key either closes the editor,
    ''' drives the field list while it is open, or reopens the list after a backspace inside a {…}
    ''' reference.
    ''' </summary>
    Private Sub RTB_KeyUp(sender As Object, e As KeyEventArgs) Handles RTB.KeyUp
        If e.KeyCode <> 131089 And e.KeyCode <> Keys.ControlKey And e.KeyCode <> Keys.Menu Then
            If e.KeyCode = Keys.Escape Then
                RTB.Visible = False
                Lb.Visible = False
                Focus()
                Exit Sub
            End If
            If e.KeyCode = 187 Then
                If Lb.Visible = True Then
                    Lb.Visible = False
                End If
            End If
            Select Case e.KeyCode
                Case Keys.Tab
                    RTF_Validate()
                    SelectedNextCell()
                Case 52
                    ' The list opens only when GetAsciiCharacter maps the key to "{", so the key
                    ' code alone is not enough.
                    If GetAsciiCharacter(e.KeyCode) = "{" Then ShowLb() : Exit Select
                Case Else
                    If Lb.Visible Then
                        Select Case e.KeyCode
                            ' While the list is open, these codes move its selection one record or
                            ' one page forward or back instead of editing text.
                            Case 40
                                Lb.Pg.NextRecord()
                                e.SuppressKeyPress = True
                            Case 38
                                Lb.Pg.PreviousRecord()
                                e.SuppressKeyPress = True
                            Case 34
                                Lb.Pg.NextPageRecord()
                                e.SuppressKeyPress = True
                            Case 33
                                Lb.Pg.PreviousPageRecord()
                                e.SuppressKeyPress = True
                            Case Keys.Escape
                                Lb.Visible = False
                                e.SuppressKeyPress = True
                            Case Keys.Enter, Keys.Space
                                Try
                                    ' Replaces the text typed since the list opened with the
                                    ' chosen field and a closing brace. Example: _StartIndexLB = 5
                                    ' and caret at 8 selects 3 characters, swaps them for
                                    ' Lb.Result & "}", and puts the caret at 5 + length + 1. Any
                                    ' exception is ignored.
                                    Dim SelectionLength As Int16 = RTB.SelectionStart - _StartIndexLB
                                    RTB.SelectionStart = _StartIndexLB
                                    If SelectionLength > 0 Then
                                        RTB.SelectionLength = SelectionLength
                                    End If
                                    RTB.SelectedText = Lb.Result & "}"
                                    RTB.SelectionStart = _StartIndexLB + Lb.Result.Length + 1 'Position du curseur aprés le champ inséré
                                    RTB.SelectionLength = 0
                                    Lb.Visible = False
                                Catch
                                End Try
                                e.SuppressKeyPress = True
                            Case Else
                                ' Any other key narrows the list to fields starting with the text
                                ' typed after the brace.
                                FilterLb()
                        End Select
                    Else
                        'Rechercher le premier { 
                        If e.KeyCode = Keys.Back Then
                            Dim ch As String
                            Dim cPos As Int32 = RTB.SelectionStart
                            For I As Integer = RTB.SelectionStart - 1 To 0 Step -1
                                ch = RTB.Text.Substring(I, 1)
                                If ch = "{" Then
                                    RTB.SelectionStart = I + 1
                                    ShowLb()
                                    RTB.SelectionStart = cPos
                                    FilterLb()
                                End If
                                If {" ", vbCr, vbLf, "}"}.Contains(ch) Then Exit For
                            Next
                        End If
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Loads the field list and places it just under the caret in screen coordinates. It also
    ''' records _StartIndexLB, which FilterLb and the Enter/Space insertion measure from. Any
    ''' failure leaves the list unpositioned and returns quietly.
    ''' </summary>
    Private Sub ShowLb()
        'Récupérer la liste des champs
        Dim ListOfField As String = GetListOfField(True, True)

        'Charger la liste
        Lb.LoadData(ListOfField)

        'Déterminer la position
        Dim PointTxt As Point = RTB.GetPositionFromCharIndex(RTB.SelectionStart)
        Dim cY As Single = PointTxt.Y
        ' The text height is measured in a font scaled by ZoomFactor, so the offset matches the
        ' zoomed line. The extra 15 adds a gap below the line.
        Using ZoomFont As New Font(RTB.Font.FontFamily, RTB.Font.Size * RTB.ZoomFactor)
            PointTxt.Y = cY + (GetSizeString("F", ZoomFont, 100, Nothing, Nothing).Height + 15)
        End Using
        PointTxt.Y += RTB.Top
        PointTxt.X += RTB.Left
        PointTxt = PointToScreen(PointTxt)
        Try
            'Positionner la list box sous le curseur
            Lb.SetBounds(PointTxt.X, PointTxt.Y, 200, 300)
            _StartIndexLB = RTB.SelectionStart
            'Afficher la listbox
            If Lb.Visible = False Then
                Lb.Show(Me)
            End If

            'Sélectionner le premier élément
            Lb.Pg.SelectedRow(0)
            ' Focus returns to the control after the list is shown, so keys keep coming to this
            ' control's handlers.
            Focus()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Sub FilterLb()
        Try
            ' Builds a Like filter on the list's first column from the characters between
            ' _StartIndexLB and the caret, with quotes doubled. Example: typed "Na" gives "[col]
            ' Like 'Na%'". A caret left of the start index makes Substring throw, and that is
            ' ignored.
            SetFilter(Lb.Pg, "[" & Lb.Pg.CurrentDt.Columns(0).ColumnName & "] Like '" & RTB.Text.Substring(_StartIndexLB, RTB.SelectionStart - _StartIndexLB).Replace("'", "''") & "%'")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Tab from the editor does the same as the Tab branch of RTB_KeyUp: validate, then move to the
    ''' next cell.
    ''' </summary>
    Private Sub RTB_Tab() Handles RTB.Tab
        RTF_Validate()
        SelectedNextCell()
    End Sub
    ''' <summary>
    ''' The first Escape closes only the field list and keeps editing. A second one hides the
    ''' editor.
    ''' </summary>
    Private Sub RTB_Escape() Handles RTB.Escape
        If Lb.Visible Then Lb.Visible = False : RTB.Focus() : Exit Sub
        RTB.Visible = False
        Focus()
    End Sub
    ''' <summary>
    ''' Each time the control gets focus, the shared context menu is reloaded from the web-view or
    ''' the classic menu definition, depending on whether the report is new.
    ''' </summary>
    Private Sub PolyReportBuild_Enter(sender As Object, e As EventArgs) Handles Me.Enter
        If _Prd.IsNewReport = True Then
            Pols.CPMnu.LoadData("System__WebViewPolyReport", Appli.App.Xelt("xMenuWebViewPolyReport").GetXmlElementFromXElement, True, False)
            Exit Sub
        Else
            Pols.CPMnu.LoadData("System__PolyReport", Appli.App.Xelt("xMenuPolyReport").GetXmlElementFromXElement, True, False)
        End If
    End Sub

    ''' <summary>
    ''' Clicking in the editor raises ObjectSelection with the current cell's "ELT" entry, so
    ''' listeners follow the edited element.
    ''' </summary>
    Private Sub RTB_MouseUp(sender As Object, e As MouseEventArgs) Handles RTB.MouseUp, RTB.MouseDoubleClick
        RaiseEvent ObjectSelection(CurrentCell()("ELT"))
    End Sub
#End Region
#End Region

#Region "Propriétés"
    Public Property DoSave As Boolean
        Get
            Return _DoSave
        End Get
        Set(ByVal value As Boolean)
            _DoSave = value
        End Set
    End Property
    Public ReadOnly Property Id As String
        Get
            Return _Id
        End Get
    End Property
    Public Property SR_Elt As System.Xml.XmlElement
        Get
            Return _SR_Elt
        End Get
        Set(ByVal value As System.Xml.XmlElement)
            _SR_Elt = value
        End Set
    End Property
    ''' <summary>
    ''' When leaving design mode with no filter, the user must give a row limit; "0" means all rows.
    ''' An empty or non-numeric answer exits before _Create changes, so the switch is cancelled.
    ''' _Create is set before the context menu swap, which reads it back through Create.
    ''' </summary>
    Public Property Create As Boolean
        Get
            Return _Create
        End Get
        Set(ByVal value As Boolean)
            Dim Leaving As Boolean = _Create And Not value
            If Create = True And value = False _
            And _Filter = "" Then
                'Limitation du nombre d'enregistrements
                Dim _r As String = PolyInputBox("Attention, vous allez exécutez votre état sans filtre, veuillez indiquer le nombre d'enregistrements à visualiser (0 = Tous les enregistrements)", "PolyReport", "10", "", False)
                If _r = "" Then Exit Property
                If Not IsNumeric(_r) Then Exit Property
                _TopRecord = _r
            Else
                StartMenu = New Point
                _TopRecord = 0
            End If
            _Create = value
            ContextMenuStrip = If(Create, Cmnu, CmnuPreview)
            If _Prd IsNot Nothing Then _Prd.Btn_ClosePreview.Visible = Not Create

            ' Leaving is computed from the old value before _Create is overwritten, so
            ' TSClosedAll_Click runs only on a real design-to-preview change.
            If Leaving And _Prd IsNot Nothing Then _Prd.TSClosedAll_Click(Nothing, Nothing)

            Init()

            If Create Then RaiseEvent ObjectSelection(Doc.SelectSingleNode("polyreport/params"))

            If _Prd IsNot Nothing Then

                _Prd.Pnl_CreateMode.Visible = _Create
                _Prd.Sp.Panel2Collapsed = Not _Create

                If _Create Then
                    _Prd.PolyReportIsUsed(Id)
                End If

            End If

            'Redimensionner la panelgrille, si une Vscrollbar n'est pas visible
            Try
                ' Moving the scrollbar to 1 and back to 0 forces a value change. An out-of-range
                ' value throws, and the empty Catch ignores it.
                Vs.Value = 1
                Vs.Value = 0
            Catch
            End Try
        End Set
    End Property
    Public ReadOnly Property Doc As System.Xml.XmlDocument
        Get
            ' The main report is always the first entry of PolyReports.
            Return PolyReports(0).Doc
        End Get
    End Property

    Public ReadOnly Property Zoom As Decimal
        Get
            Return _Zoom
        End Get
    End Property
    Public Property Zoom2 As Decimal
        Get
            Return _Zoom2
        End Get
        Set(value As Decimal)
            _Zoom2 = value
        End Set
    End Property
    ''' <summary>
    ''' When hosted by _Prd, the host's value wins and the setter's value is used only without a
    ''' host.
    ''' </summary>
    Public Property XmlAction As System.Xml.XmlElement
        Get
            If _Prd Is Nothing Then Return _XmlAction
            Return _Prd.XmlAction
        End Get
        Set(ByVal value As System.Xml.XmlElement)
            _XmlAction = value
        End Set
    End Property
    Public Property ActionNumber As Int16
        Get
            ' Like XmlAction, a value set here is returned only when there is no _Prd host.
            If _Prd Is Nothing Then Return _ActionNumber
            Return _Prd.ActionNumber
        End Get
        Set(ByVal value As Int16)
            _ActionNumber = value
        End Set
    End Property
#End Region

End Class

#Region "Objets"

''' <summary>
''' Holds one report or subreport: its XML definition, the stored SQL, the group chain and the ORDER
''' BY derived from it, and the last fetched data.
''' </summary>
Public Class PolyReport
    Property Id As String

    Property CallPol As Polymorphe
    Property Doc As New System.Xml.XmlDocument
    Property FilterParams As List(Of String)

    Property EltSr As System.Xml.XmlElement
    Property Datas As DataTable
    Property DrPrint As DataRow

    Property Groups As New List(Of PolyReportGroup)
    Property Left As Integer
    Property Width As Integer
    ReadOnly SQL As String
    Public SQLFilter As String
    ''' <summary>
    ''' Position of the last "ORDER BY " in the stored SQL, or -1 if none. LoadData uses -1 to keep
    ''' the SQL whole.
    ''' </summary>
    ReadOnly OrderByIndex As Integer

    ''' <summary>
    ''' Assigned only during construction, partly through LoadGroup's ByRef parameter.
    ''' </summary>
    ReadOnly OrderBy As String = ""  'Order by from sql plus group by
    Public EltParentReport As System.Xml.XmlElement
    Public ParentReport As PolyReport
    Public PrintBottom As Boolean
    Public ZeroNoVisible As Boolean
    Public BackColor As String

    ''' <summary>
    ''' Left and Width come from the subreport element, or are 0 for a top-level report. Id is
    ''' assigned before ParamNewDim, which uses it in its UPDATE.
    ''' </summary>
    Public Sub New(Id As String, Elt As System.Xml.XmlElement, _CallPol As Polymorphe, FtSize As Decimal)
        EltSr = Elt
        Me.Id = Id
        Me.CallPol = _CallPol
        Me.Left = If(Elt Is Nothing, 0, GetAttribute(Elt, "left", True))
        Me.Width = If(Elt Is Nothing, 0, GetAttribute(Elt, "width", True))

        'Charger le document Xml
        Dim Rst As String = Pold.GetDataScalar("SELECT XML FROM POLYREPORT WHERE ID = '" & Id.Replace("'", "''") & "'", False, False, 30000)
        ' An empty query result means no stored report, so the XML template of a new report is
        ' loaded instead.
        If Rst = "" Then Rst = Appli.App.Xelt("xPolyReportNew").ToString 'Création d'une nouvelle PolyReport
        Doc.LoadXml(Rst)

        ' The template and stored XML must have polyreport/params/sql, or this line throws.
        SQL = Doc.SelectSingleNode("polyreport/params/sql").InnerText

        'Modification des dimentions
        ParamNewDim(Doc, FtSize)

        ZeroNoVisible = CType(Doc.SelectSingleNode("polyreport/params"), System.Xml.XmlElement).GetAttribute("zeronovisible") = "true"

        'Déterminer le group by
        OrderByIndex = SQL.ToUpper().LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase)
        ' Dt is only used to check which group fields are real columns. If the query fails, the
        ' constructor stops with no groups and an empty OrderBy.
        Dim Dt As DataTable = Pold.GetDataQuery(SQL, "", True, True, False, Nothing, 30000, False, False)
        If Dt Is Nothing Then Exit Sub

        'Récuppérer l'ordre en fonction des groupes
        LoadGroup(Doc.SelectSingleNode("descendant::group"), Dt, Groups, OrderBy, 0)

        ' Group columns come first, then the SQL's own ORDER BY tail, uppercased, with its keyword
        ' removed. Example: groups "[Region], [City] desc, " and SQL "... ORDER BY Name" give
        ' "ORDER BY [Region], [City] desc,  NAME".
        If OrderBy.EndsWith(", ") Then OrderBy = OrderBy.Substring(0, OrderBy.Length - 2)
        If OrderByIndex > 0 Then
            If OrderBy <> "" Then
                OrderBy = OrderBy & ", " & SQL.Substring(OrderByIndex).ToUpper.Replace("ORDER BY", "")
            Else
                OrderBy = SQL.Substring(OrderByIndex).ToUpper.Replace("ORDER BY", "")
            End If
        End If
        If OrderBy <> "" Then OrderBy = "ORDER BY " & OrderBy
        ' The ORDER BY is applied outside derived table R, which knows only its column names, so a
        ' table prefix such as "T." or "[T]." is dropped. Quoted text, bracketed names, numbers and
        ' a function's schema stay.
        OrderBy = System.Text.RegularExpressions.Regex.Replace(OrderBy, "'[^']*'|\[[^\]]*\](?!\.)|(?:\[[^\]]*\]|\b[^\W\d]\w*)\.(?=\[|[^\W\d]\w*\b(?!\s*\())", Function(M) If(M.Value.EndsWith("."), "", M.Value))

    End Sub
    ''' <summary>
    ''' Runs once per document: unless params has isnewdim="true", every cell's sizes are rescaled.
    ''' The flag is then set and the XML saved back so later loads skip this. Each size s becomes
    ''' floor(s / 5 × 393.7007874015748) / 100; for example, 10 gives 7.87.
    ''' </summary>
    Private Sub ParamNewDim(Doc As System.Xml.XmlDocument, _FtSize As Decimal)
        If CType(Doc.SelectSingleNode("polyreport/params"), System.Xml.XmlElement).GetAttribute("isnewdim") <> "true" Then
            For Each Elt_cell As System.Xml.XmlElement In Doc.SelectNodes("descendant::cell")

                If IsNumeric(Elt_cell.GetAttribute("font-size")) = True Then
                    Elt_cell.SetAttribute("font-size", Math.Floor((CDbl(CDec(Elt_cell.GetAttribute("font-size")) / 5) * 393.7007874015748)) / 100)
                End If

                If Elt_cell.GetAttribute("defaultfont") <> "" Then
                    ' defaultfont is read as "family,size,style" and needs all three parts. Its
                    ' rescaled size also overwrites the font-size just rescaled above.
                    Dim DefaultFont As String() = Elt_cell.GetAttribute("defaultfont").Split(",")
                    Elt_cell.SetAttribute("defaultfont", DefaultFont(0) & "," & (Math.Floor((CDbl(CDec(CDec(DefaultFont(1)) / 5) * 393.7007874015748)) / 100)).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & DefaultFont(2))
                    Elt_cell.SetAttribute("font-size", Math.Floor((CDbl(CDec(CDec(DefaultFont(1)) / 5) * 393.7007874015748)) / 100))
                    Elt_cell.SetAttribute("font-family", DefaultFont(0))
                    Elt_cell.SetAttribute("font-style", DefaultFont(2))
                End If

                ' Cells with no size at all take the caller's default size, rescaled the same way.
                If Elt_cell.GetAttribute("font-size") = "" Then Elt_cell.SetAttribute("font-size", Math.Floor(CDbl(CDec(_FtSize / 5) * 393.7007874015748)) / 100)

            Next
            CType(Doc.SelectSingleNode("polyreport/params"), System.Xml.XmlElement).SetAttribute("isnewdim", "true")

            Pold.ExecuteQuery("UPDATE POLYREPORT SET XML = '" & Doc.OuterXml.Replace("'", "''") & "' WHERE ID = '" & Id.Replace("'", "''") & "'", False, 0)
        End If
    End Sub
    ''' <summary>
    ''' Placeholders in the SQL are first resolved against the current record of Pols.CurrentPol.
    ''' Non-SELECT text runs as it is. A SELECT is wrapped as "SELECT TOP n R.* FROM (…) R", and its
    ''' trailing ORDER BY is cut because SQL Server rejects ORDER BY inside a derived table without
    ''' TOP. The cut happens only when both the stored and resolved SQL contain one.
    ''' </summary>
    Public Sub LoadData(Filter As String, Create As Boolean, TopRecord As Integer)
        Dim IsSelect = SQL.SQLIsSelect()
        Dim e = GlobalFunctions.ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, SQL, False, False, Nothing, Nothing, False, False, False, Nothing)

        Dim eOrderByIndex As Integer = e.LastIndexOf("ORDER BY ", StringComparison.InvariantCultureIgnoreCase)
        Dim _SQl = If(IsSelect, "SELECT " & If(TopRecord = 0, "", " TOP " & TopRecord.ToString & " ") & " R.* FROM (" & e.Substring(0, If(OrderByIndex = -1 Or eOrderByIndex = -1, e.Length, eOrderByIndex)) & ") R ", e)
        If IsSelect Then
            If Filter <> "" Then _SQl &= " WHERE " & ReplaceFilter(Filter)
            ' SQLFilter keeps the filtered query before the ORDER BY is appended.
            SQLFilter = _SQl
            If OrderBy <> "" Then _SQl &= " " & OrderBy
        End If
        Datas = Pold.GetDataQuery(_SQl, "", True, Create, True, Nothing, 30000, False, False)
    End Sub
    ''' <summary>
    ''' Each {name} in the filter is replaced by its value, resolved through CallPol's current row,
    ''' or with no row if CallPol is Nothing. FilterParams is rewritten as "{name}Ð value" pairs.
    ''' Example: "[Qty] &gt; {Q}" with Q resolving to 5 gives "[Qty] &gt; 5" and "{Q}Ð5".
    ''' </summary>
    Function ReplaceFilter(Filter As String) As String
        FilterParams = GetAccodance(Filter)

        Dim _Old As String
        Dim _New As String

        For I As Int16 = 0 To FilterParams.Count - 1
            _Old = "{" & FilterParams(I) & "}"

            _New = ReplaceAccodanceAndExecuteSQL(CallPol, CallPol?.CurrentDr, _Old, True, True, Nothing, Nothing, False, False)
            Filter = Filter.Replace(_Old, _New)
            FilterParams(I) = _Old & "Ð" & _New
        Next
        Return Filter
    End Function
    ''' <summary>
    ''' Walks the group chain from outer to inner through each element's first child group. A field
    ''' is added as "[field]" or "[field] desc" only if the data has that column and it is not
    ''' already listed. sort2 is appended word for word every time it is set.
    ''' </summary>
    Private Sub LoadGroup(Elt As System.Xml.XmlElement, Dtt As DataTable, Gr As List(Of PolyReportGroup), ByRef OrderBy As String, Key As Int16)
        If Elt Is Nothing Then Exit Sub

        Dim xc = Elt.GetAttribute("fieldname")
        If Dtt.Columns.Contains(xc) And OrderBy.Contains("[" & xc & "]") = False Then
            OrderBy &= "[" & xc & "]" & If(GetAttribute(Elt, "sort", False) = "desc", " desc", "") & ", "
        End If
        If GetAttribute(Elt, "sort2", False) <> "" Then
            OrderBy += GetAttribute(Elt, "sort2", False) + ", "
        End If

        ' Groups are added outermost first, each linked to this report through Pr.
        Gr.Add(New PolyReportGroup(Elt) With {.Pr = Me})
        LoadGroup(Elt.SelectSingleNode("group"), Dtt, Gr, OrderBy, Key + 1)
    End Sub
End Class
''' <summary>
''' Settings of one group level, read from its group element.
''' </summary>
Public Class PolyReportGroup
    Property Elt As System.Xml.XmlElement
    Property FieldName As String
    ''' <summary>
    ''' Each instance starts with a fresh GUID string rather than an empty value.
    ''' </summary>
    Property CurrentValue As String = Guid.NewGuid.ToString
    Property RepeatOnEachPage As Boolean = False
    Property ReinitTotalPageCount As Boolean = False
    Property HeightHeader As Int16
    Property Pr As PolyReport
    Public Sub New(Elt As System.Xml.XmlElement)
        Me.Elt = Elt
        FieldName = Elt.GetAttribute("fieldname")

        ' Both flags are true only for the text "true" in any case. A missing attribute gives
        ' False.
        RepeatOnEachPage = Elt.GetAttribute("repeatoneachpage").ToLower = "true"
        ReinitTotalPageCount = Elt.GetAttribute("reinitpagenumber").ToLower = "true"
    End Sub
End Class


#End Region
