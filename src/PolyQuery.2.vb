' Holds the state of a syntax-colouring SQL editor control: keyword lists by colour, undo and redo
' stacks, font and margin metrics, brushes and separator characters. The constructor loads a word
' table from the coloured keyword lists and re-sorts it by its __LEN column. It then loads special
' characters, procedure and function lists and colours, and reads the auto-completion rows from
' the database. Last, it stores the given editor and optional report builder and starts a
' one-second timer.
Imports System.Text.RegularExpressions
Imports Microsoft.Data.SqlClient
Imports Microsoft.Win32
Imports SQPZFunctions

Partial Public Class PolyQuery
    Inherits UserControl


#Region "Declaration"
    ''' <summary>
    ''' Win32 scroll-bar calls: nBar picks which bar of window hwnd is addressed, and SetScrollPos
    ''' moves the thumb, repainting it only when bRedraw is True.
    ''' </summary>
    Declare Auto Function SetScrollPos Lib "User32.dll" (ByVal hwnd As Integer, ByVal nBar As Integer, ByVal nPos As Integer, ByVal bRedraw As Boolean) As Integer

    Declare Auto Function GetScrollPos Lib "User32.dll" (ByVal hwnd As Integer, ByVal nBar As Integer) As Integer

    Public Sfc As New System.Drawing.StringFormat()
    ''' <summary>
    ''' Words are separated by | characters; the constructor passes this list to LoadSQLWordList
    ''' under the colour name Blue.
    ''' </summary>
    Friend _BlueList As String = "|ADD|ALTER|AS|ASC|AUTHORIZATION|BACKUP|BEGIN|BREAK|BROWSE|BULK|BY|CASCADE|CHECK|CHECKPOINT|CLOSE|CLUSTERED|COLUMN|COMMIT|COMMITTED|COMPUTE|CONFIRM|CONSTRAINT|CONTAINS|CONTINUE|CONTROLROW|CREATE|CROSS|CURRENT|CURRENT_DATE|CURRENT_TIME|CURSOR|DATABASE|DBCC|DEALLOCATE|DECLARE|DEFAULT|DELETE|DENY|DESC|DISK|DISTINCT|DISTRIBUTED|DROP|DUMMY|DUMP|ELSE|END|EOMONTH|ERRLVL|ERROREXIT|ESCAPE|EXCEPT|EXEC|EXECUTE|EXIT|FETCH|FILE|FILLFACTOR|FLOPPY|FOR|FOREIGN|FREETEXT|FROM|FULL|FUNCTION|GO|GOTO|GRANT|GROUP|HAVING|HOLDLOCK|IDENTITY_INSERT|IDENTITYCOL|IF|INDEX|INNER|INSERT|INTERSECT|INTO|IS|ISOLATION|JOIN|KEY|KILL|LEVEL|LINENO|LOAD|MIRROREXIT|NEXT|NOCHECK|NONCLUSTERED|NULL|OF|OFF|OFFSETS|ON|ONCE|ONLY|OPEN|OPENDATASOURCE|OPTION|ORDER|OUTER|OVER|PERCENT|PERM|PERMANENT|PIPE|PLAN|PREPARE|PRIMARY|PRINT|PRIVILEGES|PROC|PROCEDURE|PROCESSEXIT|PUBLIC|RAISERROR|READ|READTEXT|RECONFIGURE|REFERENCES|REPEATABLE|REPLICATION|RESTORE|RESTRICT|RETURNS|RETURN|REVOKE|ROLLBACK|ROWCOUNT|ROWGUIDCOL|RULE|SAVE|SCHEMA|SELECT|SERIALIZABLE|SET|SETUSER|SHUTDOWN|STATISTICS|TABLE|TAPE|TEMP|TEMPORARY|TEXTSIZE|THEN|TO|TOP|TRAN|TRANSACTION|TRIGGER|TRUNCATE|TSEQUAL|UNCOMMITTED|UNION|UNIQUE|UPDATE|UPDATETEXT|USE|VALUES|VIEW|WAITFOR|WHEN|WHERE|WHILE|WITH|WORK|WRITETEXT|PARTITION|POLYROWS|ROW|CELL|LIST|CLOUMNS|HIDDENCOLUMNS|ATTACHPOL|SQLSEARCH|LIBS|GED|"
    ''' <summary>
    ''' Mixes T-SQL functions with property-like words such as WIDTH and BACKCOLOR, all loaded under
    ''' the colour name Magenta.
    ''' </summary>
    Friend _MagentaList As String = "|ABS|ACOS|APP_NAME|ASCII|ASIN|ATAN|ATN2|AVG|CASE|CAST|CEILING|CHARINDEX|COALESCE|COL_LENGTH|COL_NAME|COLUMNPROPERTY|CONTAINSTABLE|CONVERT|COS|COT|COUNT|CURRENT_TIMESTAMP|CURRENT_USER|IDENT_CURRENT|CURSOR_STATUS|DATABASEPROPERTY|DATALENGTH|DATEADD|DATEDIFF|DATENAME|DATEPART|DAY|DB_ID|DB_NAME|DEGREES|DIFFERENCE|FLOOR|FREETEXTTABLE|FULLTEXTCATALOGPROPERTY|FULLTEXTSERVICEPROPERTY|GETANSINULL|GETDATE|GROUPING|HOST_ID|HOST_NAME|IDENT_INCR|IDENT_SEED|IDENTITY|INDEX_COL|INDEXPROPERTY|IS_MEMBER|IS_SRVROLEMEMBER|ISDATE|ISNULL|ISNUMERIC|LEFT|LEN|LOG|LOG10|LOWER|TRIM|LTRIM|MAX|MIN|MONTH|NEWID|NULLIF|OBJECT_ID|OBJECT_NAME|OBJECTPROPERTY|OPENQUERY|OPENROWSET|PARSENAME|PATINDEX|PERMISSIONS|PI|POWER|QUOTENAME|RADIANS|RAND|REPLACE|REPLICATE|REVERSE|RIGHT|ROUND|RTRIM|SESSION_USER|SIGN|SIN|SOUNDEX|SPACE|SQRT|SQUARE|STATS_DATE|STDEV|STDEVP|STR|STUFF|SUBSTRING|SUM|SUSER_ID|SUSER_NAME|SUSER_SID|SUSER_SNAME|SYSTEM_USER|TAN|TEXTPTR|TEXTVALID|UNICODE|UPPER|USER|USER_ID|USER_NAME|VAR|VARP|YEAR|FETCH_STATUS|ROWCOUNT|CONCAT|FORMAT|CONCAT_WS|STRING_AGG|STRING_SPLIT|IIF|FIELD|TITLE|FONT-SIZE|VERTICAL-ALIGN|TEXT-ALIGN|READONLY|WIDTH|ALWAYSACTIVE|REQUIRED|BACKCOLOR|FORECOLOR|HEIGHT|VISIBLEFILED|MULTIPLE|LISTONLY|DEFAULTVALUE|COLOR|FONT-WEIGHT|FONT-FAMILY|FIELDRESULT|"
    ''' <summary>
    ''' Logical and set operators, loaded under the colour name Gray.
    ''' </summary>
    Dim _GrayList As String = "|ALL|AND|ANY|BETWEEN|EXISTS|IN|LIKE|NOT|OR|SOME|PIVOT"
    Dim _OrangeList As String = "|NVARCHAR|UNIQUEIDENTIFIER|DECIMAL|INT|DATETIME|DATE|SMALLDATETIME|BIT|MONEY|XML|"
    Dim _BakColorKeyList As String = "|SELECT|UPDATE|INSERT|DELETE|FROM|WHERE|GROUP|BY|ORDER|WHERE"
    Dim _ViewTextCursor As Boolean = True
    ''' <summary>
    ''' Each base/current pair here and below starts with equal values: margin, font step and
    ''' padding, next to _Zoom at 1.0.
    ''' </summary>
    Dim _BaseMarge As Single = 30
    Dim _Marge As Single = 30
    Friend WithEvents Tps As New Timer

#End Region

#Region "Propriety"

    ''' <summary>
    ''' Text-change history; being stacks, the most recent change is popped first by undo or redo.
    ''' </summary>
    Dim _UndoList As New Stack(Of TextChangeInfo)
    Dim _RedoList As New Stack(Of TextChangeInfo)


#End Region

#Region "Constructeur"

    Private _SpecialChar As New List(Of StOfSpecialChar)

    Private _OnUndoRedo As Boolean = False
    ''' <summary>
    ''' CallPRB may be omitted, in which case _CallPRB ends up as Nothing.
    ''' </summary>
    Public Sub New(ByVal PqueryEditor As PolyQueryEditor2, Optional CallPRB As PolyReportBuild = Nothing)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ' - BeginPaint / EndPaint => ftw.
        Me.DoubleBuffered = True


        LB.IsComboBox = True
        LB.MultiSelect = True

        Tp.BackColor = Color.LightYellow
        ' With OwnerDraw set, the tooltip is painted through its Draw event instead of by the
        ' system, so the light yellow back colour applies only where that drawing uses it.
        Tp.OwnerDraw = True


        ' The word table is fetched first, then each coloured list is added to it with its colour
        ' name.
        _DtSQLWordList = Appli.TablesDefinition.GetSQLWordList()
        LoadSQLWordList(_BlueList, "Blue")
        LoadSQLWordList(_MagentaList, "Magenta")
        LoadSQLWordList(_GrayList, "Gray")

        'Réordonne la liste des sql word par longueur
        Dim DtReordSQLWordList = _DtSQLWordList.Copy
        ' The table is cleared and refilled from a copy so its rows end up in ascending order of
        ' the __LEN column.
        _DtSQLWordList.Clear()
        Dim Drs = DtReordSQLWordList.Select("", "__LEN")
        For Each Dr In Drs
            ' Only the first three columns of each row are copied back; any further columns are
            ' left at their defaults.
            _DtSQLWordList.Rows.Add(Dr.Item(0), Dr.Item(1), Dr.Item(2))
        Next
        DtReordSQLWordList.Dispose()

        LoadSpecialChar()
        LoadProcAndFunList()
        LoadFnSQL()

        GlobalPolymorphe.LoadColor()


        Sfc.Alignment = StringAlignment.Center


        Pqe = PqueryEditor

        ' REPLACE turns every CR into LF, so text stored as "a" CR LF "b" arrives as "a" LF LF
        ' "b". Rows with an empty LIBRE_1, an inactive flag or a VALEUR starting with Err are left
        ' out, and the rest come in CODIFICATION order.
        _DtAutoList = Pold.GetDataQuery("SELECT VALEUR, OBSERVATION, REPLACE(LIBRE_1, CHAR(13), CHAR(10)) LIBRE_1, ISNULL(LIBRE_2,'') LIBRE_2 FROM SYS_LISTE WHERE SYS_LISTE = 'PolyQueryEditor_AutoList' AND ISNULL(LIBRE_1,'') <> '' AND VALEUR NOT LIKE 'Err%' AND ISNULL(INACTIF,0) = 0 ORDER BY CODIFICATION", "", False, False, False, Nothing, 30000, False, False)

        ' Interval is in milliseconds, so the timer ticks once a second from construction on.
        Tps.Interval = 1000
        Tps.Start()

        _CallPRB = CallPRB
    End Sub

#End Region

#Region "Var"

    Dim _IsXmlData As Boolean = False
    Friend WithEvents LB As New PolyList(Me)
    Dim _Text As String = ""
    Friend WithEvents Tp As New ToolTip
    Dim _VbTabSpace As Integer = 2
    Dim _FontSize As Single = 10.0
    Dim _BaseStepFont As Single = 8.24218
    Dim _StepFont As Single = 8.24218
    Dim _BasePadding As Single = 2.222222
    Dim _Padding As Single = 2.222222
    Dim _FontName As String = "Courier New"
    ''' <summary>
    ''' Field initializers run in declaration order, so _FontName and _FontSize already hold their
    ''' values when this font is created.
    ''' </summary>
    Dim _Font As System.Drawing.Font = New System.Drawing.Font(_FontName, _FontSize)
    Dim _Zoom As Single = 1.0

    Dim _MouseDownIsOk As Boolean = False
    Dim _SelectionMove As Integer = -1
    Dim _StartShift As Integer = -1

    ''' <summary>
    ''' A LIST: prefix followed by |-separated column type names.
    ''' </summary>
    Dim ListType As String = "LIST:UniqueIdentifier|Nvarchar(50)|Nvarchar(255)|Nvarchar(MAX)|Int|Decimal(18,2)|Bit|Date|DateTime|SmallDateTime|Image|Xml"


#End Region

#Region "Brush"
    Dim PMargeBackColor As SolidBrush = New SolidBrush(Color.DarkGray)
    Dim PBlack As SolidBrush = New SolidBrush(Color.Black)
    Dim PWhite As SolidBrush = New SolidBrush(Color.White)
    Dim PBlue As SolidBrush = New SolidBrush(Color.Blue)
    Dim PGreen As SolidBrush = New SolidBrush(Color.Green)
    Dim PMagenta As SolidBrush = New SolidBrush(Color.Magenta)
    Dim PMaron As SolidBrush = New SolidBrush(Color.Maroon)
    Dim PLimeGreen As SolidBrush = New SolidBrush(Color.LimeGreen)
    Dim PPurple As SolidBrush = New SolidBrush(Color.Purple)
    Dim PYellow As SolidBrush = New SolidBrush(Color.Yellow)
    Dim PGray As SolidBrush = New SolidBrush(Color.Gray)
    Dim POrange As SolidBrush = New SolidBrush(Color.Orange)
    Dim PRed As SolidBrush = New SolidBrush(Color.Red)

    Dim PMarge As SolidBrush = New SolidBrush(Color.Black)
    Dim LineSelection As Pen = New Pen(Color.Red, 2.0F)
    Dim PSelection As SolidBrush = New SolidBrush(Color.LightSkyBlue)
    Dim PKaki As SolidBrush = New SolidBrush(Color.SaddleBrown)
#End Region

#Region "Font"

    Dim FnTTp As New Font("Arial", 13.0F, FontStyle.Bold)
    Dim FnTp As New Font("Arial", 11.0F)
    Dim FgTp As New Font("Arial", 11.0F, FontStyle.Bold)
#End Region
#Region "Reg"
    ''' <summary>
    ''' Characters that end a word: space, brackets, dot, braces, tab, single quote, comma, line
    ''' feed and carriage return.
    ''' </summary>
    Public Sep() As Char = {" "c, "("c, ")"c, "["c, "]"c, "."c, "{"c, "}"c, vbTab, "'"c, ","c, vbLf, vbCr}
    ''' <summary>
    ''' A SortedList keeps its entries ordered by key whatever the order of insertion.
    ''' </summary>
    Dim FnSQL As New SortedList

#End Region

End Class
