' Handles edits made in a PolyGrid's in-place text box and opens views described by a
' configuration row. Txt_Validating has two modes. In design mode it writes the typed title or
' field into the current cell's XML and repaints. Otherwise it normalises the text, applies any
' dropdown selection, and passes the value to ValueValidate. LoadPolAndPolSec reads a row's
' PARAMETERS string into a parameter table and visibility tables, resolves the view id, and opens
' the view through Pols.LoadPolymorphe. BuildSysColor gives the current user their own SYS_COULEUR
' row before that view opens.
Imports System.ComponentModel
Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.General
Imports SQPZFunctions.Polymorphe
Imports SQPZFunctions.Appli

Partial Public Module GlobalPolymorphe
    ''' <summary>
    ''' The sender is the editing text box, and its parent is taken as the grid.
    ''' </summary>
    Friend Sub Txt_Validating(sender As Object, e As CancelEventArgs)
        Dim Gd As PolyGrid = sender.parent
        If Gd Is Nothing Then Exit Sub
        ' The owning view is flagged as modified before either branch runs, so a design edit also
        ' counts as a change.
        If Not Gd.Pol Is Nothing Then Gd.Pol.ModifyCreate = True
        If Gd.Create Then
            ' Row -1 is the header, so the text becomes the column title; any other row stores it
            ' as the field.
            If Gd.CurrentCell.Row = -1 Then
                Gd.CurrentCell.Xml.SetAttribute("title", Gd.Txt.Text)
            Else
                Gd.CurrentCell.Xml.SetAttribute("field", Gd.Txt.Text)
                ' Text is treated as a plain field only when it neither starts with "{" nor ends
                ' with "}". A plain field is made read-only, and the default read-only font is
                ' added only when no font-family is set, so existing styling is kept.
                If Not Gd.Txt.Text.StartsWith("{") And Not Gd.Txt.Text.EndsWith("}") Then
                    Gd.CurrentCell.Xml.SetAttribute("readonly", "true")
                    If Gd.CurrentCell.Xml.GetAttribute("font-family") = "" Then
                        Gd.CurrentCell.Xml.SetAttribute("font-family", DefaultFontReadOnlyCell.FontFamily.Name)
                        Gd.CurrentCell.Xml.SetAttribute("font-size", DefaultFontReadOnlyCell.Size.ToString)
                    End If
                Else
                    ' The braces are stripped, so "{CLIENT}" becomes "CLIENT". That name is looked
                    ' up as a cell model against the view's main table, which is Nothing when
                    ' there is no view.
                    Dim f As String = PolymorpheFunctions.GetXmlColumnCellModel(Gd.Txt.Text.Replace("{", "").Replace("}", ""), Gd.Pol?.TableMain)
                    If f <> "" Then
                        Dim Xd As New XmlDocument
                        Xd.LoadXml(f)
                        ' The cell's attributes are replaced by copies of the model root's
                        ' attributes. They are created through the cell's own OwnerDocument
                        ' because an attribute from Xd cannot be appended to a node of another
                        ' document.
                        Gd.CurrentCell.Xml.Attributes.RemoveAll()
                        For Each Attr As XmlAttribute In Xd.FirstChild.Attributes
                            Dim NewAttr As XmlAttribute = Gd.CurrentCell.Xml.OwnerDocument.CreateAttribute(Attr.Name)
                            NewAttr.Value = Attr.Value
                            Gd.CurrentCell.Xml.Attributes.Append(NewAttr)
                        Next
                    Else
                        ' When no model is found, PrototypeField fills the cell XML instead.
                        PrototypeField(Gd, Gd.CurrentCell.Xml)
                    End If
                End If
            End If
            ' The design branch repaints, destroys the editor and returns, so none of the
            ' data-mode steps below run in design mode.
            PolyGridInitPaint(Gd)
            Gd.Refresh()
            DestroyTxt(Gd)
            Exit Sub
        Else
            If Gd.CurrentDt IsNot Nothing And Gd.CurrentCell IsNot Nothing And
                    Not Pold Is Nothing Then

                If Gd.CurrentDt.Columns.Contains(Gd.CurrentCell.FieldNameWithoutAccodance) Then
                    If PolyData.DataColumnIsNumeric(Gd.CurrentDt.Columns.Item(Gd.CurrentCell.FieldNameWithoutAccodance)) Then
                        ' In numeric columns the decimal comma becomes a dot and line breaks and
                        ' tabs are removed, so "12,5" plus a newline becomes "12.5".
                        sender.Text = sender.Text.Replace(",", ".").Replace(ControlChars.NewLine, "").Replace(ControlChars.Lf, "").Replace(ControlChars.Tab, "").Replace(ControlChars.Cr, "")
                    End If
                End If
            End If
            ' The dropdown is Pcb, or Pcl when Pcb is Nothing. A Pcl (independent window, a PolyList)
            ' validates on its own, so only a PolyCombo is used here.
            Dim Pc As Object = Gd.Pcb
            If Pc Is Nothing Then Pc = Gd.Pcl
            Dim Pcb As PolyCombo = TryCast(Pc, PolyCombo)
            If Not Pcb Is Nothing Then
                ' When the list is empty and has listonly="true", validation stops and the typed
                ' value is not written. Otherwise the typed text goes on to validation.
                If Pcb.Pg.Bs.Count = 0 Then
                    If Pcb.List.GetAttribute("listonly").ToLower = "true" Then Exit Sub
                Else
                    If Pcb.MultiSelect Then

                        ' With one selected row, a non-grid control, or an empty map attribute,
                        ' the combo's combined Result replaces the text.
                        If Pcb.Pg.SelectedRows.Count = 1 Or Not Gd.IsGrid Or Gd.Pcb?.List?.GetAttribute("map") = "" Then
                            Gd.Txt.Text = Pcb.Result
                        Else
                            Try

                                ' Each selected row produces a new row that copies only the
                                ' current field's value. The row is added to the grid's table and
                                ' saved at once, and then the view reloads with its current Where.
                                ' Whether this succeeds or fails, the method exits, so
                                ' ValueValidate is not called.
                                For Each R As DataRow In Pcb.Pg.SelectedRows
                                    Dim Dr As DataRow = GetNewDatarow(Gd, Nothing)
                                    Dr.Item(Gd.CurrentCell.FieldNameWithoutAccodance) = R.Item(Gd.CurrentCell.FieldNameWithoutAccodance)
                                    Gd.CurrentDt.Rows.Add(Dr)
                                    Pold.SaveDataRow(Dr, True, "")
                                Next
                                DestroyTxt(Gd)
                                If Gd.Pol IsNot Nothing Then Gd.Pol.LoadData(Gd.Pol.Where, False, Nothing)

                            Catch ex As Exception
                                PolyMessage(App.Traduction("La configuration MultiSelect de votre liste déroulante n'est pas correct."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            End Try
                            Exit Sub
                        End If
                    Else
                        ' In single-select mode, holding Ctrl keeps the typed text instead of the
                        ' dropdown Result.
                        If Not My.Computer.Keyboard.CtrlKeyDown Then Gd.Txt.Text = Gd.Pcb.Result
                    End If
                End If

            End If

            If Gd.GED Then _GED.Pg_GedRename(Gd.Txt.Text.ToString)

            ' When a grid shows its view filter and the cell's Top is 0, the value is not
            ' validated.
            If Not (Gd.IsGrid And Gd.ViewFilter And Gd.CurrentCell.Top = 0) And Gd.Txt IsNot Nothing Then
                ValueValidate(Gd, Gd.Txt.Text.ToString)
            End If

            ' After validation, CR and LF are stripped from non-empty text in non-string columns.
            If Gd.CurrentDt IsNot Nothing And Gd.Txt IsNot Nothing Then
                If Gd.CurrentDt.Columns.Contains(Gd.CurrentCell.FieldNameWithoutAccodance) Then
                    If Gd.CurrentDt.Columns.Item(Gd.CurrentCell.FieldNameWithoutAccodance).DataType.ToString <> "System.String" _
                   And Gd.Txt.Text <> "" Then Gd.Txt.Text = Gd.Txt.Text.Replace(ControlChars.Cr, "").Replace(ControlChars.Lf, "").Replace(ControlChars.NewLine, "")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Dr(0) gives the view kind. Link is a list of entries separated by "¥", and the part of each
    ''' entry before "¶" is a column name, so "CLIENTID¶X¥SITE¶Y" checks CLIENTID and SITE.
    ''' </summary>
    Public Sub LoadPolAndPolSec(Dr As DataRow, Title As String, Link As String, Optional ByVal ColorTab As System.Drawing.Color = Nothing)

        ' A secondary view is loaded only when the current grid has a live current row and every
        ' linked column exists there with a non-empty value. Any other case exits before the
        ' status line is cleared.
        If Dr(0).ToString.ToLower = "polymorphe secondaire" Then
            If Not Pols.CurrentPolyGrid Is Nothing Then
                If Pols.CurrentPolyGrid.CurrentDr Is Nothing OrElse Pols.CurrentPolyGrid.CurrentDr.RowState = DataRowState.Deleted OrElse Pols.CurrentPolyGrid.CurrentDr.RowState = DataRowState.Detached Then
                    Exit Sub
                Else
                    Dim Gd As PolyGrid = Pols.CurrentPolyGrid
                    For Each Links In Link.Split({"¥"}, StringSplitOptions.RemoveEmptyEntries)
                        If Gd.CurrentDt.Columns.Contains(Links.Split("¶")(0)) Then
                            Dim mValue As Object = Gd.CurrentDr(Links.Split("¶")(0))
                            If mValue.GetType Is GetType(System.DBNull) Then mValue = ""
                            If Isnull(mValue.ToString, "") = "" Then Exit Sub
                        Else
                            Exit Sub
                        End If
                    Next
                End If
            Else
                Exit Sub
            End If
        End If

        ' PARAMETERS holds sections separated by "¥", and each section is loaded with "¦" and "¶"
        ' as separators.
        If Isnull(Dr("PARAMETERS"), "") <> "" Then

            Dim tbvis As DataTable = TablesDefinition.GetPolymorpheParams
            Dim tbMenuVis As DataTable = TablesDefinition.GetMenuVisibility
            Dim tbMenuVisIns As DataTable = TablesDefinition.GetMenuVisibility
            Dim tbMenuVisDel As DataTable = TablesDefinition.GetMenuVisibility
            Dim tbMenuVisExp As DataTable = TablesDefinition.GetMenuVisibility

            Dim PRM() As String = Dr("PARAMETERS").ToString.Split("¥")

            LoadDatatableWithStringValue(tbvis, PRM(0), "¦", "¶")

            ' Section 0 holds the view parameters. For a secondary view, section 1 holds its links, so
            ' the visibility sections start at index 2 instead of 1.
            If Dr(0).ToString.ToLower <> "polymorphe secondaire" Then
                If PRM.Length > 1 Then LoadDatatableWithStringValue(tbMenuVis, PRM(1), "¦", "¶")
                If PRM.Length > 2 Then LoadDatatableWithStringValue(tbMenuVisIns, PRM(2), "¦", "¶")
                If PRM.Length > 3 Then LoadDatatableWithStringValue(tbMenuVisDel, PRM(3), "¦", "¶")
                If PRM.Length > 4 Then LoadDatatableWithStringValue(tbMenuVisExp, PRM(4), "¦", "¶")
            Else
                If PRM.Length > 2 Then LoadDatatableWithStringValue(tbMenuVis, PRM(2), "¦", "¶")
                If PRM.Length > 3 Then LoadDatatableWithStringValue(tbMenuVisIns, PRM(3), "¦", "¶")
                If PRM.Length > 4 Then LoadDatatableWithStringValue(tbMenuVisDel, PRM(4), "¦", "¶")
                If PRM.Length > 5 Then LoadDatatableWithStringValue(tbMenuVisExp, PRM(5), "¦", "¶")

            End If

            If tbvis.Rows.Count >= 1 Then
                Dim POLYMORPHEID As String = Isnull(tbvis.Rows(0)("POLYMORPHEID"), "")
                ' Placeholders are resolved against the current view and row. IIF and CASE WHEN
                ' expressions get a SELECT prefix, and any SELECT runs as a scalar query with a
                ' 30000 timeout.
                POLYMORPHEID = ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, POLYMORPHEID, False, False, Nothing, Nothing, False, False, False, Nothing)
                If POLYMORPHEID.ToUpper.StartsWith("IIF") Or POLYMORPHEID.ToUpper.StartsWith("CASE WHEN ") Then POLYMORPHEID = "SELECT " & POLYMORPHEID
                If POLYMORPHEID.ToUpper.StartsWith("SELECT ") Then
                    POLYMORPHEID = Pold.GetDataScalar(POLYMORPHEID, False, False, 30000)
                End If

                Dim Filter As String = Isnull(tbvis.Rows(0)("FILTER"), "")
                Dim DynamicFilter As String = Isnull(tbvis.Rows(0)("DYNAMICFILTER"), "")
                ' A flag that is true in the parameters stays true. A false flag can still be
                ' turned on by its visibility table.
                Dim ActionVisiblity As Boolean = Isnull(tbvis.Rows(0)("READONLY"), False)
                Dim InsertForbidden As Boolean = Isnull(tbvis.Rows(0)("INSERTFORBIDDEN"), False)
                Dim DeleteForbidden As Boolean = Isnull(tbvis.Rows(0)("DELETEFORBIDDEN"), False)
                Dim ExportForbidden As Boolean = Isnull(tbvis.Rows(0)("EXPORTFORBIDDEN"), False)
                ' FILTERHIDDEN is inverted here, so a hidden filter means the advanced filter is
                ' not shown.
                Dim ViewAdvanceFilter As Boolean = Not Isnull(tbvis.Rows(0)("FILTERHIDDEN"), False)
                Dim ViewBarTotal As Boolean = Isnull(tbvis.Rows(0)("VIEWTOTALBAR"), False)
                Dim SecondPanelVisible As Boolean = Isnull(tbvis.Rows(0)("SECONDPANEL"), False)
                Dim No3D As Boolean = Isnull(tbvis.Rows(0)("NO3D"), False)
                Dim RefreshFrequency As Short = Isnull(tbvis.Rows(0)("REFRESH_FREQUENCY"), 0)

                If ActionVisiblity = False Then ActionVisiblity = App.GetActionVisibility(tbMenuVis)
                If InsertForbidden = False Then InsertForbidden = App.GetActionVisibility(tbMenuVisIns)
                If DeleteForbidden = False Then DeleteForbidden = App.GetActionVisibility(tbMenuVisDel)
                If ExportForbidden = False Then ExportForbidden = App.GetActionVisibility(tbMenuVisExp)

                ' This reads the calling view before the new one loads, so a linked view opened
                ' from a read-only view also has its actions hidden.
                If Pols.CurrentPol IsNot Nothing And Link <> "" Then
                    If Pols.CurrentPol.IsReadOnly = True Then ActionVisiblity = True
                End If

                Dim NotCascadeLock As Boolean = Isnull(tbvis.Rows(0)("NOTCASCADELOCK"), False)
                Dim ArboLevel As Short = Isnull(tbvis.Rows(0)("ARBO_LEVEL"), -1)

                ' The user's colour row is seeded before the SYS_COULEUR view opens.
                If POLYMORPHEID = "SYS_COULEUR" Then BuildSysColor()

                ' With an empty id nothing loads, but the settings below still act on whatever
                ' Pols.CurrentPolyGrid and CurrentPol hold.
                If POLYMORPHEID <> "" Then Pols.LoadPolymorphe(POLYMORPHEID, Filter, Link, Title, DynamicFilter, ActionVisiblity, InsertForbidden, DeleteForbidden, ViewAdvanceFilter, ViewBarTotal, SecondPanelVisible, NotCascadeLock, No3D, ExportForbidden, ColorTab)
                If ArboLevel > 0 Then InitArboLevel(Pols.CurrentPolyGrid, ArboLevel)

                If Not Pols.CurrentPol Is Nothing Then
                    ' These settings go to Pols.CurrentPol as it stands after the load.
                    Pols.CurrentPol.RefreshFrequency = RefreshFrequency
                    Pols.CurrentPol.InsertWithoutOrder = Isnull(tbvis.Rows(0)("INSERT_WITHOUT_ORDER"), False)
                    Pols.CurrentPol.TestControlVisibilityAll(Pols.CurrentPol)
                End If

            End If
        End If

        ' The status line is cleared on every path except the early exits in the secondary-view
        ' check.
        PolyStatusInfos("", Nothing)
    End Sub
    Private Sub BuildSysColor()
        ' Reads the rows that belong to the connected database user.
        Dim Dt As DataTable = Pold.GetDataQuery("SELECT * FROM SYS_COULEUR WHERE UTILISATEUR = USER", "", False, False, False, Nothing, 30000, False, False)
        If Not Dt Is Nothing Then
            ' Only when the user has no row, a column list is built from every column except ID
            ' and UTILISATEUR, and its trailing comma is cut. The 'dbo' row is then copied with a
            ' new id and USER as owner; if 'dbo' has no row, nothing is inserted.
            If Dt.Rows.Count = 0 Then
                Dim Sql As String = ""
                For Each col As DataColumn In Dt.Columns
                    Select Case col.ColumnName.ToUpper
                        Case "ID", "UTILISATEUR"
                        Case Else
                            Sql &= col.ColumnName & ","
                    End Select
                Next
                Pold.ExecuteQuery("INSERT SYS_COULEUR(ID, UTILISATEUR, " & Sql.Substring(0, Sql.Length - 1) & ") " &
                                  "SELECT NEWID(), USER, " & Sql.Substring(0, Sql.Length - 1) & " " &
                                  "FROM SYS_COULEUR WHERE UTILISATEUR = 'dbo'", False, 0)
            End If
        End If
    End Sub
End Module
