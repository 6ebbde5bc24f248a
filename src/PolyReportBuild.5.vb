' Replaces brace-delimited tokens in a report element's value with data-row fields, filter
' parameters and built-in values such as the current date, user, page number and record position.
' ReplaceAccodanceReport21 collects tokens either from RTF-escaped braces or through GetAccodance.
' It resolves each token, formats it through SetFormat and writes it back into the string.
' GetFieldNameGroup supplies the grouping field for the group-boundary tokens. The shared
' EmptyAccodances flag is reset on every call and read after it.
Imports SQPZFunctions
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class PolyReportBuild
    Inherits UserControl

    Friend Function ReplaceAccodanceReport21(ByVal Elt As XmlElement, ByVal Value As String, ByVal Pr As PolyReport, ByVal Dr As DataRow, ByVal NothingIfNullValue As Boolean, ByVal ReplaceApostrophe As Boolean, Optional ByVal WithoutFormat As Boolean = False)
        ' Aggregate expressions are returned untouched, so none of their tokens are substituted.
        If Value.ToLower.StartsWith("=sum") _
            Or Value.ToLower.StartsWith("=avg") _
            Or Value.ToLower.StartsWith("=min") _
            Or Value.ToLower.StartsWith("=max") _
            Or Value.ToLower.StartsWith("=count") Then Return Value
        Dim Source As New List(Of String)
        Dim FieldName As String
        Dim NewValue As String
        Dim format As String = ""
        Dim IsSQLFunction As Boolean = False
        Dim Result As String

        ' A value starting with SELECT, IIF or CASE is treated as an SQL expression: quotes in
        ' substituted text and parameters are doubled, and the finished string goes through
        ' CompileFunction.
        If Value.ToUpper.StartsWith("SELECT ") Or Value.ToUpper.StartsWith("IIF") Or Value.ToUpper.StartsWith("CASE ") Then
            IsSQLFunction = True
            If Elt IsNot Nothing Then
                ' The query of a polygrid, a drawing or a chart is a table, never an SQL function,
                ' so its quotes are not doubled and CompileFunction is not run.
                If {"polygrid", "drawing", "chart"}.Contains(Elt.Name) Then
                    IsSQLFunction = False
                End If
            End If
        End If
        If Value.StartsWith("{\rtf1") Then
            Dim REM1 As MatchCollection

            ' Literal braces in RTF are escaped, so tokens look like \{Total;0.00\}; Substring(2,
            ' Length - 4) strips both escapes and leaves "Total;0.00".
            REM1 = GetRegexMatchCollection(Value, "\\\{[^}]+\\\}")

            If REM1.Count = 0 Then Return Value
            For Each m As Object In REM1
                Source.Add(m.ToString.Substring(2, m.ToString.Length - 4))
            Next
        Else
            ' Plain text with no opening brace has no tokens to replace.
            If Value.IndexOf("{") < 0 Then Return Value
            Source = GetAccodance(Value)
        End If

        Result = ""
        ' Stays True only if every token resolves to an empty string; an unresolved token keeps
        ' its own text, which counts as non-empty.
        EmptyAccodances = True
        For i As Integer = 0 To Source.Count - 1
            FieldName = Source(i)

            NewValue = FieldName
            ' A "field;format" token carries its own format. The whole token, ";format" included,
            ' is what gets replaced below.
            If Not FieldName.IndexOf(";") = -1 Then
                ' Result is reused as the format: "Price;N2" gives field Price with format N2,
                ' otherwise the element's format attribute applies.
                Result = FieldName.Split(";")(1)
                FieldName = FieldName.Split(";")(0)
            Else
                If Elt IsNot Nothing Then
                    Result = Elt.GetAttribute("format")
                End If

            End If
            If WithoutFormat Then Result = ""

            Select Case FieldName.ToUpper
                Case "GETDATE", "GETDATE()"
                    Dim _d As Date = Pold.GetDate
                    ' With no format, dates render as dd/MM/yy HH:mm:ss.
                    NewValue = _d.ToString(If(Result = "", "dd/MM/yy HH:mm:ss", Result))
                Case "USER", "USER()"
                    Newvalue = Pold.Username
                Case "PAGENUMBER"
                    NewValue = PageNumber
                Case "FIRSTRECORD"
                    ' Rows are compared by reference with the table's first or last row, and the
                    ' Boolean becomes the text "True" or "False"; Dr must be set here.
                    NewValue = (Dr Is Dr.Table.Rows(0))
                Case "LASTRECORD"
                    NewValue = (Dr Is Dr.Table.Rows(Dr.Table.Rows.Count - 1))
                Case "LASTRECORDOFGROUP", "FIRSTRECORDOFGROUP"
                    ' The table's first and last rows always count as boundaries; otherwise the
                    ' group field is compared case-insensitively with the neighbouring row, nulls
                    ' as empty. With group values A, A, B, the second A is the last of its group.
                    ' Without an enclosing group the result is False.
                    Dim FieldNameGroup As String = GetFieldNameGroup(Elt)
                    If FieldNameGroup <> "" Then
                        If FieldName.ToUpper = "LASTRECORDOFGROUP" Then
                            If Dr.Table.Rows.IndexOf(Dr) = Dr.Table.Rows.Count - 1 Then
                                NewValue = True
                            Else
                                NewValue = (Isnull(Dr(FieldNameGroup), "").ToString.ToUpper <> Isnull(Dr.Table.Rows(Dr.Table.Rows.IndexOf(Dr) + 1)(FieldNameGroup), "").ToString.ToUpper)
                            End If
                        Else
                            If Dr.Table.Rows.IndexOf(Dr) = 0 Then
                                NewValue = True
                            Else
                                NewValue = (Isnull(Dr(FieldNameGroup), "").ToString.ToUpper <> Isnull(Dr.Table.Rows(Dr.Table.Rows.IndexOf(Dr) - 1)(FieldNameGroup), "").ToString.ToUpper)
                            End If
                        End If
                    Else
                        NewValue = False
                    End If
            End Select

            If FieldName.ToLower = "__param__" Then NewValue = Isnull(_DrParam("PARAMETRE"), "")
            ' "__par__2" reads FilterParams(1); the text after the Ð separator is kept, and for
            ' "{dates" values the semicolon becomes " au ". Any exception yields an empty string.
            If FieldName.ToLower.StartsWith("__par__") Then
                If IsNumeric(FieldName.Substring(7)) Then
                    Try
                        NewValue = Pr.FilterParams(CDbl(FieldName.Substring(7)) - 1)
                        If NewValue.ToLower.StartsWith("{dates") Then
                            NewValue = NewValue.Split("Ð")(1).Replace(";", " au ")
                        Else
                            NewValue = NewValue.Split("Ð")(1)
                        End If
                        If IsSQLFunction Then NewValue = NewValue.Replace("'", "''")
                    Catch
                        NewValue = ""
                    End Try

                End If
            Else

                ' A name that is not a column leaves NewValue as the token text.
                If Not Dr Is Nothing AndAlso Dr.Table.Columns.Contains(FieldName) Then

                    ' Booleans become 1 or 0, with null read as False.
                    If Dr.Table.Columns(FieldName).DataType Is Type.GetType("System.Boolean") Then
                        If CBool(Isnull(Dr(FieldName), False)) Then
                            NewValue = 1
                        Else
                            NewValue = 0
                        End If
                    ElseIf ColumnIsNumeric(Dr.Table.Columns(FieldName)) Then

                        ' A null number gives an empty string only when NothingIfNullValue is set,
                        ' otherwise 0; WithoutFormat renders with the invariant culture, so the
                        ' decimal separator is always a point.
                        If IsDBNull(Dr(FieldName)) And NothingIfNullValue Then
                            NewValue = ""
                        Else
                            NewValue = If(WithoutFormat, Convert.ToString(Isnull(Dr(FieldName), 0), Globalization.CultureInfo.InvariantCulture), SetFormat(FieldName, Isnull(Dr(FieldName), 0).ToString, Result, Pr))
                        End If
                    Else
                        NewValue = SetFormat(FieldName, Isnull(Dr(FieldName), "").ToString, Result, Pr)
                        If IsSQLFunction Then NewValue = NewValue.Replace("'", "''")
                    End If
                End If
            End If
            If NewValue <> "" And EmptyAccodances = True Then EmptyAccodances = False
            If Not FieldName = NewValue Then
                If Value.StartsWith("{\rtf1") Then
                    ' A value starting with a digit gets a leading space so it cannot merge into a
                    ' preceding RTF control word; every line break becomes \par.
                    Value = Value.Replace("\{" & Source(i) & "\}", If(NewValue = "", "", If(IsNumeric(NewValue(0)), " ", "")) & Isnull(NewValue, "").ToString.Replace(ControlChars.CrLf, "\par ").Replace(ControlChars.Lf, "\par ").Replace(ControlChars.Cr, "\par "))

                Else
                    ' Apostrophe doubling on request applies only to plain text, not RTF.
                    If ReplaceApostrophe Then NewValue = NewValue.Replace("'", "''")
                    Value = Value.Replace("{" & Source(i) & "}", Isnull(NewValue, "").ToString)
                End If
            End If
        Next
        If IsSQLFunction Then
            Dim _newValue2 As String = CompileFunction(Value)
            If _newValue2 IsNot Nothing Then Value = _newValue2
        End If
        Return Value
    End Function
    ''' <summary>
    ''' Climbs ancestors to the nearest "group" element and returns its fieldname attribute.
    ''' </summary>
    Private Function GetFieldNameGroup(ByVal Elt As XmlElement) As String
        If Elt Is Nothing Then Return ""
        Do Until Elt.Name = "group"
            ' The parent is checked before climbing, so reaching the polyreport level without
            ' finding a group returns an empty string.
            If Elt.ParentNode.Name = "polyreport" Then Return ""
            Elt = Elt.ParentNode
        Loop
        Return GetAttribute(Elt, "fieldname", False)
    End Function

End Class
