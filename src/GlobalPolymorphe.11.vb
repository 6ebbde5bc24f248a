' Removes a PolyGrid's inline edit textbox and turns its typed text into either a row filter or a
' combobox lookup. On key release, text typed in the top row of a grid showing filters is stored
' per field in CurrentFilter by AddFilterElement. GetFilter then rebuilds the whole expression
' from every stored entry plus the ArboViewFilter values and hands it to SetFilter. String,
' boolean, numeric and date columns each get their own clause syntax, and numbers go through
' FormatNumericFilterValue so the expression always uses an invariant-culture decimal point.
Partial Public Module GlobalPolymorphe
    Public Sub DestroyTxt(ByVal P As PolyGrid)
        If P IsNot Nothing Then
            If P.Txt IsNot Nothing Then
                ' The handlers are detached before Dispose so the module's event code no longer
                ' runs for a disposed box.
                RemoveHandler P.Txt.TextChanged, AddressOf Txt_TextChanged
                RemoveHandler P.Txt.KeyDown, AddressOf Txt_KeyDown
                RemoveHandler P.Txt.KeyUp, AddressOf Txt_KeyUp
                RemoveHandler P.Txt.Validating, AddressOf Txt_Validating
                P.Txt.Dispose()
                ' Once Txt is Nothing, a repeated DestroyTxt call skips this whole block.
                P.Txt = Nothing
                If Not P.Pcb Is Nothing Then P.Pcb.Hide()

                ' Focus goes back to the grid so keyboard input keeps reaching it after the edit
                ' box is gone.
                P.Focus()
                P.Refresh()
                If Pols?.TactileKeyboard Then KillTactileKeyBoard()
            End If
        End If
    End Sub
    Private Sub Txt_KeyUp(sender As Object, e As KeyEventArgs)
        If sender IsNot Nothing Then
            ' The sender's Parent is read late-bound and assumed to be the owning grid.
            Dim P As PolyGrid = sender.parent
            If e IsNot Nothing Then

                ' Navigation and confirm keys are ignored here, so moving or validating does not
                ' re-filter or reopen the combobox.
                If Not (e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Enter) Then

                    ' A top row of zero marks the filter row when ViewFilter is on. Plain And
                    ' evaluates every operand, so CurrentCell must exist even for non-grid
                    ' controls.
                    If P.IsGrid And P.CurrentCell.Top = 0 And P.ViewFilter Then
                        AddFilterElement(P, P.CurrentCell.DisplayWithoutAccodance, P.Txt.Text)
                        SetFilter(P, GetFilter(P))
                    Else
                        If Not P.Txt Is Nothing Then
                            ViewPolyCombobox(P, P.Txt.Text, False)
                        End If

                    End If

                End If

            End If
        End If
    End Sub
    Public Sub AddFilterElement(P As PolyGrid, ByVal Field As String, ByVal Filter As String)
        ' Empty text drops the field's condition, other text replaces it, and a field not yet
        ' present is added.
        If P.CurrentFilter.Contains(Field) Then
            If Filter = "" Then
                P.CurrentFilter.Remove(Field)
            Else
                P.CurrentFilter(Field) = Filter
            End If
        Else
            P.CurrentFilter.Add(Field, Filter)
        End If

    End Sub
    Public Function GetFilter(P As PolyGrid) As String
        GetFilter = ""
        Dim Fieldz As String
        Dim Value As Object
        Dim DataType As String
        For x As Integer = 0 To P.CurrentFilter.Count - 1
            Fieldz = P.CurrentFilter.GetKey(x)
            ' Each filtered field must exist as a column of CurrentDt, or this lookup fails.
            DataType = P.CurrentDt.Columns.Item(Fieldz).DataType.ToString
            Value = P.CurrentFilter.Values(x)
            If Not Value Is Nothing And Not IsDBNull(Value) Then
                ' A DataTable value holds a complex condition built by GetComplexFilter instead of
                ' typed text.
                If Value.GetType Is GetType(DataTable) Then
                    GetFilter += GetComplexFilter(Fieldz, DataType, Value) + " AND "
                ElseIf CStr(Value) <> "" Then
                    Select Case DataType
                        Case "System.String"
                            ' Star wildcards become LIKE wildcards, so "ab*c" is sent on as
                            ' "ab%c".
                            Value = Value.Replace("*", "%")
                            GetFilter += "(" + GetStringFilter(Value, Fieldz, P.CurrentDt.Columns.Item(Fieldz).DataType) + ") AND "
                        Case "System.Boolean"
                            ' "1" matches true, "empty" matches null only, "0" matches false or
                            ' null, and "0only" matches false only. Any other text adds nothing.
                            If Value = "1" Then
                                GetFilter += "[" + Fieldz + "] = 1 AND "
                            ElseIf Value = "empty" Then
                                GetFilter += "[" + Fieldz + "] IS NULL AND "
                            ElseIf Value = "0" Then
                                GetFilter += "ISNULL([" + Fieldz + "],0) = 0 AND "
                            ElseIf Value = "0only" Then
                                GetFilter += "[" + Fieldz + "] = 0 AND "
                            End If
                        Case "System.Decimal", "System.Int32", "System.Int64", "System.Int16", "System.Double", "System.Single", "System.Byte"
                            Dim NumText As String = CStr(Value).Trim
                            Dim NumOperateur As String = "="
                            ' Two-character operators are tested first so "<=5" is not read as "<"
                            ' followed by "=5". For example, ">= 3,5" under a comma-decimal
                            ' culture yields "[Qty]>=3.5".
                            For Each Op As String In {"<=", ">=", "<>", "<", ">", "="}
                                If NumText.StartsWith(Op) Then
                                    NumOperateur = Op
                                    NumText = NumText.Substring(Op.Length).Trim
                                    Exit For
                                End If
                            Next
                            Dim NumValue As String = FormatNumericFilterValue(NumText)
                            ' Text that does not parse as a number adds no clause.
                            If NumValue IsNot Nothing Then
                                GetFilter += "[" + Fieldz + "]" + NumOperateur + NumValue + " AND "
                            End If
                        Case "System.DateTime"
                            Dim DTM As DateTime
                            Try
                                ' Operator signs and quotes are stripped before parsing. If the
                                ' date does not parse, the exception is swallowed and this field
                                ' adds nothing.
                                DTM = SQPZFunctions.General.GetValidSequoiaDate(Value.ToString.Replace("<", "").Replace(">", "").Replace("'", "").Replace("=", ""), Nothing, Nothing).Value
                                Dim Operateur As String
                                If Value.StartsWith("<=") Then
                                    Operateur = "<='"
                                ElseIf Value.StartsWith(">=") Then
                                    Operateur = ">='"
                                ElseIf Value.StartsWith("<") Then
                                    Operateur = "<'"
                                ElseIf Value.StartsWith(">") Then
                                    Operateur = ">'"
                                Else
                                    Operateur = "='"
                                End If
                                If Operateur = "='" Then
                                    ' A time of midnight means a whole day, so an "=" on day D
                                    ' becomes the range from D inclusive to D+1 exclusive.
                                    If DTM.ToLongTimeString = "00:00:00" Then
                                        GetFilter += "[" + Fieldz + "] >= '" + DTM.ToShortDateString + "' AND [" + Fieldz + "] < '" + DTM.AddDays(1).ToShortDateString + "' AND "
                                    Else
                                        ' A whole hour such as 14:00 becomes the range from 14:00
                                        ' to 15:00. Midnight was already handled above.
                                        If DTM.Hour > 0 And DTM.Minute = 0 Then
                                            GetFilter += "[" + Fieldz + "] >= '" + DTM.ToShortDateString + " " + DTM.ToString("HH") + ":00:00' AND [" + Fieldz + "] < '" + DTM.AddHours(1).ToShortDateString + " " + DTM.AddHours(1).ToString("HH") + ":00:00' AND "
                                        Else
                                            ' Any other time compares exactly to the minute in
                                            ' dd/MM/yy HH:mm form.
                                            GetFilter += "[" + Fieldz + "] " + Operateur + DTM.ToString("dd/MM/yy HH:mm") + "' AND "
                                        End If
                                    End If
                                Else
                                    GetFilter += "[" + Fieldz + "] " + Operateur + DTM.ToString("dd/MM/yy HH:mm") + "' AND "
                                End If
                            Catch ex As Exception
                            End Try
                    End Select
                End If
            End If
        Next
        ' ArboViewFilter values are already complete clauses and are appended verbatim.
        If Not P.ArboViewFilter Is Nothing Then
            For x As Integer = 0 To P.ArboViewFilter.Count - 1
                GetFilter += P.ArboViewFilter.Values(x) + " AND "
            Next
        End If



        ' This removes the trailing " AND " (five characters). With no clauses the result stays
        ' empty.
        If GetFilter.Length > 0 Then GetFilter = GetFilter.Substring(0, GetFilter.Length - 5)

    End Function
    Friend Function GetStringFilter(Filter As String, Field As String, DataType As Type) As String
        If Filter = "" Then Return ""
        ' For a numeric column, the text must parse as a number and gives an exact equality.
        ' Otherwise the result is empty.
        If {GetType(Decimal), GetType(Int32), GetType(Int16), GetType(Int64), GetType(Double), GetType(Single), GetType(Byte)}.Contains(DataType) Then
            Dim NumValue As String = FormatNumericFilterValue(Filter.Trim)
            If NumValue Is Nothing Then Return ""
            Return "[" + Field + "] = " + NumValue
        End If
        Dim tmp As String = ""
        Dim bPurc As Boolean = False
        ' The first part is matched as a prefix and each later part as a contained fragment. For
        ' example, "ab%cd" gives "[F] LIKE 'ab%' AND [F] LIKE '%cd%'", and "%x" gives only "[F]
        ' LIKE '%x%'". Single quotes are doubled.
        For Each part As String In Filter.ToString.Split("%")
            If bPurc Or part.Length > 0 Then
                If bPurc Then
                    part = "%" + part
                End If
                tmp += IIf(tmp = "", "", " AND ") + "[" + Field + "]" + " LIKE '" + part.Replace("'", "''") + "%'"
            End If
            bPurc = True
        Next

        Return tmp
    End Function
    Private Function FormatNumericFilterValue(Text As String) As String
        Dim Number As Decimal
        ' The current culture is tried before the invariant one. If both fail, Nothing tells
        ' callers to skip the value.
        If Decimal.TryParse(Text, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.CurrentCulture, Number) OrElse
           Decimal.TryParse(Text, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, Number) Then
            Return Number.ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        Return Nothing
    End Function
End Module
