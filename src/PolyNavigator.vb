' A user control that loads one record plus the chains of records linked before and after it, and
' draws them as columns of boxes joined by arrows. LoadData fills _Dt with the records and _DtLink
' with the links, giving each record an ORDRE column index (root 0, predecessors negative,
' successors positive) and setting _OMin/_OMax. Each paint recomputes every box's x, y, w and h
' from the current size and writes them back into _Dt. MouseDown hit-tests against those stored
' values, so clicks only resolve after at least one paint.
Imports System.ComponentModel
Imports System.Data.SqlTypes
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports Microsoft.Data.SqlClient
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32
Imports SQPZFunctions

Public Class PolyNavigator
    ''' <summary>
    ''' Raised from the paint handler with the TYPE and REF_INTERNE of the box under the mouse, so
    ''' it fires again on every repaint while the mouse stays over a box.
    ''' </summary>
    Public Event Message(ByVal Msg As String)

    Private _Id As Guid
    Private _Dt As DataTable
    Private _DtLink As DataTable
    ''' <summary>
    ''' Lowest and highest ORDRE found while loading; together they give the number of columns
    ''' drawn.
    ''' </summary>
    Private _OMin As Short
    Private _OMax As Short
    Private _ColumnWidth As Single
    ''' <summary>
    ''' Box side as a fraction of the smaller of the cell height and the column width.
    ''' </summary>
    Private _Factor As Single = 0.75 'Facteur de dimensionement
    ''' <summary>
    ''' Scale applied to boxes that are neither the root nor under the mouse, so the hovered box
    ''' appears enlarged.
    ''' </summary>
    Private _DecalFocus As Single = 0.9
    Private _FormatCenter As New StringFormat
    ''' <summary>
    ''' Last mouse position, read by the paint handler for hover detection.
    ''' </summary>
    Private _MouseX As Integer
    Private _MouseY As Integer
    Private _StopEvt As Boolean

    Private Sub CalculatePosition(ByVal Level As String)
        Dim Dr() As DataRow
        Dim PolG As PolyGrid
        Dim XLevel As Single
        Dim YLevel As Single
        Dim Height As Double
        Dim Col As Single

        '******* Calcul de la position relative dans la colonne *************
        Dr = _Dt.Select("ORDRE = " + Level.ToString, "REF_INTERNE")
        If Dr.Length = 0 Then
            Return
        End If

        ' Shifts levels so the lowest one lands in column 0; with _OMin = -2, level -2 starts at x
        ' 0 and level 0 at twice the column width.
        XLevel = (CDbl(Level) + Math.Abs(_OMin)) * _ColumnWidth

        YLevel = 0

        ' Splits the full control height evenly among the rows of this level; the side is then the
        ' smaller of that height and the column width, times _Factor. Example: height 300 with 3
        ' rows gives 100 per row; with a column width of 200, Col = 75 and the first box sits at y
        ' = CInt(12.5) = 12, x offset CInt(62.5) = 62 (banker's rounding).
        Height = Me.Height / Dr.Length
        If Height < _ColumnWidth Then
            Col = CSng(Height)
        Else
            Col = _ColumnWidth
        End If
        Col = Col * _Factor


        For Each RowElement In Dr
            'Définir les positions relatives pour tous les éléments
            Dim ColoredRectangle = New Rectangle(CInt(XLevel + (_ColumnWidth - Col) / 2),
                                              CInt(YLevel + (Height - Col) / 2),
                                              CInt(Col), CInt(Col))
            RowElement.Item("x") = ColoredRectangle.X
            RowElement.Item("y") = ColoredRectangle.Y
            RowElement.Item("w") = ColoredRectangle.Width
            RowElement.Item("h") = ColoredRectangle.Height

            YLevel += Height
        Next

    End Sub

    Private Sub PolyNavigator_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.Refresh()
    End Sub
    Private Sub PolyNavigator_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim Dr() As DataRow
        Dim D As System.Data.DataRow
        Dim Pol As String

        If _Dt Is Nothing Then
            Return
        End If
        ' Uses the full rectangles stored by the last paint, not the shrunk drawn ones. Rows whose
        ' x is still null fail every comparison and are never hit; when several rows match, only
        ' the first is used.
        Dr = _Dt.Select("x <= " + e.X.ToString + " AND x + w >= " + e.X.ToString + " AND y <= " + e.Y.ToString + " AND y + h >= " + e.Y.ToString)
        If Dr.Length > 0 Then
            _StopEvt = True
            Pol = ""
            Pol = Isnull(Dr(0).Item("POLYMORPHE_ID"), "")
            If Pol = "" Then
                ' With no polymorph on the row, falls back to the default one for the row's TYPE,
                ' with quotes doubled inside the literal.
                Pol = Pold.GetDataScalar("SELECT F.POLYMORPHE_DEFAUT FROM FLUX_TYPE F INNER JOIN POLYMORPHE3 P ON F.POLYMORPHE_DEFAUT = P.ID WHERE FLUX_TYPE = '" + Dr(0)("TYPE").ToString.Replace("'", "''") + "'", False, False, 30000)
            End If
            If Pol <> "" Then
                ' Opens the chosen polymorph filtered on the clicked record's ID.
                Pols.LoadPolymorphe(Pol, "ID = '" + Dr(0)("ID").ToString + "'", "", "ElNavigator", "")
                Pols.Refresh()
            End If
            _StopEvt = False
            Me.Refresh()
        End If

    End Sub
    Private Sub PolyNavigator_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim a As Single          ' l'abscisse de l'origine
        Dim b As Single          ' l'ordonnée de l'origine
        Dim r As Single          ' le rayon
        Dim IsMouseOnBataillon As Boolean ' Pour savoir si la souris est au dessus d'un bataillon


        Try

            ' Repainting on every move keeps the hover enlargement and the Message event in step
            ' with the pointer.
            _MouseX = e.X
            _MouseY = e.Y

            Me.Refresh()

        Catch

        End Try

    End Sub

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        _FormatCenter.Alignment = StringAlignment.Center

        ' Attached here rather than through Handles; the handler does nothing until LoadData has
        ' produced a table.
        AddHandler Me.Paint, AddressOf ElNavigator_Paint

    End Sub

    ''' <summary>
    ''' Places the boxes level by level, draws an arrow for each link, then each box in its flux
    ''' colour with TYPE and REF_INTERNE. The root has a thick border; the others are shrunk by
    ''' _DecalFocus unless the mouse is over them, and the box under the mouse is sent as Message.
    ''' </summary>
    Private Sub ElNavigator_Paint(sender As Object, e As PaintEventArgs)
        If _Dt Is Nothing Then Return
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        _FormatCenter.LineAlignment = StringAlignment.Center
        ' Equal-width columns over all levels; for example, a width of 800 with _OMin = -2 and
        ' _OMax = 1 gives 4 columns of 200.
        _ColumnWidth = CSng(Width / (_OMax - _OMin + 1))
        ' Positions are recomputed on every paint, which is how a resize, which only calls
        ' Refresh, relays the layout.
        For Level As Integer = _OMin To _OMax
            CalculatePosition(Level.ToString)
        Next
        Using Pn As New Pen(Color.DimGray, 2) With {.CustomEndCap = New AdjustableArrowCap(4, 4)}
            For Each L As DataRow In _DtLink.Rows
                Dim S() As DataRow = _Dt.Select("ID = '" & L("StartID").ToString & "' AND x IS NOT NULL")
                Dim E2() As DataRow = _Dt.Select("ID = '" & L("EndID").ToString & "' AND x IS NOT NULL")
                ' Arrow runs from the middle of the start box's right edge to the middle of the
                ' end box's left edge, using the unshrunk rectangles.
                If S.Length > 0 And E2.Length > 0 Then g.DrawLine(Pn, CSng(S(0)("x") + S(0)("w")), CSng(S(0)("y") + S(0)("h") / 2), CSng(E2(0)("x")), CSng(E2(0)("y") + E2(0)("h") / 2))
            Next
        End Using
        For Each Dr As DataRow In _Dt.Select("x IS NOT NULL")
            Dim R As New RectangleF(CSng(Dr("x")), CSng(Dr("y")), CSng(Dr("w")), CSng(Dr("h")))
            Dim IsRoot As Boolean = Dr("ID").ToString = _Id.ToString
            If R.Contains(_MouseX, _MouseY) Then
                RaiseEvent Message(Isnull(Dr("TYPE"), "").ToString & " " & Isnull(Dr("REF_INTERNE"), "").ToString)
            ElseIf Not IsRoot Then
                ' Negative inflation shrinks the box around its centre; a 75-wide box with
                ' _DecalFocus 0.9 loses 3.75 on each side and becomes 67.5 wide.
                R.Inflate(-R.Width * (1 - _DecalFocus) / 2, -R.Height * (1 - _DecalFocus) / 2)
            End If
            Using B As New SolidBrush(GetColor(Dr("COULEUR"), Color.LightSteelBlue))
                g.FillRectangle(B, R)
            End Using
            Using Pn As New Pen(Color.Black, If(IsRoot, 3, 1))
                g.DrawRectangle(Pn, R.X, R.Y, R.Width, R.Height)
            End Using
            g.DrawString(Isnull(Dr("TYPE"), "").ToString & vbCrLf & Isnull(Dr("REF_INTERNE"), "").ToString, Font, Brushes.Black, R, _FormatCenter)
        Next
    End Sub

    Public Sub LoadData(ByVal Id As Guid)

        _Id = Id
        _OMin = 0
        _OMax = 0
        ' The root row gets ORDRE 0 and empty COMMENTAIRE and POLYMORPHE_ID columns so its schema
        ' lines up with the rows imported later. If nothing comes back, _Dt stays Nothing and
        ' painting and clicks do nothing.
        _Dt = Pold.GetDataQuery("SELECT E.TYPE, E.ID, E.REF_INTERNE, CONVERT(NVarchar(255), '') COMMENTAIRE, FT.COULEUR, 0 ORDRE, CONVERT(NVarchar(255), '') POLYMORPHE_ID FROM ET_GLOBAL E INNER JOIN FLUX_TYPE FT ON E.TYPE = FT.FLUX_TYPE WHERE E.ID = '" + Id.ToString + "'", "", False, False, True, Nothing, 30000, False, False)
        If _Dt Is Nothing Then
            Exit Sub
        End If
        ' Layout columns start null and are filled only by CalculatePosition during paint.
        _Dt.Columns.Add("x", GetType(Single))
        _Dt.Columns.Add("y", GetType(Single))
        _Dt.Columns.Add("w", GetType(Single))
        _Dt.Columns.Add("h", GetType(Single))

        ' A fresh link table on each load discards links from any previously shown record.
        _DtLink = New DataTable
        _DtLink.Columns.Add("StartID", GetType(Guid))
        _DtLink.Columns.Add("EndID", GetType(Guid))

        LoadDataBefore(_Id, -1)
        LoadDataAfter(_Id, 1)
        Me.Refresh()


    End Sub
    Private Sub LoadDataBefore(ByVal Id As Guid, ByVal Ordre As Short)
        Dim Dt As DataTable
        Dim D As DataRow
        '************* Etoiles avant *****************
        Dt = Pold.GetDataQuery("SELECT * FROM ElNavigator_Avant WHERE STARTID = '" + Id.ToString + "'", "", False, False, True, Nothing, 30000, False, False)
        If Dt Is Nothing Then
            ' _OMin is only lowered when a query returns Nothing, becoming Ordre + 1 if that is
            ' smaller. Example: root ← A ← B places A at -1 and B at -2; the call for B at -3
            ' returns Nothing, so _OMin becomes -2.
            _OMin = IIf(_OMin < Ordre + 1, _OMin, Ordre + 1)
            Exit Sub
        End If
        Dt.Columns.Add("ORDRE", GetType(Short))
        For Each D In Dt.Rows
            D.Item("ORDRE") = Ordre
            ' Links are stored predecessor → current record, so arrows point toward the root; an
            ' existing pair is not added twice.
            If _DtLink.Select("StartId = '" + D.Item("ID").ToString + "' AND EndId = '" + Id.ToString + "'").Length = 0 Then
                _DtLink.Rows.Add(D.Item("ID"), Id)
            End If
            ' Recursion happens only for records not already in _Dt, which stops on cycles. A
            ' record reachable at two depths keeps the ORDRE of the first path that reached it.
            ' ImportRow copies only the columns whose names match _Dt's.
            If _Dt.Select("ID = '" + D.Item("ID").ToString + "'").Length = 0 Then
                _Dt.ImportRow(D)
                'Charger les étoiles avant de celui là
                LoadDataBefore(CType(D.Item("ID"), Guid), Ordre - 1)
            End If
        Next

    End Sub
    Private Sub LoadDataAfter(ByVal Id As Guid, ByVal Ordre As Short)
        Dim Dt As DataTable
        Dim D As DataRow

        Dt = Pold.GetDataQuery("SELECT * FROM ElNavigator_Après WHERE STARTID = '" + Id.ToString + "'", "", False, False, True, Nothing, 30000, False, False)
        If Dt Is Nothing Then
            ' Mirror of the predecessor case: _OMax becomes Ordre - 1 if that is larger, so the
            ' deepest successor level found is the last column.
            _OMax = IIf(_OMax > Ordre - 1, _OMax, Ordre - 1)
            Exit Sub
        End If
        Dt.Columns.Add("ORDRE", GetType(Short))
        For Each D In Dt.Rows
            D.Item("ORDRE") = Ordre
            ' Links run current record → successor, again without duplicates.
            If _DtLink.Select("StartId = '" + Id.ToString + "' AND EndId = '" + D.Item("ID").ToString + "'").Length = 0 Then
                _DtLink.Rows.Add(Id, D.Item("ID"))
            End If
            If _Dt.Select("ID = '" + D.Item("ID").ToString + "'").Length = 0 Then
                _Dt.ImportRow(D)
                'Charger les étoiles après de celui là
                LoadDataAfter(CType(D.Item("ID"), Guid), Ordre + 1)
            End If
        Next

    End Sub

    Private Sub PolyNavigator_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        If Not _Dt Is Nothing Then
            _Dt.Rows.Clear()
        End If
        If Not _DtLink Is Nothing Then
            _DtLink.Rows.Clear()
        End If
        _Dt = Nothing
        _DtLink = Nothing
    End Sub
    ''' <summary>
    ''' 0 before any load or when the root query returned nothing; otherwise it counts the root and
    ''' every linked record.
    ''' </summary>
    Public ReadOnly Property RowCount
        Get
            If _Dt Is Nothing Then
                Return 0
            Else
                Return _Dt.Rows.Count
            End If
        End Get
    End Property
End Class
