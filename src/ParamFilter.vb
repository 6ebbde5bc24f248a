' Saves the linked grid's current filter under a title or lists the user's saved filters and
' reapplies the chosen one. Init must run first: it sets P and Id, loads the saved rows into Pg
' and picks save or pick mode. Each filter is a config entry keyed "FilterɎ<Id>Ɏ<title>", and a
' separate "FilterStartɎ<Id>" entry holds the ID of the start filter shown in DEMARRAGE.
Imports System.IO
Imports SQPZFunctions

Public Class ParamFilter
  Dim Dt As DataTable
  Dim P As PolyGrid
  Dim Id As String
  Sub Init(Po As PolyGrid, Save As Boolean)
    P = Po
    If P.Pol IsNot Nothing Then Id = P.Pol.Idp Else Id = P.Id
    ' TITLE is the third Ɏ-separated part of PARAMETRE, which is the saved title; single quotes
    ' are doubled for SQL.
    Dt = Pold.GetDataQuery("SELECT *, dbo.SPLIT(PARAMETRE, 'Ɏ', 3) TITLE FROM POLYCONFIG3 WHERE UTILISATEUR = USER AND PARAMETRE LIKE 'FilterɎ" & Id.Replace("'", "''") & "Ɏ%'", "POLYCONFIG3")
    If P.Pol IsNot Nothing Then
      Try
        ' Any failure to add the column, such as a column of that name already existing, is
        ' ignored.
        Dt.Columns.Add("DEMARRAGE", GetType(Boolean))
      Catch
      End Try
      Pg.LoadData(Appli.App.Xelt("SaveFilter"), Dt, , True, True)
    Else
      Pg.LoadData(Appli.App.Xelt("SaveFilterWithoutPol"), Dt, , True, True)
    End If
    Label1.Visible = Save
    TxtTitle.Visible = Save
    Pg.NotDeletedRow = Save
    Pg.NotInsertedRow = True
    Pg.IsReadOnly = Save
    If Save Then
      TxtTitle.Focus()
      BtnApply.Enabled = False
    End If
    Loadstart()
  End Sub
  Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
    Dim key, T As String, DR As DataRow()
    If TxtTitle.Visible Then
      DR = Dt.Select("TITLE = '" & TxtTitle.Text.Replace("'", "''") & "'")
      If DR.Count > 0 AndAlso PolyMessage("Le filtre existant sera remplacé, voulez-vous continuer ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, 0) = DialogResult.No Then Exit Sub
      Dim S As String = ""
      For i = 0 To P.CurrentFilter.Count - 1
        key = P.CurrentFilter.GetKey(i)
        Dim obj = P.CurrentFilter.Values(i)
        If Not obj Is Nothing And Not IsDBNull(obj) Then
          ' Each non-null filter entry is written as key, then Ð, then the value, then ¥;
          ' DataTable values are stored as XML with their schema.
          S &= key & "Ð"
          If obj.GetType = GetType(DataTable) Then
            Dim mstr As New System.IO.MemoryStream
            obj.WriteXml(mstr, System.Data.XmlWriteMode.WriteSchema)
            S &= System.Text.Encoding.Default.GetString(mstr.ToArray) & "¥"
            obj = New DataTable
            mstr.Position = 0
            obj.ReadXml(mstr)
          Else
            S &= obj & "¥"
          End If
        End If
      Next
      Pold.SetConfig("FilterɎ" & Id.Replace("'", "''") & "Ɏ" & TxtTitle.Text.Replace("'", "''"), S)
    Else
      If Pg.CurrentDr IsNot Nothing Then  ' CLIC SUR MON FILTRE
        RestoreFilterSaved(P, Pg.CurrentDr("VALEUR").ToString)
      End If
    End If
  End Sub
  ' Déplacement de RestoreFilterSaved dans GlobalPolymorphe
  Private Sub Pg_DoubleClick(sender As Object, e As EventArgs) Handles Pg.DoubleClick
    ' In pick mode TxtTitle is hidden, so the click restores the current row's VALEUR instead of
    ' saving.
    TxtTitle.Text = sender.CurrentDr?("TITLE")
    BtnApply.PerformClick
  End Sub
  Private Sub Pg_ValueValidate(Pg As PolyGrid, NewValue As Object) Handles Pg.ValueValidate
    If Pg.CurrentCell.FieldName = "{DEMARRAGE}" Then
      If NewValue Then
        Pold.SetConfig("FilterStartɎ" & Id.Replace("'", "''"), Pg.CurrentDr("ID"))
      Else
        ' Zero means no start filter, because Loadstart only updates the flags when the stored
        ' value is above zero.
        Pold.SetConfig("FilterStartɎ" & Id.Replace("'", "''"), 0)
      End If
    End If
    Loadstart()
  End Sub
  Private Sub Loadstart()
    Dim row As DataRow
    Dim sT As String, iStart As Integer
    Try
      sT = Isnull(Pold.GetConfig("FilterStartɎ" & Id.Replace("'", "''")), "")
      ' An empty or non-numeric setting gives 0.
      iStart = If(IsNumeric(sT), sT, 0)
      If iStart > 0 And Pg.CurrentDt.Columns.Contains("DEMARRAGE") Then
        For Each row In Pg.CurrentDt.Rows
          ' Only the row whose ID matches is flagged, so with iStart 7 only the row with ID 7
          ' becomes True.
          row("DEMARRAGE") = row("ID") = iStart
        Next
      End If
    Catch
    End Try
  End Sub

  Private Sub TxtTitle_TextChanged(sender As Object, e As EventArgs) Handles TxtTitle.TextChanged
    BtnApply.Enabled = TxtTitle.Text <> ""
  End Sub
End Class
