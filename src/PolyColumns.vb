' Builds a table of a PolyGrid's columns from a saved configuration string, shows it in the Pg
' grid, and turns it back into a string. The constructor first replays the saved string, one
' "field;flag" entry per carriage-return-separated line, keeping only fields that exist in the
' grid XML and are not marked hidden there. It then appends every other non-hidden column in XML
' order. Result writes the rows in table order, in the same format the constructor reads.
Imports SQPZFunctions

Public Class PolyColumns
    Private Dt As DataTable

    Public Sub New(P As PolyGrid, Cf As String)
        InitializeComponent()

        Dt = Appli.TablesDefinition.GetColumnsProp()

        If Cf <> "" Then

            Dim Sp = Cf.Split(vbCr)

            For Each S In Sp
                Dim fld = S.Split(";")(0)
                Dim xnd As Xml.XmlElement

                Try
                    ' Saved names carry no braces, but the XML field attribute wraps them in
                    ' braces; a name that breaks the XPath counts as a missing column.
                    xnd = P.Xml.SelectSingleNode("columns/column[@field='{" & fld & "}']")
                Catch
                    xnd = Nothing
                End Try

                If xnd IsNot Nothing Then
                    If xnd.GetAttribute("hidden") <> "true" Then
                        Dim drX = Dt.NewRow
                        drX("FIELDNAME") = fld

                        Dim [Lib] = xnd.GetAttribute("title")

                        If [Lib] = "" Then [Lib] = fld

                        ' Titles that look like expressions are evaluated through ReplaceAccodance
                        ' and CompileFunction; if either throws, the raw title is kept.
                        If [Lib].StartsWith("SELECT") Or [Lib].StartsWith("IIF") Or [Lib].Contains("{") Or [Lib].StartsWith("CASE ") Then
                            Try
                                Dim dummy As Boolean = False
                                [Lib] = CompileFunction(ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, xnd.GetAttribute("title"), False, dummy, Nothing, Nothing, False, False, False, Nothing))
                            Catch
                                [Lib] = xnd.GetAttribute("title")
                            End Try
                        End If

                        drX("TITLE") = If([Lib] = "", fld, [Lib])
                        ' Only "1" hides the row: "A;1" sets HIDDEN, while "A;0" leaves it unset.
                        If S.Split(";")(1) = "1" Then drX("HIDDEN") = True

                        Dt.Rows.Add(drX)
                    End If
                End If
            Next
        End If

        For Each X As Xml.XmlElement In P.Xml.SelectNodes("columns/column")
            Dim fld = X.GetAttribute("field").Replace("{", "").Replace("}", "")
            Dim [Lib] = X.GetAttribute("title")

            If [Lib] = "" Then [Lib] = fld

            If [Lib].StartsWith("SELECT") Or [Lib].StartsWith("IIF") Or [Lib].Contains("{") Or [Lib].StartsWith("CASE ") Then
                Try
                    Dim dummy As Boolean = False
                    [Lib] = CompileFunction(ReplaceAccodance(Pols.CurrentPol, Pols.CurrentDatarow, X.GetAttribute("title"), False, dummy, Nothing, Nothing, False, False, False, Nothing))
                Catch
                    [Lib] = X.GetAttribute("title")
                End Try
            End If

            ' Quotes are doubled for the filter, so a'b becomes 'a''b'. Fields already added from
            ' the saved string match here and are skipped.
            Dim dr() = Dt.Select("FIELDNAME = '" & fld.Replace("'", "''") & "'")

            If dr IsNot Nothing Then
                If dr.Length = 0 And X.GetAttribute("hidden") <> "true" Then
                    ' Positional values fill the table's first two columns.
                    Dt.Rows.Add(fld, If([Lib] = "", fld, [Lib]))
                End If
            End If
        Next

        Pg.NotDeletedRow = True
        Pg.NotInsertedRow = True
        Pg.LoadData(App.Xelt("xPolyColumns"), Dt, False, True, True)
    End Sub

    Public ReadOnly Property Result() As String
        Get
            Dim Cf = ""
            For Each R As DataRow In Dt.Rows
                ' The trailing vbCr yields a final empty entry when read back; its field matches
                ' no column.
                Cf += R("FIELDNAME") + ";" + If(Isnull(R("HIDDEN"), False), "1", "0") + vbCr
            Next
            Return Cf
        End Get
    End Property

End Class
