' Builds the empty DataTables behind the internal editing grids: each public function names a
' table and lists its columns, and NewTable turns each "NAME" or "NAME:code" entry into a typed
' column. The shared lists MailColumns and VisibilityColumns are spliced into several tables, so
' editing one changes every table built from it. Since saved strings are read by position,
' inserting, removing or moving a column shifts every later position. Each call returns a fresh
' table and the module holds no mutable state.
Namespace Appli

    ''' <summary>
    ''' Tables vides des grilles d'édition internes. L'ordre des colonnes fait partie du format enregistré
    ''' (chaînes "¦/¶" lues par position).
    ''' </summary>
    Public Module TablesDefinition

        ''' <summary>
        ''' Short aliases for the column types; the field Dt holds a Type, not a DataTable.
        ''' </summary>
        Private ReadOnly S As Type = GetType(String)
        Private ReadOnly B As Type = GetType(Boolean)
        Private ReadOnly I As Type = GetType(Integer)
        Private ReadOnly D As Type = GetType(Decimal)
        Private ReadOnly Dt As Type = GetType(Date)
        Private ReadOnly Bin As Type = GetType(Byte())
        Private ReadOnly O As Type = GetType(Object)

        ''' <summary>
        ''' Columns : "NOM" (texte) ou "NOM:Type" où Type est S, B, I, D, Dt, Bin, O.
        ''' </summary>
        Private Function NewTable(TableName As String, ParamArray Columns As String()) As DataTable
            Dim T As New DataTable(TableName)
            For Each C As String In Columns
                ' Only the first two pieces count, so "A:B:C" gives Boolean column A. Codes are
                ' case-sensitive and unknown ones fall back silently: "X:dt" or "X:Q" both give a
                ' String column.
                Dim P As String() = C.Split(":"c)
                Dim Ty As Type = S
                If P.Length > 1 Then
                    Select Case P(1)
                        Case "B" : Ty = B
                        Case "I" : Ty = I
                        Case "D" : Ty = D
                        Case "Dt" : Ty = Dt
                        Case "Bin" : Ty = Bin
                        Case "O" : Ty = O
                    End Select
                End If
                ' A repeated column name makes Columns.Add throw DuplicateNameException, so the
                ' whole table fails to build.
                T.Columns.Add(P(0), Ty)
            Next
            Return T
        End Function

        ''' <summary>
        ''' Used whole by GetMailParams and appended to GetQueryParams, so a change here moves
        ''' columns in both formats.
        ''' </summary>
        Private ReadOnly MailColumns As String() = {"MAIL_AD", "MAIL_CC", "MAIL_CCI", "MAIL_SUBJECT", "MAIL_BODY", "MAIL_FROM", "MAIL_DIRECTSEND:B", "TEXTBRUT:B",
            "ACCUSE_RECEPTION_MAIL:B", "ACCUSE_LECTURE_MAIL:B", "IMPORTANCE_MAIL", "DOC", "ATTACH"}

        ''' <summary>
        ''' Used whole by GetMenuVisibility and as the first seven columns of GetUserProperty.
        ''' </summary>
        Private ReadOnly VisibilityColumns As String() = {"UTILISATEUR", "NON_VISIBLE:B", "INVERSE:B", "TYPE", "GROUPE", "INACTIF:B", "__BackColor__UTILISATEUR"}

        Public Function GetActionIA() As DataTable
            Return NewTable("actionia", "IA", "API_KEY", "PROMPT", "MODELE", "OPTIONS")
        End Function

        Public Function GetActionListDatatable() As DataTable
            Return NewTable("actionlist", "ACTION", "ID", "PARAMETERS", "CONDITION", "INACTIF:B")
        End Function

        Public Function GetActionParams() As DataTable
            Return NewTable("actionparams", "ID", "TITLE", "ICON:Bin", "CONFIRM:B", "BACKCOLOR")
        End Function

        Public Function GetActionStandard() As DataTable
            Return NewTable("actionstandard", "PARAMETRE", "TYPE", "VALUE")
        End Function

        Public Function GetColumnsProp() As DataTable
            Return NewTable("columnsprop", "FIELDNAME", "TITLE", "HIDDEN:B")
        End Function

        Public Function GetComplexFilter() As DataTable
            Return NewTable("complexfilter", "ANDOR", "CONDITION", "VALEUR")
        End Function

        Public Function GetFieldSearch() As DataTable
            ' XML is an Object column, so it accepts a value of any type; ORDRE is the one Integer
            ' column.
            Return NewTable("fieldsearch", "FIELD", "TITLE", "SELECTED:B", "XML:O", "POLYMORPHE_ID", "__BackColor__All", "__ReadOnly__All:B", "ORDRE:I")
        End Function

        Public Function GetGED() As DataTable
            ' Eleven columns, typed Date for the two dates, Decimal for TAILLE, Byte() for ICONE
            ' and Boolean for the last.
            Return NewTable("ged", "NOM_COMPLET", "NOM", "EXTENSION", "DATE_CREATION:Dt", "DATE_MODIFICATION:Dt", "TAILLE:D", "ICONE:Bin", "__ForeColor__NOM", "__Font__NOM", "__Format__TAILLE", "__ReadOnly__All:B")
        End Function

        Public Function GetGraph() As DataTable
            ' Fourteen columns; "3D:B" shows a name may start with a digit, the code only
            ' splitting on the colon.
            Return NewTable("graph", "TITRE", "SQL", "TYPE_GRAPHIQUE", "PALETTE", "3D:B", "TITRE_POLICE", "TITRE_POLICE_COULEUR", "TITRE_X", "TITRE_X_POLICE", "TITRE_X_POLICE_COULEUR",
                            "TITRE_Y", "TITRE_Y_POLICE", "TITRE_Y_POLICE_COULEUR", "ELT:O")
        End Function

        Public Function GetGraphSeries() As DataTable
            Return NewTable("graphseries", "COLONNE", "VALEUR", "TITRE:B", "INFO:B", "COULEUR", "ELT:O")
        End Function

        Public Function GetMailParams() As DataTable
            Return NewTable("mailparams", MailColumns)
        End Function

        Public Function GetMenuVisibility() As DataTable
            Return NewTable("menuvisibility", VisibilityColumns)
        End Function

        Public Function GetPasteData() As DataTable
            ' Six columns; PRIMARYKEY and __ReadOnly__DESTINATION are Boolean.
            Return NewTable("pastedata", "COLUMN", "DESTINATION", "FIELD", "VALUE", "PRIMARYKEY:B", "__ReadOnly__DESTINATION:B")
        End Function

        Public Function GetPivot() As DataTable
            Return NewTable("pivot", "CHAMP", "DESCRIPTION", "SOURCE")
        End Function

        Public Function GetPivotDef() As DataTable
            Return NewTable("pivotdef", "CHAMP")
        End Function

        Public Function GetPolyQuery2Parameters() As DataTable
            ' Thirteen columns, all text apart from the two Integer sizes TAILLE_TAB and
            ' TAILLE_MARGE.
            Return NewTable("polyquery2parameters", "POLICE", "TAILLE_TAB:I", "TAILLE_MARGE:I", "COULEUR_MARGE", "COULEUR_POLICE_MARGE", "COULEUR_FOND",
                            "COULEUR_POLICE1", "COULEUR_POLICE2", "COULEUR_POLICE3", "COULEUR_POLICE4", "COULEUR_POLICE5", "COULEUR_POLICE6", "COULEUR_SELECTION")
        End Function

        Public Function GetPolyReportParams() As DataTable
            ' Twenty-six columns with PRINTER_SETTINGS as Byte(); its mail fields are its own
            ' names rather than MailColumns, so the two formats change independently.
            Return NewTable("polyreportparams", "ID", "FILTER", "SQL_ENVOI", "TYPE", "SECONDPANEL:B", "PDFNAME", "COPY_PDF", "COPY", "ASSCOPY:B", "IMP", "PRINTER_SETTINGS:Bin",
                            "EMAIL", "CC", "CCI", "SUBJECT", "BODY", "MAILFROM", "DIRECTSEND:B", "ACCUSE_RECEPTION_MAIL:B", "ACCUSE_LECTURE_MAIL:B", "IMPORTANCE_MAIL",
                            "TRACE", "TRACE_ENVOI", "DOC", "ATTACH", "PARAMETRE")
        End Function

        Public Function GetPolymorpheParams() As DataTable
            ' Fifteen columns: three text, ten Boolean and the Integers REFRESH_FREQUENCY and
            ' ARBO_LEVEL.
            Return NewTable("polymorpheparams", "POLYMORPHEID", "FILTER", "DYNAMICFILTER", "READONLY:B", "INSERTFORBIDDEN:B", "DELETEFORBIDDEN:B", "EXPORTFORBIDDEN:B",
                            "FILTERHIDDEN:B", "VIEWTOTALBAR:B", "SECONDPANEL:B", "NO3D:B", "REFRESH_FREQUENCY:I", "NOTCASCADELOCK:B", "ARBO_LEVEL:I", "INSERT_WITHOUT_ORDER:B")
        End Function

        Public Function GetPrintsUser() As DataTable
            Return NewTable("printsuser", "UTILISATEUR", "IMP", "PRINTER_SETTINGS:Bin")
        End Function

        Public Function GetProgAction() As DataTable
            ' Seven Boolean day columns follow the frequency type and the Date column.
            Return NewTable("progaction", "ID", "TYPE_FREQUENCE", "DATE_APPLICATION:Dt", "LUNDI:B", "MARDI:B", "MERCREDI:B", "JEUDI:B", "VENDREDI:B", "SAMEDI:B", "DIMANCHE:B")
        End Function

        Public Function GetQueryParams() As DataTable
            ' The own columns are written as an array so MailColumns can be appended: 20 of them,
            ' then the 13 mail columns, 33 in all, with MAIL_AD at position 20 counted from 0.
            Return NewTable("queryparams", {"SQL", "TYPE", "TITLE", "FILENAME", "GELEE:I", "HAUTEUR_LIGNE:I", "SANS_TOTAL:B", "SECONDPANEL:B", "TC_COLONNES", "TC_VALEURS", "TC_TOTAL_LIGNE:B",
                            "FILE_APPEND:B", "FILE_HEADER:B", "FILE_SEPARATOR", "FILE_OPEN:B", "FILE_ENCODING", "FILE_WITHSCHEMA:B", "FILE_ROOTXML", "FILE_CHILDXML", "MAIL_DISPATCH:B"}.Concat(MailColumns).ToArray)
        End Function

        Public Function GetSendMail() As DataTable
            Return NewTable("sendmail", "MAILTO", "CC", "CCI", "SUBJECT", "BODY", "IMPORTANCE", "ACC_RECEPT:B", "ACC_READ:B")
        End Function

        Public Function GetSendMailAttachFiles() As DataTable
            Return NewTable("sendmailattachfiles", "FILE")
        End Function

        Public Function GetSQLWordList() As DataTable
            Return NewTable("sqlwordlist", "WORD", "COLOR", "__LEN:I")
        End Function

        Public Function GetTableStructure() As DataTable
            ' Eight columns, all Boolean except FIELDNAME, DATATYPE and DEFAULTVALUE.
            Return NewTable("tablestructure", "FIELDNAME", "DATATYPE", "NULLAUTHORIZED:B", "PRIMARYKEY:B", "IDENTITY:B", "DEFAULTVALUE", "__ReadOnly__All:B", "__Modify__:B")
        End Function

        Public Function GetUserProperty() As DataTable
            ' The seven visibility columns, then LECTURE_SEULE, TOUJOURS_ACTIF and VALEUR_DEFAUT,
            ' ten in all, with LECTURE_SEULE at position 7 counted from 0.
            Return NewTable("userproperty", VisibilityColumns.Concat({"LECTURE_SEULE:B", "TOUJOURS_ACTIF:B", "VALEUR_DEFAUT"}).ToArray)
        End Function

        Public Function GetXlsFusionParams() As DataTable
            Return NewTable("xlsfusionparams", "TEMPLATE", "OUTPUT", "SQL", "SHEET", "OPEN:B", "MAIL_AD", "MAIL_SUBJECT", "MAIL_BODY")
        End Function

        Public Function GetXlsFusionLinks() As DataTable
            Return NewTable("xlsfusionlinks", "CELL", "FIELD")
        End Function

    End Module

End Namespace
