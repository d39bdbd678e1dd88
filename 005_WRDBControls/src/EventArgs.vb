''' <summary>
''' Sent by DGVEditor before and after a context-menu action; a BeforeContextMenu handler may set Cancel.
''' RowIndex and RowCount give the rows the action works on.
''' </summary>
Public Class ContextMenuEventArgs
    Inherits EventArgs

    Public Enum ContextMenuTypeEnum
        Fill
        Cut
        Copy
        Paste
        PasteClipboard
        Delete
        SelectAll
        Undo
        Find
        Replace
        Add
        Multiply
        Series
        AppendRows
        InsertRows
        DuplicateRow
        DeleteRows
        ClearTable
        Print
        PDF
        Excel
        Stats
    End Enum

    Public ContextMenuType As ContextMenuTypeEnum
    Public RowIndex As Integer
    Public RowCount As Integer
    Public Cancel As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal _ContextMenuType As ContextMenuTypeEnum)
        ContextMenuType = _ContextMenuType
    End Sub
End Class

''' <summary>
''' Progress of a long DGVEditor action in percent; when Cancellable, a handler may set Cancel to stop it.
''' </summary>
Public Class ProgressEventArgs
    Inherits EventArgs

    Public ReadOnly Percent As Integer
    Public ReadOnly Cancellable As Boolean
    Public Cancel As Boolean

    Public Sub New(ByVal _Percent As Integer, ByVal _Cancellable As Boolean)
        Percent = _Percent
        Cancellable = _Cancellable
    End Sub
End Class
