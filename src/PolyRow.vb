''' <summary>
''' Holds cell structures and nested rows, and the constructor creates both lists empty.
''' </summary>
Public Class PolyRow
    Public WidthLess As Single
    Public Divide As Short
    Public PCells As List(Of PolyCellStructure)
    Public PGroups As List(Of PolyRow)

    Public Sub New()
        PCells = New List(Of PolyCellStructure)
        PGroups = New List(Of PolyRow)
    End Sub
End Class
