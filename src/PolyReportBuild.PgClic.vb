Partial Public Class PolyReportBuild
    ''' <summary>
    ''' Hook of a grid placed in the report designer: the click makes the grid's element the anchor
    ''' ("trueone"); the other elements are deselected unless Ctrl is held.
    ''' </summary>
    Public Sub PgClic(P As PolyGrid)
        For Each Dr As DataRow In Dt.Rows
            If Dr("VALUE") Is P Then
                Dr("ELT").SetAttribute("selected", "trueone")
                RaiseEvent ObjectSelection(Dr("ELT"))
            ElseIf Not My.Computer.Keyboard.CtrlKeyDown Then
                Dr("ELT").RemoveAttribute("selected")
            ElseIf Dr("ELT").GetAttribute("selected") = "trueone" Then
                Dr("ELT").SetAttribute("selected", "true")
            End If
        Next
        Refresh()
    End Sub
End Class
