' Lists the row kinds (filter, column title, cell, total) that a drawing routine can be told to
' draw.
Partial Public Module GlobalPolymorphe
    Public Enum DrawRowType
        DrawFilter
        DrawColumnTitle
        DrawCell
        DrawTotal
    End Enum

End Module
