' Builds a row-filter expression in DataView/DataColumn expression syntax from the rows of a
' DataTable. GetComplexFilter walks the rows and emits one comparison term per usable row on a
' single column, joined by AND or OR. A "COMPLEX_FILTER" table gives connector, French operator
' and value per row. A "SPLIT_FILTER" table lists values to be OR'ed where SELECTED is true.
' ReplaceFilterAccent widens plain vowels in a pattern into bracketed accent sets.
Partial Public Module GlobalPolymorphe
    ''' <summary>
    ''' Returns "" when no row yields a term. Example: two selected SPLIT_FILTER rows "A" and "B" on
    ''' text column Name give "(ISNULL([Name],'') = 'A' OR ISNULL([Name],'') = 'B')".
    ''' </summary>
    Private Function GetComplexFilter(Field As String, DataType As String, Dt As DataTable) As Object
        Dim lC_Return As String = ""
        ' A non-empty table Namespace is a prefix for the column name, and it forces text
        ' comparison whatever DataType was passed.
        If Dt.Namespace <> "" Then
            DataType = "System.String"
            Field = Dt.Namespace & Field
        End If

        For Each r As DataRow In Dt.Rows
            ' Split rows whose SELECTED is not true add nothing, not even a connector.
            If Dt.TableName = "SPLIT_FILTER" AndAlso Not SQPZFunctions.General.Isnull(r("SELECTED"), False) Then
                Continue For
            End If
            ' A connector is written only once some earlier row has produced text, so skipped
            ' leading rows never leave a dangling AND/OR.
            If lC_Return <> "" Then
                If Dt.TableName = "SPLIT_FILTER" Then
                    lC_Return = lC_Return + " OR "
                Else
                    ' A row's own connector joins it to the terms before it, so the first row's
                    ' connector is never used. "Et" in any case gives AND; any other value gives OR.
                    If r(0).ToString.ToUpper = "ET" Then
                        lC_Return = lC_Return + " AND "
                    Else
                        lC_Return = lC_Return + " OR "
                    End If
                End If
            End If

            Dim lC_Operator As String
            Try
                ' In a split table column 0 holds the value itself, so an empty value there also
                ' takes the IS NULL path below.
                If Dt.TableName = "SPLIT_FILTER" Then
                    lC_Operator = r(0).ToString
                Else
                    lC_Operator = r(1).ToString
                End If
                ' On text, "Est nul" goes on to the text case below, which also takes empty text.
                If lC_Operator = "" Or (lC_Operator = "Est nul" And DataType <> "System.String") Then
                    lC_Return = lC_Return & "[" & Field & "] IS NULL"
                    Continue For
                ElseIf lC_Operator = "N'est pas nul" Then
                    ' Only a first-term IS NOT NULL opens a parenthesis. The final StartsWith("(")
                    ' check closes it at the end of the whole expression. These operator tests are
                    ' case-sensitive, unlike the lower-cased matches further down.
                    lC_Return = lC_Return & If(lC_Return = "", "(", "") & "[" & Field & "] IS NOT NULL"
                    Continue For
                End If
            Catch
                ' Any exception while reading the operator columns drops this row's term.
                Continue For
            End Try

            ' Text columns are wrapped in ISNULL(...,'') so a null compares as empty text. That is
            ' why "est nul" on text becomes =''. Other listed types use the bare [column]. A type
            ' not listed gets no column reference.
            Select Case DataType
                Case "System.String"
                    lC_Return = lC_Return + "ISNULL([" & Field & "],'')"
                Case "System.Int16", "System.UInt16", "System.Byte", "System.SByte", "System.Int32", "System.UInt32", "System.Int64", "System.UInt64", "System.Single", "System.Double", "System.Decimal"
                    lC_Return = lC_Return + "[" & Field & "]"
                Case "System.DateTime"
                    lC_Return = lC_Return + "[" & Field & "]"
                Case "System.Boolean"
                    lC_Return = lC_Return + "[" & Field & "]"
            End Select

            If Dt.TableName = "COMPLEX_FILTER" Then
                Select Case DataType
                    Case "System.String"
                        Dim lC_Value As String = SQPZFunctions.General.Isnull(r(2), "")
                        ' Quotes are doubled to stay inside the literal, and % becomes *, the
                        ' wildcard this filter syntax uses in LIKE.
                        lC_Value = lC_Value.Replace("'", "''").Replace("%", "*")
                        ' Operators are matched after ToLower, so "Commence par" and "commence
                        ' par" both work. An unknown operator appends nothing after the column
                        ' reference.
                        Select Case r(1).ToString.ToLower
                            Case "egal à"
                                lC_Return += " = '" & lC_Value & "'"
                            Case "commence par"
                                lC_Return += " LIKE '" & lC_Value & "*'"
                            Case "ne commence pas par"
                                lC_Return += " NOT LIKE '" & lC_Value & "*'"
                            Case "finit par"
                                lC_Return += " LIKE '*" & lC_Value & "'"
                            Case "ne finit pas par"
                                lC_Return += " NOT LIKE '*" & lC_Value & "'"
                            Case "supérieur à"
                                lC_Return += " > '" & lC_Value & "'"
                            Case "supérieur ou égal à"
                                lC_Return += " >= '" & lC_Value & "'"
                            Case "inférieur à"
                                lC_Return += " < '" & lC_Value & "'"
                            Case "inférieur ou égal à"
                                lC_Return += " <= '" & lC_Value & "'"
                            Case "contient"
                                lC_Return += " LIKE '*" & lC_Value & "*'"
                            Case "ne contient pas"
                                lC_Return += " NOT LIKE '*" & lC_Value & "*'"
                            Case "est nul"
                                lC_Return += "=''"
                            Case "n'est pas nul"
                                lC_Return += "<>''"
                        End Select
                    ' The numeric value is inserted as its ToString text, unquoted, and "est nul"
                    ' is read as zero.
                    Case "System.Int16", "System.UInt16", "System.Byte", "System.SByte", "System.Int32", "System.UInt32", "System.Int64", "System.UInt64", "System.Single", "System.Double", "System.Decimal"
                        Select Case r(1).ToString.ToLower
                            Case "egal à"
                                lC_Return += " = " & r(2).ToString
                            Case "supérieur à"
                                lC_Return += " > " & r(2).ToString
                            Case "supérieur ou égal à"
                                lC_Return += " >= " & r(2).ToString
                            Case "inférieur à"
                                lC_Return += " < " & r(2).ToString
                            Case "inférieur ou égal à"
                                lC_Return += " <= " & r(2).ToString
                            Case "est nul"
                                lC_Return += " = 0"
                            Case "n'est pas nul"
                                lC_Return += " <> 0"
                        End Select
                    Case "System.DateTime"
                        Dim lD_Date As DateTime = SQPZFunctions.General.Pold.GetDate()
                        ' (DayOfWeek + 6) Mod 7 counts days back to Monday. Sunday 0 gives 6,
                        ' Monday 1 gives 0, Wednesday 3 gives 2, so weeks run Monday to Sunday.
                        Dim lD_DateDebSemaine As DateTime = DateAdd(DateInterval.Day, -((CInt(lD_Date.DayOfWeek) + 6) Mod 7), lD_Date)
                        Dim lD_DateFinSemaine As DateTime = DateAdd(DateInterval.Day, 6, lD_DateDebSemaine)
                        ' Subtracting Day - 1 lands on the 1st. Example: the 17th minus 16 days is
                        ' the 1st.
                        Dim lD_DateDebMois As DateTime = DateAdd(DateInterval.Day, -CInt(lD_Date.Day) + 1, lD_Date)
                        ' The month end is one month after the 1st, less one day, so the month's
                        ' length needs no table.
                        Dim lD_DateFinMois As DateTime = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, lD_DateDebMois))
                        ' The year bounds use 01/01, which reads the same in day-first and
                        ' month-first order.
                        Dim lD_DateDebAnnee As DateTime = CDate("01/01/" & lD_Date.Year.ToString)
                        Dim lD_DateFinAnnee As DateTime = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Year, 1, lD_DateDebAnnee))
                        Dim lC_FieldTyped As String = "[" & Field & "]"

                        ' This value is parsed for every date row, even for the relative operators
                        ' that ignore it.
                        Dim ldt_Date = SQPZFunctions.General.GetValidSequoiaDate(r(2).ToString, Nothing, Nothing)
                        Select Case r(1).ToString.ToLower
                            Case "egal au"
                                lC_Return += " = '" & ldt_Date.Value & "'"
                            Case "supérieur au"
                                lC_Return += " > '" & ldt_Date.Value & "'"
                            Case "supérieur ou égal au"
                                lC_Return += " >= '" & ldt_Date.Value & "'"
                            Case "inférieur au"
                                lC_Return += " < '" & ldt_Date.Value & "'"
                            Case "inférieur ou égal au"
                                lC_Return += " <= '" & ldt_Date.Value & "'"
                            Case "est nul"
                                ' An empty date is stored as 01/01/1900. The else branch below
                                ' also uses that value for an empty date.
                                lC_Return += " = '01/01/1900'"
                            Case "n'est pas nul"
                                lC_Return += " <> '01/01/1900'"
                            Case "aujourd'hui"
                                ' Relative periods are half-open ranges [start, day after end),
                                ' written as dd/MM/yy text. Formatting drops any time of day from
                                ' the date source.
                                lC_Return += " >= '" & lD_Date.ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_Date.AddDays(1).ToString("dd/MM/yy") & "'"
                            Case "cette semaine"
                                lC_Return += " >= '" & lD_DateDebSemaine.ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateFinSemaine.AddDays(1).ToString("dd/MM/yy") & "'"
                            Case "la semaine dernière"
                                ' FinSemaine - 6 equals this Monday, so last week is [Monday - 7,
                                ' this Monday).
                                lC_Return += " >= '" & lD_DateDebSemaine.AddDays(-7).ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateFinSemaine.AddDays(-6).ToString("dd/MM/yy") & "'"
                            Case "la semaine prochaine"
                                ' Next week runs from Monday + 7 to FinSemaine + 8, which is
                                ' Monday + 14.
                                lC_Return += " >= '" & lD_DateDebSemaine.AddDays(7).ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateFinSemaine.AddDays(8).ToString("dd/MM/yy") & "'"
                            Case "ce mois-ci"
                                lC_Return += " >= '" & lD_DateDebMois.ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateFinMois.AddDays(1).ToString("dd/MM/yy") & "'"
                            Case "le mois dernier"
                                ' Last month ends at this month's 1st, and "le mois prochain" runs
                                ' from 1st + 1 month to 1st + 2 months, so month lengths never
                                ' matter.
                                lC_Return += " >= '" & lD_DateDebMois.AddMonths(-1).ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateDebMois.ToString("dd/MM/yy") & "'"
                            Case "le mois prochain"
                                lC_Return += " >= '" & lD_DateDebMois.AddMonths(1).ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateDebMois.AddMonths(2).ToString("dd/MM/yy") & "'"
                            Case "cette année"
                                lC_Return += " >= '" & lD_DateDebAnnee.ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateFinAnnee.AddDays(1).ToString("dd/MM/yy") & "'"
                            Case "l'année dernière"
                                ' Last year is [1 January of the previous year, 1 January of this
                                ' year).
                                lC_Return += " >= '" & lD_DateDebAnnee.AddYears(-1).ToString("dd/MM/yy") & "' AND " & lC_FieldTyped & " < '" & lD_DateDebAnnee.ToString("dd/MM/yy") & "'"
                        End Select
                End Select
            Else
                ' This branch serves every table not named COMPLEX_FILTER. Column 0 is the value,
                ' always compared for equality.
                Select Case DataType
                    Case "System.String"
                        ' Only quotes are escaped here. A % is kept, which is harmless since =
                        ' does no pattern matching.
                        lC_Return = lC_Return + " = '" & r(0).ToString.Replace("'", "''") & "'"
                    Case "System.Int16", "System.UInt16", "System.Byte", "System.SByte", "System.Int32", "System.UInt32", "System.Int64", "System.UInt64", "System.Single", "System.Double", "System.Decimal"
                        ' Non-numeric text becomes 0, so a bad value cannot break the expression.
                        lC_Return = lC_Return + " = " + If(IsNumeric(r(0)), SQPZFunctions.General.Isnull(r(0), 0).ToString, "0")
                    Case "System.DateTime"
                        lC_Return = lC_Return + " = '" + If(r(0).ToString = "", "01/01/1900", r(0).ToString) + "'"

                    Case "System.Boolean"
                        ' "true" and "false" in any case map to 1 and 0. Empty gives IS NULL, and
                        ' any other text appends no comparison.
                        Select Case CStr(If(SQPZFunctions.General.Isnull(r(0), "") = "", "null", r(0))).ToLower
                            Case "true"
                                lC_Return = lC_Return & " = 1"
                            Case "false"
                                lC_Return = lC_Return & " = 0"
                            Case "null"
                                lC_Return = lC_Return & " IS NULL"
                        End Select
                End Select
            End If

        Next r


        If lC_Return <> "" Then
            If lC_Return.StartsWith("(") Then lC_Return = lC_Return & ")"
            ' Wrapping the OR'ed split values keeps them grouped when a caller joins this
            ' expression to other terms with AND.
            If Dt.TableName = "SPLIT_FILTER" Then lC_Return = "(" & lC_Return & ")"
        End If

        Return lC_Return

    End Function

    ''' <summary>
    ''' Only lowercase unaccented vowels are widened. Uppercase and already accented letters pass
    ''' through unchanged. Example: "cafe" becomes "c[aâà]f[eéêè]".
    ''' </summary>
    Public Function ReplaceFilterAccent(Filter As String) As String
        ' The order of replacements is safe because no inserted set contains a vowel replaced
        ' later. For example, "[aâà]" holds no plain e, i, o or u.
        Filter = Filter.ToString.Replace("a", "[aâà]")
        Filter = Filter.ToString.Replace("e", "[eéêè]")
        Filter = Filter.ToString.Replace("i", "[iïî]")
        Filter = Filter.ToString.Replace("o", "[oô]")
        Filter = Filter.ToString.Replace("u", "[uüû]")
        Return Filter
    End Function

End Module
