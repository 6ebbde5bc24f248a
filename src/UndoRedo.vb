''' <summary>
''' Groups a data row, a field name and a value, with no behaviour of its own.
''' </summary>
Public Class UndoRedo

    Public Dr As DataRow
    Public FieldName As String
    Public Value As Object

End Class
