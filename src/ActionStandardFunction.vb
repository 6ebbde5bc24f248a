' Lets the user pick one of the methods whose names start with "SQ_" on
' GlobalFunctions.StdFunctions and fill in its arguments, storing the choice in PARAMETERS as the
' name without the prefix, "¥", and the serialized argument table. Choosing a function in
' PgFunctions uses reflection to rebuild the argument rows from that method's signature and shows
' the Help text of its StandardFunctionsAttribute. Edits in either grid go through SaveDr, which
' stays disabled until LoadData has restored the saved values.
Imports SQPZFunctions

Public Class ActionStandardFunction
    Private _Dr As DataRow 'data row to save
    Private DtParam As DataTable
    Private StopEvt As Boolean = True
    Public Sub LoadData(ByVal Dr As DataRow, ByVal P As PolyGrid)
        _Dr = Dr
        DtParam = Appli.TablesDefinition.GetActionStandard
        PgFunctions.IsComboBox = True
        PgParam.NotInsertedRow = True
        PgParam.NotDeletedRow = True

        ' Overloads share a name, so _L removes duplicates: two SQ_Sum overloads give a single
        ' "Sum" entry in the list.
        Dim Funcs() As System.Reflection.MethodInfo = GlobalFunctions.StdFunctions.GetType.GetMethods
        Dim _List As String = "LIST:"
        Dim _Name As String = ""
        Dim _L As New List(Of String)
        For Each m As System.Reflection.MemberInfo In Funcs
            _Name = m.Name
            If _Name.StartsWith("SQ_") Then
                _Name = m.Name.Substring(3)
                If _L.Contains(_Name) = False Then
                    _List &= _Name & "|"
                    _L.Add(_Name)
                End If
            End If
        Next
        GlobalPolymorphe.LoadComboList(Me.PgFunctions, Nothing, _List.Substring(0, _List.Length - 1), True, False, 0, 0, "")

        PgParam.LoadData(Appli.App.Xelt("xStandardsFunctions"), DtParam, False, True, True)

        ' Only a value that splits into exactly two parts is restored. An empty PARAMETERS splits
        ' into one empty element, so the combo and the grid keep their defaults.
        Dim _Values() = General.Isnull(Dr("PARAMETERS"), "").ToString.Split("¥")

        If _Values.Length = 2 Then
            PgFunctions.SelectedValue = _Values(0)
            GlobalPolymorphe.LoadDatatableWithStringValue(DtParam, _Values(1), "¦", "¶")
        End If
        StopEvt = False
        Try
            ' With nothing saved, _Values(0) is empty and the search is for "SQ_" alone. The Catch
            ' blanks the help when the method has no StandardFunctionsAttribute, because indexing
            ' (0) on an empty array fails.
            Dim Meth As System.Reflection.MethodInfo = Array.Find(GlobalFunctions.StdFunctions.GetType.GetMethods, Function(mi As System.Reflection.MethodInfo) mi.Name = "SQ_" & _Values(0))
            If Meth IsNot Nothing Then
                LblHelp.Text = Meth.GetCustomAttributes(GetType(StandardFunctionsAttribute), True)(0).Help
            End If
        Catch
            LblHelp.Text = ""
        End Try
    End Sub

    Private Sub PgFunctions_ValueValidate(P As PolyGrid, NewValue As Object) Handles PgFunctions.ValueValidate
        Try
            ' The combo holds names without the prefix, so it is added back for the lookup.
            ' Array.Find returns the first match, so among overloads the first one returned by
            ' GetMethods sets the argument rows.
            NewValue = "SQ_" + NewValue
            Dim Meth As System.Reflection.MethodInfo = Array.Find(GlobalFunctions.StdFunctions.GetType.GetMethods, Function(mi As System.Reflection.MethodInfo) mi.Name = CStr(NewValue))
            ' When no method matches, Meth is Nothing and this throws into the outer Catch, which
            ' leaves the old rows in place. SaveDr still runs afterwards.
            Dim Parameters As System.Reflection.ParameterInfo() = Meth.GetParameters

            Try
                LblHelp.Text = Meth.GetCustomAttributes(GetType(StandardFunctionsAttribute), True)(0).Help
            Catch
                LblHelp.Text = ""
            End Try

            ' Old argument rows are dropped. Each parameter becomes a row with its name in column
            ' 0 and its type in column 1, so System.Int32 is shown as "Int32".
            DtParam.Rows.Clear()

            For Each pa As System.Reflection.ParameterInfo In Parameters
                Dim Newrow As DataRow = DtParam.NewRow
                Newrow(0) = pa.Name
                Newrow(1) = pa.ParameterType.ToString.Replace("System.", "")
                DtParam.Rows.Add(Newrow)
            Next
            Me.PgParam.Refresh()
        Catch
        End Try
        SaveDr()
    End Sub

    Private Sub PgParam_ValueValidate(P As PolyGrid, NewValue As Object) Handles PgParam.ValueValidate
        SaveDr()
    End Sub

    Private Sub SaveDr()
        If Not StopEvt Then
            ' Nothing is written until a function is selected. A saved value looks like "Sum¥"
            ' followed by the serialized arguments.
            If Not IsDBNull(PgFunctions.SelectedValue) Then
                Dim _Value As String = PgFunctions.SelectedValue
                _Dr.Item("PARAMETERS") = _Value + "¥" + GlobalPolymorphe.GetStringWithDatatable(DtParam, "¦", "¶")
            End If

        End If
    End Sub

End Class
