' Handles a click on a cell's button in a PolyGrid and opens the editor that fits the cell: one
' chosen by the cell's format string, a drop-down list described by the cell's "list" XML node, a
' list supplied by a "__LIST__" column, a color dialog, or a calendar or image editor chosen by
' the column's data type. Most edits go back through ValueValidate, while the image branches for
' Byte() columns write the DataRow directly and then call Pold.SaveDataRow and Refresh. The result
' is True when an editor branch took the click and False when the click was refused or no branch
' applied.
Imports System.IO
Imports System.Xml
Imports SQPZFunctions
Imports Sequoia_PX_NET.GlobalFunctions

Partial Public Module GlobalPolymorphe


#Region "Gestion des polygrids"

    ''' <summary>
    ''' No return type is declared, so the Boolean results come back boxed as Object. The checks
    ''' below must pass in order, because each later one dereferences what the earlier ones tested.
    ''' </summary>
    Private Function ClicButton(P As PolyGrid, PC As PolyCellStructure)
        Dim value As Object

        ' On interdit de modifier une cellule non modifiable
        If P.CurrentCell Is Nothing Then Return False
        If P.CurrentCell.PolyStructure Is Nothing Then Return False
        If P.CurrentDr Is Nothing Then Return False

        If Not P.CurrentDt.Columns.Contains(P.CurrentCell.PolyStructure.FieldNameWithoutAccodance) Then Return False

        ' A click is handled only when GetDrawComboImage returns an image for this row and cell;
        ' Nothing ends with False.
        If GetDrawComboImage(P, P.CurrentDr, PC, P.CurrentCell.Row) Is Nothing Then Return False

        ' In grid mode with the filter row shown, the cell at Top 0 is refused.
        If P.IsGrid And P.CurrentCell.Top = 0 And P.ViewFilter = True Then Return False

        Dim t As String = "Modification de la cellule " & PC.Title
        ' The raw value is read once and may be DBNull, which is why every editor receives it
        ' through Isnull with "" as the fallback.
        value = P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance)

        'Si le polymorphe est grisé (statut validé ou envoyé ) on permet la visualisation mais pas la modification des données
        If P.Pol IsNot Nothing AndAlso (IsSolde(P.Pol, P.Pol) And PC.AlwaysActive = False) Then
            ' For a solde polymorphe (unless AlwaysActive), query, xml and rtf/text cells open for
            ' viewing only. Their results are ignored, other formats do nothing, and the function
            ' returns False.
            Select Case PC.Format
                Case "query"
                    EditQuery(SQPZFunctions.General.Isnull(value, ""), t, False, True, , P)
                Case "xml"
                    Dim xmlDoc = New XmlDocument
                    ' An empty cell shows an empty editor.
                    If SQPZFunctions.General.Isnull(value, "") <> "" Then xmlDoc.LoadXml(value)
                    ' The stored XML is reformatted by GetXmlFormatToString before it is shown.
                    EditXml(XmlUtilities.GetXmlFormatToString(xmlDoc), t, False, True)
                Case "rtf", "text"
                    EditRTFEditor(SQPZFunctions.General.Isnull(value, ""), t, PC.Format = "text", 0, True)
            End Select

            Return False
        End If

        P.StartRow = -3
        'Cas ou seul un controle d'acces peut permttre de modifier la cellule
        If PC.Secure = True AndAlso
            (PC.Format = "externe" Or PC.Format = "query" Or PC.Format = "rtf" Or PC.Format = "text" Or PC.Format = "ortho" Or P.CurrentDt.Columns(PC.FieldNameWithoutAccodance).DataType Is GetType(DateTime)) Then
            ' A secured cell of these formats, or a DateTime column, is refused when
            ' TestSecureCell fails.
            If Not TestSecureCell(P) Then Return False
        End If

        ' definition de la limite de caractere pour le texte simple
        Dim maxlength As Integer = 0
        ' maxlength stays 0 for non-string columns. For string columns it takes
        ' DataColumn.MaxLength, which is -1 when no limit is set. It is passed only to the
        ' rtf/text and html editors.
        If P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).DataType Is GetType(String) Then
            maxlength = P.CurrentDt.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).MaxLength
        End If

        Dim cellFormat As String = PC.Format

        'Renvoie un boutton stant de type input
        Select Case True
            ' A combined format such as "query;xml" lets the user pick the editor first. The loop
            ' builds "LIST:Editeur de Requête;Editeur XML;" and the trailing ";" is cut. The
            ' chosen label is mapped back to its format code. Cancelling returns False. A result
            ' matching no label leaves cellFormat as the combined string, so no case below
            ' matches.
            Case cellFormat.Contains(";")
                Dim str As String = "LIST:"
                Dim split As String() = cellFormat.Split(";")
                For Each s As String In split

                    Select Case s
                        Case "query"
                            str &= "Editeur de Requête"
                        Case "xml"
                            str &= "Editeur XML"
                        Case "text"
                            str &= "Editeur de Texte"
                        Case "rtf"
                            str &= "Texte avec mise en forme (RTF)"
                        Case "html"
                            str &= "Texte html"
                        Case "folder"
                            str &= "Choisir un fichier"
                        Case "img"
                            str &= "Editeur d'image"
                    End Select
                    str &= ";"
                Next
                If str <> "" Then str = str.Substring(0, str.Length - 1)
                Dim plist As New PolyList(P)
                plist.LoadData(str)
                If plist.ShowDialog() = DialogResult.OK Then
                    Select Case plist.Result
                        Case "Editeur de Requête"
                            cellFormat = "query"
                        Case "Editeur XML"
                            cellFormat = "xml"
                        Case "Editeur de Texte"
                            cellFormat = "text"
                        Case "Texte avec mise en forme (RTF)"
                            cellFormat = "rtf"
                        Case "Texte html"
                            cellFormat = "html"
                        Case "Choisir un fichier"
                            cellFormat = "folder"
                        Case "Editeur d'image"
                            cellFormat = "img"
                    End Select
                Else
                    Return False
                End If
        End Select

        Select Case cellFormat
            ' "externe" does nothing here and falls through to the list, color and type checks
            ' below.
            Case "externe"
            ' editeur externe
            Case "query"
                'Edite une requete sql
                Dim str = EditQuery(SQPZFunctions.General.Isnull(value, ""), t, True, , P.PRB, P)
                ' Pour empecher la lecture dans la bd lorsque la valeur ne change pas

                If str <> SQPZFunctions.General.Isnull(value, "") Then
                    ' ValueValidate runs only when the query text changed, so an unchanged value
                    ' writes nothing.
                    ValueValidate(P, str)
                End If
                Return True
            Case "xml"
                'edite ou affiche un xml
                Dim xmlDoc = New XmlDocument
                ' An empty cell opens an empty editor.
                If SQPZFunctions.General.Isnull(value, "") <> "" Then xmlDoc.LoadXml(value)
                Dim str As String
                str = XmlUtilities.GetXmlFormatToString(xmlDoc)
                ' Unlike the query and text branches, the XML result is always validated, even
                ' when unchanged.
                ValueValidate(P, EditXml(str, t, True, ))
                Return True
            Case "rtf", "text"
                'editeur rtf
                Dim str = EditRTFEditor(SQPZFunctions.General.Isnull(value, ""), t, cellFormat = "text", maxlength, Is__ReadOnly__(P, P.CurrentDr, PC))
                ' Pour empecher la lecture dans la bd lorsque la valeur ne change pas
                If str <> SQPZFunctions.General.Isnull(value, "") Then
                    ValueValidate(P, str)
                End If
                Return True
            Case "html"
                'editeur html
                ValueValidate(P, EditHtmlEditor(SQPZFunctions.General.Isnull(value, ""), t, False, maxlength, Is__ReadOnly__(P, P.CurrentDr, PC)))
                Return True

            Case "font"
                Dim dg = New FontDialog With {.Font = PC.Font, .ShowColor = False, .ShowEffects = False, .ShowHelp = False}
                ' The stored font string replaces the dialog's initial PC.Font. Semicolons are
                ' turned into commas before GetFontFromString parses it.
                dg.Font = GetFontFromString(SQPZFunctions.General.Isnull(P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance), "").Replace(";", ","))
                If dg.ShowDialog() = DialogResult.OK Then
                    ' The stored form is "Family,Size,style", e.g. "Arial,10,bold". Only a single
                    ' style flag is recognized: Bold Or Italic has the value 3, equals none of the
                    ' three tests, and is written as "normal".
                    ValueValidate(P, dg.Font.FontFamily.Name.ToString & "," & dg.Font.Size.ToString & "," & If(dg.Font.Style = FontStyle.Bold, "bold", If(dg.Font.Style = FontStyle.Italic, "italic", If(dg.Font.Style = FontStyle.Underline, "underline", "normal"))))
                End If
                dg.Dispose()
                Return True
            Case "folder", "imgfolder"
                Dim dg = New OpenFileDialog
                ' The initial directory and the filter are resolved with
                ' ReplaceAccodanceAndExecuteSQL against Pols.CurrentPol and Pols.CurrentDatarow
                ' rather than against P.
                If PC.InitialDirectory <> "" Then dg.InitialDirectory = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, PC.InitialDirectory)
                If PC.FilterFilename <> "" Then dg.Filter = ReplaceAccodanceAndExecuteSQL(Pols.CurrentPol, Pols.CurrentDatarow, PC.FilterFilename)
                If cellFormat = "imgfolder" Then
                    ' For "imgfolder" this fixed image filter replaces any configured filter.
                    dg.Filter = "Fichiers image|*.BMP;*.JPG;*.GIF;*.TIFF;*.PNG;*.JPEG"
                End If
                If dg.ShowDialog() = DialogResult.OK Then
                    ValueValidate(P, dg.FileName.ToString)
                End If
                ' There is no Return in this branch, so after the dialog the code continues into
                ' the list and type checks below.
                dg.Dispose()

            Case "img"
                'Editeur d'image
                Dim pie As New PolyImageEditor

                ' The stored image may be a byte array or a hex string. The direct cast is tried
                ' first, and its failure falls back to GetBytesFromHexString.
                If Not IsDBNull(value) Then
                    Dim StoredImage As Byte()
                    Try
                        StoredImage = value
                    Catch ex As Exception
                        StoredImage = GetBytesFromHexString(value)
                    End Try
                    If StoredImage IsNot Nothing Then
                        pie.SetImage(GetImageFromBytes(StoredImage))
                        pie.PBox.Refresh()
                    End If
                End If

                If pie.ShowDialog() = DialogResult.OK Then
                    Try
                        If pie.PBox.Image Is Nothing Then
                            P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) = DBNull.Value
                        Else
                            Dim mstream = New MemoryStream()
                            ' Edited images are always encoded as PNG.
                            pie.PBox.Image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)
                            Dim ImageStream() As Byte = mstream.ToArray()

                            ' A Byte() column receives the PNG bytes. Any other column type
                            ' receives them converted by GetStringFromBytes, which matches the hex
                            ' fallback used when reading.
                            If P.CurrentDr.Table.Columns.Item(P.CurrentCell.FieldNameWithoutAccodance).DataType Is GetType(Byte()) Then
                                P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) = ImageStream
                            Else
                                P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) = GetStringFromBytes(ImageStream)
                            End If
                        End If
                        ' The value just written to the row is passed to ValueValidate so that the
                        ' usual validation path runs.
                        ValueValidate(P, P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance))
                        Return True
                    Catch ex As Exception
                        PolyMessage(App.Traduction("Erreur dans l'insertion d'une image") & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                End If
                ' Cancelling or an error falls through to the later checks; only a successful save
                ' returns True.
                pie.Dispose()

        End Select

        'Liste Deroulante
        Dim nList As XmlElement = PC.Xml.SelectSingleNode("list")

        ' With independantwindow="true", one PolyList per field is cached in P.Pcls under the
        ' field name and reused on later clicks. It reloads its SQL only when
        ' refreshonopen="true". Without that attribute the cell is edited in place through
        ' EditCell.
        If nList IsNot Nothing Then
            If nList.GetAttribute("independantwindow").ToLower = "true" Then
                Dim key As String = P.CurrentCell.FieldNameWithoutAccodance
                If P.Pcls Is Nothing Then P.Pcls = New Collection
                If P.Pcls.Contains(key) Then
                    P.Pcl = P.Pcls(key)
                    If nList.GetAttribute("refreshonopen").ToLower = "true" Then P.Pcl.LoadData(nList.GetAttribute("sql"))
                Else
                    P.Pcl = New PolyList(P)
                    P.Pcl.LoadData(nList.GetAttribute("sql"))
                    P.Pcl.FieldResult = nList.GetAttribute("fieldresult")
                    P.Pcl.MultiSelect = General.Isnull(nList.GetAttribute("multiple"), "false").ToString.ToLower = "true"
                    P.Pcls.Add(P.Pcl, key)
                End If

                Dim map As String

                If P.Pcl.ShowDialog(P) = DialogResult.OK Then
                    map = nList.GetAttribute("map")
                    ' A multiple selection that has a map and a result containing "|" creates one
                    ' new row per selected list row, instead of writing a single value into the
                    ' current cell.
                    If nList.GetAttribute("multiple").ToLower = "true" And map <> "" And P.Pcl.Result.ToString.Contains("|") Then
                        For Each Dr As DataRow In P.Pcl.Pg.SelectedRows
                            Try
                                Dim ndr As DataRow = GetNewDatarow(P)
                                ' The selected list row must have a column named like the clicked
                                ' field; its value becomes the new row's value for that field.
                                ndr.Item(P.CurrentCell.FieldNameWithoutAccodance) = Dr(key)
                                Dim lFields() As String = map.Split("¦")

                                For Each ls In lFields
                                    ' Map entries are separated by "¦", and each is
                                    ' "source¶target". For example "CODE¶CODE_ART¦LIB¶LIBELLE"
                                    ' copies list column CODE into CODE_ART and LIB into LIBELLE.
                                    ' Pairs naming a missing column on either side are skipped.
                                    Dim fields = ls.Split("¶")
                                    If fields.Length >= 2 Then
                                        If ndr.Table.Columns.Contains(fields(1)) And Dr.Table.Columns.Contains(fields(0)) Then
                                            ndr.Item(fields(1)) = Dr.Item(fields(0))
                                        End If
                                    End If
                                Next

                                P.CurrentDt.Rows.Add(ndr)
                                Pold.SaveDataRow(ndr)
                            Catch ex As Exception
                                ' A failure shows a message for that row and the loop moves on to
                                ' the next selected row.
                                PolyMessage(App.Traduction("Votre Mappage entre la liste déroulante et votre polymorphe n'est pas correct.") & vbCrLf & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End Try
                        Next
                        ' The polymorphe is refreshed once after all the new rows are added and
                        ' saved.
                        P.Pol?.RefreshDatas()

                    Else
                        ValueValidate(P, P.Pcl.Result)
                    End If
                End If
            Else
                EditCell(P)
                Return True
            End If
        End If

        'List Qui Est Present Dans Dt
        If P.CurrentDr IsNot Nothing AndAlso
            P.CurrentDt.Columns.Contains("__LIST__" + P.CurrentCell.FieldNameWithoutAccodance) Then
            ' A "__LIST__" column with a non-empty value for this row makes the cell a list, which
            ' is edited through EditCell.
            If SQPZFunctions.General.Isnull(P.CurrentDr.Item("__LIST__" + P.CurrentCell.FieldNameWithoutAccodance), "") <> "" Then
                EditCell(P)
                Return True
            End If
        End If

        If PC.IsColorCell Then
            Dim dg = New ColorDialog
            LoadCustomColorInDialogColor(dg)
            dg.FullOpen = True
            Try
                ' GetColor failures are ignored, so the dialog opens on its default color.
                dg.Color = GetColor(value, Color.White)
            Catch
            End Try

            If dg.ShowDialog() = DialogResult.OK Then
                ' The color is stored as its ARGB integer.
                ValueValidate(P, dg.Color.ToArgb)
            End If

            ' Custom colors are joined with ";" and saved to the configuration even when the
            ' dialog is cancelled.
            App.SetConfigElement("ColorDialogCustomColors", IntegerArrayToString(dg.CustomColors, ";"))
            dg.Dispose()
            Return True

        End If

        If P.CurrentDt.Columns.Contains(PC.FieldNameWithoutAccodance) Then
            ' DateTime columns open a calendar unless the format is "t" or "HH:mm".
            If P.CurrentDt.Columns.Item(PC.FieldNameWithoutAccodance).DataType Is GetType(DateTime) And Not {"t", "HH:mm"}.Contains(PC.Format) Then 'Edition d'un calendrier
                ' Nous passons la valeur value en value objet afin de gerer null ou dbnull
                Dim NewDate As Object = EditCal("Modification du champ " & PC.Title, value, PC.MinDate, PC.MaxDate, , PC.NoWeekEnd)

                ' The values are compared as strings, so an unchanged date is not validated again.
                ' DBNull gives "" here.
                If NewDate.ToString <> value.ToString Then ValueValidate(P, NewDate)
                Return True

            ElseIf P.CurrentDt.Columns.Item(PC.FieldNameWithoutAccodance).DataType Is GetType(Byte()) Then
                ' This grid id picks a ready-made menu image from a list and copies its "IMG"
                ' bytes straight into the row.
                If P.Id = "Action_List_Paramsxx" Then

                    Dim pl As New PolyList(P)
                    pl.LoadData(GetXmlElementFromXElement(App.Xelt("xImgMenuList")), GetDataTableWithMenuImage)
                    If pl.ShowDialog() = DialogResult.OK Then
                        P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) = pl.Pg.CurrentDr("IMG")
                        If P.Pol IsNot Nothing Then
                            Pold.SaveDataRow(P.CurrentDr)
                        End If
                        P.Refresh()
                    End If
                Else

                    ' Other Byte() columns open the image editor. These writes bypass
                    ' ValueValidate; the row is saved only when P.Pol is set, and the grid is then
                    ' refreshed.
                    Dim pie As New PolyImageEditor
                    If Not IsDBNull(P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance)) Then
                        Dim StoredImage() As Byte = P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance)
                        pie.SetImage(GetImageFromBytes(StoredImage))
                        pie.PBox.Refresh()
                    End If

                    If P.CurrentCell.Format = "draw" Then
                        ' The "draw" format opens the editor with its drawing tool already active.
                        pie.TSDraw.PerformClick()
                    End If

                    If pie.ShowDialog() = DialogResult.OK Then
                        Try
                            If pie.PBox.Image Is Nothing Then
                                P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) = DBNull.Value
                            Else
                                Dim mstream = New MemoryStream()
                                pie.PBox.Image.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)
                                Dim ImageStream() As Byte = mstream.ToArray()
                                P.CurrentDr.Item(P.CurrentCell.FieldNameWithoutAccodance) = ImageStream
                            End If
                            If P.Pol IsNot Nothing Then Pold.SaveDataRow(P.CurrentDr)
                            P.Refresh()

                        Catch ex As Exception
                            PolyMessage(App.Traduction("Erreur dans l'insertion d'une image") & ex.Message, "Séquoia PX.NET", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try

                    End If
                    pie.Dispose()
                End If
                Return True

            ElseIf PC.IsHypertext Then
                'Si le champ est de type hypertexte

                EditCell(P)
                Return True

            End If

        End If
        ' Reached when no branch above took the click.
        Return False

    End Function

#End Region

End Module
