''' <summary>
''' Attribute usable on any target, carrying a help string that is set through the constructor and
''' can be changed later through Help.
''' </summary>
<AttributeUsage(AttributeTargets.All)>
Public Class StandardFunctionsAttribute
    Inherits Attribute
    Private _Help As String
    Public Sub New(Help As String)
        _Help = Help
    End Sub

    Property Help As String
        Get
            Return _Help
        End Get
        Set(value As String)
            _Help = value
        End Set
    End Property

End Class
