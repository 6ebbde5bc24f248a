''' <summary>
''' Merges the people, user groups and the 'dbo' global administrator returned by one query into the
''' caller's table, then binds that table to the grid Pg and sets the two radio buttons from it. The
''' handler below writes the radio choice back into that same table, so it does nothing until
''' LoadData has set Dt.
''' </summary>
Public Class MenuVisibility
    Private Dt As DataTable

    Public Sub LoadData(Data As DataTable, Elt As XElement)
        Dt = Data

        'chargement des utilisateurs
        Dim DtMaj As DataTable = Pold.GetDataQuery("SELECT DESIGNATION, INACTIF, TYPE, GROUPE_UTILISATEUR FROM TIERS WHERE UTILISATEUR_SEQUOIA = 1 AND TYPE = 'Personnel'" & vbCrLf &
                                                 "                                                 UNION " & vbCrLf &
                                                 "                                                 SELECT DESIGNATION, INACTIF, TYPE, NULL FROM TIERS WHERE TYPE = 'Groupe Utilisateur'" & vbCrLf &
                                                 "                                                 UNION" & vbCrLf &
                                                 "                                                 SELECT VALEUR, INACTIF,'Groupe Utilisateur', NULL  FROM SYS_LISTE WHERE SYS_LISTE = 'Groupe Utilisateur'" & vbCrLf &
                                                 "                                                 UNION" & vbCrLf &
                                                 "                                                 SELECT 'dbo', 0, 'Administrateur Global', 'Administrateur Global'", "", False, False, False, Nothing, 30000, False, False)

        For Each DrMaj As DataRow In DtMaj.Rows
            ' Apostrophes are doubled so a name containing one cannot break the Select filter, and
            ' an existing row is reused rather than duplicated.
            Dim Drs As DataRow() = Dt.Select("UTILISATEUR = '" + DrMaj("DESIGNATION").ToString.Replace("'", "''") + "'")
            Dim Dr As DataRow
            If Drs.Length = 0 Then
                ' Only one value is passed, so only the first column is filled here.
                Dr = Dt.Rows.Add(DrMaj("DESIGNATION"))
            Else
                Dr = Drs(0)
            End If
            Dr("TYPE") = DrMaj("TYPE")
            Dr("GROUPE") = DrMaj("GROUPE_UTILISATEUR")
            Dr("INACTIF") = DrMaj("INACTIF")
            ' 'dbo' has type 'Administrateur Global', so it falls through to the blue case, and
            ' every group row becomes orange.
            Dr("__BackColor__UTILISATEUR") = If(DrMaj("TYPE") = "Personnel", "LightGreen", If(DrMaj("DESIGNATION") = "dbo", "LightBlue", "Orange"))
        Next


        Pg.NotDeletedRow = True
        Pg.NotInsertedRow = True
        Pg.LoadData(Elt, Dt, True, True, False)
        Pg.Bs.Sort = "TYPE, UTILISATEUR"
        ' This is the cell at row 0, column 2, taken after sorting by TYPE and then UTILISATEUR.
        Pg.CurrentCell = GetCellByRowColum(Pg, 0, 2)
        BuildSelectedZoneByCurrentCell(Pg)
        Pg.Focus()

        If Not Dt Is Nothing AndAlso Dt.Rows.Count > 0 Then
            ' Only the first row's INVERSE is read, and a null reads as False; an empty table
            ' leaves both buttons unchanged.
            RBV.Checked = General.Isnull(Dt.Rows(0)("INVERSE"), False)
            RBNV.Checked = Not RBV.Checked
        End If

    End Sub

    ''' <summary>
    ''' This runs for either button, and RBV.Checked alone decides the value written to every row.
    ''' </summary>
    Private Sub RBV_CheckedChanged(sender As Object, e As EventArgs) Handles RBV.CheckedChanged, RBNV.CheckedChanged
        If Not Dt Is Nothing Then
            For Each Dr As DataRow In Dt.Rows
                Dr("INVERSE") = RBV.Checked
            Next
        End If
    End Sub
End Class
