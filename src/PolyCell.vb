' Builds per-column cell definitions for a PolyGrid from XML elements and wraps them in positioned
' cells. PolyCellStructure's constructor reads the element's attributes and checks the field
' against the grid's current DataTable. It then works out the title, visibility, the required flag
' and user overrides, and fixes width, height, colours and font. Along the way it also writes to
' shared state: it marks earlier columns frozen, tightens AllowDBNull on the main table and adds
' text-decoration to the element. PolyCell holds a row, a column, a data row and a rectangle,
' finds its structure in P.Columns and forwards most properties to it, with defaults when none
' matched.
Imports System.Data
Imports System.Xml
Imports SQPZFunctions

Public Class PolyCellStructure
    Public Left As Single
    Public Width As Single
    ''' <summary>
    ''' Percentage taken from a width attribute such as "25%"; it stays 0 when the width has no % or
    ''' the number is not numeric.
    ''' </summary>
    Public WidthPercent As Single
    Public Top As Single
    Public Height As Single
    Public RowIndex As Integer
    Public ColumnIndex As Integer
    Public FieldName As String
    ''' <summary>
    ''' FieldName with every brace removed, e.g. "{CODE}" gives "CODE"; it is used for column
    ''' lookups and for the __Hidden__ column names.
    ''' </summary>
    Public FieldNameWithoutAccodance As String
    Public Title As String
    Public Display As String
    Public DisplayWithoutAccodance As String
    Public Font As Font
    Public MagicFont As Boolean = False
    Public ForeColor As Color = Color.Black
    Public StFormat As StringFormat
    Public Format As String
    Public BackColor As Color = CellDefaultBackColor
    Public [ReadOnly] As Boolean
    Public IsBoolean As Boolean = False
    Public IsField As Boolean = False
    Public IsHypertext As Boolean = False
    Public IsColorCell As Boolean = False
    Public InitialDirectory As String
    Public FilterFilename As String
    Public Secure As Boolean = False
    Public Required As Boolean = False
    Public AlwaysActive As Boolean = False
    Public Hidden As Boolean
    Public Freeze As Boolean
    Public Group As String
    Public Help As String
    Public Xml As XmlElement
    Public TSum As Decimal
    Public TCount As Decimal
    Public TAvg As Decimal
    Public TMin As Decimal
    Public TMax As Decimal
    Public Threestate As Boolean = False
    Public Hidden3D As Boolean = True
    Public Merge As Boolean = False
    Public Pivot As XmlElement
    Public GroupID As Short = 0
    Public FirstInGroup As Boolean
    Public LastInGroup As Boolean
    Public TotalColumn As String
    Public MinDate As Date = CDate("01/01/1900")
    Public MaxDate As Date = CDate("31/12/2100")
    Public NoWeekEnd As Boolean = False


    ''' <summary>
    ''' The steps run in this order because later ones read earlier results: IsField feeds
    ''' GetHidden3D, Required and the formatting, and FieldNameWithoutAccodance and Group must be
    ''' set before GetHidden runs.
    ''' </summary>
    Sub New(P As PolyGrid, N As XmlElement, PosX As Single, _RowIndex As Integer, _ColumnIndex As Integer)
        Left = PosX
        RowIndex = _RowIndex
        ColumnIndex = _ColumnIndex
        FieldName = N.GetAttribute("field")
        FieldNameWithoutAccodance = FieldName.Replace("{", "").Replace("}", "")
        If P.CurrentDt IsNot Nothing Then
            ' A field counts only when its name is wrapped in braces and the unbraced name is a
            ' column of CurrentDt; without CurrentDt, IsField stays False.
            IsField = (P.CurrentDt.Columns.Contains(FieldNameWithoutAccodance) And FieldName.StartsWith("{") And FieldName.EndsWith("}"))
        End If
        ' Outside create mode, a braced name with no matching column is replaced by a message
        ' naming the missing field. Since Display defaults to FieldName, that message is what the
        ' cell shows.
        If Not (IsField) And (FieldName.StartsWith("{") And FieldName.EndsWith("}")) And Not (P.Create) Then
            FieldName = "Champ " & FieldNameWithoutAccodance & " inexistant"
        End If
        If N.GetAttribute("title") = "" Then
            Title = FieldNameWithoutAccodance
        Else
            Title = N.GetAttribute("title")
            ' Expressions starting with IIF or CASE get SELECT in front before evaluation, e.g.
            ' "case when 1=1 then 'A' end" becomes "SELECT case when 1=1 then 'A' end". The check
            ' uses the trimmed upper-case text, but the prefix goes on the original text.
            If Title.ToUpper.Trim.StartsWith("IIF") Or Title.ToUpper.Trim.StartsWith("CASE WHEN ") Or Title.ToUpper.Trim.StartsWith("CASE ") Then
                Title = "SELECT " & Title
            End If
            Title = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, Title, False, False, Nothing, Nothing, False, False)
        End If
        Title = Appli.App.Traduction(Title)
        ' {CRLF} becomes a bare line feed, not CR+LF.
        Display = If(N.GetAttribute("display") = "", FieldName, N.GetAttribute("display")).Replace("{CRLF}", vbLf).Replace("{TAB}", vbTab)
        DisplayWithoutAccodance = Display.Replace("{", "").Replace("}", "")
        [ReadOnly] = GetBooleanCondition(N.GetAttribute("readonly"), P)
        Secure = (N.GetAttribute("secure").ToLower = "true")
        AlwaysActive = (N.GetAttribute("alwaysactive").ToLower = "true")
        Group = N.GetAttribute("group")
        IsHypertext = (N.GetAttribute("hypertext").ToLower = "true")
        IsColorCell = (N.GetAttribute("cellcolor").ToLower = "true")
        InitialDirectory = N.GetAttribute("initialdirectory")
        FilterFilename = N.GetAttribute("filterfilename")
        Merge = (N.GetAttribute("merge").ToLower = "true")
        Help = N.GetAttribute("help").Replace("{CRLF}", vbLf).Replace("{TAB}", vbTab)
        ' A mindate or maxdate that fails to compile or convert leaves the default bound in place.
        Try
            MinDate = If(N.GetAttribute("mindate") = "", MinDate, CDate(CompileFunction(N.GetAttribute("mindate"))))
        Catch
        End Try
        Try
            MaxDate = If(N.GetAttribute("maxdate") = "", MaxDate, CDate(CompileFunction(N.GetAttribute("maxdate"))))
        Catch
        End Try
        NoWeekEnd = (N.GetAttribute("noweekend").ToLower = "true")
        Freeze = (N.GetAttribute("freeze").ToLower = "true")
        Hidden3D = GetHidden3D(FieldNameWithoutAccodance)
        ' TemporaryFreeze, when set, freezes the column whose unbraced name it matches, even
        ' without a freeze attribute.
        If P.TemporaryFreeze <> "" And P.TemporaryFreeze = FieldNameWithoutAccodance Then Freeze = True
        ' Freezing one column also marks every column already in P.Columns as frozen; columns
        ' added later are not touched by this loop.
        If Freeze Then
            For Each PC As PolyCellStructure In P.Columns
                PC.Freeze = True
            Next
        End If
        ' An explicit required="true" also sets AllowDBNull to False on the same column of the
        ' DataTable stored under TableMain, so the rule reaches that table. Otherwise Required is
        ' read back from that column's AllowDBNull.
        If N.GetAttribute("required").ToLower = "true" Then
            Required = True
            If IsField AndAlso P.CurrentDt.ExtendedProperties.Contains("TableMain") Then
                Dim DT As DataTable = CType(P.CurrentDt.ExtendedProperties.Item("TableMain"), DataTable)
                If DT.Columns.Contains(FieldNameWithoutAccodance) Then DT.Columns(FieldNameWithoutAccodance).AllowDBNull = False
            End If
        Else
            If IsField AndAlso P.CurrentDt.ExtendedProperties.Contains("TableMain") Then
                Dim DT As DataTable = CType(P.CurrentDt.ExtendedProperties.Item("TableMain"), DataTable)
                If DT.Columns.Contains(FieldNameWithoutAccodance) Then Required = Not DT.Columns(FieldNameWithoutAccodance).AllowDBNull
            End If
        End If

        ' A width of "f" gives the fixed-cell back colour and makes the next line ignore any
        ' backcolor attribute.
        If N.GetAttribute("width").ToLower() = "f" Then BackColor = DefaultBackColorFixedCell
        If Not (N.GetAttribute("backcolor") = "") And (N.GetAttribute("width").ToLower() <> "f") Then BackColor = GetColor(N.GetAttribute("backcolor"), CellDefaultBackColor)
        StFormat = New StringFormat
        If IsField Then
            ' If display names a column that CurrentDt lacks, the cell falls back to showing the
            ' field itself, e.g. display "{LABEL}" with no LABEL column gives Display "{CODE}".
            If Not (P.CurrentDt.Columns.Contains(Display.Replace("{", "").Replace("}", ""))) Then Display = FieldName
            ' The type is compared by its full name as a string.
            If P.CurrentDt.Columns(FieldNameWithoutAccodance).DataType.ToString = "System.Boolean" Then IsBoolean = True
            SetStringFormat(N, P.CurrentDt, FieldNameWithoutAccodance, StFormat)
        Else
            SetStringFormat(N, P.CurrentDt, Nothing, StFormat)
        End If
        ' Hidden is settled here, may then be overridden by user properties below, and finally
        ' drives width and height.
        Hidden = GetHidden(P, N, Me)
        If Not (P.Create) Then
            Dim U As XmlElement
            ' A userproperty child carries per-user overrides as a string, split by the two
            ' separator characters into the table that GetUserProperty returns.
            U = N.SelectSingleNode("userproperty")
            If U IsNot Nothing Then
                Dim DT As DataTable = Appli.TablesDefinition.GetUserProperty
                LoadDatatableWithStringValue(DT, U.GetAttribute("datas"), "¦", "¶")
                ' Only rows whose UTILISATEUR is among Pold.UserAndGroups are kept, sorted by
                ' GROUPE, and the first one wins; a DBNull value in it keeps the setting computed
                ' so far.
                Dim rows As DataRow() = DT.Select("UTILISATEUR IN (" & Pold.UserAndGroups & ")", "GROUPE")
                If rows.Length > 0 Then
                    Hidden = IIf(IsDBNull(rows(0).Item("NON_VISIBLE")), Hidden, rows(0).Item("NON_VISIBLE"))
                    AlwaysActive = IIf(IsDBNull(rows(0).Item("TOUJOURS_ACTIF")), AlwaysActive, rows(0).Item("TOUJOURS_ACTIF"))
                    [ReadOnly] = IIf(IsDBNull(rows(0).Item("LECTURE_SEULE")), [ReadOnly], rows(0).Item("LECTURE_SEULE"))

                End If
            End If
        End If
        ' Hidden columns shrink to zero width and height at runtime, but in create mode they keep
        ' a width of 100 and the default row height.
        If Hidden Then
            Width = If(P.Create, 100, 0)
            Height = If(P.Create = False, 0, DefaultRowHeight)
        Else
            Width = GetWidthCell(P, N, Me)
            ' E.g. width "25 %" gives Expr "25" and WidthPercent 25; a non-numeric remainder
            ' leaves WidthPercent at 0.
            If N.GetAttribute("width").Contains("%") Then
                Dim Expr As String = N.GetAttribute("width")
                Expr = Expr.Replace("%", "").ToString.Trim
                If IsNumeric(Expr) Then WidthPercent = Expr
            End If
            ' A non-numeric or empty height attribute leaves Height at 0.
            If IsNumeric(N.GetAttribute("height")) Then Height = N.GetAttribute("height")
        End If
        ' Create mode always uses the default row height, overriding any height set above.
        If P.Create Then Height = DefaultRowHeight
        Format = N.GetAttribute("format")
        ' With no format attribute, a field falls back to GetStandardFormatDecimal for its column.
        If Format = "" And IsField Then Format = GetStandardFormatDecimal(P.CurrentDt, FieldNameWithoutAccodance)
        If IsHypertext Then
            ForeColor = Color.Blue
            ' Hypertext cells get blue text, and an underline attribute is written onto N itself
            ' before N is passed to GetFont, so the element stays changed for any later reader.
            N.SetAttribute("text-decoration", "underline")
        Else
            ForeColor = GetFontColor(N)
        End If
        Font = GetFont(P, N)
        ' A font-size ending in "*", e.g. "10*", sets MagicFont.
        MagicFont = N.GetAttribute("font-size").EndsWith("*")
        ' Keeps the source element, including the text-decoration added above.
        Xml = N
        Threestate = (N.GetAttribute("threestate").ToLower = "true")
        TotalColumn = N.GetAttribute("totalcolumn")
    End Sub

    ''' <summary>
    ''' Checks in a fixed order and returns at the first match. Create mode never hides; a field
    ''' listed in PolyComboHiddenColumn hides; hidden="true" hides; any other non-empty value except
    ''' "false" goes to GetSQLCondition; otherwise the current data row decides.
    ''' </summary>
    Function GetHidden(P As PolyGrid, N As XmlElement, Pc As PolyCellStructure)
        If P.Create Then Return False
        If P.PolyComboHiddenColumn IsNot Nothing AndAlso P.PolyComboHiddenColumn.Contains(Pc.FieldNameWithoutAccodance) Then Return True
        If N.GetAttribute("hidden").ToLower = "true" Then Return True
        If N.GetAttribute("hidden") <> "" And N.GetAttribute("hidden").ToLower <> "false" Then
            Return GetSQLCondition(N.GetAttribute("hidden"))
        Else
            Dim Dr As DataRow = P.CurrentDr
            If Dr IsNot Nothing And Not (P.Create) Then
                ' A column named __Hidden__ plus the unbraced field name, e.g. __Hidden__CODE,
                ' decides per row. Null reads as False, and a value that cannot convert to Boolean
                ' also gives False.
                If Dr.Table.Columns.Contains("__Hidden__" & Pc.FieldNameWithoutAccodance) Then
                    Try
                        Return CBool(Isnull(Dr("__Hidden__" & Pc.FieldNameWithoutAccodance), "False"))
                    Catch
                        Return False
                    End Try
                End If

                ' Next, a group-level column named __Hidden__Group__ plus Group is tried the same
                ' way; the field-level column wins when both exist.
                If Dr.Table.Columns.Contains("__Hidden__Group__" & Pc.Group) Then
                    Try
                        Return CBool(Isnull(Dr("__Hidden__Group__" & Pc.Group), "False"))
                    Catch
                        Return False
                    End Try
                End If
            End If
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True by default. It asks Appli.App.GetActionVisibility only when the cell is a
    ''' field, its name has no space, XD exists and XD holds a node for that name; the answer is for
    ''' that node's Action child. Any exception also gives True. It relies on IsField being set
    ''' before it is called.
    ''' </summary>
    Private Function GetHidden3D(FieldName As String) As Boolean
        If Not (IsField) Then Return True
        ' A name containing a space could not serve as the XPath step below.
        If FieldName.Contains(" ") Then Return True
        If XD Is Nothing Then Return True
        Try
            Dim NC As XmlElement = XD.SelectSingleNode(FieldName)
            If NC Is Nothing Then Return True
            NC = NC.SelectSingleNode("Action")
            Return Appli.App.GetActionVisibility(NC)
        Catch
            Return True
        End Try
    End Function
End Class

''' <summary>
''' Places one cell at a given row, column and rectangle and links it to its PolyCellStructure. Most
''' properties forward to that structure and return empty, False or Nothing when no structure was
''' found; ReadOnly then returns True instead.
''' </summary>
Public Class PolyCell
    Public P As PolyGrid
    Public Row As Integer
    Public Column As Integer
    Public Dr As DataRow
    Private _Left As Single
    Private _Top As Single
    Private _Width As Single
    Private _Height As Single
    Private _PolyStructure As PolyCellStructure

    Public Sub New(_P As PolyGrid, _Row As Integer, _Column As Integer, _Dr As DataRow, Left As Single, Width As Single, Top As Single, Height As Single)
        P = _P
        Row = _Row
        Column = _Column
        Dr = _Dr
        _Left = Left
        _Width = Width
        _Top = Top
        _Height = Height
        ' In grid mode, Column indexes P.Columns directly. Otherwise the structure is the first
        ' one whose ColumnIndex and RowIndex both match, and no match leaves it Nothing.
        If _P.IsGrid Then
            _PolyStructure = P.Columns.Item(Column)
        Else
            For Each PC As PolyCellStructure In P.Columns
                If PC.ColumnIndex = Column And PC.RowIndex = Row Then
                    _PolyStructure = PC
                    Exit For
                End If
            Next
        End If
    End Sub

    ReadOnly Property PolyStructure() As PolyCellStructure
        Get
            Return _PolyStructure
        End Get
    End Property

    Public Property Xml As XmlElement
        Get
            If PolyStructure Is Nothing Then Return Nothing
            Return PolyStructure.Xml
        End Get
        Set(value As XmlElement)
            If PolyStructure Is Nothing Then Exit Property
            PolyStructure.Xml = value
        End Set
    End Property

    Public ReadOnly Property FieldName As String
        Get
            If PolyStructure Is Nothing Then Return ""
            Return PolyStructure.FieldName
        End Get
    End Property

    Public ReadOnly Property Secure As Boolean
        Get
            If PolyStructure Is Nothing Then Return False
            Return PolyStructure.Secure
        End Get
    End Property

    Public ReadOnly Property IsBoolean As Boolean
        Get
            If PolyStructure Is Nothing Then Return False
            Return PolyStructure.IsBoolean
        End Get
    End Property

    Public ReadOnly Property [ReadOnly] As Boolean
        Get
            If PolyStructure Is Nothing Then Return True
            Return PolyStructure.ReadOnly
        End Get
    End Property

    ReadOnly Property Title As String
        Get
            If PolyStructure Is Nothing Then Return ""
            Return PolyStructure.Title
        End Get
    End Property

    Public ReadOnly Property Font As Font
        Get
            If PolyStructure Is Nothing Then Return Nothing
            Return PolyStructure.Font
        End Get
    End Property

    ReadOnly Property Display
        Get
            If PolyStructure Is Nothing Then Return ""
            Return PolyStructure.Display
        End Get
    End Property

    ReadOnly Property DisplayWithoutAccodance
        Get
            If PolyStructure Is Nothing Then Return ""
            Return PolyStructure.DisplayWithoutAccodance
        End Get
    End Property

    ReadOnly Property FieldNameWithoutAccodance
        Get
            If PolyStructure Is Nothing Then Return ""
            Return PolyStructure.FieldNameWithoutAccodance
        End Get
    End Property

    Public ReadOnly Property Format As String
        Get
            If PolyStructure Is Nothing Then Return ""
            Return PolyStructure.Format
        End Get
    End Property

    ReadOnly Property Left As Single
        Get
            Return _Left
        End Get
    End Property

    ReadOnly Property Width As Single
        Get
            Return _Width
        End Get
    End Property

    ''' <summary>
    ''' Top is the only position value that can be changed after construction.
    ''' </summary>
    Public Property Top As Single
        Get
            Return _Top
        End Get
        Set(value As Single)
            _Top = value
        End Set
    End Property

    ReadOnly Property Height As Single
        Get
            Return _Height
        End Get
    End Property

    Public Property Pivot As XmlElement
        Get
            If PolyStructure Is Nothing Then Return Nothing
            Return PolyStructure.Pivot
        End Get
        Set(value As XmlElement)
            If PolyStructure Is Nothing Then Exit Property
            PolyStructure.Pivot = value
        End Set
    End Property

End Class
