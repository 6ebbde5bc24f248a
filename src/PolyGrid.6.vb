' Handles clicks on the control's TS items. These export the filtered and sorted rows to an Excel
' workbook, copy field placeholders or rows as XML to the clipboard, merge rows into a Word
' document, gather mail addresses, search Outlook and change records. Most handlers read the
' current row (CurrentDr), the current cell, or SelectedRows and SelectedCells. Layout changes are
' stored in TemporaryHidden or TemporaryFreeze and then applied by calling PolyGridInitPaint and
' refreshing. The export writes one timestamped file in stages: a two-row title block, the data
' from A4, an optional totals row, then print settings, and finally opens the file.
Imports Sequoia_PX_NET.GlobalPolymorphe
Imports Sequoia_PX_NET.GlobalFunctions
Imports SQPZFunctions.General
Imports SQPZFunctions.Appli
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.Intrinsics
Imports System.Drawing.Drawing2D
Imports System.Text
Imports SQPZFunctions.Export

Partial Public Class PolyGrid
    Inherits UserControl

    Private Sub TSExportXls_Click(sender As Object, e As EventArgs) Handles TSExportXls.Click
        ' The title has three sources. It starts from Id, with "__PolySearch" replaced. A
        ' non-empty Pol.PolT.Libs overrides it, and a non-empty IdExport overrides both, so
        ' IdExport wins whenever it is set.
        Dim title As String = If(Id <> "", Id.Replace("__PolySearch", " Base de recherche"), "")
        Dim startTime As Date = Now
        If Pol IsNot Nothing AndAlso Pol.PolT IsNot Nothing AndAlso Pol.PolT.Libs <> "" Then
            title = Pol.PolT.Libs
        End If
        If IdExport <> "" Then
            title = IdExport
        End If
        ' The name carries the time to the second and sits in the Temp folder under the startup
        ' path. Every later InsertData and AdjustPrint call in this handler targets this same
        ' file.
        Dim fileName As String = Application.StartupPath & "\Temp\Export Sequoia " & Now.ToString("ddMMyy HHmmss") & ".xlsx"
        Dim header As New DataTable
        header.Columns.Add("Value")
        header.Columns.Add("__ForeColor__All")
        header.Columns.Add("__Font__All")
        ' Line breaks of any kind become spaces so the title stays on one line. Each row carries
        ' its own colour and a "family;size;style" font through the two __…__All columns.
        header.Rows.Add(title.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " "), "LightCoral", "Arial;20;Bold")
        header.Rows.Add("Exporté de Séquoia le " & DateTime.Now.ToString("dd/MM/yy HH:mm:ss"), "Black", "Arial;12;Normal")
        ' The title block goes first into the new file. The data is written later from A4, so the
        ' two blocks stay apart.
        XlsExport.InsertData(fileName, header, Nothing, Nothing, "A1", "A2", False, False, False, False, False)

        Dim polyColumns As New List(Of SQPZFunctions.Polymorphe.PolyColumn)
        Dim rowIndex As Integer = CurrentCell.Row
        Dim colIndex As Integer = CurrentCell.Column
        Dim vValue As Integer = Vs.Value
        Dim hValue As Integer = Hs.Value
        ' The current row and column and the Vs and Hs values are saved first. GotoCell is called
        ' with the negated position, then with the saved one, and the values are restored, so the
        ' user's place is put back once the column definitions are built.
        GlobalPolymorphe.GotoCell(Me, -rowIndex, -colIndex, True)
        For Each [structure] As PolyCellStructure In Columns
            ' Each column definition is built from the structure's Xml and CurrentDt. This keeps
            ' the exported columns in the grid's column order.
            polyColumns.Add(New SQPZFunctions.Polymorphe.PolyColumn([structure].Xml, CurrentDt))
        Next
        GlobalPolymorphe.GotoCell(Me, rowIndex, colIndex, True)
        Vs.Value = vValue
        Hs.Value = hValue

        Dim data As DataTable = Nothing
        Dim filter As String = Isnull(Bs.Filter, "")
        Dim sort As String = Isnull(Bs.Sort, "")
        ' Without a sort, rows are ordered by a ___NaturalIndex___ column numbered from table
        ' order. For example, three rows get 0, 1 and 2, so Select returns them as stored. The
        ' column stays on CurrentDt afterwards.
        If sort = "" Then
            sort = "___NaturalIndex___"
            If Not CurrentDt.Columns.Contains("___NaturalIndex___") Then
                CurrentDt.Columns.Add("___NaturalIndex___", GetType(Integer))
            End If
            For index As Integer = 0 To CurrentDt.Rows.Count - 1
                CurrentDt.Rows(index)("___NaturalIndex___") = index
            Next
        End If
        Try
            ' CopyToDataTable throws when no row matches the filter, and Select throws on a bad
            ' filter. Either way data stays Nothing and only the title block is written.
            data = CurrentDt.Select(filter, sort).CopyToDataTable()
        Catch ex As Exception
        End Try

        If data IsNot Nothing Then
            Dim rtb As New RichTextBox
            For Each dataRow As DataRow In data.Rows
                For Each dataColumn As DataColumn In data.Columns
                    ' String cells that begin with an RTF header are turned into plain text
                    ' through one reused RichTextBox. This changes only the copied table, not
                    ' CurrentDt.
                    If dataColumn.DataType Is GetType(String) AndAlso dataRow(dataColumn.ColumnName) IsNot DBNull.Value AndAlso dataRow(dataColumn.ColumnName).StartsWith("{\rtf1") Then
                        rtb.Rtf = dataRow(dataColumn.ColumnName)
                        dataRow(dataColumn.ColumnName) = rtb.Text
                    End If
                Next
            Next
            XlsExport.InsertData(fileName, data, polyColumns, Nothing, "A4", Nothing, True, True, True, True, False)
            If ViewTotal Then
                Try
                    ' The totals table clones CurrentDt's schema. It drops the primary key, allows
                    ' nulls and clears defaults, so the new row holds only the totals.
                    header = CurrentDt.Clone()
                    header.PrimaryKey = Nothing
                    For Each totalColumn As DataColumn In header.Columns
                        totalColumn.AllowDBNull = True
                        If Not totalColumn.AutoIncrement Then
                            totalColumn.DefaultValue = Nothing
                        End If
                    Next
                    Dim totalRow As DataRow = header.NewRow()
                    Dim hasTotal As Boolean = False
                    For Each [structure] As PolyCellStructure In Columns
                        ' Only columns with a non-zero TSum get a value. If every total is zero,
                        ' no totals row is written at all.
                        If [structure].TSum <> 0 Then
                            totalRow([structure].FieldNameWithoutAccodance) = [structure].TSum
                            hasTotal = True
                        End If
                    Next
                    If hasTotal Then
                        For Each formatColumn As DataColumn In header.Columns
                            If formatColumn.ColumnName.StartsWith("__Format", StringComparison.CurrentCultureIgnoreCase) Then
                                ' The __Format columns are copied from the last exported row, so
                                ' the totals row is styled like the data.
                                totalRow(formatColumn.ColumnName) = data.Rows(data.Rows.Count - 1)(formatColumn.ColumnName)
                            End If
                        Next
                        header.Rows.Add(totalRow)
                        ' The totals row goes at row count plus 6. For example, with 10 exported
                        ' rows it lands at A16.
                        XlsExport.InsertData(fileName, header, polyColumns, Nothing, "A" & (data.Rows.Count + 6), Nothing, False, True, True, False, False)
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        Try
            ' The print area runs from A1 to the cell at the column count and row count plus 6.
            ' Any failure here, including data being Nothing, skips the print setup silently.
            Dim lastCell As String = XlsExport.GetCellRef(polyColumns.Count, data.Rows.Count + 6, True)
            XlsExport.AdjustPrint(fileName, "Sheet1", String.Format("$A$1:{0}", lastCell), "A1:G5")
        Catch ex As Exception
        End Try

        ' The status bar shows the elapsed time with three decimals before the file is opened.
        GlobalFunctions.StInfos.Text = "Export terminé en " & (Now - startTime).TotalSeconds.ToString("0.000") & " secondes"
        GlobalFunctions.FollowHyperLink(fileName)
    End Sub

    Private Sub TSTab_Click(sender As Object, e As EventArgs) Handles TSTab.Click
        ' MassModification is true only when the control is not in grid mode. It is set before
        ' TopOrBottom is called.
        Pol.MassModification = Not IsGrid
        Pol.TopOrBottom(Me)
    End Sub

    Private Sub TSCopyPublipostage_Click(sender As Object, e As EventArgs) Handles TSCopyPublipostage.Click
        Dim fields As String = ""
        ' Each selected cell whose field exists in CurrentDt adds a placeholder. For example,
        ' fields NOM and VILLE give "{NOM}{VILLE}". With no match, an empty string is copied.
        For Each cell As PolyCell In SelectedCells
            If CurrentDt.Columns.Contains(cell.FieldNameWithoutAccodance) Then
                fields += "{" + cell.FieldNameWithoutAccodance + "}"
            End If
        Next
        GlobalFunctions.CopyToClipboard(fields)
    End Sub

    Private Sub TSCopyXml_Click(sender As Object, e As EventArgs) Handles TSCopyXml.Click
        If CurrentDt IsNot Nothing Then
            ' Copy keeps the schema, and then the rows are cleared. Only the selected rows in grid
            ' mode, or the current row otherwise, are re-added from their ItemArray values.
            Dim dtExport As DataTable = CurrentDt.Copy()
            dtExport.TableName = "ExportXml"
            dtExport.Rows.Clear()
            If IsGrid Then
                For Each row As DataRow In SelectedRows
                    dtExport.Rows.Add(row.ItemArray)
                Next
            Else
                dtExport.Rows.Add(CurrentDr.ItemArray)
            End If
            Dim ms As New IO.MemoryStream
            dtExport.WriteXml(ms, True)
            ' The root element that WriteXml produces is renamed. Each row appears as an ExportXml
            ' element because of the TableName set above.
            GlobalFunctions.CopyToClipboard(Encoding.UTF8.GetString(ms.ToArray()).Replace("<DocumentElement>", "<SequoiaPX_Data>").Replace("</DocumentElement>", "</SequoiaPX_Data>"))
        End If
    End Sub

    Private Sub TSDocX_Click(sender As Object, e As EventArgs) Handles TSDocX.Click
        If CurrentDr IsNot Nothing Then
            Dim dialog As New OpenFileDialog With {.Filter = "Document Word|*.docx"}
            If dialog.ShowDialog() <> DialogResult.Cancel Then
                Dim result As String
                ' With no selected rows, only the current row is merged.
                If SelectedRows.Count = 0 Then
                    result = WordExport.Fusion(dialog.FileName, "", New List(Of DataRow) From {CurrentDr})
                Else
                    result = WordExport.Fusion(dialog.FileName, "", SelectedRows)
                End If
                ' A result that begins with "ERR:" is shown as a message. Any other result is
                ' taken as the produced file's path and opened.
                If result.StartsWith("ERR:") Then
                    GlobalFunctions.PolyMessage(result, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                GlobalFunctions.FollowHyperLink(result)
            End If
        End If
    End Sub

    Private Sub TSSendMail_Click(sender As Object, e As EventArgs) Handles TSSendMail.Click
        Dim mails As New StringBuilder
        Dim mailColumn As String = ""
        ' The loop keeps overwriting mailColumn, so the last column whose lower-cased name
        ' contains "mail" is the one used.
        For Each column As DataColumn In CurrentDt.Columns
            If column.ColumnName.ToLower().Contains("mail") Then
                mailColumn = column.ColumnName
            End If
        Next
        If mailColumn = "" Then
            GlobalFunctions.PolyMessage(App.Traduction("Pour Définir une colonne d'adresse mail, vous devez possédez au moins une colonne qui contienne 'mail' dans son nom"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        For Each drv As DataRowView In Bs
            ' Only non-empty values containing "@" are kept. Each is followed by ";", so the list
            ' ends with a separator. All of them go to SendMail in a single argument.
            If Isnull(drv(mailColumn), "") <> "" AndAlso drv(mailColumn).contains("@") Then
                mails.Append(drv(mailColumn))
                mails.Append(";")
            End If
        Next
        GlobalFunctions.SendMail(Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, False, Nothing, mails.ToString(), "Default", False, False, False, "")
    End Sub

    Private Sub TSSearchOl_Click(sender As Object, e As EventArgs) Handles TSSearchOl.Click
        Try
            ' Outlook is reached through late binding. When it reports no active window, its
            ' executable is started and the loop below waits for it.
            Dim outlook As Object = CreateObject("Outlook.Application", "")
            If outlook.ActiveWindow() Is Nothing Then
                Process.Start("outlook.exe")
            End If
            Dim startTime As Date = Now
            Dim explorer As Object
            Do
                explorer = Nothing
                Try
                    explorer = outlook.ActiveExplorer()
                    explorer.ClearSearch()
                    ' The search text is the current row's value in the current cell's field.
                    explorer.Search(CurrentDr(CurrentCell.FieldNameWithoutAccodance).ToString(), 1)
                    Exit Do
                Catch searchEx As Exception
                    ' A retry happens only while no explorer was obtained and under 30 seconds
                    ' have passed. If the explorer exists but the search fails, the loop exits and
                    ' the explorer is still shown. After the timeout, Display fails on Nothing and
                    ' the outer Catch shows the message.
                    If explorer Is Nothing AndAlso startTime.AddSeconds(30) >= Now Then
                        Continue Do
                    End If
                    Exit Do
                End Try
            Loop
            explorer.Display()
            explorer.Activate()
        Catch ex As Exception
            MsgBox(ex.Message & ", la fonctionnalité ne fonctionne qu'avec Outlook 2007 minimum", MsgBoxStyle.OkOnly, "Polymorphe.TSSearchOl_Click")
        End Try
    End Sub

    Private Sub TSGed_Click(sender As Object, e As EventArgs) Handles TSGed.Click
        If Pol IsNot Nothing Then
            ' Opening the document view needs a selected row, so the user is warned and nothing is
            ' loaded without one.
            If CurrentDr Is Nothing Then
                GlobalFunctions.PolyMessage(App.Traduction("Pour créer un nouveau dossier, vous devez d'abord sélectionner un Tiers, une en-tête ou un article"), "Séquoia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            GlobalPolymorphe.LoadGed(Me, True)
        End If
    End Sub

    Private Sub Ts_Unlock_Click(sender As Object, e As EventArgs) Handles Ts_Unlock.Click
        ' A read-only SOLDE column blocks the reset before any row is touched.
        If CurrentDr.Table.Columns("SOLDE").ReadOnly Then
            GlobalFunctions.PolyMessage(App.Traduction("Ce champ solde est en lecture seule, vous ne pouvez pas le déverrouiller"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        ' In grid mode with a selection, each selected row gets SOLDE 0, is saved one by one, and
        ' then all data is refreshed. Otherwise only the current row is reset and refreshed.
        If IsGrid And SelectedRows.Count > 0 Then
            For Each row As DataRow In SelectedRows
                row("SOLDE") = 0
                Pold.SaveDataRow(row, True, "")
            Next
            Pol.RefreshDatas()
        Else
            CurrentDr("SOLDE") = 0
            Pold.SaveDataRow(CurrentDr, True, "")
            Pol.RefreshCurrentData(Pol)
        End If
        Try
            ' The follow-up actions run only for TIERS_SUIVI when the current cell is SOLDE.
            ' Errors are ignored so they cannot undo the saves above.
            If Pol.TableMain = "TIERS_SUIVI" And CurrentCell.FieldNameWithoutAccodance = "SOLDE" Then
                GlobalFunctions.Pols.TestActionForUser()
            End If
        Catch ex As Exception
        End Try
        Try
            ' Pol.Gr.Pl is refreshed only for PLANNING_TACHES and only when it is set. Errors are
            ' ignored here too.
            If Pol.TableMain = "PLANNING_TACHES" And Pol.Gr.Pl IsNot Nothing Then
                Pol.Gr.Pl.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This one handler serves both items. The sender decides between hiding the selected columns
    ''' and clearing the hidden list.
    ''' </summary>
    Private Sub TSHideColumn_Click(sender As Object, e As EventArgs) Handles TSHideColumn.Click, TSViewAllColumn.Click
        If sender Is TSHideColumn Then
            If TemporaryHidden Is Nothing Then
                TemporaryHidden = New List(Of String)
            End If
            For Each cell As PolyCell In SelectedCells
                ' Null cells and fields already hidden are skipped, so the list holds each field
                ' name at most once.
                If cell IsNot Nothing AndAlso Not TemporaryHidden.Contains(cell.FieldNameWithoutAccodance) Then
                    TemporaryHidden.Add(cell.FieldNameWithoutAccodance)
                End If
            Next
        Else
            TemporaryHidden = Nothing
        End If
        ' The saved column configuration is blanked. It is keyed by Id when there is no Pol and by
        ' Pol.Idp otherwise.
        App.SetConfigElement("Polygrid_MyColumns\" & If(Pol Is Nothing, Id, Pol.Idp), "")
        GlobalPolymorphe.PolyGridInitPaint(Me)
        Me.Refresh()
        GlobalPolymorphe.PolyGridInitPaint(Me)
        Me.Refresh()
    End Sub

    Private Sub TSFrozen_Click(sender As Object, e As EventArgs) Handles TSFrozen.Click
        ' The state is read from the item's text, so both labels must match these literals
        ' exactly. Freezing stores the current cell's field name, and unfreezing stores an empty
        ' string.
        If TSFrozen.Text = "Geler les colonnes" Then
            TemporaryFreeze = CurrentCell.FieldNameWithoutAccodance
            TSFrozen.Text = "Dégeler les colonnes"
        Else
            TemporaryFreeze = ""
            TSFrozen.Text = "Geler les colonnes"
        End If
        GlobalPolymorphe.PolyGridInitPaint(Me)
        Me.Refresh()
    End Sub

    Private Sub TSNavigator_Click(sender As Object, e As EventArgs) Handles TSNavigator.Click
        ' The navigator opens only for ET_GLOBAL with an ID column, or for LG_GLOBALE with an
        ' ID_ET column.
        If Pol IsNot Nothing AndAlso Pol.CurrentDr IsNot Nothing AndAlso {"ET_GLOBAL", "LG_GLOBALE"}.Contains(Pol.TableMain) AndAlso Not (Pol.TableMain = "ET_GLOBAL" And Not Pol.CurrentDt.Columns.Contains("ID")) AndAlso Not (Pol.TableMain = "LG_GLOBALE" And Not Pol.CurrentDt.Columns.Contains("ID_ET")) Then
            ' A single shared navigator is created on first use and reused afterwards. The key
            ' read from the current row must cast to a Guid.
            If GlobalFunctions.ElNav Is Nothing Then
                GlobalFunctions.ElNav = New ElNavigator()
            End If
            GlobalFunctions.ElNav.LoadData(CType(CurrentDr(If(Pol.TableMain = "ET_GLOBAL", "ID", "ID_ET")), Guid))
            GlobalFunctions.ElNav.Show()
        End If
    End Sub

    Private Sub TSRgpd_Click(sender As Object, e As EventArgs) Handles TSRgpd.Click
        ' Only a session whose user name is "dbo" may erase personal data.
        If Pold.Username <> "dbo" Then
            GlobalFunctions.PolyMessage("Le droit à l'oubli n'est possible que si vous êtes connecté en Administrateur (sa)", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If
        ' The confirmation defaults to No, so pressing Enter does not erase anything.
        If GlobalFunctions.PolyMessage("Toutes les données personnelles de " + Isnull(CurrentDr("DESIGNATION"), "") + " (Téléphone, Portable, Mail), des tables tiers, adresses ainsi que l'ensemble des en-têtes seront effacées de la base de données." + vbCrLf &
                                       "Les données publiques nom et adresse sont conservées conformément à la loi. " &
                                       "Si des données personnelles concernant " + Isnull(CurrentDr("DESIGNATION"), "") + " sont enregistrées dans d’autres tables que celles citées ci-dessus, " &
                                       "vous vous engagez à les supprimer par vous-même." & vbCrLf &
                                       "ATTENTION, CETTE ACTION EST IRREVERSIBLE. " & vbCrLf &
                                       "Si vous êtes d’accord, cliquez « oui ».", "Séquoia PX - Loi RGPD et droit à l'oubli", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' Single quotes in the code are doubled because it is placed inside SQL string
            ' literals.
            Dim tiers As String = CurrentDr("TIERS").ToString().Replace("'", "''")
            ' The queries clear contact fields in this order: the tiers' own and personal fields,
            ' addresses linked to the tiers, addresses linked to its ET_GLOBAL rows, then the
            ' ET_GLOBAL fields.
            Pold.ExecuteQuery("UPDATE TIERS SET TELEPHONE = NULL, TEL_PORTABLE = NULL, E_MAIL = NULL FROM TIERS WHERE TIERS = '" & tiers & "'", False, 0)
            Pold.ExecuteQuery("UPDATE TIERS SET TELEPHONE_PERSO = NULL, TEL_PORTABLE_PERSO = NULL, E_MAIL_PERSO = NULL FROM TIERS WHERE TIERS = '" & tiers & "'", False, 0)
            Pold.ExecuteQuery("UPDATE A SET A.TELEPHONE = NULL, A.TEL_PORTABLE = NULL, A.E_MAIL = NULL FROM TIERS T INNER JOIN ADRESSE A ON T.ID = A.LIEN WHERE T.TIERS = '" & tiers & "'", False, 0)
            Pold = Pold
            Pold.ExecuteQuery("UPDATE A SET A.TELEPHONE = NULL, A.TEL_PORTABLE = NULL, A.E_MAIL = NULL FROM ET_GLOBAL E INNER JOIN ADRESSE A ON E.ID = A.LIEN WHERE E.TIERS = '" & tiers & "'", False, 0)
            Pold.ExecuteQuery("UPDATE ET_GLOBAL SET TELEPHONE = NULL, TEL_PORTABLE = NULL, E_MAIL = NULL WHERE TIERS = '" & tiers & "'", False, 0)
            ' A journal entry records the designation, or the tiers code when the designation is
            ' null.
            Pold.ExecuteQuery("INSERT SYS_JOURNAL_EVT (NOM_CHAMP, ANCIENNE_VALEUR) SELECT 'RGPD Droit à l''oubli','" & Isnull(CurrentDr("DESIGNATION"), tiers).ToString().Replace("'", "''") & "'", False, 0)
            Pol.RefreshCurrentData(Pol)
        End If
    End Sub

    Private Sub TSCreateIndex_Click(sender As Object, e As EventArgs) Handles TSCreateIndex.Click
        Dim fields As String = ""
        ' The FIELDNAME values of the selected rows are joined with commas, and the trailing comma
        ' is removed. With no selected rows the handler stops.
        For Each row As DataRow In SelectedRows
            fields += row("FIELDNAME") + ","
        Next
        If fields = "" Then Exit Sub
        fields = fields.Substring(0, fields.Length - 1)
        If GlobalFunctions.PolyMessage("Etes-vous certain de vouloir créer un Index sur les colonnes sélectionnées", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
            ' Tag names the table. For example, TIERS with NOM and VILLE creates
            ' IX_TIERS_NOM_VILLE on TIERS(NOM,VILLE).
            Pold.ExecuteQuery("CREATE NONCLUSTERED INDEX IX_" & Tag.ToString() & "_" & fields.Replace(",", "_") & " ON " & Tag.ToString() & "(" & fields & ")" & vbCrLf &
                              "                              WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]", True, 0)
        End If
    End Sub

    Private Sub TsGED_Delete_Click(sender As Object, e As EventArgs) Handles TsGED_Delete.Click
        ' The deletion itself is left to whatever handles GedDelete.
        RaiseEvent GedDelete()
    End Sub

    Private Sub TSGed_Rename_Click(sender As Object, e As EventArgs) Handles TSGed_Rename.Click
        ' The current row's NOM value is passed to EditCell for the rename.
        GlobalPolymorphe.EditCell(Me, CStr(CurrentDr("NOM")))
    End Sub
End Class
