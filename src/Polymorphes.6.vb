' The Polymorphes control turns a query result into a cross-tab table and runs configured action
' queries. GetTcDataTable pivots the rows: each distinct value of one column becomes a new column,
' a value column fills the cells (optionally aggregated), and the remaining columns form the row
' key. ActionQuery decodes an action's PARAMETERS into one settings row and builds the SQL, file
' name and title from it. By TYPE it then shows the result in a read-only grid tab (pivoted
' through GetTcDataTable when TC_COLONNES is set), runs it while polling progress, runs it in the
' background, mails it, or writes a text or XML file. The XQuery field is the completion flag
' shared between the "exécuter" branch and its background task.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.Appli

Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Polymorphes
    Inherits UserControl
    ''' <summary>
    ''' Completion flag for the "exécuter" action: it is set to -10 before the background query
    ''' starts, and the task sets it to -100 once GetDataQuery returns, which ends the polling loop.
    ''' </summary>
    Dim XQuery As Int32

#Region "SQL"
    ''' <summary>
    ''' Pivots the SQL result: distinct non-null values of Col become columns, and Val names the
    ''' value column, bare or wrapped as SUM(x), AVG(x), MIN(x) or MAX(x). Returns Nothing, after a
    ''' message, when the pivot columns cannot take the type of Val.
    ''' </summary>
    Private Function GetTcDataTable(SQL As String, Col As String, Val As String, TotalLine As Boolean) As DataTable

        Dim Dt As DataTable = Pold.GetDataQuery(SQL, "", False, False, False, Nothing, 30000, False, False)
        Dim DtTmp As New DataTable
        Dim Irw As Int32
        Dim Rw As DataRow
        Dim FiltreLine As String
        Dim Filtre As DataRow()
        Dim NewRw As DataRow
        Dim NewCol As DataColumn
        Dim ValOperation As String = ""


        ' For example, "SUM(Amount)" gives ValOperation "SUM" and Val = Substring(4, 11 - 5) =
        ' "Amount", stripping the prefix and the closing parenthesis.
        If Val.Length >= 4 AndAlso {"SUM(", "AVG(", "MIN(", "MAX("}.Contains(Val.Substring(0, 4)) Then
            ValOperation = Val.Substring(0, 3).ToUpper()
            Val = (Val.Substring(4, Val.Length - 5))
        End If

        ' The result starts with the key columns, which are every source column except the pivot
        ' column, the value column and the value's two colour columns.
        For Each NewCol In Dt.Columns
            If NewCol.ColumnName.ToUpper <> Col.ToUpper And NewCol.ColumnName.ToUpper <> Val.ToUpper And NewCol.ColumnName.ToUpper <> "__BACKCOLOR__" & Val.ToUpper And NewCol.ColumnName.ToUpper <> "__FORECOLOR__" & Val.ToUpper Then
                DtTmp.Columns.Add(New DataColumn(NewCol.ColumnName, NewCol.DataType))
            End If
        Next


        ' Rows sorted by Col, so the new pivot columns are added in ascending order of the pivot
        ' values.
        Filtre = Dt.Select("", Col)
        For Irw = 0 To Filtre.Length - 1
            Rw = Filtre(Irw)
            ' A repeated pivot value adds its column only once; a value equal to an existing
            ' column name also reuses that column instead of adding one.
            If Not IsDBNull(Rw(Col)) AndAlso DtTmp.Columns.Contains(Rw(Col)) = False Then
                Try
                    ' The new column takes the type of Val. If Val is not a column of the result,
                    ' Dt.Columns(Val) yields Nothing, the constructor throws, and the user is told
                    ' before Nothing is returned.
                    NewCol = New DataColumn(Rw(Col), (Dt.Columns(Val).DataType))
                    DtTmp.Columns.Add(NewCol)
                    ' The caption "Calcul" marks numeric pivot columns, so the total line sums
                    ' only these.
                    If GlobalPolymorphe.ColumnIsNumeric(NewCol) Then NewCol.Caption = "Calcul"
                Catch ex As Exception
                    PolyMessage("La colonne " & Val & " n'existe pas pour l'axe de calcul", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Return Nothing
                End Try
            End If
        Next

        ' Each source row finds or creates its key row in DtTmp, then writes its value into the
        ' column named by its pivot value.
        For Each Rw In Dt.Rows
            FiltreLine = ""

            For Each NewCol In Dt.Columns
                ' The row key is every remaining non-colour column, compared as text with quotes
                ' doubled (a NULL as IS NULL), e.g. "[Region] = 'North' AND [Shop] = 'A' ".
                If NewCol.ColumnName.ToUpper <> Col.ToUpper And NewCol.ColumnName.ToUpper <> Val.ToUpper And NewCol.ColumnName.ToUpper.StartsWith("__BACKCOLOR__") = False And NewCol.ColumnName.ToUpper.StartsWith("__FORECOLOR__") = False Then
                    If IsDBNull(Rw(NewCol.ColumnName)) Then
                        FiltreLine = FiltreLine & "[" & NewCol.ColumnName & "] IS NULL AND "
                    Else
                        FiltreLine = FiltreLine & "[" & NewCol.ColumnName & "] = '" & Rw(NewCol.ColumnName).ToString.Replace("'", "''") & "' AND "
                    End If
                End If
            Next
            ' Drops the trailing "AND " of the last condition. With no key columns the filter
            ' stays empty, Select("") returns every row, and all source rows fold into the single
            ' first row.
            If FiltreLine <> "" Then FiltreLine = FiltreLine.Substring(0, FiltreLine.Length - 4)
            Filtre = DtTmp.Select(FiltreLine)
            If Filtre.Length = 0 Then
                NewRw = DtTmp.NewRow
                For Each NewCol In Dt.Columns
                    If NewCol.ColumnName.ToUpper <> Col.ToUpper And NewCol.ColumnName.ToUpper <> Val.ToUpper And NewCol.ColumnName.ToUpper.StartsWith("__BACKCOLOR__") = False And NewCol.ColumnName.ToUpper.StartsWith("__FORECOLOR__") = False Then
                        NewRw(NewCol.ColumnName) = Rw(NewCol.ColumnName)
                    End If
                Next
                DtTmp.Rows.Add(NewRw)
            Else
                ' An existing key row is reused, so rows sharing a key merge into one output line.
                NewRw = Filtre(0)
            End If
            ' A row without a pivot value keeps its key row but fills no column.
            If IsDBNull(Rw(Col)) Then Continue For
            Dim NewColName As String = Rw(Col)
            ' Without an operation, the last source row for a key and pivot value overwrites
            ' earlier ones. SUM adds only non-null values onto the current cell, counting an empty
            ' cell as 0.
            Select Case ValOperation
                Case ""
                    NewRw(NewColName) = Rw(Val)

                Case "SUM"
                    If (Not IsDBNull(Rw(Val))) Then
                        NewRw(NewColName) = Isnull(NewRw(NewColName), 0) + Rw(Val)
                    End If

                Case "CNT"
                    If (Not IsDBNull(Rw(Val))) Then NewRw(NewColName) = Isnull(NewRw(NewColName), 0) + 1

                Case "MIN"
                    ' A null source value counts as 0 here. With the cell at 5, a null gives 0 < 5
                    ' and the cell becomes 0; under MAX, 0 > 5 is false and 5 stays.
                    If IsDBNull(NewRw(NewColName)) OrElse Isnull(Rw(Val), 0) < Isnull(NewRw(NewColName), 0) Then NewRw(NewColName) = Isnull(Rw(Val), 0)

                Case "MAX"
                    If IsDBNull(NewRw(NewColName)) OrElse Isnull(Rw(Val), 0) > Isnull(NewRw(NewColName), 0) Then NewRw(NewColName) = Isnull(Rw(Val), 0)

                Case "AVG"

            End Select

            ' Copies the value's background colour into a per-pivot colour column
            ' "__BackColor__<pivot value>", created on first use as a string column; the
            ' foreground colour is not carried over.
            If Dt.Columns.Contains("__BackColor__" & Val) AndAlso IsDBNull(Rw("__BackColor__" & Val)) = False Then
                If DtTmp.Columns.Contains("__BackColor__" & NewColName.ToString()) = False Then DtTmp.Columns.Add("__BackColor__" & NewColName.ToString())
                NewRw("__BackColor__" & NewColName.ToString()) = Rw("__BackColor__" & Val)
            End If
        Next

        ' Adds a row total only when asked for and when the value column is numeric. For example,
        ' "Calcul" cells 3, empty and 4 give 7; a zero total leaves the cell empty, and the total
        ' column is always tinted LightBlue.
        If TotalLine And GlobalPolymorphe.ColumnIsNumeric(Dt.Columns(Val)) Then
            DtTmp.Columns.Add("Total Ligne", Dt.Columns(Val).DataType)
            DtTmp.Columns.Add("__BackColor__Total Ligne")
            For Each Rw In DtTmp.Rows
                Dim TotalValue As Decimal = 0
                For Each NewCol In DtTmp.Columns
                    If NewCol.Caption = "Calcul" Then TotalValue = TotalValue + Isnull(Rw(NewCol.ColumnName), 0)
                Next

                If TotalValue <> 0 Then Rw("Total Ligne") = TotalValue
                Rw("__BackColor__Total Ligne") = "LightBlue"
            Next
        End If

        Return DtTmp
    End Function
#End Region

#Region "ACTION QUERY"
    ''' <summary>
    ''' Runs the action described by Dr, which must carry PARAMETERS and ID. Nothing happens unless
    ''' PARAMETERS is non-empty and decodes, with "¦" and "¶" as separators, into exactly one
    ''' settings row.
    ''' </summary>
    Friend Sub ActionQuery(ByVal Dr As DataRow, Title As String, ColorTab As Color)

        Dim SQL As String
        If Isnull(Dr("PARAMETERS"), "") <> "" Then

            Dim Dtg As DataTable = TablesDefinition.GetQueryParams
            GlobalPolymorphe.LoadDatatableWithStringValue(Dtg, Dr("PARAMETERS"), "¦", "¶")

            If Dtg.Rows.Count = 1 Then
                Dim Re As DataRow = Dtg.Rows(0)
                ' The SQL, file name and title are expanded against the current context; the SQL
                ' expansion may set CancelAction, which is only checked after the title is built.
                SQL = ReplaceAccodance(CurrentPol, CurrentDatarow, Isnull(Re("SQL"), ""), True, CancelAction, Dr("ID").ToString(), Nothing, True, False, False, Nothing)
                Dim FileExport As String = ReplaceAccodanceAndExecuteSQL(CurrentPol, Nothing, Isnull(Re("FILENAME"), ""), False, CancelAction, Nothing, Nothing, False, False)
                If Isnull(Re("TITLE"), "") <> "" Then Title = ReplaceAccodanceAndExecuteSQL(CurrentPol, CurrentDatarow, Re("TITLE"), False, False, Nothing, Nothing, False, False)
                If CancelAction = True Then Return
                ' An action without TYPE defaults to preview.
                Dim TypeAction As String = Isnull(Re("TYPE"), "prévisualiser").ToString.ToLower
                Select Case TypeAction
                    Case "prévisualiser"

                        Dim PolyQ As New PolyGrid With {.PolygridFromAction = Dr, .PolygridFromActionTitle = Title, .FixedRowHeight = Isnull(Re("HAUTEUR_LIGNE"), 0)}
                        Try
                            ' The grid id comes from ID, or from the title when ID is empty or
                            ' cannot be read.
                            If Isnull((Dr("ID")), "") <> "" Then
                                PolyQ.Id = Dr("ID")
                            Else
                                PolyQ.Id = Title
                            End If
                        Catch
                            PolyQ.Id = Title
                        End Try

                        ' The export id takes the title when there is one, otherwise the grid id;
                        ' a non-empty re-expanded TITLE replaces it just below.
                        PolyQ.IdExport = If(Title = "", PolyQ.Id, Title)

                        If Isnull(Re("TITLE"), "") <> "" Then
                            Title = ReplaceAccodanceAndExecuteSQL(GlobalFunctions.Pols.CurrentPol, GlobalFunctions.Pols.CurrentDatarow, Re("TITLE"), False, False, Nothing, Nothing, False, False)
                            If Title <> "" Then PolyQ.IdExport = Title
                        End If
                        PolyQ.IsReadOnly = True
                        PolyQ.IsActionQuery = True
                        PolyQ.NotInsertedRow = True
                        PolyQ.NotDeletedRow = True
                        Dim FixedCol As Int16 = Isnull(Re("GELEE"), 0)
                        ' With TC_COLONNES set, the data is pivoted first (TC_VALEURS as value,
                        ' TC_TOTAL_LIGNE for the row total); otherwise the grid runs the SQL
                        ' itself. GELEE gives the number of frozen columns.
                        If Isnull(Re("TC_COLONNES"), "") <> "" Then
                            PolyQ.LoadData(GetTcDataTable(SQL, Isnull(Re("TC_COLONNES"), ""), Isnull(Re("TC_VALEURS"), ""), Isnull(Re("TC_TOTAL_LIGNE"), False)), True, True, True, FixedCol)
                        Else
                            PolyQ.LoadData(Nothing, SQL, True, True, True, FixedCol)
                        End If
                        If PolyQ.CurrentDt Is Nothing Then Return
                        ' A result with no columns is treated as a finished processing step, and
                        ' the grid is discarded instead of opened.
                        If PolyQ.CurrentDt.Columns.Count = 0 Then
                            PolyQ.Dispose()
                            PolyQ = Nothing
                            PolyStatusInfos("Traitement Terminé", Nothing)
                            Return
                        End If

                        ' SANS_TOTAL is optional in the settings table; without it the total row
                        ' is shown.
                        If Re.Table.Columns.Contains("SANS_TOTAL") = True Then
                            PolyQ.ViewTotal = Not Isnull(Re("SANS_TOTAL"), False)
                        Else
                            PolyQ.ViewTotal = True
                        End If

                        PolyQ.Dock = DockStyle.Fill
                        ' Earlier grid tabs with the same title are closed so the new result
                        ' replaces them. The list is walked from the end, so closing a tab does
                        ' not shift the indices still to be visited.
                        For i = PTab.Lp.Count - 1 To 0 Step -1
                            Dim Tab = PTab.Lp(i)
                            If Tab.Title = Title AndAlso Tab.CurrentObject IsNot Nothing Then
                                If Tab.CurrentObject.GetType() Is GetType(PolyGrid) Then
                                    PTab.CloseTab(PTab.Lp(i), True)
                                End If
                            End If
                        Next
                        GlobalFunctions.Pols.PTab.IsSubAction = False
                        AddInSPPanel(PolyQ, Isnull(Re("SECONDPANEL"), False), Title, ColorTab)
                        PolyQ.Visible = True
                        CPMnu.LoadData("xquery", Nothing, True, False)

                    Case "exécuter"
                        Dim CptAvancement As Integer = 1
                        ' The progress settings are cleared before starting, so the loop below
                        ' does not show a message left by an earlier run.
                        XQuery = -10
                        Pold.SetConfig("Query_Avancement_Msg", "")
                        Pold.SetConfig("Query_Avancement_Percent", "")
                        Task.Run(Sub()
                                     Pold.GetDataQuery(SQL)
                                     XQuery = -100
                                 End Sub)
                        Dim Msg As String

                        ' The UI thread polls every 100 ms while the query runs. It shows the
                        ' server-side message, or a waiting text whose dots cycle from 1 to 10,
                        ' and DoEvents keeps the window responsive.
                        Do While XQuery = -10
                            Msg = Pold.GetDataScalar("SELECT dbo.getconfig('Query_Avancement_Msg')", False, False, 30000)
                            If Msg = "" Then
                                PolyStatusInfos("Exécution en cours de votre requête, veuillez patienter" & StrDup(CptAvancement, "."), Nothing)
                                CptAvancement = CptAvancement + 1
                                If CptAvancement = 11 Then CptAvancement = 1
                            Else
                                PolyStatusInfos(Msg, Nothing)
                            End If
                            Try
                                ' An empty or non-numeric percentage is ignored, leaving the
                                ' progress bar as it was.
                                StProgress.Value = Pold.GetDataScalar("SELECT dbo.getconfig('Query_Avancement_Percent')", False, False, 30000)
                            Catch
                            End Try
                            System.Windows.Forms.Application.DoEvents()
                            Sleep(100)

                        Loop

                        PolyStatusInfos("Traitement Terminé", Nothing)
                    Case "exécuter en parallèle"

                        ' Runs in the background with no completion tracking or status message.
                        Task.Run(Sub()
                                     Pold.GetDataQuery(SQL, "")
                                 End Sub)

                    Case "envoyer par mail"

                        ' The query result is saved as a file only when there is SQL and the
                        ' action is not dispatched; the default path is Query.txt in the startup
                        ' folder, with a tab separator.
                        If SQL <> "" And Not Isnull(Re("MAIL_DISPATCH"), False) Then
                            If FileExport = "" Then FileExport = Application.StartupPath & "\Query.txt"
                            Try
                                SaveDataTableToFile(SQL, FileExport, Isnull(Re("FILE_APPEND"), False), Isnull(Re("FILE_HEADER"), False), Isnull(Re("FILE_SEPARATOR"), vbTab), Isnull(Re("FILE_OPEN"), False), Isnull(Re("FILE_ENCODING"), ""))
                            Catch ex As Exception
                                PolyMessage("Erreur lors de la sauvegarde du fichier : " & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            End Try
                        Else
                            FileExport = Nothing
                        End If

                        ' The export file heads the attachment list, followed by files gathered
                        ' for "DOC" and then "ATTACH".
                        Dim Files As String() = {FileExport}
                        GetFilesAssociatesDocs(GlobalFunctions.Pols.CurrentPol, Files, Re, "DOC")
                        GetFilesAssociatesDocs(GlobalFunctions.Pols.CurrentPol, Files, Re, "ATTACH")
                        If Isnull(Re("MAIL_DISPATCH"), False) Then
                            ' In dispatch mode each row of the query is one mail, and its first
                            ' five columns are read by position as recipient, CC, BCC, subject and
                            ' body.
                            Dim DtDis As DataTable = GlobalFunctions.Pold.GetDataQuery(SQL, "", True, False, True, Nothing, 30000, False, False)
                            If DtDis Is Nothing Then Return
                            If DtDis.Columns.Count < 5 Then
                                PolyMessage(App.Traduction("Le paramétrage de votre requête doit comporter au moins 5 Colonnes") & vbNewLine & App.Traduction("Mail destinataire, CC, CCI, Objet, Corps du message") & vbNewLine & App.Traduction("car la case dispatch est cochée."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Return
                            End If
                            DtDis.Columns(0).ColumnName = "MAIL_AD"
                            DtDis.Columns(1).ColumnName = "MAIL_CC"
                            DtDis.Columns(2).ColumnName = "MAIL_CCI"
                            DtDis.Columns(3).ColumnName = "MAIL_SUBJECT"
                            DtDis.Columns(4).ColumnName = "MAIL_BODY"
                            DtDis.Columns.Add("MAIL_DIRECTSEND", GetType(Boolean))
                            ' The other mail settings that ActionSendMail reads come from the action
                            ' unless the query returns them.
                            Dim MailCols As List(Of String) = {"TEXTBRUT", "MAIL_FROM", "ACCUSE_RECEPTION_MAIL", "ACCUSE_LECTURE_MAIL", "IMPORTANCE_MAIL"}.Where(Function(c) Not DtDis.Columns.Contains(c)).ToList
                            ' Missing mail settings are added with the action's column types, and
                            ' each row gets the action's values for them and for MAIL_DIRECTSEND.
                            For Each C As String In MailCols : DtDis.Columns.Add(C, Re.Table.Columns(C).DataType) : Next
                            For Each DrDis As DataRow In DtDis.Rows
                                DrDis("MAIL_DIRECTSEND") = Re("MAIL_DIRECTSEND")
                                For Each C As String In MailCols : DrDis(C) = Re(C) : Next
                                ActionSendMail(DrDis, Files)
                            Next
                            ' Returns so that the action row itself is not sent again as a mail
                            ' after the per-row mails.
                            Return
                        End If
                        ActionSendMail(Re, Files)

                    Case "fichier texte"

                        Try
                            ' Unlike the mail branch, the separator here defaults to an empty
                            ' string when FILE_SEPARATOR is null.
                            SaveDataTableToFile(SQL, FileExport, Isnull(Re("FILE_APPEND"), False), Isnull(Re("FILE_HEADER"), False), Isnull(Re("FILE_SEPARATOR"), ""), Isnull(Re("FILE_OPEN"), False), Isnull(Re("FILE_ENCODING"), ""))
                        Catch ex As Exception
                            PolyMessage("Erreur lors de la sauvegarde du fichier : " & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        End Try
                        ' The written file is mailed only when at least one of the recipient, CC
                        ' or BCC fields is filled.
                        If (Isnull(Re("MAIL_AD"), "") <> "" Or Isnull(Re("MAIL_CC"), "") <> "" Or Isnull(Re("MAIL_CCI"), "") <> "") Then
                            ActionSendMail(Re, {FileExport})
                        End If
                    Case "fichier xml"
                        ' The XML export takes its schema flag, root and child element names from
                        ' the settings row.
                        XmlUtilities.SaveDataTableToXml(SQL, FileExport, Isnull(Re("FILE_WITHSCHEMA"), False), Isnull(Re("FILE_OPEN"), False), Isnull(Re("FILE_ROOTXML"), ""), Isnull(Re("FILE_CHILDXML"), ""))
                End Select
            End If
        End If
    End Sub

#End Region
End Class
