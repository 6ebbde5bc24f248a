' Edits, in a dialog, the XML element that describes the dropdown list of one grid field: the
' query or literal "LIST:" values, display options, hidden columns and a column map. The
' constructor copies the element's attributes into the controls. LoadMap and LoadList then fill
' the two grids P1 and P2 from the element and from the columns that the query returns. Editing or
' leaving the query box reloads those columns. Apply rewrites the element in place, or removes it
' when the query is empty, and the dialog result tells the caller which button closed it.
Imports System.ComponentModel
Imports Sequoia_PX_NET.GlobalFunctions
Imports SQPZFunctions.Appli


Public Class PolyQueryProperty

    ''' <summary>
    ''' Element edited in place and shared with the caller; Apply changes it directly instead of
    ''' returning a copy.
    ''' </summary>
    Public n As System.Xml.XmlElement
    ''' <summary>
    ''' Parent grid whose own columns become the choices of P2's FILS column.
    ''' </summary>
    Private ReadOnly _P As PolyGrid

    ''' <summary>
    ''' Nothing is loaded unless the global Pold exists, so the dialog then opens with designer
    ''' defaults.
    ''' </summary>
    Public Sub New(P As PolyGrid, list As Xml.XmlElement, Field As String)
        MyBase.New()
        InitializeComponent()

        If Pold IsNot Nothing Then
            _P = P
            Me.Text = "Liste déroulante du champ " & Field
            n = list
            If n IsNot Nothing Then
                Pqy.Text = n.GetAttribute("sql")
                Try
                    ' Attribute text such as "True" converts implicitly to Boolean; an empty value
                    ' gives False, and unconvertible text throws and is swallowed, leaving the
                    ' control's default.
                    ChLimit.Checked = If(n.GetAttribute("listonly") = "", False, n.GetAttribute("listonly"))
                Catch
                End Try
                Try
                    ChMultiple.Checked = If(n.GetAttribute("multiple") = "", False, n.GetAttribute("multiple"))
                Catch
                End Try
                Try
                    ChIndependantWindow.Checked = If(n.GetAttribute("independantwindow") = "", False, n.GetAttribute("independantwindow"))
                Catch
                End Try
                Try
                    ChSelectCell.Checked = If(n.GetAttribute("selectedcell") = "", False, n.GetAttribute("selectedcell"))
                Catch

                End Try
                Try
                    ' Cb has no items yet here, so the selection is set again once LoadList has
                    ' filled it.
                    Cb.SelectedItem = If(n.GetAttribute("fieldresult") = "", False, n.GetAttribute("fieldresult"))
                Catch
                End Try
                Try
                    NUDHeight.Value = If(n.GetAttribute("height") = "", 0, n.GetAttribute("height"))
                Catch
                End Try
                Try
                    TxtSearchField.Text = n.GetAttribute("searchfields")
                Catch
                End Try
                Try
                    ChRefresh.Checked = If(n.GetAttribute("refreshonopen") = "", False, n.GetAttribute("refreshonopen"))
                Catch
                End Try
                Try
                    TxtRowHeight.Text = If(IsNumeric(n.GetAttribute("rowheight")), n.GetAttribute("rowheight"), "")
                Catch
                End Try
                ' P1 only lists the query's columns, so users may not add or delete rows in it.
                P1.NotInsertedRow = True
                P1.NotDeletedRow = True
                ' LoadMap must run first, since it calls LoadData on P1 and P2 before LoadList
                ' clears P1's rows and sets P2's combo lists.
                LoadMap()
                LoadList(n.GetAttribute("hiddencolumns"))
                Try
                    Cb.SelectedItem = If(n.GetAttribute("fieldresult") = "", False, n.GetAttribute("fieldresult"))
                Catch
                End Try
            End If
        End If
    End Sub

    Private Sub LoadList(SelectedValues As String)
        ' Literal "LIST:" values have no columns to read, so the grids are left as LoadMap built
        ' them.
        If Pqy.Text.ToUpper.StartsWith("LIST:") = False Then
            ' The query is run after placeholder substitution against the current record, with a
            ' 30000 timeout; a null result leaves everything unchanged.
            Dim result As DataTable = Pold.GetDataQuery(ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, Pqy.Text, True, False, Nothing, Nothing, False, False, False, Nothing), "", True, False, False, Nothing, 30000, False, False)
            If result Is Nothing Then Exit Sub
            ' The current choice is kept so that it can be restored after the items are rebuilt,
            ' if the column still exists.
            Dim Old As String = Cb.SelectedItem
            Cb.Items.Clear()
            P1.CurrentDt.Clear()
            Dim ch As String = "LIST:"
            For Each Col As DataColumn In result.Columns
                ch += Col.ColumnName & ";"
                Cb.Items.Add(Col.ColumnName)
                P1.CurrentDt.Rows.Add({Col.ColumnName})
            Next
            Try
                Cb.SelectedItem = Old
            Catch
            End Try
            If ch.Length > 0 Then
                ' Drops the trailing separator, e.g. columns ID and NOM give "LIST:ID;NOM;" then
                ' "LIST:ID;NOM".
                ch = ch.Substring(0, ch.Length - 1)
            End If
            GlobalPolymorphe.LoadComboList(P2, "PERE", ch, True, False, 0, 0, "")

            ch = "LIST:"
            For Each Col As DataColumn In _P.CurrentDt.Columns
                ch += Col.ColumnName & ";"
            Next
            If ch.Length > 0 Then
                ch = ch.Substring(0, ch.Length - 1)
            End If
            GlobalPolymorphe.LoadComboList(P2, "FILS", ch, True, False, 0, 0, "")
            If SelectedValues <> "" Then
                ' Hidden columns are stored as one string separated by "¦" and are restored as
                ' P1's selection.
                P1.SelectedValues = SelectedValues.Split("¦")
            End If
            P1.Refresh()
            P2.Refresh()
        End If
    End Sub

    Private Sub LoadMap()
        Dim dt As New DataTable
        dt.Columns.Add("FIELD")
        ' Builds one FIELD row per non-empty entry of hiddencolumns.
        For Each F As String In n.GetAttribute("hiddencolumns").Split({"¦"c}, StringSplitOptions.RemoveEmptyEntries) : dt.Rows.Add(F) : Next
        P1.LoadData(App.Xelt("xVisibleField"), dt, False, False, False)
        dt = New DataTable
        dt.Columns.Add("PERE")
        dt.Columns.Add("FILS")
        ' The map string uses "¦" and "¶" as its two separators and is split into PERE/FILS rows.
        GlobalPolymorphe.LoadDatatableWithStringValue(dt, n.GetAttribute("map"), "¦", "¶")
        P2.LoadData(App.Xelt("xMap"), dt, False, True, True)
    End Sub

    Private Sub PolyQueryProperty_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F5 Then
            BtnTest_Click(BtnTest, New EventArgs())
        End If
    End Sub

    Private Sub BtnEdit_Click(sender As Object, e As EventArgs) Handles BtnEdit.Click
        ' Reloads the columns at once, because setting Text does not raise Validating.
        Pqy.Text = EditQuery(Pqy.Text, "Requête liée au champ ", True, False, Nothing, Nothing)
        Rtb_Validating(Pqy, Nothing)
    End Sub

    Private Sub BtnTest_Click(sender As Object, e As EventArgs) Handles BtnTest.Click
        If Pqy.Text.ToUpper.StartsWith("LIST:") Then
            PolyMessage("Votre Liste de valeur est correcte", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        Else
            ' Unlike LoadList, the test runs the raw text without placeholder substitution.
            If Pold.GetDataQuery(Pqy.Text, Nothing, True, True, False, Nothing, 30000, False, False) IsNot Nothing Then
                PolyMessage("Votre requête est correcte", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Else
                PolyMessage("Vous avez une erreur dans votre requête", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If
        End If
    End Sub

    Private Sub BtnAnnuler_Click(sender As Object, e As EventArgs) Handles BtnAnnuler.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    Private Sub BtnAppliquer_Click(sender As Object, e As EventArgs) Handles BtnAppliquer.Click
        If Pqy.Text = "" Then
            ' An empty query deletes the whole list definition, which needs the element to still
            ' have a parent.
            n.ParentNode.RemoveChild(n)
        Else
            ' Clears every attribute and child so that only the values written below remain.
            n.RemoveAll()
            n.SetAttribute("sql", Pqy.Text)
            n.SetAttribute("listonly", ChLimit.Checked.ToString)
            n.SetAttribute("multiple", ChMultiple.Checked.ToString)
            n.SetAttribute("independantwindow", ChIndependantWindow.Checked.ToString)
            n.SetAttribute("selectedcell", ChSelectCell.Checked.ToString)
            ' Width is always written as 0; this dialog has no control for it.
            n.SetAttribute("width", "0")
            n.SetAttribute("height", NUDHeight.Value.ToString)
            n.SetAttribute("fieldresult", Cb.SelectedItem)
            n.SetAttribute("hiddencolumns", GlobalPolymorphe.GetStringPolygridValue(P1, "¦", "¶", False))
            n.SetAttribute("map", GlobalPolymorphe.GetStringWithDatatable(P2.CurrentDt, "¦", "¶"))
            n.SetAttribute("searchfields", TxtSearchField.Text)
            n.SetAttribute("refreshonopen", ChRefresh.Checked.ToString)
            ' A non-numeric row height is stored as empty.
            n.SetAttribute("rowheight", If(IsNumeric(TxtRowHeight.Text), TxtRowHeight.Text, ""))
        End If
        ' Both branches report OK, so the caller must check whether the element still exists.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub BtnInitHidden_Click(sender As Object, e As EventArgs) Handles BtnInitHidden.Click
        ' Clearing the selection unhides every column.
        P1.SelectedZones.Clear()
        P1.Refresh()
    End Sub

    Private Sub Rtb_Validating(sender As Object, e As CancelEventArgs) Handles Pqy.Validating
        ' Passes no selection, so hidden columns chosen earlier are not restored by this reload.
        LoadList(Nothing)
    End Sub


End Class
