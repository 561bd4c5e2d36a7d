''' <summary>
''' Shows the text of the viewer's current page; the caller fills txtText before ShowDialog.
''' </summary>
Public Class frmShowText

End Class
