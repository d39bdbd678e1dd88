''' <summary>
''' Shows the rows of an external table (frmTableMapping's View Table button fills dgTable and the title).
''' </summary>
Public Class frmTableViewer

End Class
