Partial Class PolyReportRTB
    Inherits System.Windows.Forms.RichTextBox

End Class
