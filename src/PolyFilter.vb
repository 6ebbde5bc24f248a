' Lets the user build a filter on one data column in a dialog, and leaves the result in the public
' Dt table for the caller to read after an OK result. LoadDataFilter prepares a COMPLEX_FILTER
' table of conditions whose choices depend on the column type. LoadDataDedoubl prepares a
' SPLIT_FILTER table of values read from a BindingSource field. One loader must run first, because
' the color buttons rebuild Dt from the _Bs and _FieldName it stores.
Imports SQPZFunctions.Appli
Imports SQPZFunctions.General

Public Class PolyFilter

    ''' <summary>
    ''' Each list uses the "LIST:" prefix with items separated by semicolons; text, numbers and
    ''' dates each get their own set of conditions.
    ''' </summary>
    Private ListString As String = "LIST:Egal à;Commence par;Ne commence pas par;Finit par;Ne finit pas par;Supérieur à;Supérieur ou égal à;Inférieur à;Inférieur ou égal à;Contient;Ne contient pas;Est nul;N'est pas nul"
    Private ListNum As String = "LIST:Egal à;Supérieur à;Supérieur ou égal à;Inférieur à;Inférieur ou égal à;Est nul;N'est pas nul"
    Private ListDate As String = "LIST:Egal au;Supérieur au;Supérieur ou égal au;Inférieur au;Inférieur ou égal au;Aujourd'hui;Cette semaine;La semaine dernière;La semaine prochaine;Ce mois-ci;Le mois dernier;Le mois prochain;Cette année;L'année dernière;Est nul;N'est pas nul"
    '   Dt est Nothing si pas de filtre complexe
    Public Dt As DataTable
    Private _Bs As BindingSource
    ' Nom du champ à filtrer si filtre par dédoublement de synthèse
    Public _FieldName As String
    ''' <summary>
    ''' Both color buttons share this flag; it is true while Dt holds color values rather than field
    ''' values.
    ''' </summary>
    Public IsBackOrFore As Boolean = False

    Sub New()
        InitializeComponent()
    End Sub

    Public Sub LoadDataFilter(ByVal Dc As DataColumn, ByVal Dtf As DataTable)
        'On doit ajouter les filtres avancés à la table passée en argument qui ne sont pas a priori dans la table
        '   Récupération des filtres complexe (provenant du RC)
        '   Ici on crée la table avec toutes les colonnes indépendamment de ce qui sera utilisé dans les synthèses : Les informations
        '   utilisées seront connues en fonction du type de la synthèse
        If Dtf Is Nothing Then
            Dt = TablesDefinition.GetComplexFilter()
        ElseIf Dtf.TableName = "COMPLEX_FILTER" Then
            Dt = Dtf
        Else
            Dt = TablesDefinition.GetComplexFilter()
        End If
        Dt.TableName = "COMPLEX_FILTER"
        Pg.LoadData(App.Xelt("xFilter"), Dt, False, True, True)
        LoadComboList(Pg, "ANDOR", "LIST:ET;OU", True, False, 0, 0, "")
        BtnPeriod.Visible = False
        ' A type matched by no case, such as Boolean, gets no CONDITION list at all.
        Select Case Dc.DataType.ToString
            Case "System.String"
                LoadComboList(Pg, "CONDITION", ListString, True, False, 0, 0, "")
            Case "System.Int16", "System.UInt16", "System.Byte", "System.SByte", "System.Int32", "System.UInt32", "System.Int64", "System.UInt64", "System.Single", "System.Double", "System.Decimal"
                LoadComboList(Pg, "CONDITION", ListNum, True, False, 0, 0, "")
            Case "System.DateTime"
                BtnPeriod.Visible = True
                LoadComboList(Pg, "CONDITION", ListDate, True, False, 0, 0, "")
        End Select
    End Sub

    Public Sub LoadDataDedoubl(ByVal Bs As BindingSource, ByVal FieldName As String, ByVal Dtf As DataTable, ByVal IsColorCell As Boolean)
        Pg.NotDeletedRow = True ' On interdit la suppression des filtre de dédoublement de synthèes
        Pg.NotInsertedRow = True
        _Bs = Bs
        _FieldName = FieldName

        If Dtf Is Nothing Then
            Dt = GetDedoubleValue(Bs, FieldName)
        ElseIf Dtf.TableName = "SPLIT_FILTER" Then
            Dt = Dtf
        Else
            Dt = GetDedoubleValue(Bs, FieldName)
        End If

        If Dt Is Nothing Then Exit Sub
        Dt.TableName = "SPLIT_FILTER"
        BtnPeriod.Visible = False

        ' Les filtre par co uleur existent ?
        Try
            ' If DataSource is not a DataTable, this line throws, and the empty Catch leaves both
            ' color buttons as they were.
            BtnFilterBackColor.Visible = CType(Bs.DataSource, DataTable).Columns.Contains("__BackColor__" & FieldName)
            BtnFilterForeColor.Visible = CType(Bs.DataSource, DataTable).Columns.Contains("__foreColor__" & FieldName)
        Catch
        End Try

        Pg.LoadData(GetXmlElementFromXElement(If(IsColorCell, App.Xelt("xDedoublSelectColor"), App.Xelt("xDedoublSelect"))), Dt, True, True, False)
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub BtnPeriod_Click(sender As Object, e As EventArgs) Handles BtnPeriod.Click
        Dim Pl As New PolyCal3 With {.TopMost = True}
        Dim R As DataRow
        ' The calendar starts on today and accepts dates from fifty years back to twenty years
        ' ahead.
        Pl.LoadData("Filtre par période", Date.Today, Date.Today, Date.Today.AddYears(-50), Date.Today.AddYears(20), True, False)
        If (Pl.ShowDialog() = DialogResult.OK) Then
            If Dt Is Nothing Then Dt = TablesDefinition.GetComplexFilter()
            ' Earlier conditions are dropped so the two period rows form the whole filter.
            Dt.Rows.Clear()
            R = Dt.NewRow
            R(0) = "Et"
            R(1) = "Supérieur ou égal au"
            R(2) = Pl.FirstSelectedDate
            Dt.Rows.Add(R)
            R = Dt.NewRow
            R(0) = "Et"
            R(1) = "Inférieur au"
            ' Adding a day covers the whole last day with an exclusive bound: choosing 1 to 31
            ' March gives "on or after 1 March" and "before 1 April".
            R(2) = Pl.LastSelectedDate.AddDays(1)
            Dt.Rows.Add(R)
            BtnApply_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub BtnFilterBackColor_Click(sender As Object, e As EventArgs) Handles BtnFilterForeColor.Click, BtnFilterBackColor.Click
        ' A first click on either button shows color values; the next click on either returns to
        ' plain field values.
        IsBackOrFore = Not IsBackOrFore
        If IsBackOrFore Then
            ' The color column name is a prefix plus the field name, and Namespace records which
            ' prefix was used.
            Dt = GetDedoubleValue(_Bs, If(sender Is BtnFilterBackColor, "__BackColor__", "__ForeColor__") & _FieldName)
            Dt.Namespace = If(sender Is BtnFilterBackColor, "__BackColor__", "__ForeColor__")
        Else
            Dt = GetDedoubleValue(_Bs, _FieldName)
            Dt.TableName = ""
        End If
        If Dt Is Nothing Then Exit Sub
        Dt.TableName = "SPLIT_FILTER"
        Pg.LoadData(GetXmlElementFromXElement(App.Xelt("xDedoublSelect")), Dt, True, True, False)
    End Sub

End Class
