' Edits program actions held as a table inside an XML element. The constructor loads the table
' from the element's DocumentElement child, adds a default row if the table is empty, and hands
' the table to Pg. Result writes the table back over the element.
Imports System.Windows.Forms
Imports System.Xml
Imports SQPZFunctions

Public Class PolyProg
    Private _Elt As Xml.XmlElement
    Private Dt As DataTable = Appli.TablesDefinition.GetProgAction()
    Public Sub New(Elt As XmlElement)
        '**************************************************
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        '**************************************************
        _Elt = Elt
        XmlUtilities.FillDataTableWithXml(_Elt.SelectSingleNode("DocumentElement"), Dt)
        ' An empty table gets one row: Monday to Friday on, frequency "Aucune", applying from
        ' today.
        If Dt.Rows.Count = 0 Then
            Dim dr As DataRow = Dt.NewRow
            dr("ID") = Guid.NewGuid()
            dr("LUNDI") = True
            dr("MARDI") = True
            dr("MERCREDI") = True
            dr("JEUDI") = True
            dr("VENDREDI") = True
            dr("TYPE_FREQUENCE") = "Aucune"
            dr("DATE_APPLICATION") = Today
            Dt.Rows.Add(dr)
        End If
        Dim drr As DataRow = Dt.Rows(0)
        Pg.LoadData(Appli.App.Xelt("XProg"), Dt, False, False, False)
    End Sub
    Public Function Result() As XmlElement
        ' RemoveAll also drops the element's attributes. ImportNode copies the new table XML into
        ' the element's own document so it can be appended.
        _Elt.RemoveAll()
        _Elt.AppendChild(_Elt.OwnerDocument.ImportNode(XmlUtilities.GetDatatableToXml(Dt, False), True))
        Return _Elt
    End Function

End Class
