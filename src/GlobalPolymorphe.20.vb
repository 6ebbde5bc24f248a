Imports System.Xml
Imports SQPZFunctions
Imports SQPZFunctions.General
Imports Sequoia_PX_NET.GlobalFunctions

Partial Module GlobalPolymorphe
		''' <summary>
		''' Commits a value typed into a grid cell to the current DataRow, then saves it and
		''' refreshes the views. Before the value is written it goes through a chain of checks and
		''' conversions, and most of these are driven by attributes of the cell's XML: formulas,
		''' percentages, times, dates, a test query, a before-validation formula and uppercasing.
		''' When a check fails, the method shows a message, resets the _StopDo flag it raised on
		''' P.Pl.Pp, and returns. After the write, the row is attached if it is new and saved
		''' through Pold.SaveDataRow; an undo entry, a journal line and an after-validation query
		''' may follow. The EndSave label is the common tail that GoTo reaches when saving is
		''' skipped or fails; it refreshes the grid and clears _StopDo.
		''' </summary>
		Public Async Sub ValueValidate(P As PolyGrid, NewValue As Object)
			' On this one machine name the value goes to the shared library's ValueValidate
			' instead, and the method returns after refreshing, skipping every check below.
			If My.Computer.Name = "DEVHOST.example" Then
				Dim RDatas As List(Of DataRow) = GetRDatas(P.Pol, P.CurrentDr)
				SQPZFunctions.Polymorphe.PolymorpheFunctions.ValueValidate(NewValue, P?.Pol?.Idp, P.CurrentDr, P.CurrentCell.FieldNameWithoutAccodance, P.CurrentCell.Xml, RDatas, Nothing, Nothing)
				DestroyTxt(P)
				P.Pol?.RefreshDatas()
				Exit Sub
			End If
			' For this grid id, a True result from the platform update means the value is fully
			' handled; a False result lets normal validation continue.
			If P.Id = "ET_GLOBAL_PA_EXPORT" Then
				If Appli.App.UpdatePolymorphDepotPlateform(P.CurrentDr, NewValue.ToString, P.CurrentCell.FieldNameWithoutAccodance) Then
					DestroyTxt(P)
					P.Pol.RefreshDatas()
					Exit Sub
				End If
			End If
			' From here on, each early return resets _StopDo to False itself; the normal path
			' clears it in the tail after EndSave.
			If P.Pl IsNot Nothing Then
				P.Pl.Pp._StopDo = True
			End If
			If P.CurrentDr Is Nothing OrElse P.CurrentDr.RowState = DataRowState.Deleted Then
				If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
				Exit Sub
			End If

			If P.CurrentDt.Columns.Contains("__system__rowheight") Then
				P.CurrentDr("__system__rowheight") = DBNull.Value
			End If

			' Because the Sub is Async, control goes back to the caller at this Await, before the
			' value is written. A False result from UpdatePolymorpheTiers abandons the edit.
			If P.CurrentDt.TableName = "TIERS" And Not NewValue Is DBNull.Value AndAlso Appli.App.ControlTvaSiren Then
				If Not Await Appli.App.UpdatePolymorpheTiers(P.CurrentDr, NewValue.ToString, P.CurrentCell.FieldNameWithoutAccodance) Then
					If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
					Exit Sub
				End If
			End If

			' The text in column 1 of the row selects the check. A label containing TVA validates
			' a VAT number and one containing SIRET validates a SIRET; if both substrings appear,
			' both checks run.
			If P.CurrentDt.TableName = "ControlFactureX" Then
				If P.CurrentDr(1).ToString.Contains("TVA") Then
					If Not Appli.App.IsValidVatNumber(NewValue).Item1 Then
						GlobalFunctions.PolyMessage("Erreur dans le numéro de TVA Intracommunautaire.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
						If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
						Exit Sub
					End If
				End If
				If P.CurrentDr(1).ToString.Contains("SIRET") Then
					If Not Appli.App.IsValidSiret(NewValue) Then
						GlobalFunctions.PolyMessage("Erreur dans le numéro de SIRET.", "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
						If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
						Exit Sub
					End If
				End If
			End If
			' OldValue keeps the raw typed input before any conversion and is what GlobalChanged
			' receives; udo.Value, set below, holds the row's previous content for undo.
			Dim OldValue As Object = NewValue
			Dim Col As DataColumn = P.CurrentDt.Columns(P.CurrentCell.FieldNameWithoutAccodance)
			Dim udo As New UndoRedo With {
					.Dr = P.CurrentDr,
					.FieldName = Col.ColumnName
				}

			udo.Value = P.CurrentDr(udo.FieldName)

			Dim xml As XmlElement = P.CurrentCell.Xml
			Dim OldValueData As Object
			' The flag is sampled before the edit, so only a DontSaveNewValue raised while this
			' validation runs suppresses saving (see DontSave below).
			Dim DontSaveBefore As Boolean = P.Pol IsNot Nothing AndAlso P.Pol.DontSaveNewValue
			Try

				' If the row cannot supply the column, the edit is silently abandoned.
				OldValueData = P.CurrentDr(Col.ColumnName)
			Catch
				If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
				Exit Sub
			End Try
			Try
				' Non-numeric, non-empty text in a numeric column is treated as a formula: "%"
				' becomes "/100.00", spaces are dropped and commas become points, so "10%" is
				' evaluated as 10/100.00 and "1,5 * 2" as 1.5*2. A Nothing result or an exception
				' rejects the input.
				If (Col.DataType.ToString = "System.Decimal" Or
					Col.DataType.ToString = "System.Double" Or
					Col.DataType.ToString = "System.Int32" Or
					Col.DataType.ToString = "System.Int16" Or
						Col.DataType.ToString = "System.Int64") And
					Not IsNumeric(NewValue) And
					Not Isnull(NewValue, "").ToString = "" Then
					Try
						NewValue = CompileFunction(NewValue.Replace("%", "/100.00").Replace(" ", "").Replace(",", "."))
						If NewValue Is Nothing Then
							GlobalFunctions.PolyMessage(Appli.App.Traduction("Vous ne pouvez pas saisir une valeur alphabétique dans un champ numérique"), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
							If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
							Exit Sub
						End If
					Catch ex As Exception
						GlobalFunctions.PolyMessage(Appli.App.Traduction("Erreur dans votre formule.") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
						If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
						Exit Sub
					End Try
				End If

				' With VB precedence, And binds before Or, so the "p" format always divides
				' (errors ignored) while "%" divides only numeric values; 50 is stored as 0.5.
				If P.CurrentCell.Format.ToLower = "p" Or P.CurrentCell.Format.ToLower = "%" And IsNumeric(NewValue) Then
					Try
						NewValue = NewValue / 100
					Catch
					End Try
				End If
				' Time formats are normalised to HH:mm. A missing colon is appended, dots become
				' colons, and each part is zero-padded and cut to two digits, so "9" becomes
				' "09:00", "9.5" becomes "09:05" and "14:30" is unchanged.
				If xml.GetAttribute("format") = "t" Or xml.GetAttribute("format") = "HH:mm" Then
					If Isnull(NewValue, "") <> "" Then
						If Not NewValue.ToString.Contains(":") Then
							NewValue += ":"
						End If
						NewValue = NewValue.ToString.Replace(".", ":")
						Dim h() = NewValue.ToString.Split(":")
						h(0) = "00" & h(0)
						h(1) = "00" & h(1)
						NewValue = h(0).Substring(h(0).Length - 2) & ":" & h(1).Substring(h(1).Length - 2)

						' Each link entry is split on "¶". When its first part names a DateTime
						' column of the parent's current row, that date is prefixed as dd/MM/yy,
						' giving a full date-time text.
						If P.Pol IsNot Nothing AndAlso P.Pol.Link IsNot Nothing Then
							For Each s As String In P.Pol.Link.Split("¦")
								If s = "" Then
									Continue For
								End If
								Dim h3 = s.Split("¶")
								If P.Pol.ParentPolymorphe.CurrentDt.Columns(h3(0)).DataType.ToString = "System.DateTime" Then
									Dim dt As Date = P.Pol.ParentPolymorphe.CurrentDr(h3(0))
									NewValue = dt.ToString("dd/MM/yy") + " " + NewValue
								End If
							Next
						End If
					End If
				End If

				' Nothing and empty text both become DBNull. DateTime columns without a time
				' format are parsed by GetValidSequoiaDate.
				Try
					If NewValue Is Nothing Then
						NewValue = DBNull.Value
					Else
						If NewValue.ToString = "" Then
							NewValue = DBNull.Value
						ElseIf Col.DataType.ToString = "System.DateTime" And xml.GetAttribute("format") <> "t" And xml.GetAttribute("format") <> "HH:mm" Then
							Dim ch As String = NewValue
							NewValue = General.GetValidSequoiaDate(ch, Nothing, Nothing)
						End If

						' The testvalue expression is uppercased before {NEWVALUE} is replaced, so
						' the value keeps its case; quotes are doubled and null becomes NULL.
						' Placeholders are resolved twice, and the second pass runs the query. If
						' the text did not change, there is no result and the check is skipped.
						If Not (NewValue Is Nothing) AndAlso (xml.GetAttribute("testvalue") <> "" And Not NewValue.GetType Is GetType(DBNull)) AndAlso xml.GetAttribute("testvalue") <> "" Then
							Dim sqls As String = xml.GetAttribute("testvalue").ToString.ToUpper
							If Isnull(NewValue, DBNull.Value) Is DBNull.Value Then NewValue = DBNull.Value
							Try
								If NewValue.ToString = "" Then NewValue = DBNull.Value
							Catch
							End Try
							sqls = sqls.Replace("{NEWVALUE}", CStr(Isnull(NewValue, "NULL")).Replace("'", "''"))
							If Not sqls.ToUpper.StartsWith("SELECT ") Then
								sqls = "SELECT " & sqls
							End If
							Dim testq As Boolean = False
							sqls = ReplaceAccodance(P.Pol, P.CurrentDr, sqls, False, testq, Nothing, Nothing, False, False, False, Nothing)
							Dim sqls3 As String = sqls
							sqls = ReplaceAccodanceAndExecuteSQL(P.Pol, P.CurrentDr, sqls, False, False, Nothing, Nothing, False, False)
							If sqls3 <> sqls Then
								Try
									' A result of 0, FALSE or FAUX accepts the value.
									' ALERTE:/WARNING: only warns, CONFIRMER:/CONFIRM: aborts on
									' No, and any other result rejects the value and shows that
									' result.
									If Not {"0", "FALSE", "FAUX"}.Contains(sqls.ToUpper) Then
										If sqls.ToUpper.StartsWith("ALERTE:") Or sqls.ToUpper.StartsWith("WARNING:") Then
											GlobalFunctions.PolyMessage(Appli.App.Traduction("Alerte") & vbCrLf & sqls.Split(":")(1), "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
										ElseIf sqls.ToUpper.StartsWith("CONFIRMER:") Or sqls.ToUpper.StartsWith("CONFIRM:") Then
											If GlobalFunctions.PolyMessage(Appli.App.Traduction("Alerte") & vbCrLf & sqls.Split(":")(1), "Séquoia PX.NET", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
												If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
												Exit Sub
											End If
										Else
											GlobalFunctions.PolyMessage(Appli.App.Traduction("La donnée ne peut pas être validée.") & vbCrLf & Appli.App.Traduction("Elle ne répond pas aux critères de test définis en mode création.") & vbCrLf & sqls, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
											If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
											Exit Sub
										End If
									End If
								Catch ex As Exception
									GlobalFunctions.PolyMessage(Appli.App.Traduction("La donnée ne peut pas être validée. Vous avez une erreur dans votre formule de test.") & vbCrLf & sqls.ToString, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
									If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
									Exit Sub
								End Try
							End If
						End If

						' The beforevalidation formula is uppercased, filled with the value and
						' placeholders, then compiled. A non-empty result that differs from the
						' pre-compile text replaces NewValue as a string.
						If xml.GetAttribute("beforevalidation") <> "" Then
							Dim sql As String = xml.GetAttribute("beforevalidation")
							sql = sql.ToUpper
							sql = sql.Replace("{NEWVALUE}", Isnull(NewValue, ""))
							sql = ReplaceAccodance(P.Pol, P.CurrentDr, sql, False, False, Nothing, Nothing, True, False, False, Nothing)
							Dim s3 As String = sql
							sql = CompileFunction(sql)
							If sql <> "" And s3 <> sql Then
								Try
									NewValue = sql
								Catch
								End Try

							End If
						End If
					End If

					' Uppercasing applies only to String values, and never to the rich-text or
					' word formats.
					If xml.GetAttribute("uppercase").ToLower = "true" And Not IsDBNull(NewValue) And
						xml.GetAttribute("format").ToString.ToLower <> "texte évolué" And
						xml.GetAttribute("format").ToString.ToLower <> "word" Then
						If NewValue.GetType.ToString = "System.String" Then NewValue = CStr(NewValue).ToUpper
					End If

					Pols?.Polymorphe_BeforeValueValidate(P, NewValue)

					' A read-only column is not written, but EndEdit and the default-value control
					' still run.
					If Not P.CurrentDr.Table.Columns(Col.ColumnName).ReadOnly Then P.CurrentDr(Col.ColumnName) = NewValue
					P.CurrentDr.EndEdit()
					SQPZFunctions.Polymorphe.PolymorpheFunctions.ControlDefaultValueAfterValidate(P.Pol?.Xml, P.CurrentDr, Col.ColumnName, GetRDatas(P.Pol, Nothing))
				Catch ex As Exception
					GlobalFunctions.PolyMessage(ex.Message, "Polymorphe.ValueValidate1", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
					If P.Pl IsNot Nothing Then P.Pl.Pp._StopDo = False
					Exit Sub
				End Try

				If P.Pcb IsNot Nothing Or P.Pcl IsNot Nothing Then ' Mapping
					Mappage(P, P.CurrentDr, If(P.Pcb Is Nothing, P.Pcl.Pg.CurrentDr, P.Pcb.Pg.CurrentDr), NewValue)
				End If

				If P.Pol IsNot Nothing Then
					' Saving is skipped only when the flag was raised during this call. The flag
					' is reset for the next edit, and the jump also bypasses GlobalChanged and the
					' post-validation hook.
					Dim DontSave As Boolean = P.Pol.DontSaveNewValue And Not DontSaveBefore
					P.Pol.DontSaveNewValue = False
					If DontSave Then GoTo EndSave
				End If

				' A detached row is a new one. It is added to the table only when TestDbNull
				' returns False; then the binding source is re-pointed and the document views are
				' reloaded.
				If P.CurrentDr.RowState = DataRowState.Detached Then
					If TestDbNull(P, P.CurrentDr) Then
						GoTo EndSave
					End If
					SendViewMessage(P, "")
					Try
						P.CurrentDt.Rows.Add(P.CurrentDr)
						P.Bs.DataSource = P.CurrentDt
						If _GED IsNot Nothing Then
							_GED.LoadData(True)
						End If
						If _GED2 IsNot Nothing And P.Pol IsNot Nothing Then
							_GED2.LoadUrl(GetPathGEDAndCreateDirectory(P, False), False)
						End If
					Catch ex As Exception
						GlobalFunctions.PolyMessage(ex.Message, "Polymorphe.ValueValidate2", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
						GoTo EndSave
					End Try
				End If

				' Only grids with a main table are saved. SaveError jumps to EndSave and so skips
				' GlobalChanged; Save and DataChanged take the same follow-up path.
				If P.Pol IsNot Nothing AndAlso P.Pol.TableMain <> "" Then
					Select Case General.Pold.SaveDataRow(P.CurrentDr, True, Col.ColumnName)
						Case PolyData.SaveResponse.SaveError
							GoTo EndSave
						Case PolyData.SaveResponse.Save, PolyData.SaveResponse.DataChanged
							P.ValidateDrUnder()

							If P.CurrentDr.Table.TableName = "TRADUCTION" Then
								Appli.App.LoadTraduction()
								General.LoadTraduction("", "")
							End If
							' The undo stack is created on first use; udo carries the previous
							' value of this one field.
							If P.Pol.Undo Is Nothing Then
								P.Pol.Undo = New Stack(Of UndoRedo)
							End If
							P.Pol.Undo.Push(udo)

							'Saisie dans le journal d'événement
							If xml.GetAttribute("secure").ToLower = "true" And OldValueData IsNot Nothing Then
								' For secure fields, the old and new values are logged with nulls
								' written as empty strings.
								Appli.App.InsertJournalEvt(P.Pol.Id, Col.ColumnName, Isnull(OldValueData, ""), Isnull(NewValue, ""), P.CurrentDr)
							End If
							If xml.GetAttribute("aftervalidation") <> "" Then
								Dim sqls As String = xml.GetAttribute("aftervalidation")
								' Placeholders here are resolved against Pols.CurrentPol, and the
								' query runs only after the row has saved.
								sqls = ReplaceAccodance(Pols.CurrentPol, P.CurrentDr, sqls, False, False, Nothing, Nothing, False, False, False, Nothing)
								General.Pold.ExecuteQuery(sqls, True, 0)
							End If

							' During a global change no refresh happens here. RefreshCurrentData
							' may replace the current row object; reassigning CurrentCell
							' re-applies it, and a changed row triggers a reload of the attached
							' polymorphes.
							If DuringGlobalChanged = False Then
								Dim dr2 As DataRow = P.CurrentDr
								P.Pol.RefreshCurrentData(Nothing)
								P.CurrentCell = P.CurrentCell
								If dr2 IsNot P.CurrentDr Then
									'Chargement des polymorphes attachés par rapport à la ligne courante
									P.Pol.LoadDataAttachPolymorphe(P.Pol)
								End If

								'Mise à jour du polymorphe placé sur le polysearch
								If P.Pol.PolySearch IsNot Nothing Then
									P.Pol.PolySearch.UpdateDataRowInPolymorphe(P.CurrentDr, P)
								End If

								Try
									' A SOLDE change on TIERS_SUIVI re-runs the per-user action
									' test; any error is ignored.
									If P.Pol.TableMain = "TIERS_SUIVI" And Col.ColumnName = "SOLDE" Then
										Pols.TestActionForUser()
									End If
								Catch
								End Try
							End If

					End Select
				End If

			Catch ex As Exception
				' An error here is only reported through the view message, and execution still
				' reaches GlobalChanged.
				SendViewMessage(P, "2-" & ex.Message)
			End Try

			' GlobalChanged receives the raw typed value; the external hook is skipped while a
			' global change is in progress.
			GlobalChanged(P, OldValue)
			If Not DuringGlobalChanged Then
				Pols?.Polymorphe_ValueValidate(P, NewValue)
			End If
EndSave:
			' During a global change the whole tail is skipped, including the _StopDo reset.
			If DuringGlobalChanged = False Then
				If P.Txt IsNot Nothing Then
					DestroyTxt(P)
				End If
				' The refreshall attribute forces a full reload, through the Pol if there is one
				' and the grid's own query otherwise; without it the grid is only repainted.
				If xml.GetAttribute("refreshall").ToLower = "true" Then
					If P.Pol IsNot Nothing Then
						P.Pol.RefreshDatas()
					Else
						P.LoadData(P.Xml, P.SQLString, P.ViewFilter, P.ViewColumnHeader, P.ViewRowHeader, 0)
					End If
				Else
					AdjustVerticalScrollBar(P)
					PolyGridInitPaint(P)
					P.Refresh()
				End If
				If P.CurrentDr IsNot Nothing AndAlso (Not P.Pol Is Nothing And Not P.CurrentDr.RowState = DataRowState.Deleted And Not P.CurrentDr.RowState = DataRowState.Detached) Then
					' After ARTICLE or COMPOSANT changes on LG_GLOBALE or BESOIN lines, mandatory
					' configuration values still null are counted, keyed by the text Id or, when
					' there is none, by IdNum. The configurator opens modally if any are missing,
					' and errors are ignored.
					If {"LG_GLOBALE", "BESOIN"}.Contains(P.Pol.TableMain) And {"ARTICLE", "COMPOSANT"}.Contains(Col.ColumnName) Then
						Try
							If Appli.App.ConfigurateurAutoOpen Then
								Dim V = Appli.App.GetInitValueToConfigurateur(P.Pol.TableMain, P.CurrentDr)
								If V IsNot Nothing Then
									Dim Req As String
									If V.Id IsNot Nothing Then
										Req = "SELECT COUNT(*) FROM LG_GLOBALE_CONFIGURE L INNER JOIN ARTICLE_CONFIGURABLE AC ON L.ID_CONFIGURABLE = AC.ID WHERE ID_LG = '" & V.Id.ToString & "' AND AC.OBLIGATOIRE = 1 AND L.VALEUR IS NULL"
									Else
										Req = "SELECT COUNT(*) FROM LG_GLOBALE_CONFIGURE L INNER JOIN ARTICLE_CONFIGURABLE AC ON L.ID_CONFIGURABLE = AC.ID WHERE ID_BESOIN = " & V.IdNum & " AND AC.OBLIGATOIRE = 1 AND L.VALEUR IS NULL"
									End If

									If General.Pold.GetDataScalar(Req, False, False, 30000) > 0 Then
										Dim c As Configurateur = New Configurateur
										c.Loaddata(V.Id, V.IdNum, P.Pol.TableMain)
										c.ShowDialog()
										c.Dispose()
									End If
								End If
							End If
						Catch ex As Exception
						End Try
					End If
				End If

				' The tail releases _StopDo, makes the current row the current task, and runs
				' TestSurcharge before repainting.
				If P.Pl IsNot Nothing Then
					P.Pl.Pp.CurrentTask = P.CurrentDr
					P.Pl.Pp._StopDo = False
					P.Pl.Pp.TestSurcharge()
					P.Pl.Refresh()
				End If
			End If
		End Sub
End Module
