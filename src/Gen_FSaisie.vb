' A dialog that takes a date range, weekday checkboxes, a start and end time and an absence type,
' then acts for the personnel codes in LPersonnel. It can create or delete one FICHE_SAISIE entry
' per matching day, or, in demand mode, submit one absence request for the whole range. The
' constructor's flag picks the list source, labels and stored procedure. StartDate and EndDate are
' set by the calendar in LlPeriod_Click and read by both buttons. LPersonnel must be set by the
' caller before either button is used, since every query embeds it.
Imports SQPZFunctions
Public Class Gen_FSaisie
    ''' <summary>
    ''' Both start at Date.Today, so their time of day is midnight and the hours and minutes from
    ''' TxtStart and TxtEnd are added on top.
    ''' </summary>
    Private StartDate, EndDate As Date 'Bornes du liens
    Private _LPersonnel As String
    Private _Demand As Boolean

    Public Sub New(Demand As Boolean)

        InitializeComponent()
        _Demand = Demand
        StartDate = Date.Today
        EndDate = Date.Today
        UpdateField()

        ' The parameter holds the default start and end times separated by ";" or ","; semicolons
        ' become commas so one split handles both, e.g. "08:00;17:00" fills 08:00 and 17:00.
        Dim DefaultHours As String = Pold.GetParameter("Générateur_Horaire_Defaut", "").Replace(";", ",")
        If DefaultHours <> "" Then
            TxtStart.Text = DefaultHours.Split(",")(0)
            TxtEnd.Text = DefaultHours.Split(",")(1)
        End If

        ' Demand mode reads types from a different view and hides Delete, leaving only the submit
        ' path.
        If Not _Demand Then
            LoadComboList(PgAffec, "", "SELECT * FROM Generateur_Saisie", True, False, TxtComm.Width, 0, "*")
        Else
            LoadComboList(PgAffec, "", "SELECT * FROM Generateur_Saisie_Demand", True, False, TxtComm.Width, 0, "*")
            BtnOk.Text = "Faire la demande"
            Me.Text = "Demande d'absence"
            Btn_Delete.Visible = False
        End If

    End Sub

    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles BtnOk.Click

        If PgAffec.SelectedValue = "" Then
            PolyMessage(App.Traduction("Vous devez sélectionner un type d'absence."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Exit Sub
        End If

        If PolyMessage(App.Traduction("Etes-vous certain de vouloir " & If(_Demand, "faire cette demande d'absence", "générer des lignes de saisies") & ", en fonction des critères sélectionnés."), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub
        Dim StartSaisie, EndSaisie As Date
        If Not _Demand Then
            ' The To bound makes the range inclusive: a Monday to Wednesday range gives i = 0, 1,
            ' 2, and each day is kept only if Test accepts its weekday.
            For i As Integer = 0 To DateDiff(DateInterval.Day, StartDate, EndDate)
                StartSaisie = StartDate.AddDays(i)
                If Not Test(StartSaisie) Then Continue For
                ' The end is built from the bare day before StartSaisie is shifted, because
                ' StartSaisie is reused. With TxtStart 08:30 and TxtEnd 17:00, end is the day at
                ' 17:00 and start the day at 08:30. Reversing the order would add 17 hours on top
                ' of 08:30.
                EndSaisie = StartSaisie.AddHours(Math.Floor(CDbl(TxtEnd.Text.Split(":")(0))))
                EndSaisie = EndSaisie.AddMinutes(Math.Floor(CDbl(TxtEnd.Text.Split(":")(1))))
                StartSaisie = StartSaisie.AddHours(Math.Floor(CDbl(TxtStart.Text.Split(":")(0))))
                StartSaisie = StartSaisie.AddMinutes(Math.Floor(CDbl(TxtStart.Text.Split(":")(1))))
                ' Dates go as "dd/MM/yy HH:mm" text, so the server must read them day-first.
                ' Quotes in the type and comment are doubled, and an empty comment is sent as
                ' NULL.
                Pold.ExecuteQuery("EXEC Generateur_Saisie_Traitement '" & StartSaisie.ToString("dd/MM/yy HH:mm") & "','" & EndSaisie.ToString("dd/MM/yy HH:mm") & "','" & Replace(CStr(PgAffec.SelectedValue), "'", "''") & "','" & LPersonnel & "'," & If(TxtComm.Text = "", "NULL", "'" & TxtComm.Text.Replace("'", "''") & "'"), False, 0)
            Next
            PolyMessage(App.Traduction("La génération a été effectuée avec succès."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            'Génération de la période
            Dim Period As String = (If(ChLundi.Checked, "Lundi,", "") & If(ChMardi.Checked, "Mardi,", "") & If(ChMercredi.Checked, "Mercredi,", "") & If(ChJeudi.Checked, "Jeudi,", "") & If(ChVendredi.Checked, "Vendredi,", "") & If(ChSamedi.Checked, "Samedi,", "") & If(ChDimanche.Checked, "Dimanche,", ""))
            If Period = "" Then
                PolyMessage(App.Traduction("Vous devez sélectionner au moins un jour."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' Drops the trailing comma, so "Lundi,Mardi," becomes "Lundi,Mardi".
            Period = Period.Substring(0, Period.Length - 1)
            ' Only one call is made. The start time is applied to the first day and the end time
            ' to the last, and the weekday list is passed instead of looping here.
            EndSaisie = EndDate.AddHours(Math.Floor(CDbl(TxtEnd.Text.Split(":")(0))))
            EndSaisie = EndSaisie.AddMinutes(Math.Floor(CDbl(TxtEnd.Text.Split(":")(1))))
            StartSaisie = StartDate.AddHours(Math.Floor(CDbl(TxtStart.Text.Split(":")(0))))
            StartSaisie = StartSaisie.AddMinutes(Math.Floor(CDbl(TxtStart.Text.Split(":")(1))))
            Pold.ExecuteQuery("EXEC Generateur_Saisie_Traitement_Demand '" & StartSaisie.ToString("dd/MM/yy HH:mm") & "','" & EndSaisie.ToString("dd/MM/yy HH:mm") & "','" & Replace(CStr(PgAffec.SelectedValue), "'", "''") & "','" & LPersonnel & "'," & If(TxtComm.Text = "", "NULL", "'" & TxtComm.Text.Replace("'", "''") & "'") & ",'" & Period & "'", False, 0)
            PolyMessage(App.Traduction("Votre demande d'absence a été transmise avec succès."), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            ' Only the demand path closes the form; generation leaves it open for further runs.
            Me.Close()
        End If

    End Sub

    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click
        If PolyMessage("Etes-vous certain de vouloir annuler les saisies sur les jours sélectionnées ?", "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1) = DialogResult.No Then Exit Sub
        Dim StartSaisie, EndSaisie As Date
        For i As Integer = 0 To DateDiff(DateInterval.Day, StartDate, EndDate)
            StartSaisie = StartDate.AddDays(i)
            If Not Test(StartSaisie) Then Continue For
            EndSaisie = StartSaisie.AddHours(Math.Floor(CDbl(TxtEnd.Text.Split(":")(0))))
            EndSaisie = EndSaisie.AddMinutes(Math.Floor(CDbl(TxtEnd.Text.Split(":")(1))))
            StartSaisie = StartSaisie.AddHours(Math.Floor(CDbl(TxtStart.Text.Split(":")(0))))
            StartSaisie = StartSaisie.AddMinutes(Math.Floor(CDbl(TxtStart.Text.Split(":")(1))))
            ' Rows match only if start and end equal, to the minute, the times currently typed,
            ' formatted as in generation. A type stored in either COMPOSANT or ARTICLE matches.
            ' "A,B" in LPersonnel becomes IN ('A','B').
            Pold.ExecuteQuery("DELETE FICHE_SAISIE WHERE DEBUT = '" & StartSaisie.ToString("dd/MM/yy HH:mm") & "' AND FIN = '" & EndSaisie.ToString("dd/MM/yy HH:mm") & "' AND ISNULL(COMPOSANT, ARTICLE) = '" & Replace(CStr(PgAffec.SelectedValue), "'", "''") & "' AND TIERS IN ('" & LPersonnel.Replace(",", "','") & "')", False, 0)
        Next

    End Sub

    ''' <summary>
    ''' Maps a date's weekday to its checkbox; every DayOfWeek value has a case, so the final False
    ''' is reached only through Case Else.
    ''' </summary>
    Private Function Test(D As Date) As Boolean
        Select Case D.DayOfWeek
            Case DayOfWeek.Monday
                Return ChLundi.Checked
            Case DayOfWeek.Tuesday
                Return ChMardi.Checked
            Case DayOfWeek.Wednesday
                Return ChMercredi.Checked
            Case DayOfWeek.Thursday
                Return ChJeudi.Checked
            Case DayOfWeek.Friday
                Return ChVendredi.Checked
            Case DayOfWeek.Saturday
                Return ChSamedi.Checked
            Case DayOfWeek.Sunday
                Return ChDimanche.Checked
            Case Else
        End Select
        Return False
    End Function

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        'Nous fermons simplement la fenêtre
        Me.Close()
    End Sub

    Private Sub UpdateField()
        ' A one-day range gets a single-date label, otherwise a from-to label; day and month names
        ' follow the current culture.
        If StartDate = EndDate Then
            LlPeriod.Text = "le " & StartDate.ToString("dddd dd MMMM yy")
            Exit Sub
        End If
        LlPeriod.Text = "du " & StartDate.ToString("dddd dd MMMM yy") & " au " & EndDate.ToString("dddd dd MMMM yy")
    End Sub

    Private Sub LlPeriod_Click(sender As Object, e As EventArgs) Handles LlPeriod.Click
        Dim Cal As New PolyCal3
        Dim CurrentDate As Date = Pold.GetDate

        ' The calendar opens on the current range, bounded two years either side of Pold.GetDate.
        ' Demand mode then narrows it to six months back and two years ahead of the local date.
        Cal.LoadData("Sélection d'une plage de date pour le générateur de saisie", StartDate, EndDate, CurrentDate.AddYears(-2), CurrentDate.AddYears(+2), True, False)
        If _Demand Then
            Cal.MinDate = Date.Today.AddMonths(-6) 'On peut se déplacer de 6 Mois.
            Cal.MaxDate = Date.Today.AddYears(2) 'On peut se projeter sur 2 ans
        End If
        Select Case Cal.ShowDialog(Me)
            Case DialogResult.OK
                StartDate = Cal.FirstSelectedDate
                EndDate = Cal.LastSelectedDate
                UpdateField()
            Case Else
        End Select
        ' Dispose is needed because a form shown with ShowDialog is not disposed when closed.
        Cal.Dispose()

    End Sub

    Private Sub PgAffec_ValueValidate(P As PolyGrid, NewValue As Object) Handles PgAffec.ValueValidate
        ' The description is always read from Generateur_Saisie, even in demand mode. Both buttons
        ' are enabled only while a non-empty type is selected.
        LblCD.Text = Pold.GetDataScalar("SELECT DESIGNATION FROM Generateur_Saisie WHERE ARTICLE = '" & Replace(CStr(NewValue), "'", "''") & "'", False, False, 30000)
        BtnOk.Enabled = Not (General.Isnull(PgAffec.SelectedValue, "") = "")
        Btn_Delete.Enabled = BtnOk.Enabled
    End Sub

    ''' <summary>
    ''' Enter normalises the time at once; Validating covers leaving the box, so BtnOk always reads
    ''' text in the HH:mm shape it splits on ":".
    ''' </summary>
    Private Sub TxtStart_KeyUp(sender As Object, e As KeyEventArgs) Handles TxtEnd.KeyUp, TxtStart.KeyUp
        If e.KeyCode = Keys.Enter Then
            sender.text = GetHour(sender.text)
        End If
    End Sub

    Private Sub TxtStart_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TxtEnd.Validating, TxtStart.Validating
        sender.text = GetHour(sender.text)
    End Sub

    ''' <summary>
    ''' Examples: "" gives "00:00", "8" gives "08:00", "8.5" gives "08:05" because minutes are
    ''' padded on the left. Non-numeric parts become "0", parts after the second are dropped, and
    ''' values are not range-checked, so "25" gives "25:00".
    ''' </summary>
    Public Function GetHour(Txt As String) As String
        If Txt = "" Then Return "00:00"
        Txt = Txt.Replace(".", ":")
        Dim Lp() As String = Txt.Split(":")
        If Lp.Length = 1 Then
            If Not IsNumeric(Lp(0)) Then Lp(0) = "0"
            Return Lp(0).PadLeft(2, "0") & ":00"
        Else
            If Not IsNumeric(Lp(0)) Then Lp(0) = "0"
            If Not IsNumeric(Lp(1)) Then Lp(1) = "0"
            Return Lp(0).PadLeft(2, "0") & ":" & Lp(1).PadLeft(2, "0")
        End If
    End Function

    Public Property LPersonnel As String
        Set(value As String)
            ' Quotes are stripped because the value is inserted into SQL text unescaped. The label
            ' switches to plural wording when the comma list holds more than one code.
            _LPersonnel = value.Replace("'", "")
            LblAffect.Text = If(LPersonnel.Split(",").Length > 1, "Codes affectés ", "Code Affecté : ") & LPersonnel
        End Set
        Get
            Return _LPersonnel
        End Get
    End Property


End Class
