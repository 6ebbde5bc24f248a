' Handles two actions of the Polymorphes control, each driven by a configuration DataRow.
' ActionGraph turns a packed parameter string into graph and series tables and shows them in a
' PolyGraph, which is created and added to a panel only while NewGraph is False. ActionSendMail
' resolves each mail field of its row against the current polymorph row and passes the results to
' SendMail.
Imports System.Data.SqlClient
Imports System.Net.WebRequestMethods
Imports SQPZFunctions
Imports SQPZFunctions.General
Imports Sequoia_PX_NET.GlobalFunctions
Imports Sequoia_PX_NET.GlobalPolymorphe
Partial Public Class Polymorphes
    Inherits System.Windows.Forms.UserControl
#Region "Variables"
#End Region
#Region "Gestion Actions"

    Private Sub ActionGraph(Dr As DataRow)

        ' A null or empty PARAMETERS value does nothing and leaves NewGraph unchanged.
        If Isnull(Dr.Item("PARAMETERS"), "") <> "" Then
            Dim TableGraph As DataTable = Appli.TablesDefinition.GetGraph()
            Dim TableSerie As DataTable = Appli.TablesDefinition.GetGraphSeries()
            Dim DrParam As String() = Isnull(Dr.Item("PARAMETERS"), "").ToString.Split("¥")
            ' "¥" separates the graph part from the series part; "¦" and "¶" are the separators
            ' inside each part.
            If DrParam.Length >= 2 Then
                'Chargement des données du graph
                LoadDatatableWithStringValue(TableGraph, DrParam(0), "¦", "¶")
                'Chargement des données des series du graph
                LoadDatatableWithStringValue(TableSerie, DrParam(1), "¦", "¶")
                If NewGraph = False Then
                    Pgraph = New PolyGraph
                    ' The panel title comes from the first graph row, so the graph part must
                    ' produce at least one row.
                    AddInSPPanel(Pgraph, False, Isnull(TableGraph.Rows(0).Item("TITRE"), ""), DefaultBackColorAction)
                End If
                Pgraph.LoadData(TableGraph, TableSerie, NewGraph, Nothing)
                Pgraph.Dock = DockStyle.Fill
                Pgraph.Visible = False
                Pgraph.Visible = True
                Pols.CPMnu.LoadData("System__PolyGraph", GetXmlElementFromXElement(Appli.App.Xelt("xMenuGraph")), True, False)
            End If
            ' Set for any non-empty PARAMETERS, so later calls reload the existing Pgraph instead
            ' of adding another panel.
            NewGraph = True
        End If
    End Sub
    Private Sub ActionSendMail(drq As DataRow, Attachments() As String)
        Dim sTo As String = ReplaceAccodanceAndExecuteSQL(Me.CurrentPol, CurrentDatarow, Isnull(drq("MAIL_AD"), ""), False, False, Nothing, Nothing, False, False)
        Dim scc As String = ReplaceAccodanceAndExecuteSQL(Me.CurrentPol, CurrentDatarow, Isnull(drq("MAIL_CC"), ""), False, False, Nothing, Nothing, False, False)
        Dim scci As String = ReplaceAccodanceAndExecuteSQL(Me.CurrentPol, CurrentDatarow, Isnull(drq("MAIL_CCI"), ""), False, False, Nothing, Nothing, False, False)
        Dim Subj As String = ReplaceAccodanceAndExecuteSQL(Me.CurrentPol, CurrentDatarow, Isnull(drq("MAIL_SUBJECT"), ""), False, False, Nothing, Nothing, False, False)
        Dim mailBody As String = ReplaceAccodanceAndExecuteSQL(Me.CurrentPol, CurrentDatarow, Isnull(drq("MAIL_BODY"), ""), False, False, Nothing, Nothing, False, False)
        Dim directsend As Boolean = Isnull(drq("MAIL_DIRECTSEND"), False)
        Dim textbrut As Boolean
        Dim mailFrom As String = ""
        ' TEXTBRUT and MAIL_FROM are read inside Try blocks, so a missing column or a failed
        ' conversion leaves False and an empty sender.
        Try
            textbrut = CBool(Isnull(drq("TEXTBRUT"), False))
        Catch
        End Try
        Try
            mailFrom = ReplaceAccodanceAndExecuteSQL(Me.CurrentPol, CurrentDatarow, Isnull(drq("MAIL_FROM"), ""), False, False, Nothing, Nothing, False, False)
        Catch
        End Try
        ' Line breaks in resolved recipient lists become separators, so "a@x" CR "b@y" becomes
        ' "a@x;b@y".
        sTo = sTo.Replace(ChrW(13), ";")
        scc = scc.Replace(ChrW(13), ";")
        scci = scci.Replace(ChrW(13), ";")
        SendMail(Me.CurrentPol, sTo, Subj, mailBody, Attachments, mailFrom, directsend, scc, scci, "Default", textbrut, CBool(Isnull(drq("ACCUSE_RECEPTION_MAIL"), False)), CBool(Isnull(drq("ACCUSE_LECTURE_MAIL"), False)), Isnull(drq("IMPORTANCE_MAIL"), ""))
    End Sub

#End Region

End Class
