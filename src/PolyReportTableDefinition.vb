' Builds empty, typed DataTable schemas for a report: document settings, groups, sections and
' cells, plus PolyreportBuild and PolyreportWaitElement, whose columns carry objects such as
' fonts, colors, data rows and rectangles. Every table starts with an ELT column of type
' XmlElement tying a row to a node of the report XML. Each call returns a new table with no rows.
' Columns added without a type are String columns, the DataTable default.
Imports System.Xml

Public Module PolyReportTableDefinition

    ''' <summary>
    ''' Document schema: SQL and IMP text, page size and the four MARGE columns as Decimal,
    ''' PRINTER_SETTINGS as Byte(), ROTATION as Short, ZERO_NON_VISIBLE as Boolean, and the other
    ''' columns as text.
    ''' </summary>
    Public Function GetPolyReportPropertyDoc() As DataTable
        Dim dt As New DataTable("PolyreportPropertyDoc")
        dt.Columns.Add("ELT", GetType(XmlElement))
        dt.Columns.Add("SQL")
        dt.Columns.Add("IMP")
        dt.Columns.Add("PAGE_LARGEUR", GetType(Decimal))
        dt.Columns.Add("PAGE_HAUTEUR", GetType(Decimal))
        dt.Columns.Add("MARGE_GAUCHE", GetType(Decimal))
        dt.Columns.Add("MARGE_DROITE", GetType(Decimal))
        dt.Columns.Add("MARGE_HAUT", GetType(Decimal))
        dt.Columns.Add("MARGE_BAS", GetType(Decimal))
        ' This column takes Byte() values only; assigning another type fails DataTable's value
        ' conversion.
        dt.Columns.Add("PRINTER_SETTINGS", GetType(Byte()))
        dt.Columns.Add("POLICE_DEFAUT")
        dt.Columns.Add("ORIENTATION")
        dt.Columns.Add("ROTATION", GetType(Short))
        dt.Columns.Add("TAILLE_PAPIER")
        dt.Columns.Add("ZERO_NON_VISIBLE", GetType(Boolean))
        Return dt
    End Function

    ''' <summary>
    ''' Group schema: CHAMP and MASQUE as text, five Boolean flags, SAUT_DE_PAGE, TRI and TRI2 as
    ''' text, and TAILLE_COLONNE as Decimal.
    ''' </summary>
    Public Function GetPolyReportPropertyGroup() As DataTable
        Dim dt As New DataTable("PolyreportPropertyGroup")
        dt.Columns.Add("ELT", GetType(XmlElement))
        dt.Columns.Add("CHAMP")
        dt.Columns.Add("MASQUE")
        dt.Columns.Add("CONSERVER_UNITE", GetType(Boolean))
        dt.Columns.Add("IMP_BAS_DE_PAGE", GetType(Boolean))
        dt.Columns.Add("REINIT_NUMERO_PAGE", GetType(Boolean))
        dt.Columns.Add("REPETER_CHAQUE_PAGE", GetType(Boolean))
        dt.Columns.Add("SAUT_DE_PAGE")
        dt.Columns.Add("TRI")
        dt.Columns.Add("TAILLE_COLONNE", GetType(Decimal))
        dt.Columns.Add("TRI2")
        dt.Columns.Add("DEMARRER_PAGE_IMPAIRE", GetType(Boolean))
        Return dt
    End Function


    ''' <summary>
    ''' Section schema. MASQUE, CONSERVER_UNITE, IMP_BAS_DE_PAGE, REINIT_NUMERO_PAGE and
    ''' SAUT_DE_PAGE use the same names and types as in the group table, so shared code can read
    ''' either.
    ''' </summary>
    Public Function GetPolyReportPropertySection() As DataTable
        Dim dt As New DataTable("PolyreportPropertySection")
        dt.Columns.Add("ELT", GetType(XmlElement))
        dt.Columns.Add("MASQUE")
        dt.Columns.Add("CONSERVER_UNITE", GetType(Boolean))
        dt.Columns.Add("IMP_BAS_DE_PAGE", GetType(Boolean))
        dt.Columns.Add("REINIT_NUMERO_PAGE", GetType(Boolean))
        ' SAUT_DE_PAGE and SECTION_SUR_PAGE_COMPLETE are untyped and hence String, unlike the
        ' Boolean flags around them.
        dt.Columns.Add("SAUT_DE_PAGE")
        dt.Columns.Add("SUP_SECTION_VIDE", GetType(Boolean))
        dt.Columns.Add("ARRIERE_PLAN_SECTION_SUIVANTE", GetType(Boolean))
        dt.Columns.Add("COULEUR")
        dt.Columns.Add("HAUTEUR", GetType(Decimal))
        dt.Columns.Add("TAILLE_FIXE", GetType(Boolean))
        dt.Columns.Add("SECTION_SUR_PAGE_COMPLETE")
        Return dt
    End Function

    ''' <summary>
    ''' The widest schema, with 67 columns: position and size as Decimal, four border sets, and many
    ''' text columns for values, colors, titles and links. PLAN and the BORDURE_ARRONDI columns are
    ''' Integer.
    ''' </summary>
    Public Function GetPolyReportPropertyCell() As DataTable
        Dim dt As New DataTable("PolyreportPropertyCell")
        dt.Columns.Add("ELT", GetType(XmlElement))
        dt.Columns.Add("VALUE")
        dt.Columns.Add("MASQUE")
        dt.Columns.Add("CONSERVER_UNITE", GetType(Boolean))
        dt.Columns.Add("COULEUR")
        dt.Columns.Add("COULEUR_POLICE")
        dt.Columns.Add("ALIGNEMENT_HORIZONTAL")
        dt.Columns.Add("ALIGNEMENT_VERTICAL")
        dt.Columns.Add("GAUCHE", GetType(Decimal))
        dt.Columns.Add("HAUT", GetType(Decimal))
        dt.Columns.Add("LARGEUR", GetType(Decimal))
        dt.Columns.Add("HAUTEUR", GetType(Decimal))
        ' Borders come as four numbered sets of the same four columns: style and color as text,
        ' BORDURE_EP as Decimal and BORDURE_ARRONDI as Integer. Set n (1 to 4) is addressed by
        ' appending n to each prefix.
        dt.Columns.Add("BORDURE_STYLE1")
        dt.Columns.Add("BORDURE_EP1", GetType(Decimal))
        dt.Columns.Add("BORDURE_COULEUR1")
        dt.Columns.Add("BORDURE_ARRONDI1", GetType(Integer))
        dt.Columns.Add("BORDURE_STYLE2")
        dt.Columns.Add("BORDURE_EP2", GetType(Decimal))
        dt.Columns.Add("BORDURE_COULEUR2")
        dt.Columns.Add("BORDURE_ARRONDI2", GetType(Integer))
        dt.Columns.Add("BORDURE_STYLE3")
        dt.Columns.Add("BORDURE_EP3", GetType(Decimal))
        dt.Columns.Add("BORDURE_COULEUR3")
        dt.Columns.Add("BORDURE_ARRONDI3", GetType(Integer))
        dt.Columns.Add("BORDURE_STYLE4")
        dt.Columns.Add("BORDURE_EP4", GetType(Decimal))
        dt.Columns.Add("BORDURE_COULEUR4")
        dt.Columns.Add("BORDURE_ARRONDI4", GetType(Integer))
        dt.Columns.Add("ID_SOUS_ETAT")
        dt.Columns.Add("FILTRE")
        dt.Columns.Add("PARENT")
        dt.Columns.Add("ENFANT")
        dt.Columns.Add("TAILLE_FIXE", GetType(Boolean))
        dt.Columns.Add("TABLEAU", GetType(Boolean))
        dt.Columns.Add("PLAN", GetType(Integer))
        dt.Columns.Add("MAX_LARGEUR", GetType(Decimal))
        dt.Columns.Add("MAX_HAUTEUR", GetType(Decimal))
        dt.Columns.Add("TITRE")
        dt.Columns.Add("SQL")
        dt.Columns.Add("TITRE_X")
        dt.Columns.Add("TITRE_Y")
        dt.Columns.Add("TYPE_GRAPHIQUE")
        dt.Columns.Add("TITRE_POLICE")
        dt.Columns.Add("TITRE_X_POLICE")
        dt.Columns.Add("TITRE_Y_POLICE")
        dt.Columns.Add("TITRE_POLICE_COULEUR")
        dt.Columns.Add("TITRE_X_POLICE_COULEUR")
        dt.Columns.Add("TITRE_Y_POLICE_COULEUR")
        ' A column name starting with a digit is legal, but in DataTable expressions such as
        ' Select filters it must be written in brackets, [3D].
        dt.Columns.Add("3D", GetType(Boolean))
        dt.Columns.Add("PALETTE")
        dt.Columns.Add("ZERO_NON_VISIBLE", GetType(Boolean))
        dt.Columns.Add("SUPP_SI_DOUBLE", GetType(Boolean))
        dt.Columns.Add("SUP_SECTION_VIDE", GetType(Boolean))
        dt.Columns.Add("ZOOM", GetType(Decimal))
        dt.Columns.Add("TAILLE_COLONNES")
        dt.Columns.Add("COULEUR2")
        dt.Columns.Add("COULEUR3")
        ' ROTATION is Decimal here but Short in the document table, so the two are not the same
        ' type.
        dt.Columns.Add("ROTATION", GetType(Decimal))
        dt.Columns.Add("FORME")
        dt.Columns.Add("ADAPTATION_IMAGE")
        dt.Columns.Add("POLYGRID_HEADER", GetType(Boolean))
        dt.Columns.Add("POLYGRID_TOTAL", GetType(Boolean))
        dt.Columns.Add("TOTAL_COLUMNS")
        dt.Columns.Add("POLICE_DEFAUT")
        dt.Columns.Add("LIEN_HYPERTEXTE")
        dt.Columns.Add("SUPP_SI_ACCOLADES_VIDES", GetType(Boolean))
        dt.Columns.Add("PADDING")
        Return dt
    End Function

    ''' <summary>
    ''' Schema with Decimal geometry X, T, Y, W, H and YH, Integer PLAN and PAGE, Object VALUE and
    ''' VALUE_BASE, START copies of the geometry, PRINT_BOTTOM, TERMINE and BOOLEAN_VALUE flags, and
    ''' Single padding columns.
    ''' </summary>
    Public Function GetPolyReportBuild() As DataTable
        Dim dt As New DataTable("PolyreportBuild")
        dt.Columns.Add("ELT", GetType(XmlElement))
        dt.Columns.Add("X", GetType(Decimal))
        dt.Columns.Add("T", GetType(Decimal))
        dt.Columns.Add("Y", GetType(Decimal))
        dt.Columns.Add("W", GetType(Decimal))
        dt.Columns.Add("H", GetType(Decimal))
        dt.Columns.Add("YH", GetType(Decimal))
        dt.Columns.Add("PLAN", GetType(Integer))
        dt.Columns.Add("PAGE", GetType(Integer))
        dt.Columns.Add("VALUE", GetType(Object))
        ' FONT, BACKCOLOR, FORECOLOR, DR and PR hold the objects themselves rather than text, so a
        ' row can carry a Font, a Color, a DataRow and a PolyReport.
        dt.Columns.Add("FONT", GetType(Font))
        dt.Columns.Add("BACKCOLOR", GetType(Color))
        dt.Columns.Add("FORECOLOR", GetType(Color))
        dt.Columns.Add("DR", GetType(DataRow))
        dt.Columns.Add("PR", GetType(PolyReport))
        dt.Columns.Add("STARTX", GetType(Decimal))
        dt.Columns.Add("STARTY", GetType(Decimal))
        dt.Columns.Add("STARTW", GetType(Decimal))
        dt.Columns.Add("STARTH", GetType(Decimal))
        dt.Columns.Add("PRINT_BOTTOM", GetType(Boolean))
        dt.Columns.Add("VALUE_BASE", GetType(Object))
        dt.Columns.Add("ALIGNMENT")
        dt.Columns.Add("TERMINE", GetType(Boolean))
        dt.Columns.Add("LIEN_HYPERTEXTE")
        dt.Columns.Add("BOOLEAN_VALUE", GetType(Boolean))
        dt.Columns.Add("FONTNAME")
        dt.Columns.Add("RTF_HTML")
        dt.Columns.Add("PADL", GetType(Single))
        dt.Columns.Add("PADT", GetType(Single))
        dt.Columns.Add("PADR", GetType(Single))
        dt.Columns.Add("PADB", GetType(Single))
        Return dt
    End Function

    ''' <summary>
    ''' Schema of ELT and PR, VALUE as Object, VALUE2 and VALUE_BASE as text, DECALX as Integer, two
    ''' RectangleF columns and the Boolean FIXE.
    ''' </summary>
    Public Function GetPolyReportWaitElement() As DataTable
        Dim dt As New DataTable("PolyreportWaitElement")
        dt.Columns.Add("ELT", GetType(XmlElement))
        dt.Columns.Add("VALUE", GetType(Object))
        dt.Columns.Add("PR", GetType(PolyReport))
        dt.Columns.Add("DECALX", GetType(Integer))
        dt.Columns.Add("VALUE2")
        ' RectangleF is a structure, so a row keeps a boxed copy; changing a rectangle read back
        ' from the row does not update the row until it is assigned again.
        dt.Columns.Add("RVALUE", GetType(RectangleF))
        dt.Columns.Add("RVALUE2", GetType(RectangleF))
        dt.Columns.Add("VALUE_BASE")
        dt.Columns.Add("FIXE", GetType(Boolean))
        Return dt
    End Function


End Module
