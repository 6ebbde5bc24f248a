Imports System.Drawing.Printing
Imports System.Xml
Imports Sequoia_PX_NET.PolyReportTableDefinition
Imports SQPZFunctions
Imports SQPZFunctions.Appli
Imports SQPZFunctions.General

Partial Public Class PolyReportDesign
    Inherits UserControl

#Region "Fonctions Privées"

#Region "PaperSize"
    ''' <summary>
    ''' Charge la liste déroulante des formats de papier disponibles pour l'imprimante spécifiée
    ''' </summary>
    ''' <remarks>Depuis l'évènement LoadProperty du PolyGrid principal, selon le nom de la propriété</remarks>
    Private Sub LoadPaperSize(dr As DataRow)
        Dim DefaultPrinter = GetDefaultPrinter()

        ' The printer named in IMP is used only if it exists. A null or unknown IMP falls back to
        ' the default printer.
        If PrinterIsExists(Isnull(dr("IMP"), DefaultPrinter)) Then
            DefaultPrinter = Isnull(dr("IMP"), DefaultPrinter)
        End If
        ' The list string is "LIST:" followed by paper names, each ending in ';'. The custom entry
        ' is last and has no trailing separator.
        Dim Val As String = "LIST:"
        Using PD As New PrintDocument
        PD.PrinterSettings.PrinterName = DefaultPrinter
        For Each pk As PaperSize In PD.PrinterSettings.PaperSizes
            Val = $"{Val}{pk.PaperName};"
        Next
        End Using
        Val &= "Taille personnalisée"

        'Charge la liste déroulante
        GlobalPolymorphe.LoadComboList(Pg, "TAILLE_PAPIER", Val,
                                       True, False, 0, 0, "")
    End Sub

    ''' <summary>
    ''' Ajoute ou modifie les attributs relatifs aux dimensions
    ''' de la page, fonction du Format de papier
    ''' </summary>
    ''' <remarks>Depuis l'évènement LoadProperty du PolyGrid principal, selon le nom de la propriété</remarks>
    Private Sub LoadPaperSizeDim(dr As DataRow, Elt As XmlElement)
        ' An empty size, "Format personnalisé" or "Taille personnalisée" skips the recalculation,
        ' so the page dimensions already in the row and the XML stay as they are.
        If Not {"Format personnalisé", "Taille personnalisée", ""}.Contains(CStr(dr("TAILLE_PAPIER"))) Then
            'Charge les attributs de la page pour l'imprimante PAR DéFAUT

            Dim DefaultPrinter = GetDefaultPrinter()
            ' Only a case-insensitive "paysage" means landscape. A null orientation counts as
            ' portrait.
            Dim OrientPay As Boolean = Isnull(dr("ORIENTATION"), "").ToString.ToLower.Contains("paysage")

            ' The printer named in IMP is used only if it exists. A null or unknown IMP falls back
            ' to the default printer.
            If PrinterIsExists(Isnull(dr("IMP"), DefaultPrinter)) Then
                DefaultPrinter = Isnull(dr("IMP"), DefaultPrinter)
            End If
            Using pDoc As New PrintDocument
            pDoc.PrinterSettings.PrinterName = DefaultPrinter

            ' If no paper name matches, PAGE_LARGEUR and PAGE_HAUTEUR keep their previous values,
            ' and those values are still written to the XML below.
            For Each pk As PaperSize In pDoc.PrinterSettings.PaperSizes
                If pk.PaperName = dr("TAILLE_PAPIER") Then
                    ' Landscape swaps the paper's sides. PaperSize values are hundredths of an
                    ' inch, divided by ImpZoom and rounded to whole numbers. For example, 850 x
                    ' 1100 with ImpZoom 2 gives 425 x 550 in portrait, or 550 x 425 in landscape.
                    dr("PAGE_LARGEUR") = Format((If(OrientPay, pk.Height, pk.Width) / Prb.ImpZoom), "0")
                    dr("PAGE_HAUTEUR") = Format((If(OrientPay, pk.Width, pk.Height) / Prb.ImpZoom), "0")
                End If
            Next
            End Using
            'Mise à jour de la dimension de la page (report dans le rapport XML)
            GetEltProperty(Elt, "printersetting/page").SetAttribute("width", dr("PAGE_LARGEUR"))
            GetEltProperty(Elt, "printersetting/page").SetAttribute("height", dr("PAGE_HAUTEUR"))
        End If
    End Sub

#End Region

#Region "Property Injection"
    ''' <summary>
    ''' Charge dans la table de définition XML des propriétés du Group
    ''' </summary>
    ''' <remarks>Depuis l'évènement LoadProperty du PolyGrid principal, selon le nom de la propriété</remarks>
    Private Sub LoadPropertyGroup(Elt As XmlElement)
        ' A missing element leaves the grid and the panel untouched.
        If Elt IsNot Nothing Then

            'Définition de la table et de la ligne de propriétés
            Dim dt As DataTable = GetPolyReportPropertyGroup()
            Dim dr As DataRow = dt.NewRow
            dr("ELT") = Elt
            dr("CHAMP") = GetAttribute(Elt, "fieldname", False)
            dr("MASQUE") = GetAttribute(Elt, "hidden", False)
            dr("CONSERVER_UNITE") = (GetAttribute(Elt, "keepunit", False).ToString.ToLower = "true")
            dr("IMP_BAS_DE_PAGE") = (GetAttribute(Elt, "printbottompage", False).ToString.ToLower = "true")
            dr("REINIT_NUMERO_PAGE") = (GetAttribute(Elt, "reinitpagenumber", False).ToString.ToLower = "true")
            dr("REPETER_CHAQUE_PAGE") = (GetAttribute(Elt, "repeatoneachpage", False).ToString.ToLower = "true")
            dr("DEMARRER_PAGE_IMPAIRE") = (GetAttribute(Elt, "startoddpage", False).ToString.ToLower = "true")
            ' Any linefeed value other than before, after or beforeafter becomes DBNull.
            dr("SAUT_DE_PAGE") = If(GetAttribute(Elt, "linefeed", False) = "before", "Avant",
                                    If(GetAttribute(Elt, "linefeed", False) = "after", "Après",
                                       If(GetAttribute(Elt, "linefeed", False) = "beforeafter", "Avant et Après", DBNull.Value)))
            ' Anything other than "desc", including an empty value, shows as ascending.
            dr("TRI") = If(GetAttribute(Elt, "sort", False) = "desc", "Décroissant", "Croissant")
            dr("TRI2") = GetAttribute(Elt, "sort2", False)
            dr("TAILLE_COLONNE") = GetAttribute(Elt, "columnwidth", True)

            dt.Rows.Add(dr)
            'Chargement des données de la Propriétés
            If Elt.Name = "group" Then
                ' The field name is appended to the grid title after a tab.
                Pg.LoadData(XmlUtilities.GetXElementFromString(App.Xelt("xPolyReportPropGroup").ToString.Replace("Propriété du groupe", "Propriété du groupe" + vbTab + Isnull(dr("CHAMP"), ""))),
                            dt, False, False, False)

                'Liste de champs disponibles pour le regroupement
                Dim S As String = Prb.GetListOfField(True, False)
                ' Drops the last character, the separator ending the field list. An empty list is
                ' passed as is, because Substring would throw on it.
                GlobalPolymorphe.LoadComboList(Pg, "CHAMP", If(S = "", "", S.Substring(0, S.Length - 1)),
                                   True, False, 0, 0, "")

            ElseIf Elt.Name = "headers" Then
                Pg.LoadData(XmlUtilities.GetXElementFromString(
                            App.Xelt("xPolyReportPropHeaders").ToString),
                            dt, False, False, False)
            ElseIf Elt.Name = "details" Then
                Pg.LoadData(XmlUtilities.GetXElementFromString(
                            App.Xelt("xPolyReportPropDetails").ToString),
                            dt, False, False, False)
            ElseIf Elt.Name = "footers" Then
                Pg.LoadData(XmlUtilities.GetXElementFromString(
                            App.Xelt("xPolyReportPropFooters").ToString),
                            dt, False, False, False)
            End If

            ' Reached for any element name. A name other than the four above loads no grid data
            ' but still sets Tag and collapses the panel.
            Pg.Tag = Elt
            Pg.PRB = Prb

            'Masque le panneau droit
            SpRight.Panel2Collapsed = True
        End If
    End Sub

    ''' <summary>
    ''' Charge dans la table de définition XML des propriétés de la section
    ''' </summary>
    ''' <remarks>Depuis l'évènement LoadProperty du PolyGrid principal, selon le nom de la propriété</remarks>
    Private Sub LoadPropertySection(Elt As XmlElement)

        'Définition de la table et de la ligne de propriétés
        Dim dt As DataTable = GetPolyReportPropertySection()
        Dim dr As DataRow = dt.NewRow

        dr("ELT") = Elt
        dr("MASQUE") = GetAttribute(Elt, "hidden", False)
        dr("CONSERVER_UNITE") = (GetAttribute(Elt, "keepunit", False).ToString.ToLower = "true")
        dr("IMP_BAS_DE_PAGE") = (GetAttribute(Elt, "printbottompage", False).ToString.ToLower = "true")
        dr("REINIT_NUMERO_PAGE") = (GetAttribute(Elt, "reinitpagenumber", False).ToString.ToLower = "true")
        ' Unlike the group version, an unrecognised linefeed value leaves SAUT_DE_PAGE unset here.
        If GetAttribute(Elt, "linefeed", False) = "before" Then dr("SAUT_DE_PAGE") = "Avant"
        If GetAttribute(Elt, "linefeed", False) = "after" Then dr("SAUT_DE_PAGE") = "Après"
        If GetAttribute(Elt, "linefeed", False) = "beforeafter" Then dr("SAUT_DE_PAGE") = "Avant et Après"
        If GetAttribute(Elt, "linefeed", False) = "" Then dr("SAUT_DE_PAGE") = DBNull.Value

        dr("SUP_SECTION_VIDE") = (GetAttribute(Elt, "deleteemptysection", False).ToString.ToLower = "true")
        dr("ARRIERE_PLAN_SECTION_SUIVANTE") = (GetAttribute(Elt, "backplaninaftersection", False).ToString.ToLower = "true")
        dr("SECTION_SUR_PAGE_COMPLETE") = GetLibCompletePage(Elt)
        dr("HAUTEUR") = GetAttribute(Elt, "height", True)
        dr("COULEUR") = GetAttribute(Elt, "backcolor", False)
        dr("TAILLE_FIXE") = (GetAttribute(Elt, "fixedsize", False).ToString.ToLower = "true")
        dt.Rows.Add(dr)
        'Chargement des données de la Propriétés
        Pg.LoadData(XmlUtilities.GetXElementFromString(App.Xelt("xPolyReportPropSection").ToString.
                    Replace("Propriété de la section", "Propriété de la section " & Chr(9) & Prb.GetLibSectionTitle(Elt))),
                    dt, False, False, False)

        Pg.Tag = Elt
        Pg.PRB = Prb

        'Masque le panneau droit
        SpRight.Panel2Collapsed = True
    End Sub

    Private Function GetLibCompletePage(Elt As XmlElement) As Object
        Dim Nb As String = GetAttribute(Elt, "sectiononcompletepage", False)
        ' An empty value or "false" in any case gives no label. Only a lowercase "true" counts as
        ' option 1; other casings fall to Case Else.
        If Nb = "" Or Nb.ToLower = "false" Then Return DBNull.Value
        If Nb = "true" Then Nb = "1"
        Select Case Nb
            Case "1" : Return "Sans En-tête ni Bas de Page"
            Case "2" : Return "Avec En-tête de Page"
            Case "3" : Return "Avec Bas de Page"
            Case "4" : Return "Avec En-tête et Bas de Page"
            Case Else : Return DBNull.Value
        End Select
    End Function

    ''' <summary>
    ''' Reverses GetLibCompletePage, so the labels must match exactly. An unknown label returns "".
    ''' A stored "true" comes back as "1".
    ''' </summary>
    Private Function GetNumberCompletePage(Value As String) As String
        Select Case Value
            Case "Sans En-tête ni Bas de Page" : Return "1"
            Case "Avec En-tête de Page" : Return "2"
            Case "Avec Bas de Page" : Return "3"
            Case "Avec En-tête et Bas de Page" : Return "4"
            Case Else : Return ""
        End Select
    End Function


#End Region

#End Region

End Class
