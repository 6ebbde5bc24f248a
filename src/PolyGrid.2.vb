Partial Public Class PolyGrid
    Inherits System.Windows.Forms.UserControl

#Region " ContextMenuGrid "
#End Region

    ''' <summary>
    ''' Windows.Forms.Timer raises Tick on the UI thread, so its handlers can touch the grid
    ''' directly. Because the field is Public WithEvents, assigning another timer moves any
    ''' Handles-bound handlers to the new one.
    ''' </summary>
    Public WithEvents Flashing As Windows.Forms.Timer

    ' Define the event.


    ' Define the event.

    ''' <summary>
    ''' Assigning a different BindingSource here rewires Handles-bound handlers to it, and the
    ''' previous instance stops driving them.
    ''' </summary>
    Public WithEvents Bs As BindingSource

    ' Define an event for when the user double-clicks.

End Class
