' Wraps a WinForms DataGridView to give it spreadsheet-style editing. It adds a context menu and
' keyboard shortcuts for clipboard, fill, series, find and replace, arithmetic, row insertion and
' deletion, statistics, printing, PDF and spreadsheet export, plus grouped undo, per-cell or
' per-column validation colouring and row numbering. Initialize must run first: it stores the grid
' in dgv, which every handler and helper reads, and builds mnu, whose item names mnu_ItemClicked
' and mnu_Opening look up. Menu clicks, Mono shortcut keys and some grid keys all go to
' mnu_ItemClicked. It takes the selection bounds from the Min/Max selection helpers, lets the host
' cancel through BeforeContextMenu, records old values on the undo stack under one shared ID,
' edits the grid, and raises HasBeenModified and AfterContextMenu. Undo pops every entry that
' shares the top ID, so one menu action is reversed as a unit.
Imports System.ComponentModel
Imports System.Drawing.Printing

''' <summary>
''' Nearly every member reads dgv, so Initialize, called directly or through the four-argument
''' constructor, has to run before any of them.
''' </summary>
Public Class DGVEditor
    ' Implement with code similar to this:
    '
    ' Private WithEvents mDGV As WRDB.Controls.DGVEditor
    '
    ' Setup DGVeditor:
    '   Dim GridFont As Font = New Font("Verdana", 7, FontStyle.Regular)
    'mDGV = New WRDB.Controls.DGVEditor(Me.Grid, GridFont, DGVEditor.enumReportScaling.Stretched, Me.PrintLog)

#Region "***** Private Variables *****"
    'prefix all private variables with "m_"

    Private m_AllowRowChange As Boolean = True
    ''' <summary>
    ''' When True, dgv_CellEndEdit copies a just-committed value over the whole selection rectangle
    ''' through AutoFill; it starts False.
    ''' </summary>
    Private m_AutoFillSelectedCells As Boolean
    ''' <summary>
    ''' Read by RenumberRows and UpdateRowHeaders; SetHeadings overwrites it with its AutoNumberRows
    ''' argument, which defaults to True.
    ''' </summary>
    Private m_AutoNumberRows As Boolean = False
    ''' <summary>
    ''' Set alongside HasBeenModified by cell edits and editing menu actions; only ClearData and the
    ''' IsModified setter put it back to False.
    ''' </summary>
    Private m_IsModified As Boolean

    ''' <summary>
    ''' Created fresh by each SendToExcel call and cleared in bwExcel_RunWorkerCompleted, so it is
    ''' Nothing whenever no export is running; CancelOperation checks for that.
    ''' </summary>
    Private WithEvents bwExcel As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' WithEvents ties every dgv_ handler below to whatever grid Initialize assigns here.
    ''' </summary>
    Private WithEvents dgv As DataGridView
    ''' <summary>
    ''' Built in Initialize; its item Name values are the keys mnu_ItemClicked branches on and that
    ''' mnu_Opening and dgv_KeyDown look up, so renaming an item means changing those strings too.
    ''' </summary>
    Private WithEvents mnu As ContextMenuStrip

    ' Required for context menu events.
    Private MouseDownCell As DataGridViewCell
    ''' <summary>
    ''' Non-None only under Mono, from a menu shortcut's PreviewKeyDown until that key comes up or
    ''' the mouse is pressed; dgv_CellBeginEdit cancels any edit while it is set.
    ''' </summary>
    Private ShortcutKey As Keys = Keys.None

    ''' <summary>
    ''' Optional; when it is Nothing, Initialize leaves out the Print menu item, while the PDF item
    ''' is added in every case.
    ''' </summary>
    Private printdoc As PrintDocument = Nothing
    ''' <summary>
    ''' Turned into the three boolean options passed to clsReport.AddDataGridView when printing or
    ''' creating a PDF.
    ''' </summary>
    Private ReportScaling As enumReportScaling
    ''' <summary>
    ''' Scratch record that AddUndo fills and pushes; as a Structure it is copied into the stack on
    ''' Push, so reusing it does not alter earlier entries.
    ''' </summary>
    Private undoItem As structUndo
    ''' <summary>
    ''' Last in, first out, so Undo restores the newest changes first; entries with equal UndoID
    ''' form one undoable step.
    ''' </summary>
    Private UndoList As New Stack(Of structUndo)

#End Region

#Region "***** Public Events *****"
    ''' <summary>
    ''' Raised after a menu action has run, normally with the Args object BeforeContextMenu
    ''' received, whose RowIndex and RowCount Paste and Append update; Undo also raises it for each
    ''' row it re-inserts or removes.
    ''' </summary>
    Public Event AfterContextMenu(ByVal sender As Object, ByVal e As ContextMenuEventArgs)
    ''' <summary>
    ''' Raised before a menu action changes the grid; a handler that sets Cancel stops the action.
    ''' Undo raises it before restoring each row, and a cancel there skips just that row.
    ''' </summary>
    Public Event BeforeContextMenu(ByVal sender As Object, ByVal e As ContextMenuEventArgs)
    ''' <summary>
    ''' Raised right after m_IsModified is set to True by a cell edit, AutoFill or an editing menu
    ''' action.
    ''' </summary>
    Public Event HasBeenModified(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Carries the percent complete of the spreadsheet export and of the Delete Rows and Clear
    ''' Table loops; in those two loops a handler that sets Cancel stops removal after the current
    ''' row.
    ''' </summary>
    Public Event ProgressChanged(ByVal sender As Object, ByVal e As ProgressEventArgs)
    ''' <summary>
    ''' Raised when the export worker finishes and after the row-removal loops of Delete Rows and
    ''' Clear Table end, whether or not they were cancelled.
    ''' </summary>
    Public Event ProgressComplete(ByVal sender As Object)
#End Region

#Region "***** Private Properties *****"
    ''' <summary>
    ''' Reads the cell at the top-left corner of the selection's bounding rectangle, which need not
    ''' itself be selected; with nothing selected this is cell (0, 0).
    ''' </summary>
    Private Function FirstCellValue() As Object
        Return dgv.Item(MinColSel, MinRowSel).Value
    End Function
    ''' <summary>
    ''' Rightmost visible column among the selected cells, or -1 for an empty grid or selection, so
    ''' loops from MinColSel to MaxColSel then run zero times.
    ''' </summary>
    Private Function MaxColSel() As Integer
        If dgv.RowCount = 0 OrElse dgv.SelectedCells.Count = 0 Then Return -1
        Dim Value As Integer = Integer.MinValue
        For Each c As DataGridViewCell In dgv.SelectedCells
            ' Cells in hidden columns are skipped, so a selection made only of hidden cells leaves
            ' Integer.MinValue as the result.
            If c.ColumnIndex > Value AndAlso c.Visible Then
                Value = c.ColumnIndex
            End If
        Next
        Return Value
    End Function
    ''' <summary>
    ''' Bottom selected row, clamped to the last data row; -1 when nothing is selected, pairing with
    ''' MinRowSel's 0 so row loops run zero times. Unlike the column helpers, hidden rows count.
    ''' </summary>
    Private Function MaxRowSel() As Integer
        If dgv.RowCount = 0 OrElse dgv.SelectedCells.Count = 0 Then Return -1
        Dim Value As Integer = Integer.MinValue
        For Each c As DataGridViewCell In dgv.SelectedCells
            If c.RowIndex > Value Then Value = c.RowIndex
        Next
        ' Limit the row index to the last row that is actually populated, which is
        '  1 less than the number of rows in the grid if it isn't set to allow
        '  new rows, or 2 less if it does.
        Value = Math.Min(Value, dgv.RowCount - IIf(dgv.AllowUserToAddRows, 2, 1))
        Return Value
    End Function
    ''' <summary>
    ''' Leftmost visible selected column; returns 0 on an empty grid or selection, pairing with the
    ''' -1 from MaxColSel.
    ''' </summary>
    Private Function MinColSel() As Integer
        If dgv.RowCount = 0 OrElse dgv.SelectedCells.Count = 0 Then Return 0
        Dim Value As Integer = Integer.MaxValue
        For Each c As DataGridViewCell In dgv.SelectedCells
            If c.ColumnIndex < Value AndAlso c.Visible Then Value = c.ColumnIndex
        Next
        Return Value
    End Function
    ''' <summary>
    ''' Topmost selected row, hidden rows included; 0 when nothing is selected.
    ''' </summary>
    Private Function MinRowSel() As Integer
        If dgv.RowCount = 0 OrElse dgv.SelectedCells.Count = 0 Then Return 0
        Dim Value As Integer = Integer.MaxValue
        For Each c As DataGridViewCell In dgv.SelectedCells
            If c.RowIndex < Value Then Value = c.RowIndex
        Next
        Return Value
    End Function
#End Region

#Region " Constructor "
    ' Provided in order to allow sub-classing of DGVEditor.
    Public Sub New()
        ' Leaves dgv unset; a derived class must call Initialize before using any other member.
        MyBase.new()
    End Sub

    ' Implement this initializer code in the form load logic, or setup to be executed before accessing the DGVEditor class.
    Public Sub New(ByRef _dgv As DataGridView, Optional ByRef _GridFont As Font = Nothing, Optional ByRef _ReportScaling As enumReportScaling = enumReportScaling.None, Optional ByRef _printDoc As PrintDocument = Nothing)
        MyBase.New()
        ' When modCommon.IsDesignMode reports design mode the grid is left untouched and dgv stays
        ' unset; otherwise Initialize applies fonts, colours and the context menu.
        If Not modCommon.IsDesignMode(_dgv) Then
            Initialize(_dgv, _GridFont, _ReportScaling, _printDoc)
        End If
    End Sub
#End Region

#Region "***** Public Enums *****"
    ''' <summary>
    ''' Column kinds SetColumnFormat can build. The numeric order from None (0) to ColorPicker (7)
    ''' matters, because SetColumnFormat picks each ValueType with Choose(ColumnType + 1, ...).
    ''' </summary>
    Public Enum enumColumnTypes
        None
        ComboBox
        ComboBoxEdit
        CheckBox
        Calendar
        Link
        Button
        ColorPicker
        ' Names 004 uses for the same column kinds.
        List = ComboBox
        ''' <summary>
        ''' As aliases these share the numeric value of the member they name, so SetColumnFormat
        ''' treats Color exactly as ColorPicker and SplitButtonColumn as Button.
        ''' </summary>
        Color = ColorPicker
        SplitButtonColumn = Button
    End Enum
    ''' <summary>
    ''' None passes no report option; any other value turns on the first flag of AddDataGridView,
    ''' and ScaledFonts and Multiline each also turn on their own flag, while Stretched sets only
    ''' the first.
    ''' </summary>
    Public Enum enumReportScaling
        None
        Stretched
        Multiline
        ScaledFonts
    End Enum
    ''' <summary>
    ''' Tells Undo how to reverse an entry: ChangeCell restores a value, InsertRow removes the row,
    ''' DeleteRow inserts an empty row, and the column actions insert or remove a column.
    ''' </summary>
    Public Enum enumUndoAction
        ChangeCell
        InsertRow
        InsertColumn
        DeleteRow
        DeleteColumn
    End Enum
#End Region

#Region "***** Private Structures *****"
    ''' <summary>
    ''' One undo entry; Value holds the cell's value as it was before the change and is filled only
    ''' for ChangeCell.
    ''' </summary>
    Private Structure structUndo
        Public Column As Integer
        Public Row As Integer
        Public Value As Object
        Public Action As enumUndoAction
        Public UndoID As Integer ' Gives you the ability to group together undos.
    End Structure
#End Region

#Region "***** Private Classes *****"
    ''' <summary>
    ''' Validation rule stored in a cell's or a column's Tag and read by ValidateCell; a limit left
    ''' as Nothing is not checked. MinValue and MaxValue are hard limits shown in red, MinRange and
    ''' MaxRange a recommended band shown in yellow.
    ''' </summary>
    Private Class clsValidation
        ' Maps the validatin and tool tip text for a cell.
        Friend AllowNull As Boolean = False
        Friend MaxRange As Object = Nothing
        Friend MaxValue As Object = Nothing
        Friend MinRange As Object = Nothing
        Friend MinValue As Object = Nothing
        Friend ValidationType As Type

        Friend Sub New(ByVal _ValidationType As Type, ByVal _AllowNull As Boolean)
            ValidationType = _ValidationType
            AllowNull = _AllowNull
        End Sub

        Friend Sub New(ByVal _ValidationType As Type, ByVal _AllowNull As Boolean, ByVal _MinValue As Object, ByVal _MaxValue As Object)
            ValidationType = _ValidationType
            AllowNull = _AllowNull
            MinValue = _MinValue
            MaxValue = _MaxValue
        End Sub

        Friend Sub New(ByVal _ValidationType As Type, ByVal _AllowNull As Boolean, ByVal _MinValue As Object, ByVal _MaxValue As Object, ByVal _MinRange As Object, ByVal _MaxRange As Object)
            ValidationType = _ValidationType
            AllowNull = _AllowNull
            MinValue = _MinValue
            MaxValue = _MaxValue
            MinRange = _MinRange
            MaxRange = _MaxRange
        End Sub
    End Class
#End Region

#Region "***** Private Methods *****"
    ''' <summary>
    ''' Opens a file with the program the system associates with it. A name that Dir cannot find
    ''' gives an error box and False; an exception while starting the program gives a warning and
    ''' False.
    ''' </summary>
    Private Function LaunchFile(ByVal FileName As String) As Boolean
        Try
            If Dir(FileName) = "" Then
                MessageBox.Show("Desired file not found: " & FileName, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
            Process.Start(FileName)
            Return True
        Catch ex As Exception
            MessageBox.Show("You must have the appropriate application installed on your computer to view the document: " & FileName & vbCr & vbCr & "For example, to view a PDF document, you must have Adobe Acrobat Reader installed.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Appends one item to mnu; Name is the key mnu_ItemClicked switches on, and ImageScaling None
    ''' keeps the icon at its own size.
    ''' </summary>
    Private Sub AddMnuItem(ByVal Text As String, ByVal Image As Image, ByVal Name As String, ByVal ShortcutKeys As System.Windows.Forms.Keys)
        With mnu.Items
            Dim itm As New ToolStripMenuItem
            With itm
                .Text = Text
                .Image = Image
                .ImageScaling = ToolStripItemImageScaling.None
                .Name = Name
                .ShortcutKeys = ShortcutKeys
            End With
            .Add(itm)
        End With
    End Sub
    ''' <summary>
    ''' Appends one row from a ~-separated string, turning each | into a carriage return inside its
    ''' field; for example "A~B|C" puts A in column 0 and B, a line break, C in column 1. Columns
    ''' past the last field are left untouched.
    ''' </summary>
    Public Sub AddRow(ByVal Value As String)
        Dim ar() As String = Value.Split("~"c)
        dgv.RowCount += 1
        For i As Integer = 0 To ar.Length - 1
            dgv.Item(i, dgv.RowCount - 1).Value = ar(i).Replace("|", vbCr)
        Next
    End Sub
    ''' <summary>
    ''' Same as AddRow but takes the values directly, item i going to column i with no splitting or
    ''' character replacement.
    ''' </summary>
    Public Sub AddRowItems(ByVal ParamArray Items() As Object)
        dgv.RowCount += 1
        For i As Integer = 0 To Items.Length - 1
            dgv.Item(i, dgv.RowCount - 1).Value = Items(i)
        Next
    End Sub
    ''' <summary>
    ''' Records one undo entry. For ChangeCell it saves the cell's current value, so it must be
    ''' called before the cell changes; the other actions save no value.
    ''' </summary>
    Public Sub AddUndo(ByVal _Column As Integer, ByVal _Row As Integer, ByVal _Action As enumUndoAction, Optional ByVal _UndoID As Integer = 0)
        undoItem.Column = _Column
        undoItem.Row = _Row
        undoItem.Action = _Action
        If _Action = enumUndoAction.ChangeCell Then
            undoItem.Value = dgv.Item(undoItem.Column, undoItem.Row).Value
        Else
            undoItem.Value = Nothing
        End If
        undoItem.UndoID = _UndoID
        ' An ID of 0 becomes the current tick count, so calls made with 0 within the same tick
        ' join one undo group while later ones start a new group. Menu actions instead pass one
        ' tick value taken at their start to keep all their entries together.
        If undoItem.UndoID = 0 Then undoItem.UndoID = My.Computer.Clock.TickCount
        UndoList.Push(undoItem)
    End Sub
    ''' <summary>
    ''' Shortcut for the common case of saving a cell's value before it is edited.
    ''' </summary>
    Public Sub AddUndo(ByVal _Column As Integer, ByVal _Row As Integer, Optional ByVal _UndoID As Integer = 0)
        AddUndo(_Column, _Row, enumUndoAction.ChangeCell, _UndoID)
    End Sub
    ''' <summary>
    ''' Empties the stack, so no earlier change can be undone afterwards; ClearData leaves the stack
    ''' as it is.
    ''' </summary>
    Public Sub ClearUndo()
        UndoList.Clear()
    End Sub
    ''' <summary>
    ''' Copies NewValue into every cell of the selection's bounding rectangle, including unselected
    ''' cells inside it. For example, with cells (column 1, row 2) and (column 3, row 5) selected,
    ''' rows 2 to 5 of columns 1 to 3, twelve cells, are set.
    ''' </summary>
    Private Sub AutoFill(ByVal NewValue As Object)
        ' Given a value, set it for all selected cells.
        Try
            ' Does nothing unless AutoFillSelectedCells is on, or while a cell is still being
            ' edited; dgv_CellEndEdit calls it after the edit has been committed.
            If Not AutoFillSelectedCells OrElse dgv.IsCurrentCellInEditMode Then Return
            With Me
                For r As Integer = .MinRowSel To .MaxRowSel
                    For c As Integer = .MinColSel To .MaxColSel
                        dgv(c, r).Value = NewValue
                    Next
                Next

            End With
            m_IsModified = True
            RaiseEvent HasBeenModified(Me, New EventArgs)
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Works in two passes: first each visible column in the inclusive index range is auto-sized
    ''' and the largest width kept, then each visible column in the range is set to it. For example,
    ''' natural widths 40, 65 and 52 all become 65; hidden columns keep their width.
    ''' </summary>
    Public Sub AutoResizeColumnsEqual(ByVal columnIndex1 As Integer, ByVal columnIndex2 As Integer, Optional ByVal autoSizeColumnMode As DataGridViewAutoSizeColumnMode = DataGridViewAutoSizeColumnMode.AllCells)
        ' Size all visible columns in the range to the width of the widest one.
        Try
            Dim MaxWidth As Integer = 0
            For i As Integer = columnIndex1 To columnIndex2
                If dgv.Columns(i).Visible Then
                    dgv.AutoResizeColumn(i, autoSizeColumnMode)
                    MaxWidth = Math.Max(MaxWidth, dgv.Columns(i).Width)
                End If
            Next
            For i As Integer = columnIndex1 To columnIndex2
                If dgv.Columns(i).Visible Then dgv.Columns(i).Width = MaxWidth
            Next
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the worker thread: the export class's progress events are forwarded through
    ''' ProgressChangedHandler for the whole export and unhooked once it returns. Any exception is
    ''' reported through modCommon.ErrorMsg with a message about the spreadsheet libraries.
    ''' </summary>
    Private Sub bwExcel_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bwExcel.DoWork
        Try
            Dim e1 As New WRDB.MSExcel.clsExcel
            AddHandler e1.ProgressChanged, AddressOf ProgressChangedHandler
            e1.ExportDataGridView(dgv)
            RemoveHandler e1.ProgressChanged, AddressOf ProgressChangedHandler
            e1 = Nothing
        Catch ex As Exception
            modCommon.ErrorMsg("Unable to connect to Excel libraries on your computer; this feature will only work if you have a compatible version of Excel already installed on your computer.", ex)
        End Try
    End Sub
    ''' <summary>
    ''' BackgroundWorker delivers progress on the thread that started it, here the UI thread, and
    ''' the percentage is re-raised as this class's ProgressChanged event.
    ''' </summary>
    Private Sub bwExcel_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bwExcel.ProgressChanged
        RaiseEvent ProgressChanged(Me, New ProgressEventArgs(e.ProgressPercentage, False))
    End Sub
    ''' <summary>
    ''' Ends the export: the host gets ProgressComplete, then the worker is disposed and the field
    ''' cleared, so the next SendToExcel creates a new one.
    ''' </summary>
    Private Sub bwExcel_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwExcel.RunWorkerCompleted
        RaiseEvent ProgressComplete(Me)
        bwExcel.Dispose()
        bwExcel = Nothing
    End Sub
    ''' <summary>
    ''' Only asks the export worker to stop, through CancelAsync; the row-deletion loops are
    ''' cancelled through ProgressEventArgs.Cancel instead.
    ''' </summary>
    Public Sub CancelOperation()
        If bwExcel IsNot Nothing AndAlso bwExcel.IsBusy Then bwExcel.CancelAsync()
    End Sub
    ''' <summary>
    ''' Empties every cell's value but keeps the rows and columns, then marks the grid unmodified
    ''' through the IsModified property; the undo stack is kept.
    ''' </summary>
    Public Sub ClearData()
        With dgv
            For r As Integer = 0 To .RowCount - 1
                For c As Integer = 0 To .ColumnCount - 1
                    .Item(c, r).Value = Nothing
                Next
            Next
        End With
        IsModified = False
    End Sub
    ''' <summary>
    ''' Boolean (check box) columns are excluded from AutoFill, so ticking one box does not set the
    ''' whole selection. The row's error text from dgv_DataError is cleared because the edit has now
    ''' been committed.
    ''' </summary>
    Private Sub dgv_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgv.CellEndEdit
        If dgv.Columns(e.ColumnIndex).ValueType IsNot GetType(Boolean) Then
            AutoFill(dgv.Item(e.ColumnIndex, e.RowIndex).Value)
        End If
        dgv.Rows(e.RowIndex).ErrorText = String.Empty
        m_IsModified = True
        RaiseEvent HasBeenModified(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Cells outside the displayed window return early, so ValidateCell runs only for cells on
    ''' screen; DisplayedColumnCount(True) and DisplayedRowCount(True) include partly shown columns
    ''' and rows.
    ''' </summary>
    Private Sub dgv_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgv.CellFormatting
        Try
            With dgv
                If Not .Visible OrElse e.ColumnIndex < .FirstDisplayedScrollingColumnIndex OrElse _
                            e.ColumnIndex > .FirstDisplayedScrollingColumnIndex + .DisplayedColumnCount(True) OrElse _
                            e.RowIndex < .FirstDisplayedScrollingRowIndex OrElse _
                            e.RowIndex > .FirstDisplayedScrollingRowIndex + .DisplayedRowCount(True) Then Exit Sub
                ' The style is passed by reference, so ValidateCell's colour changes go straight
                ' into the style being painted.
                ValidateCell(e.ColumnIndex, e.RowIndex, e.CellStyle, e.Value)
                ' Link cells get white text when selected and blue otherwise, which keeps them
                ' readable on the blue selection background set in Initialize.
                If e.ColumnIndex <> -1 AndAlso (TypeOf (.Columns(e.ColumnIndex)) Is DataGridViewLinkColumn OrElse TypeOf (.Item(e.ColumnIndex, e.RowIndex)) Is DataGridViewLinkCell) Then
                    Dim x As DataGridViewLinkCell = CType(.Item(e.ColumnIndex, e.RowIndex), DataGridViewLinkCell)
                    With x
                        If .Selected Then
                            .LinkColor = Drawing.Color.White
                        Else
                            .LinkColor = Drawing.Color.Blue
                        End If
                    End With
                End If
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The undo entry is recorded here because validation runs while the cell still holds its old
    ''' value; only cells in edit mode, that is real edits, are recorded. The check uses the typed
    ''' text in e.FormattedValue and colours the cell's own style.
    ''' </summary>
    Private Sub dgv_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgv.CellValidating
        Try
            With dgv
                If Not .Visible Then Return
                If .CurrentCell.IsInEditMode Then AddUndo(e.ColumnIndex, e.RowIndex, enumUndoAction.ChangeCell)
                ValidateCell(e.ColumnIndex, e.RowIndex, .Item(e.ColumnIndex, e.RowIndex).Style, e.FormattedValue)
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The cell whose selection text was last painted red to mark it as current; the next marking
    ''' sets it back to white. Shared by the header-click and mouse-up handlers.
    ''' </summary>
    Private LastCurrentCell As DataGridViewCell
    ''' <summary>
    ''' Acts only when no column is sortable, which Initialize and SetHeadings arrange: a header
    ''' click then makes that column's first visible row current and switches to column-header
    ''' selection with the whole column selected.
    ''' </summary>
    Private Sub dgv_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgv.ColumnHeaderMouseClick
        Try
            With dgv
                Dim CanSort As Boolean = False
                For i As Integer = 0 To dgv.ColumnCount - 1
                    If .Columns(i).SortMode <> DataGridViewColumnSortMode.NotSortable Then
                        CanSort = True
                        Exit For
                    End If
                Next
                If Not CanSort Then

                    ' Determine the active cell in the column clicked.
                    For i As Integer = 0 To dgv.RowCount - 1
                        If dgv.Rows(i).Visible Then
                            .CurrentCell = .Item(e.ColumnIndex, i)
                            If LastCurrentCell IsNot Nothing Then LastCurrentCell.Style.SelectionForeColor = Drawing.Color.White
                            If .CurrentCell IsNot Nothing Then .CurrentCell.Style.SelectionForeColor = Drawing.Color.Red
                            LastCurrentCell = .CurrentCell
                            Exit For
                        End If
                    Next
                    .SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
                    .Columns(e.ColumnIndex).Selected = True
                End If
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handling DataError keeps the grid from showing its own error dialog. Details go to the debug
    ''' output, and the row's ErrorText asks the user to correct the entry or cancel;
    ''' dgv_CellEndEdit clears it.
    ''' </summary>
    Private Sub dgv_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgv.DataError
        With dgv
            If Not .Visible Then Exit Sub
            Debug.Print(String.Format("Invalid data was entered in column '{0}', row {2}; {1}", .Columns(e.ColumnIndex).HeaderText, e.Exception.Message, e.RowIndex))

            ' The cell's current value is printed too, with a placeholder for null, except when
            ' the cell holds a byte array.
            If .Item(e.ColumnIndex, e.RowIndex).ValueType IsNot GetType(Byte()) Then
                Debug.Print(modCommon.TestNull(.Item(e.ColumnIndex, e.RowIndex).Value, "Null Value"))
            End If
            .Rows(e.RowIndex).ErrorText = String.Format("Invalid data was entered in column '{0}'; correct entry or press ESC to cancel edit", .Columns(e.ColumnIndex).HeaderText)
        End With
    End Sub

    Private Sub dgv_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles dgv.EditingControlShowing
        ' Exceptions here are ignored, so if the menu cannot be attached the editing control keeps
        ' its own menu.
        Try
            'To map the context menu to the editing controls in a cell, use the DataGridView.EditingControlShowing event handler to set the editing control's ContextMenuStrip property to the editing control.
            e.Control.ContextMenuStrip = mnu
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Grid shortcuts: Alt+Backspace undoes, Ctrl with the keypad + or - inserts or deletes rows
    ''' (only on an editable grid), Shift+Space selects the current row and Ctrl+Space the current
    ''' column.
    ''' </summary>
    Private Sub dgv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv.KeyDown
        Try
            With dgv
                If e.Alt AndAlso e.KeyCode = Keys.Back Then
                    Undo()
                    e.Handled = True
                End If
                If Not .ReadOnly Then
                    If e.Control AndAlso e.KeyCode = Keys.Add Then
                        ' The key goes through mnu_ItemClicked (called directly: Mono's PerformClick
                        ' raises no ItemClicked), so the Before and After events and the undo
                        ' entries are the same as for the menu.
                        mnu_ItemClicked(mnu, New ToolStripItemClickedEventArgs(mnu.Items("Insert")))
                        e.Handled = True
                    End If
                    If e.Control AndAlso e.KeyCode = Keys.Subtract Then
                        mnu_ItemClicked(mnu, New ToolStripItemClickedEventArgs(mnu.Items("DeleteRows")))
                        e.Handled = True
                    End If
                End If
                If e.Shift AndAlso e.KeyCode = Keys.Space Then
                    .CurrentCell = .Item(0, .CurrentCellAddress.Y)
                    .ClearSelection()
                    .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    .Rows(dgv.CurrentCellAddress.Y).Selected = True
                    e.Handled = True
                End If
                ' Ctrl+Space moves the current cell to row 0 of its column, so the view returns to
                ' the top, and then selects the whole column.
                If e.Control AndAlso e.KeyCode = Keys.Space Then
                    .CurrentCell = .Item(.CurrentCellAddress.X, 0)
                    .ClearSelection()
                    .SelectionMode = DataGridViewSelectionMode.FullColumnSelect
                    .Columns(dgv.CurrentCellAddress.X).Selected = True
                    e.Handled = True
                End If
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    Private Sub dgv_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles dgv.PreviewKeyDown
        ' Under Mono the menu takes its shortcut keys but raises no ItemClicked for them: after the key's message,
        ' the item goes through mnu_ItemClicked as a click does (on Windows the menu raises ItemClicked itself).
        ' Mono's grid would also start an edit on the shortcut's letter: no edit starts until that key is up.
        ShortcutKey = Keys.None
        ' On Windows the method ends here with ShortcutKey still None, so dgv_CellBeginEdit never
        ' cancels an edit there.
        If Type.GetType("Mono.Runtime") Is Nothing Then Exit Sub
        For Each itm As ToolStripItem In mnu.Items
            ' Only an enabled item whose shortcut matches the whole key combination, modifiers
            ' included, is triggered; BeginInvoke runs it after the key message has been
            ' processed.
            If TypeOf itm Is ToolStripMenuItem AndAlso CType(itm, ToolStripMenuItem).ShortcutKeys = e.KeyData AndAlso itm.Enabled Then
                ShortcutKey = e.KeyCode
                dgv.BeginInvoke(Sub() mnu_ItemClicked(mnu, New ToolStripItemClickedEventArgs(itm)))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Releasing the shortcut's key clears the flag, so edits can start again.
    ''' </summary>
    Private Sub dgv_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv.KeyUp
        If e.KeyCode = ShortcutKey Then ShortcutKey = Keys.None
    End Sub
    ''' <summary>
    ''' Cancels any edit that starts while a Mono menu shortcut key is still down.
    ''' </summary>
    Private Sub dgv_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgv.CellBeginEdit
        e.Cancel = ShortcutKey <> Keys.None
    End Sub
    Private Sub dgv_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgv.MouseDown
        Try
            ' A mouse press clears any pending shortcut flag, so a flag whose KeyUp never arrived
            ' cannot keep blocking edits.
            ShortcutKey = Keys.None
            ' Remember current edit cell on right mouse click or drag selection.
            Dim x As DataGridView.HitTestInfo = sender.HitTest(e.X, e.Y)
            If x.Type <> DataGridViewHitTestType.Cell Then Exit Sub
            ' Right-clicking outside the selection selects just the clicked cell, so the menu acts
            ' on what was clicked; right-clicking inside it keeps the whole block.
            If e.Button = MouseButtons.Right Then
                With dgv
                    If Not .Item(x.ColumnIndex, x.RowIndex).Selected Then
                        .ClearSelection()
                        .Item(x.ColumnIndex, x.RowIndex).Selected = True
                    Else
                        ' Mono's grid selects the clicked cell alone after this handler: select the block again after it.
                        Dim cells() As DataGridViewCell = .SelectedCells.Cast(Of DataGridViewCell).ToArray
                        .BeginInvoke(Sub() Array.ForEach(cells, Sub(c) c.Selected = True))
                    End If
                End With
            ElseIf e.Button = MouseButtons.Left Then
                ' Remembered so dgv_MouseUp can make it the current cell again after a drag
                ' selection.
                MouseDownCell = dgv.Item(x.ColumnIndex, x.RowIndex)
            End If
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' The inner Try ignores failures of the hit test or of restoring the cell, so a mouse-up that
    ''' cannot be handled leaves the grid as it is.
    ''' </summary>
    Private Sub dgv_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgv.MouseUp
        Try
            ' If the left mouse-up event was triggered by a drag selection,
            '  make sure that the original edit cell is made the current cell.
            If e.Button <> MouseButtons.Left OrElse (MouseDownCell IsNot Nothing AndAlso MouseDownCell.RowIndex = -1) Then Exit Sub
            Try
                Dim x As DataGridView.HitTestInfo = sender.HitTest(e.X, e.Y)
                If x.Type <> DataGridViewHitTestType.Cell Then Exit Sub

                With dgv
                    ' The selection is captured before CurrentCell moves, because setting the
                    ' current cell can change the selection; every captured cell is then
                    ' reselected.
                    Dim SelCells As DataGridViewSelectedCellCollection = .SelectedCells
                    .CurrentCell = MouseDownCell
                    For Each c As DataGridViewCell In SelCells
                        c.Selected = True
                    Next

                    'Keep track of the last cell clicked to restore its forecolor to white and the current forecolor to red.
                    If LastCurrentCell IsNot Nothing Then LastCurrentCell.Style.SelectionForeColor = Drawing.Color.White
                    If .CurrentCell IsNot Nothing Then .CurrentCell.Style.SelectionForeColor = Drawing.Color.Red
                    LastCurrentCell = .CurrentCell
                End With
            Catch ex As Exception
            End Try
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' In virtual mode row numbers cover only displayed rows, so they are redone whenever the
    ''' grid's size or visibility changes.
    ''' </summary>
    Private Sub dgv_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv.VisibleChanged, dgv.Resize
        UpdateRowHeaders()
    End Sub

    ''' <summary>
    ''' Makes the clicked row's first visible cell current, marks its text red, and switches to
    ''' row-header selection with the row selected.
    ''' </summary>
    Private Sub dgv_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgv.RowHeaderMouseClick
        Try
            With dgv
                'When selecting a row header, make sure to also mark the first non-hidden cell in the current cell.
                For i As Integer = 0 To dgv.ColumnCount - 1
                    If .Columns(i).Visible Then
                        .CurrentCell = .Item(i, e.RowIndex)
                        If LastCurrentCell IsNot Nothing Then LastCurrentCell.Style.SelectionForeColor = Drawing.Color.White
                        If .CurrentCell IsNot Nothing Then .CurrentCell.Style.SelectionForeColor = Drawing.Color.Red
                        LastCurrentCell = .CurrentCell
                        Exit For
                    End If
                Next
                .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
                .Rows(e.RowIndex).Selected = True
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Numbers newly displayed rows in virtual mode; skipped while the grid is hidden.
    ''' </summary>
    Private Sub dgv_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles dgv.Scroll
        If dgv.Visible Then UpdateRowHeaders()
    End Sub

    ''' <summary>
    ''' Walks the current cell forward, left to right and then row by row, past cells that are both
    ''' read-only and hidden, so navigation does not stop on one. If the walk runs past the last row
    ''' the current cell stays where it was.
    ''' </summary>
    Private Sub dgv_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgv.SelectionChanged
        With dgv
            If Not (.Visible AndAlso .CurrentCell IsNot Nothing) Then Exit Sub
            Dim CurrentCol As Integer = .CurrentCell.ColumnIndex
            Dim CurrentRow As Integer = .CurrentCell.RowIndex
            ' The walk happens only on a visible, editable grid; a read-only grid lets the current
            ' cell rest anywhere.
            While .Visible AndAlso Not .ReadOnly AndAlso .CurrentCell IsNot Nothing AndAlso _
                        .Item(CurrentCol, CurrentRow).ReadOnly AndAlso Not .Item(CurrentCol, CurrentRow).Visible
                CurrentCol += 1
                If CurrentCol > .ColumnCount - 1 Then
                    CurrentCol = 0
                    CurrentRow += 1
                End If
                If CurrentRow > .RowCount - 1 Then Exit Sub
            End While
            ' Mono re-raises SelectionChanged when the current cell is set to itself.
            If .CurrentCell IsNot .Item(CurrentCol, CurrentRow) Then .CurrentCell = .Item(CurrentCol, CurrentRow)
        End With

    End Sub
#End Region

#Region "***** Public Methods *****"
    Public Sub Initialize(ByRef _dgv As DataGridView, Optional ByRef _GridFont As Font = Nothing, Optional ByRef _ReportScaling As enumReportScaling = enumReportScaling.None, Optional ByRef _printDoc As PrintDocument = Nothing)
        ' Run this code once, generally at form load, to initialize the grid for your own use.
        ' AutoFillSelectedCells should generally only be set to True if you are going to allow multiple selections.
        ' Note: this is designed to be called once per object, not once per grid.
        Try
            dgv = _dgv
            ' A missing font becomes Arial 8; because the parameter is ByRef, a variable the
            ' caller passed receives that font too.
            If _GridFont Is Nothing Then _GridFont = New Font("Arial", 8)
            dgv.DefaultCellStyle.Font = _GridFont
            dgv.DefaultCellStyle.ForeColor = Drawing.Color.Blue
            dgv.DefaultCellStyle.SelectionBackColor = Drawing.Color.Blue
            dgv.DefaultCellStyle.SelectionForeColor = Drawing.Color.White
            ReportScaling = _ReportScaling
            printdoc = _printDoc
            With dgv
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                ' With EditOnKeystrokeOrF2, selecting cells with the mouse does not open an
                ' editor; typing or F2 does.
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2

                ' Set sort mode.
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                ' Only columns present now are made unsortable; dgv_ColumnHeaderMouseClick selects
                ' whole columns only while no column is sortable.
                For Each c As DataGridViewColumn In .Columns
                    c.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
            End With

            ' Set up context menu.
            mnu = New ContextMenuStrip
            ' Item order sets the menu layout; each Name given here must match the strings used in
            ' mnu_ItemClicked, mnu_Opening and dgv_KeyDown.
            With mnu.Items
                AddMnuItem("Cut", My.Resources.CutHS, "Cut", Keys.Control Or Keys.X)
                AddMnuItem("Copy", My.Resources.CopyHS, "Copy", Keys.Control Or Keys.C)
                AddMnuItem("Paste", My.Resources.PasteHS, "Paste", Keys.Control Or Keys.V)
                AddMnuItem("Delete", My.Resources.DeleteHS, "Delete", Keys.Delete)
                AddMnuItem("Select All", My.Resources.ShowGridlinesHS, "SelectAll", Keys.None)
                AddMnuItem("Undo Edit", My.Resources.Edit_UndoHS, "Undo", Keys.Control Or Keys.Z)

                .Add(New ToolStripSeparator)
                AddMnuItem("Find...", My.Resources.FindHS, "Find", Keys.Control Or Keys.F)
                AddMnuItem("Find Next", My.Resources.FindNextHS, "FindNext", Keys.F3)
                ' A doubled ampersand shows as one, since a single & marks the access key, as in
                ' "Pri&nt...".
                AddMnuItem("Search && Replace...", My.Resources.SychronizeListHS, "Replace", Keys.None)
                AddMnuItem("Sort by Column", My.Resources.SortHS, "Sort", Keys.None)

                .Add(New ToolStripSeparator)
                AddMnuItem("Fill", My.Resources.FillDownHS, "Fill", Keys.None)
                AddMnuItem("Series...", My.Resources.List_NumberedHS, "Series", Keys.None)
                AddMnuItem("Multiply...", My.Resources.CalculatorHS, "Multiply", Keys.None)
                AddMnuItem("Add...", My.Resources.AddTableHS, "Add", Keys.None)

                .Add(New ToolStripSeparator)
                AddMnuItem("Append Rows...", My.Resources.TileWindowsHorizontallyHS, "Append", Keys.None)
                AddMnuItem("Insert Rows", My.Resources.IndentHS, "Insert", Keys.None)
                AddMnuItem("Duplicate Row", My.Resources.DoubleRightArrowHS, "DuplicateRow", Keys.None)
                AddMnuItem("Delete Rows", My.Resources.OutdentHS, "DeleteRows", Keys.None)
                AddMnuItem("Clear Table", My.Resources.DeleteFolderHS, "ClearTable", Keys.None)

                .Add(New ToolStripSeparator)
                AddMnuItem("Display Statistics...", My.Resources.CalculatorHS, "Stats", Keys.None)

                .Add(New ToolStripSeparator)
                AddMnuItem("Export to Excel...", My.Resources.Excel, "Excel", Keys.None)

                If printdoc IsNot Nothing Then
                    AddMnuItem("Pri&nt...", My.Resources.PrintHS, "Print", Keys.None)
                End If
                AddMnuItem("Create PDF...", My.Resources.PDF, "PDF", Keys.None)
            End With
            ' dgv_EditingControlShowing also assigns this menu to each editing control, so the
            ' same menu appears while a cell is being edited.
            dgv.ContextMenuStrip = mnu
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    Public Sub iSetColumnFormat(ByVal ColumnType As enumColumnTypes, ByVal col As Integer, Optional ByVal ComboItems As List(Of String) = Nothing)
        ' Alternative for users not familiar with column object.
        SetColumnFormat(ColumnType, col, ComboItems)
    End Sub
    ''' <summary>
    ''' Single dispatcher for every menu item, also called directly by dgv_KeyDown and the Mono
    ''' shortcut path. AllowUserToAddRows is saved first, switched off while the action runs so the
    ''' blank new row never counts as data, and restored in Finally.
    ''' </summary>
    Private Sub mnu_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnu.ItemClicked
        Dim blAllowUserAdd As Boolean = dgv.AllowUserToAddRows
        Try
            ' The menu is closed explicitly because this method is also called without a real
            ' click on it.
            mnu.Close()
            ' This procedure responds to all the context menu events, either handling
            ' the event here or raising an event after calling any default implementation.
            Dim Args As New ContextMenuEventArgs
            Dim MinRow As Integer
            Dim MinCol As Integer
            Dim MaxRow As Integer
            Dim MaxCol As Integer

            Dim c As String = e.ClickedItem.Name

            ' Persists across calls, so Find Next and the next Find or Replace prompt reuse the
            ' last search text.
            Static LastFind As String = ""
            ' Setup the event arguments to send to the event code.

            If c = "Fill" Then
                ' Each item name maps to the ContextMenuTypeEnum value the host sees in
                ' BeforeContextMenu and AfterContextMenu; a Like pattern with no wildcard matches
                ' only that exact text.
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Fill
            ElseIf c = "Cut" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Cut
            ElseIf c = "Copy" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Copy
            ElseIf c = "Paste" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Paste
            ElseIf c = "Delete" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Delete
            ElseIf c = "SelectAll" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.SelectAll
            ElseIf c = "Undo" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Undo
            ElseIf c Like "Find" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Find
            ElseIf c Like "Search" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Replace
            ElseIf c = "Add" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Add
            ElseIf c = "Multiply" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Multiply
            ElseIf c = "Series" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Series
            ElseIf c = "Append" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.AppendRows
            ElseIf c = "Insert" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.InsertRows
            ElseIf c = "DuplicateRow" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.DuplicateRow
            ElseIf c = "DeleteRows" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.DeleteRows
            ElseIf c = "ClearTable" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.ClearTable
            ElseIf c = "Print" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Print
            ElseIf c = "PDF" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.PDF
            ElseIf c Like "Excel" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Excel
            ElseIf c = "Stats" Then
                Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.Stats
            End If
            ' Set up rows and columns selected args; used by most but not all menu options.
            MinRow = MinRowSel()
            MinCol = MinColSel()
            MaxRow = MaxRowSel()
            MaxCol = MaxColSel()
            ' RowCount is the selected row span; with nothing selected it is -1 - 0 + 1 = 0. Paste
            ' and Append overwrite these values before AfterContextMenu.
            Args.RowIndex = MinRow
            Args.RowCount = MaxRow - MinRow + 1
            RaiseEvent BeforeContextMenu(Me, Args)
            ' A handler that sets Cancel stops the action before anything in the grid changes.
            If Args.Cancel Then Exit Sub
            ' This one tick count becomes the UndoID of every entry the action records, so Undo
            ' reverses the whole action in one step.
            Dim x As Integer = My.Computer.Clock.TickCount
            'Register the undo.

            With dgv
                .AllowUserToAddRows = False
                ' Special handling for Delete function while in cell; if current cell is textbox, just delete selected text, else clear grid entries.
                If .IsCurrentCellInEditMode Then
                    ' While a text cell is being edited, Delete acts like the Delete key in its
                    ' text box: with no selected text it removes the one character after the caret
                    ' (nothing at the end), otherwise it removes the selected text. Other editors
                    ' are left alone, and the method returns.
                    If c = "Delete" Then
                        If TypeOf .EditingControl Is TextBox Then
                            With CType(.EditingControl, TextBox)
                                If .SelectedText = "" Then
                                    Dim SelStart As Integer = .SelectionStart
                                    If SelStart <= .Text.Length - 1 Then
                                        .Text = .Text.Remove(SelStart, 1)
                                        .SelectionStart = SelStart
                                    End If
                                Else
                                    .SelectedText = ""
                                End If
                            End With
                        End If
                        Exit Sub
                    End If
                    ' Any other action first commits the edit, so the typed value is in the grid
                    ' before it is copied, filled or changed.
                    .EndEdit()
                End If
                ' Fill writes the bounding rectangle's top-left value into every selected,
                ' editable cell, recording each old value first.
                If c = "Fill" Then
                    Application.UseWaitCursor = True
                    Dim oValue As Object = FirstCellValue()
                    ' Fill all selected cells with the first cell's value.
                    For Each c1 As DataGridViewCell In .SelectedCells
                        If Not c1.ReadOnly Then
                            AddUndo(c1.ColumnIndex, c1.RowIndex, enumUndoAction.ChangeCell, x)
                            c1.Value = oValue
                        End If
                    Next
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Cut" Then
                    Application.UseWaitCursor = True
                    ' Copy ALL selected values, and set all to be blank.
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    ' GetClipboardContent returns the selected cells as tab- and line-separated
                    ' text, among other formats, without header text as set just above; the cut
                    ' cells then get DBNull rather than Nothing.
                    Clipboard.SetDataObject(.GetClipboardContent)
                    For Each c1 As DataGridViewCell In .SelectedCells
                        If Not c1.ReadOnly Then

                            AddUndo(c1.ColumnIndex, c1.RowIndex, enumUndoAction.ChangeCell, x)
                            c1.Value = DBNull.Value
                        End If
                    Next
                    RaiseEvent AfterContextMenu(Me, Args)
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Copy" Then
                    Application.UseWaitCursor = True
                    ' Similar to Cut, except does not delete the selected values.
                    Dim oDO As New DataObject
                    ' Only the plain-text format of the grid's clipboard content goes onto the
                    ' clipboard, so other programs receive tab-separated text alone.
                    .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    If Not .GetClipboardContent Is Nothing Then
                        With .GetClipboardContent
                            If .GetDataPresent(DataFormats.Text) Then
                                oDO.SetData(DataFormats.Text, .GetData(DataFormats.Text, True)) ' DataFormats.UnicodeText
                                Clipboard.SetDataObject(oDO)
                            End If
                        End With

                    End If
                ElseIf c = "Paste" Then
                    Application.UseWaitCursor = True
                    ' Copy ALL clipboard values to the selected cells.
                    Dim srClipBoard As String
                    Dim ar() As String
                    Dim saType As DataGridViewAutoSizeColumnMode
                    ' Column auto-sizing is switched off while values are written; the block
                    ' branch puts the saved mode back at its end.
                    saType = dgv.AutoSizeColumnsMode
                    dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    dgv.SuspendLayout()
                    Try
                        ' A clipboard read failure shows a message and leaves the method before
                        ' anything is changed.
                        srClipBoard = Clipboard.GetDataObject.GetData(DataFormats.Text, True)
                    Catch ex As Exception
                        MessageBox.Show("Unable to get data from clipboard.")
                        Exit Sub
                    End Try
                    ' CrLf is reduced to Cr so Windows line ends split into one entry per
                    ' line; a lone Lf (Mono's clipboard) splits too. RemoveEmptyEntries drops
                    ' blank lines, including the trailing line break that spreadsheets append.
                    srClipBoard = srClipBoard.Replace(ControlChars.CrLf, ControlChars.Cr)
                    ar = srClipBoard.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                    ' Tile mode, the Else branch, applies when several cells are selected and the
                    ' clipboard holds a single value: that value goes into every selected cell.
                    ' Anything else, including one value with one cell selected, is pasted as a
                    ' block whose top-left corner is the selection's top-left corner.
                    If Not (dgv.SelectedCells.Count > 1 AndAlso ar.Length <= 1 AndAlso ar(0).Split(New Char() {ControlChars.Tab}).Length <= 1) Then
                        ' Pasting a block of several rows and columns while a cell is being edited
                        ' cancels that edit first, discarding the typed text.
                        If dgv.IsCurrentCellInEditMode AndAlso ar.Length > 1 AndAlso ar(0).Split(New Char() {ControlChars.Tab}).Length > 1 Then dgv.CancelEdit()
                        Dim dt As DataTable = Nothing
                        ' The DataTable behind the grid is found through a DataSet with
                        ' DataMember, a direct DataTable, or a BindingSource chained up to four
                        ' levels deep; without one, dt stays Nothing and rows are added to the
                        ' grid itself.
                        If TypeOf dgv.DataSource Is DataSet Then
                            dt = CType(dgv.DataSource, DataSet).Tables(dgv.DataMember)
                        ElseIf TypeOf dgv.DataSource Is DataTable Then
                            dt = CType(dgv.DataSource, DataTable)
                        ElseIf TypeOf dgv.DataSource Is BindingSource Then
                            Dim bs As BindingSource = CType(dgv.DataSource, BindingSource)
                            If TypeOf bs.DataSource Is DataSet Then
                                ' It's a binding source to a table...get the table.
                                dt = CType(bs.DataSource, DataSet).Tables(bs.DataMember)
                            ElseIf TypeOf bs.DataSource.datasource Is DataSet Then
                                dt = CType(bs.DataSource.datasource, DataSet).Tables(CStr(bs.DataSource.DataMember))
                            ElseIf TypeOf bs.DataSource.datasource.datasource Is DataSet Then
                                dt = CType(bs.DataSource.datasource.datasource, DataSet).Tables(CStr(bs.DataSource.datasource.DataMember))
                            ElseIf TypeOf bs.DataSource.datasource.datasource.datasource Is DataSet Then
                                dt = CType(bs.DataSource.datasource.datasource.datasource, DataSet).Tables(CStr(bs.DataSource.datasource.datasource.DataMember))
                            End If
                        Else
                            dt = Nothing
                        End If
                        ' Example: the clipboard text a<Tab>b<CrLf>c<Tab>d<CrLf> splits into the
                        ' lines a<Tab>b and c<Tab>d; with the selection starting at column 1, row
                        ' 2, a and b go to columns 1 and 2 of row 2, and c and d to row 3, hidden
                        ' columns being stepped over.
                        For y As Integer = 0 To ar.Length - 1
                            Dim ar1() As String = ar(y).Split(New Char() {ControlChars.Tab})
                            Dim RowIndex As Integer = y + MinRow
                            Dim ColIndex As Integer = MinCol
                            Dim dr As DataRow = Nothing
                            Dim drv As DataRowView = Nothing

                            ' An unbound grid grows by one row when a non-blank line lands past
                            ' its last row.
                            If dt Is Nothing Then
                                If RowIndex > .Rows.Count - 1 AndAlso ar(y).Trim <> "" Then .Rows.Add()
                            End If
                            ' In a bound grid an existing row's DataRow is taken by position, and
                            ' a line past the end gets a new DataRow that is added to the table
                            ' after its fields are filled; a read-only grid stops pasting at its
                            ' last row.
                            If RowIndex <= dgv.RowCount - 1 Then
                                If dt IsNot Nothing Then dr = dt.Rows(RowIndex)
                            Else
                                If Not dgv.ReadOnly Then
                                    If dt Is Nothing Then
                                        dgv.RowCount += 1
                                    Else
                                        dr = dt.NewRow
                                    End If
                                Else
                                    Exit For
                                End If
                            End If
                            For z As Integer = 0 To ar1.Length - 1
                                ' A field is skipped when it falls past the last column or on an
                                ' existing read-only cell, but the column index still advances.
                                If ColIndex <= dgv.Columns.Count - 1 AndAlso Not (RowIndex <= dgv.RowCount - 1 AndAlso dgv.Item(ColIndex, RowIndex).ReadOnly) Then
                                    Dim oValue As Object = ar1(z)
                                    ' Empty fields are stored as DBNull.
                                    If ar1(z) = "" Then oValue = DBNull.Value
                                    If dt Is Nothing OrElse RowIndex < dgv.RowCount - 1 OrElse Not dgv.Columns(ColIndex).IsDataBound Then
                                        AddUndo(ColIndex, RowIndex, enumUndoAction.ChangeCell, x)
                                        dgv.Item(ColIndex, RowIndex).Value = oValue
                                    Else
                                        ' Adding a value to the last (blank) row in the table.
                                        ' This must be done this way using the table, since it traps all grid change events from the backend table.
                                        dr(dgv.Columns(ColIndex).Name) = oValue
                                    End If
                                End If
                                ' Advances to the next visible column; the loop stops at the last
                                ' column even when that one is hidden.
                                Do
                                    ColIndex += 1
                                    ' Do not allow you to step into a hidden column.
                                Loop While ColIndex < dgv.ColumnCount - 1 AndAlso Not dgv.Columns(ColIndex).Visible
                            Next
                            If dt IsNot Nothing Then
                                Try
                                    ' Adding a DataRow that already belongs to the table throws,
                                    ' and that exception is ignored, so only new rows are really
                                    ' added.
                                    dt.Rows.Add(dr)
                                Catch ex As Exception
                                End Try
                            End If
                        Next
                        dgv.AutoSizeColumnsMode = saType
                        ' Tells the host how many clipboard lines were pasted.
                        Args.RowCount = ar.Length
                    Else
                        ' This lets the program treat a single line with selected cells as a set to be completely replaced.
                        ' Paste the clipboard values into the SELECTED cells.
                        For y As Integer = 0 To MaxRow - MinRow
                            ' Tile mode has exactly one line with one field, so both Mod
                            ' expressions give index 0 and every selected, editable cell in the
                            ' rectangle gets the same text; unselected cells inside the rectangle
                            ' are left alone.
                            Dim ar1() As String = ar(y Mod ar.Length).Split(New Char() {ControlChars.Tab})
                            Dim CurrCol As Integer = MinCol
                            For z As Integer = 0 To MaxCol - MinCol
                                Dim RowIndex As Integer = MinRow + y
                                If RowIndex <= dgv.RowCount - 1 AndAlso CurrCol <= dgv.ColumnCount - 1 AndAlso dgv.Item(CurrCol, RowIndex).Selected AndAlso Not dgv.Item(CurrCol, RowIndex).ReadOnly Then
                                    AddUndo(CurrCol, RowIndex, enumUndoAction.ChangeCell, x)
                                    dgv.Item(CurrCol, RowIndex).Value = ar1(z Mod ar1.Length)
                                End If
                                Do
                                    CurrCol += 1
                                    ' Prevent stepping into a hidden column.
                                Loop While CurrCol < dgv.ColumnCount - 1 AndAlso Not dgv.Columns(CurrCol).Visible
                            Next
                        Next
                        Args.RowCount = MaxRow - MinRow + 1
                    End If
                    dgv.ResumeLayout(True)
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Delete" Then
                    Application.UseWaitCursor = True
                    ' Clear ALL selected values.
                    For y As Integer = MinRow To MaxRow
                        For z As Integer = MinCol To MaxCol
                            ' Only selected, editable cells inside the rectangle are cleared to
                            ' DBNull, each with an undo entry.
                            If dgv.Item(z, y).Selected AndAlso Not dgv.Item(z, y).ReadOnly Then
                                AddUndo(z, y, enumUndoAction.ChangeCell, x)
                                dgv.Item(z, y).Value = DBNull.Value
                            End If
                        Next
                    Next
                    RaiseEvent AfterContextMenu(Me, New ContextMenuEventArgs(ContextMenuEventArgs.ContextMenuTypeEnum.Delete))

                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "SelectAll" Then
                    Application.UseWaitCursor = True
                    .SelectAll()
                ElseIf c = "Undo" Then
                    Undo()
                ElseIf c Like "Find*" Then
                    Dim blMultiSelect As Boolean = (dgv.SelectedCells.Count > 1)
                    Dim CurrentCol As Integer
                    Dim CurrentRow As Integer
                    ' Find prompts for a pattern and starts at the top-left cell, since CurrentCol
                    ' and CurrentRow stay 0; Find Next starts just below the current cell. An
                    ' empty entry or Cancel ends the action.
                    If c = "Find" Then
                        LastFind = InputBox(String.Format("Enter the string to find {0}. The case will be ignored. You may enter wildcard characters to broaden the search (for example, '*Test*' will match 'MyTEST' and 'Testing'):", IIf(blMultiSelect, "within the selected cells", "anywhere in the grid")), "Find", LastFind)
                        If LastFind = "" Then Exit Sub

                    Else
                        ' CurrentCol holds a row index and CurrentRow a column index here. The
                        ' search walks down each column and then moves right, starting just
                        ' below the current cell and at the top of each later column.
                        CurrentCol = dgv.CurrentCell.RowIndex + 1
                        CurrentRow = dgv.CurrentCell.ColumnIndex
                        If CurrentCol > dgv.RowCount - 1 Then
                            CurrentCol = 0
                            CurrentRow += 1
                            If CurrentRow > dgv.ColumnCount - 1 Then Exit Sub
                        End If
                    End If
                    Application.UseWaitCursor = True

                    ' Matching ignores case because both sides are upper-cased before Like; for
                    ' example *TEST* matches MyTest. The first match becomes the only selected
                    ' cell and is scrolled to the top-left of the view.
                    For curcol As Integer = CurrentRow To dgv.ColumnCount - 1
                        For currow As Integer = CurrentCol To dgv.RowCount - 1
                            If dgv.Item(curcol, currow).Value IsNot Nothing AndAlso _
                                    dgv.Item(curcol, currow).Value.ToString.ToUpper Like LastFind.ToUpper Then
                                dgv.ClearSelection()
                                dgv.CurrentCell = dgv.Item(curcol, currow)
                                dgv.CurrentCell.Selected = True
                                dgv.FirstDisplayedCell = dgv.CurrentCell
                                Exit Sub

                            End If
                        Next
                        ' Every column after the first one searched starts at row 0.
                        CurrentCol = 0
                    Next
                    MessageBox.Show("No more occurrences of '" & LastFind & "' were found.", "Find", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf c = "Replace" Then
                    Dim blMultiSelect As Boolean = (dgv.SelectedCells.Count > 1)
                    ' Replace is literal and case-sensitive; the prompt's default is the last
                    ' search text with its * wildcards removed.
                    LastFind = InputBox(String.Format("Enter the exact string to search for {0}. The case will NOT be ignored (for example, if you enter 'abc' as the search string and 'XYZ' as the replace string, a cell like 'Testabc' will be changed to 'TestXYZ'):", IIf(blMultiSelect, "within the selected cells", "anywhere in the grid")), "Search", LastFind.Replace("*", ""))
                    If LastFind = "" Then Exit Sub
                    Dim sReplace As Object = InputBox(String.Format("Now enter the string to replace it with. Note that ALL occurrences of '{0}' throughout the entire grid will be replaced without confirmation. Use the special character ~ to indicate that you want to replace the string with nothing.", LastFind), "Replace", LastFind)
                    ' Cancelling or clearing either prompt ends the action; entering ~ replaces
                    ' the text with nothing.
                    If sReplace = "" Then Exit Sub
                    If sReplace = "~" Then sReplace = ""
                    Dim iFoundRow As Integer = 0
                    Dim iFoundCol As Integer = 0
                    Dim iReplacements As Integer = 0
                    Application.UseWaitCursor = True
                    ' With several cells selected only those cells change; otherwise every
                    ' editable cell containing the text changes, in row order, and each becomes
                    ' the single selected cell in turn.
                    If blMultiSelect Then
                        For Each oOneCell As DataGridViewCell In dgv.SelectedCells
                            If Not oOneCell.ReadOnly AndAlso oOneCell.Value IsNot Nothing AndAlso oOneCell.Value.ToString Like "*" & LastFind & "*" Then
                                AddUndo(oOneCell.ColumnIndex, oOneCell.RowIndex, enumUndoAction.ChangeCell, x)
                                ' String.Replace changes every occurrence in the cell, so abcabc
                                ' with abc replaced by X becomes XX; the counter counts cells, not
                                ' occurrences.
                                oOneCell.Value = oOneCell.Value.ToString.Replace(LastFind, sReplace)
                                iReplacements += 1
                            End If
                        Next
                    Else
                        For currow As Integer = iFoundRow To dgv.RowCount - 1
                            For curcol As Integer = iFoundCol To dgv.ColumnCount - 1
                                If Not dgv.Item(curcol, currow).ReadOnly AndAlso dgv.Item(curcol, currow).Value IsNot Nothing AndAlso dgv.Item(curcol, currow).Value.ToString Like "*" & LastFind & "*" Then
                                    dgv.ClearSelection()
                                    dgv.Item(curcol, currow).Selected = True
                                    AddUndo(curcol, currow, enumUndoAction.ChangeCell, x)
                                    dgv.Item(curcol, currow).Value = dgv.Item(curcol, currow).Value.ToString.Replace(LastFind, sReplace)
                                    iReplacements += 1
                                End If
                            Next
                        Next
                    End If

                    MessageBox.Show("A total of " & iReplacements & " replacements were made.", "Search & Replace", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ElseIf c Like "Sort*" Then
                    Application.UseWaitCursor = True
                    ' The current cell's column is the sort key; for a read-only column nothing is
                    ' sorted and the grid is not marked modified.
                    If Not dgv.Columns(dgv.CurrentCell.ColumnIndex).ReadOnly Then
                        dgv.Sort(dgv.Columns(dgv.CurrentCell.ColumnIndex), System.ComponentModel.ListSortDirection.Ascending)
                        m_IsModified = True
                        RaiseEvent HasBeenModified(Me, New EventArgs)
                    End If
                ElseIf c = "Add" Then
                    ' The input goes through Val and Math.Round(..., 4): 2.123456 adds 2.1235, and
                    ' text that does not start with a number adds 0. Only editable cells whose
                    ' value is numeric change.
                    Dim NewValue As String = InputBox("Enter the number to add to each selected cell (enter negative value to subtract):", "Add To Selected Values", "0")
                    If NewValue = "" Then Exit Sub
                    Application.UseWaitCursor = True
                    For Each c1 As DataGridViewCell In dgv.SelectedCells
                        If Not c1.ReadOnly AndAlso IsNumeric(c1.Value) Then
                            AddUndo(c1.ColumnIndex, c1.RowIndex, enumUndoAction.ChangeCell, x)
                            c1.Value += Math.Round(Val(NewValue), 4)
                        End If
                    Next
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Multiply" Then
                    ' Same rules as Add: 1.5 multiplies by 1.5, text that does not start with a
                    ' number multiplies by 0, and only editable numeric cells change.
                    Dim NewValue As String = InputBox("Enter the number to multiply by each selected cell:", "Multiply By Selected Values", "1")
                    If NewValue = "" Then Exit Sub
                    Application.UseWaitCursor = True
                    For Each c1 As DataGridViewCell In dgv.SelectedCells
                        If Not c1.ReadOnly AndAlso IsNumeric(c1.Value) Then
                            AddUndo(c1.ColumnIndex, c1.RowIndex, enumUndoAction.ChangeCell, x)
                            c1.Value *= Math.Round(Val(NewValue), 4)
                        End If
                    Next
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Series" Then
                    ' A series needs the selection confined to one column and a top-left value
                    ' that is a date (checked first) or a number; the cell at MinRow is the seed,
                    ' and rows MinRow + 1 to MaxRow are overwritten.
                    If IsDate(FirstCellValue) AndAlso MinCol = MaxCol Then
                        ' A date!!
                        Dim Inc As String = InputBox("Enter the number of hours between values in the series:", "Create Series", "1")
                        If Inc = "" Then Exit Sub
                        If Not IsNumeric(Inc) Then
                            modCommon.WarningMsg("You must enter a valid number of hours.", "", Nothing, False, "WRDB Warning")
                            Exit Sub
                        End If
                        Dim iInc As Double = Val(Inc)
                        Dim dc As Integer = MinCol
                        Dim dtStart As Date = CDate(FirstCellValue)

                        ' With one cell selected, a second prompt supplies the end of the series,
                        ' suggesting one month after the seed, and the grid grows if needed.
                        ' Example: an end 24 hours after the seed with a 6-hour increment gives
                        ' MaxRow = MinRow + 24 / 6 = MinRow + 4.
                        If MinRow = MaxRow Then
                            ' If only a one-row selection was made, then ask for the last value, and populate everything up to it.
                            Inc = InputBox("Because only a single cell was selected, you can now specify the maximum date you want and the appropriate number of rows below will be filled:", "Create Series", dtStart.AddMonths(1))
                            If Inc = "" Then Exit Sub
                            If Not IsDate(Inc) OrElse CDate(Inc) <= dtStart Then
                                modCommon.WarningMsg("You must enter a valid date that is larger that the starting date.", "", Nothing, False, "WRDB Warning")
                                Exit Sub
                            End If
                            MaxRow = CInt(MinRow + CDate(Inc).Subtract(dtStart).TotalHours / iInc)
                            If MaxRow > dgv.RowCount - 1 Then dgv.RowCount = MaxRow + 1

                        End If

                        Application.UseWaitCursor = True
                        Application.DoEvents()
                        AddUndo(dc, MaxRow, enumUndoAction.ChangeCell, x)
                        dgv.Item(dc, MaxRow).Value = DBNull.Value
                        ' Each value is the seed plus (i - MinRow) times the increment in minutes,
                        ' so fractional hours work: 1.5 hours gives steps of 90 minutes. Values
                        ' are stored as text in modCommon.MyDateTimeFormat.
                        For i As Integer = MinRow + 1 To MaxRow
                            AddUndo(dc, i, enumUndoAction.ChangeCell, x)
                            dgv.Item(dc, i).Value = CDate(DateAdd(DateInterval.Minute, iInc * (i - MinRow) * 60, dtStart)).ToString(modCommon.MyDateTimeFormat)
                        Next
                        m_IsModified = True
                        RaiseEvent HasBeenModified(Me, New EventArgs)
                    ElseIf IsNumeric(FirstCellValue) AndAlso MinCol = MaxCol Then
                        ' Number!
                        Dim Inc As String = InputBox("Enter the number to increment values in the series:", "Create Series", "1")
                        If Inc = "" Then Exit Sub
                        If Not IsNumeric(Inc) Then
                            modCommon.WarningMsg("You must enter a valid number.", "", Nothing, False, "WRDB Warning")
                            Exit Sub
                        End If
                        Dim iInc As Double = Val(Inc)
                        Dim dc As Integer = MinCol
                        Dim iSeedVal As Double = Val(FirstCellValue())

                        ' Example: seed 10, end 20 and increment 2.5 give MaxRow = MinRow + 4, and
                        ' the loop writes 12.5, 15, 17.5 and 20.
                        If MinRow = MaxRow Then
                            ' If only a one-row selection was made, then ask for the last value, and populate everything up to it.
                            Inc = InputBox("Because only a single cell was selected, you can now specify the maximum value you want and the appropriate number of rows below will be filled:", "Create Series", iSeedVal + 100)
                            If Inc = "" Then Exit Sub
                            If Not (IsNumeric(Inc) AndAlso Val(Inc) > iSeedVal) Then
                                modCommon.WarningMsg("You must enter a valid number that is larger that the starting value.", "", Nothing, False, "WRDB Warning")
                                Exit Sub
                            End If
                            ' Assigning the quotient to the Integer MaxRow rounds it to a whole
                            ' number of steps, so an end that is not an exact number of steps away
                            ' stops at the nearest step.
                            MaxRow = MinRow + (Val(Inc) - iSeedVal) / iInc
                            If MaxRow > dgv.RowCount - 1 Then dgv.RowCount = MaxRow + 1

                        End If

                        Application.UseWaitCursor = True
                        Application.DoEvents()
                        AddUndo(dc, MaxRow, enumUndoAction.ChangeCell, x)
                        dgv.Item(dc, MaxRow).Value = DBNull.Value
                        For i As Integer = MinRow + 1 To MaxRow
                            AddUndo(dc, i, enumUndoAction.ChangeCell, x)
                            ' Each value comes from the seed cell, not the previous row, and is
                            ' rounded to 4 decimals, so 0.1 + 0.2 is stored as 0.3 rather than
                            ' 0.30000000000000004.
                            dgv.Item(dc, i).Value = Math.Round(dgv.Item(dc, MinRow).Value + (iInc * (i - MinRow)), 4)
                        Next
                        m_IsModified = True
                        RaiseEvent HasBeenModified(Me, New EventArgs)
                    Else
                        modCommon.WarningMsg("You must select either a single cell or a range of cells in a single column beginning with a valid date or number before a series can be created.", "", Nothing, False, "WRDB Warning")
                        Exit Sub
                    End If
                ElseIf c = "Append" Then
                    ' Val of the answer is the row count, so 0, Cancel or text that does not start
                    ' with a number ends the action. The new rows are appended, scrolled into
                    ' view, selected, and each recorded as an InsertRow so Undo removes it.
                    Dim NewValue As Integer = Val(InputBox("Enter the number of rows to append to the bottom of the grid:", "Append Rows", "10"))
                    If NewValue = 0 Then Exit Sub
                    Application.UseWaitCursor = True
                    Args.RowIndex = dgv.RowCount
                    Args.RowCount = NewValue
                    dgv.RowCount += NewValue
                    dgv.FirstDisplayedCell = dgv.Item(1, dgv.RowCount - NewValue)
                    For i As Integer = dgv.RowCount - NewValue To dgv.RowCount - 1
                        AddUndo(0, i, enumUndoAction.InsertRow, x)
                        For c1 As Integer = 0 To dgv.ColumnCount - 1
                            dgv.Item(c1, i).Selected = True
                        Next
                    Next
                    RenumberRows()
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Insert" Then
                    Application.UseWaitCursor = True
                    ' Inserts as many blank rows as the selection spans, above its first row; in
                    ' virtual mode RowCount is raised instead, which adds the rows at the end. The
                    ' first visible cell of MinRow then becomes current.
                    If dgv.VirtualMode Then
                        dgv.RowCount += MaxRow - MinRow + 1
                    Else
                        dgv.Rows.Insert(MinRow, MaxRow - MinRow + 1)
                    End If
                    If dgv.RowCount > 0 Then
                        For z1 As Integer = 0 To dgv.ColumnCount - 1
                            If dgv.Columns(z1).Visible Then
                                dgv.CurrentCell = dgv.Item(z1, MinRow)
                                Exit For
                            End If
                        Next
                    End If
                    ' Undo pops these InsertRow entries from the last row upward and removes each,
                    ' which leaves the rows above them in place.
                    For y As Integer = MinRow To MaxRow
                        AddUndo(0, y, enumUndoAction.InsertRow, x)
                        For i As Integer = 0 To dgv.ColumnCount - 1
                            dgv.Item(i, y).Selected = True
                        Next
                    Next
                    RenumberRows()
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "DuplicateRow" Then
                    ' Provided as a sub-class item.
                ElseIf c = "DeleteRows" Then
                    Dim saType As DataGridViewAutoSizeColumnMode
                    saType = dgv.AutoSizeColumnsMode
                    dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    Application.UseWaitCursor = True
                    ' Every cell value of the rows being deleted is recorded first, then one
                    ' DeleteRow entry per row at MinRow. Undo pops in reverse: the DeleteRow
                    ' entries re-insert blank rows at MinRow, then the ChangeCell entries refill
                    ' them. Example: deleting rows 3 and 4 records their cells and two
                    ' DeleteRow(3) entries; undo inserts two rows at 3, then restores rows 4 and
                    ' 3.
                    Dim i As Integer = MaxRow - MinRow + 1
                    ' Clear existing values, so a delete can be undone.
                    For y As Integer = MinRow To Math.Min(MaxRow, dgv.Rows.Count - 1)
                        For z As Integer = 0 To dgv.ColumnCount - 1
                            AddUndo(z, y, enumUndoAction.ChangeCell, x)
                        Next
                    Next
                    For y As Integer = 1 To i
                        AddUndo(0, MinRow, enumUndoAction.DeleteRow, x)
                    Next
                    ' Each removal is at MinRow, since removing a row shifts the next selected row
                    ' up into that index.
                    For c1 As Integer = 1 To i
                        If dgv.VirtualMode Then
                            dgv.RowCount -= 1
                        Else
                            If dgv.DataSource Is Nothing Then
                                ' MinRow, and not minrow+1, because you are removing from the *unfiltered* table.
                                dgv.Rows.RemoveAt(MinRow)
                            ElseIf TypeOf dgv.DataSource Is BindingSource Then
                                With CType(dgv.DataSource, BindingSource)
                                    .RemoveAt(MinRow)
                                End With
                            ElseIf TypeOf dgv.DataSource Is DataSet Then
                                CType(dgv.DataSource, DataSet).Tables(dgv.DataMember).Rows.RemoveAt(MinRow)
                            Else
                                CType(dgv.DataSource, DataTable).Rows.RemoveAt(MinRow)
                            End If
                        End If
                        ' Progress is c1 out of i as a percentage, for example 75 for the 3rd of 4
                        ' rows; a handler's Cancel leaves the remaining rows in place.
                        Dim args1 As New ProgressEventArgs(CInt(c1 * 100 / i), True)
                        RaiseEvent ProgressChanged(Me, args1)
                        If args1.Cancel Then Exit For
                    Next
                    RaiseEvent ProgressComplete(Me)
                    ' Afterwards the first visible cell of the row now at MinRow, or of the last
                    ' row if the deletion reached the end, becomes current.
                    If dgv.RowCount > 0 Then
                        For z1 As Integer = 0 To dgv.ColumnCount - 1
                            If dgv.Columns(z1).Visible Then
                                dgv.CurrentCell = dgv.Item(z1, Math.Min(MinRow, dgv.Rows.Count - 1))
                                Exit For
                            End If
                        Next
                    End If
                    RenumberRows()
                    dgv.AutoSizeColumnsMode = saType
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "ClearTable" Then
                    Application.UseWaitCursor = True
                    Dim cnt As Integer = dgv.Rows.Count
                    Dim saType As DataGridViewAutoSizeColumnMode
                    saType = dgv.AutoSizeColumnsMode
                    dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                    If True OrElse dgv.DataSource Is Nothing Then
                        ' Clear existing values, so a delete can be undone.
                        Application.DoEvents()
                        dgv.SuspendLayout()
                        ' Rows are removed from the top: before each removal its cell values and a
                        ' DeleteRow(0) entry are recorded. Undo, popping in reverse, re-inserts
                        ' each row at index 0 and refills it there, which rebuilds the original
                        ' order.
                        For i As Integer = 1 To cnt
                            For c1 As Integer = 0 To dgv.ColumnCount - 1
                                AddUndo(c1, 0, enumUndoAction.ChangeCell, x)
                            Next
                            AddUndo(0, 0, enumUndoAction.DeleteRow, x)
                            dgv.Rows.RemoveAt(0)
                            Dim args1 As New ProgressEventArgs(CInt(i * 100 / cnt), True)
                            RaiseEvent ProgressChanged(Me, args1)
                            If args1.Cancel Then Exit For
                        Next
                        RaiseEvent ProgressComplete(Me)
                        dgv.ResumeLayout(True)
                    ElseIf TypeOf (dgv.DataSource) Is BindingSource Then
                        If TypeOf CType(dgv.DataSource, BindingSource).DataSource Is DataSet Then
                            Dim dt As DataTable = CType(CType(dgv.DataSource, BindingSource).DataSource, DataSet).Tables(CType(dgv.DataSource, BindingSource).DataMember)
                            For i As Integer = 0 To dt.Rows.Count - 1
                                dt.Rows(i).Delete()
                            Next
                        ElseIf TypeOf CType(dgv.DataSource, BindingSource).DataSource Is DataTable Then
                            CType(CType(dgv.DataSource, BindingSource).DataSource, DataTable).Rows.Clear()
                        Else
                            For i As Integer = 1 To cnt
                                CType(dgv.DataSource, BindingSource).RemoveAt(0)
                            Next
                        End If
                    ElseIf TypeOf dgv.DataSource Is DataSet Then
                        CType(dgv.DataSource, DataSet).Tables(dgv.DataMember).Rows.Clear()
                    ElseIf TypeOf dgv.DataSource Is DataTable Then
                        CType(dgv.DataSource, DataTable).Rows.Clear()
                    End If
                    RenumberRows()
                    dgv.AutoSizeColumnsMode = saType
                    m_IsModified = True
                    RaiseEvent HasBeenModified(Me, New EventArgs)
                ElseIf c = "Print" OrElse c = "PDF" Then
                    ' Builds one report from the grid with printdoc, which is Nothing when
                    ' Initialize got none, and sends it to the printer or to a PDF.
                    Dim dp As New clsReport(printdoc)
                    With dp
                        .AddDataGridView(dgv, ReportScaling <> enumReportScaling.None, ReportScaling = enumReportScaling.ScaledFonts, ReportScaling = enumReportScaling.Multiline)
                        ' The footer shows the page number on the left and, on the right, the
                        ' day of printing, written out with the month name.
                        .AddTextbox("Page %p\t\t" & Now.ToString("MMMM d, yyyy"), New Font(dgv.DefaultCellStyle.Font, FontStyle.Italic), Drawing.Color.Black, HorizontalAlignment.Left, clsReport.enumRepeatAllPages.Footer)
                        Application.UseWaitCursor = True
                        If c = "PDF" Then
                            .PrintReportToPDF(True)
                        Else
                            .PrintReport(True)
                        End If

                    End With
                ElseIf c = "Excel" Then
                    ' Starts the background export and returns at once; progress and completion
                    ' arrive later through ProgressChanged and ProgressComplete.
                    SendToExcel()
                ElseIf c = "Stats" Then
                    ' Statistics use every row of the selection's left column, not just the
                    ' selected cells; null and non-numeric values are skipped.
                    If Not MinCol = MaxCol Then
                        modCommon.WarningMsg("You can only compute statistics for a single column.", "", Nothing, False, "WRDB Warning")
                        Exit Sub
                    End If
                    Dim oList As New List(Of Double)
                    For i As Integer = 0 To dgv.RowCount - 1
                        If Not IsDBNull(dgv.Item(MinCol, i).Value) AndAlso IsNumeric(dgv.Item(MinCol, i).Value) Then
                            oList.Add(dgv.Item(MinCol, i).Value)
                        End If
                    Next
                    If oList.Count = 0 Then
                        modCommon.WarningMsg("No numeric value were found in the current column from which to compute statistics.", "", Nothing, False, "WRDB Warning")
                        Exit Sub
                    End If
                    Dim Avg As Double
                    Dim StdDev As Double
                    Dim Count As Integer
                    Dim Sum As Double
                    Dim Min As Double
                    Dim Max As Double

                    modProbability.CalcStats(oList.ToArray, Sum, Avg, StdDev, Count, Min, Max)
                    MessageBox.Show(modCommon.StringFormat("Count:\t{0}\nSum:\t{1:0.000}\nMean:\t{2:0.000}\nStd Dev:\t{3:0.000}\nMin:\t{4:0.000}\nMax:\t{5:0.000}", Count, Sum, Avg, StdDev, Min, Max), "Statistics", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With

            ' Reached only by actions that did not return early, so a cancelled prompt or rejected
            ' input raises no AfterContextMenu.
            RaiseEvent AfterContextMenu(Me, Args)
            Args = Nothing
            Exit Sub
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        Finally
            ' Finally runs on every exit, early returns included, so the wait cursor is cleared
            ' and the new-row setting restored each time.
            System.Windows.Forms.Application.UseWaitCursor = False
            dgv.AllowUserToAddRows = blAllowUserAdd
        End Try
    End Sub
    ''' <summary>
    ''' Adjusts the menu each time it opens: editing items are hidden on a read-only grid, row items
    ''' also need AllowRowChange, Append and Insert need an unbound grid, Sort is hidden in virtual
    ''' mode, and Paste is enabled only when the clipboard holds text.
    ''' </summary>
    Private Sub mnu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnu.Opening
        mnu.Items("Add").Visible = Not dgv.ReadOnly
        mnu.Items("Append").Visible = (Not (dgv.ReadOnly OrElse dgv.DataSource IsNot Nothing) AndAlso m_AllowRowChange)
        mnu.Items("Cut").Visible = Not dgv.ReadOnly
        mnu.Items("Delete").Visible = Not dgv.ReadOnly
        mnu.Items("DeleteRows").Visible = (Not dgv.ReadOnly AndAlso m_AllowRowChange)
        mnu.Items("DuplicateRow").Visible = Not (dgv.ReadOnly OrElse Not m_AllowRowChange OrElse dgv.SelectedRows.Count <> 1 OrElse True)
        mnu.Items("ClearTable").Visible = (Not dgv.ReadOnly AndAlso m_AllowRowChange)
        mnu.Items("Fill").Visible = Not dgv.ReadOnly
        mnu.Items("Insert").Visible = (Not dgv.ReadOnly AndAlso dgv.DataSource Is Nothing AndAlso m_AllowRowChange)
        mnu.Items("Multiply").Visible = Not dgv.ReadOnly
        mnu.Items("Paste").Visible = Not dgv.ReadOnly
        mnu.Items("Replace").Visible = Not dgv.ReadOnly
        mnu.Items("Paste").Enabled = Clipboard.ContainsText
        mnu.Items("Sort").Visible = Not (dgv.ReadOnly Or dgv.VirtualMode)
        mnu.Items("Series").Visible = (Not dgv.ReadOnly)
        For Each itm As ToolStripItem In mnu.Items
            If TypeOf itm Is ToolStripSeparator Then
                itm.Visible = Not dgv.ReadOnly
            End If
        Next

    End Sub

    ''' <summary>
    ''' Called on the worker thread by the export class; ReportProgress hands the percentage on to
    ''' bwExcel_ProgressChanged.
    ''' </summary>
    Private Sub ProgressChangedHandler(ByVal sender As Object, ByVal Percent As Integer)
        bwExcel.ReportProgress(Percent)
    End Sub
    ''' <summary>
    ''' Does nothing unless AutoNumberRows is on, the grid has rows and row headers are shown.
    ''' </summary>
    Public Sub RenumberRows()
        Try
            If m_AutoNumberRows AndAlso dgv.RowCount <> 0 AndAlso dgv.RowHeadersVisible Then
                With dgv
                    .RowHeadersVisible = True
                    .RowHeadersDefaultCellStyle.Font = New Font(.DefaultCellStyle.Font, FontStyle.Regular)
                    .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .RowHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
                    .ShowRowErrors = True
                    .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                    ' The total count goes into row 0's header first, so the width is sized for
                    ' the widest number: with 1500 rows, 1500 is measured and the width then grows
                    ' by 20%. Row 0 gets its own number below.
                    .Rows(0).HeaderCell.Value = CStr(.RowCount)
                    .AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders)
                    .RowHeadersWidth *= 1.2

                    ' In virtual mode only the displayed rows are numbered, and the rest as they
                    ' scroll into view; otherwise every row's header is set to its 1-based index.
                    If .VirtualMode Then
                        UpdateRowHeaders()
                    Else
                        For r As Integer = 0 To .RowCount - 1
                            .Rows(r).HeaderCell.Value = CStr(r + 1)
                        Next r
                    End If
                End With
            End If
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Starts the export on a new background worker; RunWorkerAsync returns at once, so the wait
    ''' cursor set here is cleared again straight away.
    ''' </summary>
    Public Sub SendToExcel()
        Application.UseWaitCursor = True
        bwExcel = New System.ComponentModel.BackgroundWorker
        bwExcel.WorkerReportsProgress = True
        bwExcel.WorkerSupportsCancellation = True
        bwExcel.RunWorkerAsync()
        Application.UseWaitCursor = False
    End Sub
    ''' <summary>
    ''' Turns one cell into a read-only link cell by rebuilding its row: the row is cloned, its
    ''' values copied, the cell at col swapped for a blue DataGridViewLinkCell holding the same
    ''' value, and the old row replaced at the same index.
    ''' </summary>
    Public Sub SetCellFormatLink(ByVal col As Integer, ByVal row As Integer)
        Try
            Dim DGVR As DataGridViewRow = CType(dgv.Rows(row).Clone(), DataGridViewRow)
            For i As Integer = 0 To DGVR.Cells.Count - 1
                DGVR.Cells(i).Value = dgv.Rows(row).Cells(i).Value
            Next
            DGVR.Cells.RemoveAt(col)
            Dim x As New DataGridViewLinkCell
            With x
                .Value = dgv.Rows(row).Cells(col).Value
                .UseColumnTextForLinkValue = True
                .TrackVisitedState = False
                .LinkColor = Drawing.Color.Blue
            End With
            DGVR.Cells.Insert(col, x)
            DGVR.Cells(col).ReadOnly = True
            dgv.Rows.RemoveAt(row)
            dgv.Rows.Insert(row, DGVR)
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds one row so that each column i with a non-empty ComboItems(i) becomes a drop-down of
    ''' its ;-separated items. Example: SetCellFormatList(2, "", "Yes;No") keeps column 0's value
    ''' and gives column 1 a Yes/No list; the new drop-down cells start empty.
    ''' </summary>
    Public Sub SetCellFormatList(ByVal row As Integer, ByVal ParamArray ComboItems As String())
        Try
            With dgv
                If .CurrentCell Is Nothing Then Exit Sub
                ' The current cell's position is saved because removing and re-inserting the row
                ' can move the current cell; it is set again by index afterwards.
                Dim r As Integer = .CurrentCell.RowIndex
                Dim c As Integer = .CurrentCell.ColumnIndex
                Dim DGVR As DataGridViewRow = CType(.Rows(row).Clone(), DataGridViewRow)
                For i As Integer = 0 To DGVR.Cells.Count - 1
                    If i > ComboItems.Length - 1 OrElse String.IsNullOrEmpty(ComboItems(i)) Then
                        DGVR.Cells(i).Value = .Rows(row).Cells(i).Value
                    Else
                        Dim a() As String = ComboItems(i).Split(";".ToCharArray)
                        DGVR.Cells.RemoveAt(i)
                        Dim x As New DataGridViewComboBoxCell
                        With x
                            .Items.AddRange(a)
                            .AutoComplete = True
                            .FlatStyle = FlatStyle.System
                            .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                            .MaxDropDownItems = 12
                        End With
                        DGVR.Cells.Insert(i, x)
                    End If
                Next
                .Rows.RemoveAt(row)
                .Rows.Insert(row, DGVR)
                .CurrentCell = .Item(c, r)
                ' EditOnEnter opens a cell's editor, and with it the drop-down button, as soon as
                ' the cell becomes current; this applies to the whole grid from now on.
                .EditMode = DataGridViewEditMode.EditOnEnter
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Splits a ;-separated list, so Low;Medium;High gives three items, and forwards them.
    ''' </summary>
    Public Sub SetCellFormatList(ByVal col As Integer, ByVal row As Integer, ByVal ComboItems As String, Optional ByVal ExtraItem As String = "", Optional ByVal AllowEditing As Boolean = False)
        Dim a() As String = ComboItems.Split(";".ToCharArray)
        SetCellFormatList(col, row, a, ExtraItem, AllowEditing)
    End Sub
    Public Sub SetCellFormatList(ByVal col As Integer, ByVal row As Integer, ByVal ComboItems As List(Of String), Optional ByVal ExtraItem As String = "", Optional ByVal AllowEditing As Boolean = False)
        Dim a() As String = ComboItems.ToArray
        SetCellFormatList(col, row, a, ExtraItem, AllowEditing)
    End Sub
    Private Sub SetCellFormatList(ByVal col As Integer, ByVal row As Integer, ByVal arComboItems As String(), Optional ByVal ExtraItem As String = "", Optional ByVal AllowEditing As Boolean = False)
        ' Assign this format to a cell.  The value of the cell is saved and restored.
        Try
            With dgv
                If .CurrentCell Is Nothing Then Exit Sub
                Dim r As Integer = .CurrentCell.RowIndex
                Dim c As Integer = .CurrentCell.ColumnIndex
                Dim v1 As Object = .Item(col, row).Value
                Dim DGVR As DataGridViewRow = CType(.Rows(row).Clone(), DataGridViewRow)
                For i As Integer = 0 To DGVR.Cells.Count - 1
                    If i <> col Then
                        DGVR.Cells(i).Value = .Rows(row).Cells(i).Value
                    End If
                Next
                DGVR.Cells.RemoveAt(col)
                Dim x As DataGridViewComboBoxCell
                If AllowEditing Then
                    x = New DataGridViewComboBoxEditCell(dgv)
                Else
                    x = New DataGridViewComboBoxCell
                End If
                With x
                    .Items.AddRange(arComboItems)
                    ' ExtraItem is added once, after the given items, and only when it is not
                    ' already listed.
                    If ExtraItem <> "" AndAlso Not (.Items.Contains(ExtraItem)) Then .Items.Add(ExtraItem)
                    .AutoComplete = True
                    .FlatStyle = FlatStyle.System
                    .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                    .MaxDropDownItems = 12
                End With
                DGVR.Cells.Insert(col, x)
                .Rows.RemoveAt(row)
                .Rows.Insert(row, DGVR)
                .CurrentCell = .Item(c, r)

                ' Ensure that the value to be restored is in the current list of items, otherwise it won't be reapplied.
                For Each v2 As String In arComboItems
                    ' The saved value comes back only if it equals one of arComboItems; a value
                    ' that matches only ExtraItem is not restored.
                    If v2 = v1 Then
                        .Item(col, row).Value = v1
                        Exit For
                    End If
                Next
                .EditMode = DataGridViewEditMode.EditOnEnter
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' A rule on a cell's Tag takes precedence over its column's rule in ValidateCell.
    ''' </summary>
    Public Sub SetCellValidation(ByVal Col As Integer, ByVal Row As Integer, ByVal ValidationType As Type, ByVal AllowNull As Boolean)
        Dim x As New clsValidation(ValidationType, AllowNull)
        dgv.Item(Col, Row).Tag = x
    End Sub
    ''' <summary>
    ''' Replaces the column at index col with a new column of the requested kind, copying its data
    ''' binding, header, name, auto-size mode and sort mode; other settings such as width and
    ''' default style are not carried over.
    ''' </summary>
    Public Sub SetColumnFormat(ByVal ColumnType As enumColumnTypes, ByVal col As Integer, Optional ByVal ComboItems As List(Of String) = Nothing)
        'http://www.codeproject.com/KB/database/Connect_To_Access.aspx

        ' Called to set a column for editing.  Column settings are saved and restored.
        Try
            Dim DGVC As DataGridViewColumn = dgv.Columns(col)
            Dim x As DataGridViewColumn = Nothing
            Select Case ColumnType
                Case enumColumnTypes.None
                    x = New DataGridViewTextBoxColumn()
                Case enumColumnTypes.ComboBox
                    x = New DataGridViewComboBoxColumn()
                Case enumColumnTypes.ComboBoxEdit
                    x = New DataGridViewComboBoxEditColumn()
                Case enumColumnTypes.CheckBox
                    x = New DataGridViewCheckBoxColumn()
                Case enumColumnTypes.Calendar
                    x = New DataGridViewCalendarColumn()
                Case enumColumnTypes.Link
                    x = New DataGridViewLinkColumn()
                Case enumColumnTypes.ColorPicker
                    x = New DataGridViewColorPickerColumn
                Case enumColumnTypes.Button
                    x = New DataGridViewButtonColumn()
                    CType(x, DataGridViewButtonColumn).UseColumnTextForButtonValue = True
            End Select
            With x
                .DataPropertyName = DGVC.DataPropertyName
                .HeaderText = DGVC.HeaderText
                .Name = DGVC.Name
                .AutoSizeMode = DGVC.AutoSizeMode
                .SortMode = DGVC.SortMode
            End With
            Select Case ColumnType
                ' ComboBox and ColorPicker columns get the non-empty entries of ComboItems as
                ' their list; ComboItems may be Nothing for them.
                Case enumColumnTypes.ComboBox, enumColumnTypes.ColorPicker
                    With CType(x, DataGridViewComboBoxColumn)
                        If ComboItems IsNot Nothing Then
                            For i As Integer = 0 To ComboItems.Count - 1
                                If Not String.IsNullOrEmpty(ComboItems(i)) Then .Items.Add(ComboItems(i))
                            Next
                        End If
                        .AutoComplete = True
                        .FlatStyle = FlatStyle.System
                        .DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                        .MaxDropDownItems = 12
                    End With
                ' ComboBoxEdit instead gives every existing row its own editable combo cell
                ' through the private SetCellFormatList, which needs a current cell, hence the
                ' CurrentCell assignment per row; ComboItems must not be Nothing here.
                Case enumColumnTypes.ComboBoxEdit
                    For i As Integer = 0 To dgv.RowCount - 1
                        dgv.CurrentCell = dgv.Item(col, i)
                        SetCellFormatList(col, i, ComboItems.ToArray, , True)
                    Next
                Case enumColumnTypes.Button
                    With CType(x, DataGridViewButtonColumn)
                        ' A button column shows its old header text on every button and has an
                        ' empty header.
                        .Text = .HeaderText
                        .HeaderText = ""
                        .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    End With
                Case enumColumnTypes.Link
                    ' Making a column a link column doesn't make the cells links.  Instead the "link" event must be handled with the LinkClicked event, and you create the link with the SetCellLinkFormat method at runtime.
                    With CType(x, DataGridViewLinkColumn)
                        .LinkColor = Drawing.Color.Blue
                        .TrackVisitedState = False
                    End With
            End Select
            ' Removing and re-inserting at the same index keeps the column's position.
            dgv.Columns.RemoveAt(col)
            dgv.Columns.Insert(col, x)
            ' Choose is 1-based, so ColumnType + 1 selects the type: None, ComboBox, ComboBoxEdit,
            ' Link, Button and ColorPicker get String, CheckBox gets Boolean and Calendar gets
            ' DateTime.
            dgv.Columns(col).ValueType = Choose(ColumnType + 1, GetType(String), GetType(String), GetType(String), GetType(Boolean), GetType(DateTime), GetType(String), GetType(String), GetType(String))
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column rules apply to every cell without a rule of its own; the longer overloads add hard
    ''' limits (red) and a recommended range (yellow).
    ''' </summary>
    Public Sub SetColumnValidation(ByVal Col As Integer, ByVal ValidationType As Type, ByVal AllowNull As Boolean)
        Dim x As New clsValidation(ValidationType, AllowNull)
        dgv.Columns(Col).Tag = x
    End Sub
    Public Sub SetColumnValidation(ByVal Col As Integer, ByVal ValidationType As Type, ByVal AllowNull As Boolean, ByVal MinValue As Object, ByVal MaxValue As Object)
        Dim x As New clsValidation(ValidationType, AllowNull, MinValue, MaxValue)
        dgv.Columns(Col).Tag = x
    End Sub
    Public Sub SetColumnValidation(ByVal Col As Integer, ByVal ValidationType As Type, ByVal AllowNull As Boolean, ByVal MinValue As Object, ByVal MaxValue As Object, ByVal MinRange As Object, ByVal MaxRange As Object)
        Dim x As New clsValidation(ValidationType, AllowNull, MinValue, MaxValue, MinRange, MaxRange)
        dgv.Columns(Col).Tag = x
    End Sub
    ''' <summary>
    ''' The overloads that take a Row store the rule on that single cell, as SetCellValidation does.
    ''' </summary>
    Public Sub SetColumnValidation(ByVal Col As Integer, ByVal Row As Integer, ByVal ValidationType As Type, ByVal AllowNull As Boolean, ByVal MinValue As Object, ByVal MaxValue As Object)
        Dim x As New clsValidation(ValidationType, AllowNull, MinValue, MaxValue)
        dgv.Item(Col, Row).Tag = x
    End Sub
    Public Sub SetColumnValidation(ByVal Col As Integer, ByVal Row As Integer, ByVal ValidationType As Type, ByVal AllowNull As Boolean, ByVal MinValue As Object, ByVal MaxValue As Object, ByVal MinRange As Object, ByVal MaxRange As Object)
        Dim x As New clsValidation(ValidationType, AllowNull, MinValue, MaxValue, MinRange, MaxRange)
        dgv.Item(Col, Row).Tag = x
    End Sub
    ''' <summary>
    ''' Sizes the column to the given sample text in the grid's default font, measured in a layout
    ''' at most 1000 pixels wide.
    ''' </summary>
    Public Sub SetColumnWidth(ByVal Col As Integer, ByVal Text As String)
        With dgv.Columns(Col)
            'set width
            .Width = CInt(dgv.CreateGraphics.MeasureString(Text, dgv.DefaultCellStyle.Font, 1000).Width)
        End With

    End Sub
    ''' <summary>
    ''' Rebuilds the grid from a ~-separated heading list: all columns and rows are replaced, a | in
    ''' a heading becomes a line break, and each column's type follows its heading. Example:
    ''' Station~Sample Date~Value|(mg/L)~Flag? gives a number column, a date column, a number column
    ''' with a two-line header and a check-box column, then RowCount empty rows.
    ''' </summary>
    Public Sub SetHeadings(ByVal DelimitedColumnHeadings As String, Optional ByVal AutoNumberRows As Boolean = True, Optional ByVal RowCount As Integer = 50, Optional ByVal VirtualMode As Boolean = False)
        ' An easy way to set up a grid.	
        Try
            m_AutoNumberRows = AutoNumberRows
            With dgv
                ' -------- Basic grid setup
                .VirtualMode = VirtualMode
                .SelectAll()
                ' SelectAll followed by ClearSelection leaves nothing selected before the columns
                ' are replaced.
                .ClearSelection()
                .AllowUserToOrderColumns = False
                ' Grid default style setup.
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .ShowCellErrors = True
                .StandardTab = False
                'Setting a DataGridView control's ClipboardCopyMode property to Enable enables users to copy the text in a cell and paste it into other applications. The DataGridView control's clipboard copy feature is automatically invoked when the user presses Ctrl+C and can be invoked programmatically by calling the DataGridView.PerformClick or DataGridView.CopyToClipboard method.
                .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText

                ' Column setup

                Dim a() As String = DelimitedColumnHeadings.Split("~".ToCharArray)
                ' Place columns in display order, will create empty table.
                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .Columns.Clear()
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                Dim DGVColumns As DataGridViewColumn() = New DataGridViewColumn(a.Length - 1) {}
                For i As Integer = 0 To a.Length - 1
                    Dim DGVCol As New DataGridViewTextBoxColumn()
                    DGVCol.FillWeight = 1 ' This value prevents an error in expanding the grid during resize, if fillweight is 0.
                    DGVColumns(i) = DGVCol

                Next

                'Setup the data grid
                .Columns.AddRange(DGVColumns)
                .RowHeadersVisible = True

                .Rows.Clear()
                ' -------- Set up column titles and formats
                .ColumnHeadersVisible = True
                .ColumnHeadersDefaultCellStyle.Font = New Font(.DefaultCellStyle.Font, FontStyle.Bold)
                .ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
                .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .AllowUserToOrderColumns = False
                .AllowUserToResizeColumns = False
                .AllowUserToResizeRows = False
                .EnableHeadersVisualStyles = False
                .RowTemplate.Resizable = DataGridViewTriState.False
                .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                'Create the formatting for the grid.
                For i As Integer = 0 To .ColumnCount - 1
                    With .Columns(i)
                        dgv.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                        .HeaderText = a(i).Replace("|", vbLf)
                        .Resizable = DataGridViewTriState.False
                        ' A heading containing Date anywhere gets DateTime values shown in
                        ' modCommon.MyDateTimeFormat; otherwise a trailing ? gives a check-box
                        ' column through SetColumnFormat, which replaces column i; any other
                        ' heading holds right-aligned Doubles.
                        If a(i) Like "*Date*" Then
                            .ValueType = GetType(DateTime)
                            .DefaultCellStyle.Format = modCommon.MyDateTimeFormat()
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            .AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
                        Else
                            If a(i).EndsWith("?") Then
                                .ValueType = GetType(Boolean)
                                SetColumnFormat(enumColumnTypes.CheckBox, i)
                                dgv.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.ColumnHeader)
                            Else
                                .ValueType = GetType(Double)
                                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                            End If
                        End If
                    End With
                Next i
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
                ' Since the first cell is made visible as part of the setup, set the selection mode back to column header selection.
                .SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
                ' Validation is off while the empty rows are created and numbered, and on again
                ' afterwards.
                .CausesValidation = False
                .RowCount = RowCount
                RenumberRows()
                .CausesValidation = True
            End With
        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Each pass reverses one group: every entry sharing the top entry's UndoID is popped and
    ''' reversed, newest first. NumToUndo counts groups, not entries, and an empty stack ends the
    ''' loop early.
    ''' </summary>
    Public Sub Undo(Optional ByVal NumToUndo As Integer = 1)
        dgv.SuspendLayout()
        For iUndo As Integer = 1 To NumToUndo
            If UndoList.Count = 0 Then Exit For
            Dim x As structUndo = UndoList.Peek
            Dim iUndoID As Integer = x.UndoID
            Do While UndoList.Count > 0 AndAlso UndoList.Peek.UndoID = iUndoID
                x = UndoList.Pop
                Select Case x.Action
                    ' A restored cell also loses its error text and becomes current, so the view
                    ' ends on the oldest change in the group.
                    Case enumUndoAction.ChangeCell
                        dgv.Item(x.Column, x.Row).Value = x.Value
                        dgv.Item(x.Column, x.Row).ErrorText = ""
                        dgv.CurrentCell = dgv.Item(x.Column, x.Row)
                        Exit Select
                    Case enumUndoAction.DeleteColumn
                        ' Column undo restores only the column slot, as a new blank
                        ' DataGridViewColumn; nothing in this class records column actions, but
                        ' callers of AddUndo may.
                        dgv.Columns.Insert(x.Column, New DataGridViewColumn)
                        Exit Select
                    Case enumUndoAction.InsertColumn
                        dgv.Columns.RemoveAt(x.Column)
                        Exit Select
                    Case enumUndoAction.DeleteRow
                        ' Undoing a deleted row is reported to the host as InsertRows of one row,
                        ' and a cancel skips only that row; the row comes back empty, and the
                        ' group's later ChangeCell entries refill it.
                        Dim Args As New ContextMenuEventArgs
                        Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.InsertRows
                        Args.RowIndex = x.Row
                        Args.RowCount = 1
                        RaiseEvent BeforeContextMenu(Me, Args)
                        If Not Args.Cancel Then
                            dgv.Rows.Insert(x.Row, New DataGridViewRow)
                            RaiseEvent AfterContextMenu(Me, Args)
                        End If
                    Case enumUndoAction.InsertRow
                        ' Undoing an inserted row is reported as DeleteRows of one row before the
                        ' row is removed.
                        Dim Args As New ContextMenuEventArgs
                        Args.ContextMenuType = ContextMenuEventArgs.ContextMenuTypeEnum.DeleteRows
                        Args.RowIndex = x.Row
                        Args.RowCount = 1
                        RaiseEvent BeforeContextMenu(Me, Args)
                        If Not Args.Cancel Then
                            dgv.Rows.RemoveAt(x.Row)
                            RaiseEvent AfterContextMenu(Me, Args)
                        End If
                End Select
            Loop
        Next
        RenumberRows()
        dgv.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Numbers the currently displayed rows from 1, in virtual mode with auto-numbering on; the
    ''' loop stops at the first index outside the grid, for example -1 when there are no rows.
    ''' </summary>
    Private Sub UpdateRowHeaders()
        If m_AutoNumberRows AndAlso dgv.VirtualMode Then
            For i As Integer = dgv.FirstDisplayedScrollingRowIndex To dgv.FirstDisplayedScrollingRowIndex + dgv.DisplayedRowCount(True)
                If Not (i >= 0 AndAlso i <= dgv.RowCount - 1) Then Exit Sub
                dgv.Rows(i).HeaderCell.Value = CStr(i + 1)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order, and the first failure sets the colour and tooltip and
    ''' stops: missing value (an allowed empty one passes), wrong type, hard limits in red, then
    ''' recommended range in yellow.
    ''' </summary>
    Private Sub ValidateCell(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer, ByRef CellStyle As DataGridViewCellStyle, ByRef Value As Object)
        'This appears NOT to work with a virtual-mode grid.  It should work with one, but it doesn't.
        Try
            ' Header cells, with index -1, are not validated.
            If Not (ColumnIndex >= 0 AndAlso RowIndex >= 0) Then Exit Sub

            Dim cell As DataGridViewCell = dgv.Item(ColumnIndex, RowIndex)
            Dim BypassRangeCheck As Boolean = False
            Dim BypassValidationCheck As Boolean = False
            ' Returns unless a rule is stored on the cell or its column.
            If Not (TypeOf cell.Tag Is clsValidation OrElse TypeOf dgv.Columns(ColumnIndex).Tag Is clsValidation) Then Exit Sub

            Dim x As clsValidation = CType(cell.Tag, clsValidation)
            ' Validate cell entries.
            ' Check cell first to see if it has a value associated with it.  If not, then just check column.
            If x Is Nothing Then x = CType(dgv.Columns(ColumnIndex).Tag, clsValidation)
            If Not x Is Nothing Then
                ' The cell is reset to the default colour with no tooltip first, so a corrected
                ' value loses its earlier marking.
                CellStyle.BackColor = dgv.DefaultCellStyle.BackColor
                cell.ToolTipText = ""
                ' An empty cell holds Nothing, DBNull or empty text.
                Dim NoValue As Boolean = Value Is Nothing OrElse IsDBNull(Value) OrElse Value.ToString = ""
                If Not x.AllowNull AndAlso NoValue Then
                    CellStyle.BackColor = Drawing.Color.Red
                    cell.ToolTipText = String.Format("You must enter a value.")
                    Exit Sub
                End If
                ' An allowed empty value passes without the type and range checks.
                If NoValue Then Exit Sub
                If x.ValidationType Is GetType(Double) OrElse x.ValidationType Is GetType(Single) Then
                    ' Single and double are represented as numbers and decimal is also, but not required.
                    If Not IsNumeric(Value) Then
                        CellStyle.BackColor = Drawing.Color.Red
                        cell.ToolTipText = "You must enter a valid number."
                        Exit Sub
                    End If
                ElseIf x.ValidationType Is GetType(Integer) Then
                    ' Integer check: 7 passes, while 3.5 fails because Val gives 3.5 and CInt
                    ' rounds it to 4.
                    If Not (IsNumeric(Value) AndAlso (Val(Value) = CInt(Val(Value)))) Then
                        CellStyle.BackColor = Drawing.Color.Red
                        cell.ToolTipText = "You must enter a valid integer."
                        Exit Sub
                    End If
                ElseIf x.ValidationType Is GetType(DateTime) Then
                    If Not IsDate(Value) Then
                        CellStyle.BackColor = Drawing.Color.Red
                        cell.ToolTipText = "You must enter a valid date."
                        Exit Sub
                    End If
                End If
                ' AndAlso binds tighter than OrElse, so this reads (minimum set and value below
                ' it) or (maximum set and value above it). Example with limits 0 to 100 and
                ' recommended range 10 to 50: 120 turns red, 60 yellow, 30 stays unmarked.
                If Not x.MinValue Is Nothing AndAlso Value < x.MinValue OrElse Not x.MaxValue Is Nothing AndAlso Value > x.MaxValue Then
                    CellStyle.BackColor = Drawing.Color.Red
                    cell.ToolTipText = String.Format("This is outside the allowable range of values: {0} to {1}.", modCommon.TestNull(x.MinValue, "(N/A)"), modCommon.TestNull(x.MaxValue, "(N/A)"))
                    Exit Sub
                End If
                If Not x.MinRange Is Nothing AndAlso Value < x.MinRange OrElse Not x.MaxRange Is Nothing AndAlso Value > x.MaxRange Then
                    CellStyle.BackColor = Drawing.Color.Yellow
                    cell.ToolTipText = String.Format("This is outside the recommended range of values: {0} to {1}.", modCommon.TestNull(x.MinRange, "(N/A)"), modCommon.TestNull(x.MaxRange, "(N/A)"))
                    Exit Sub
                End If
            End If

        Catch ex As Exception
            modCommon.ErrorMsg("", ex)
        End Try
    End Sub
#End Region

#Region "***** Public Properties *****"
    ''' <summary>
    ''' When False, mnu_Opening hides Append Rows, Insert Rows, Delete Rows and Clear Table.
    ''' </summary>
    Public Property AllowRowChange() As Boolean
        Get
            Return m_AllowRowChange
        End Get
        Set(ByVal Value As Boolean)
            m_AllowRowChange = Value
        End Set
    End Property
    ''' <summary>
    ''' Turns on AutoFill after each committed cell edit; see dgv_CellEndEdit.
    ''' </summary>
    Public Property AutoFillSelectedCells() As Boolean
        Get
            Return m_AutoFillSelectedCells
        End Get
        Set(ByVal value As Boolean)
            m_AutoFillSelectedCells = value
        End Set
    End Property
    ''' <summary>
    ''' Setting it does not renumber anything by itself; the next RenumberRows call applies it.
    ''' </summary>
    Public Property AutoNumberRows() As Boolean
        ' Set this to true to auto-number the row headers.
        Get
            Return m_AutoNumberRows
        End Get
        Set(value As Boolean)
            m_AutoNumberRows = value
        End Set
    End Property
    Public ReadOnly Property DataGridView() As DataGridView
        ' Not intended for other classes to access the grid; provided for this class so derived classes can access the grid.
        Get
            Return dgv
        End Get
    End Property
    ''' <summary>
    ''' True after any edit this class makes or sees; only this setter and ClearData put it back to
    ''' False.
    ''' </summary>
    Public Property IsModified() As Boolean
        Get
            Return m_IsModified
        End Get
        Set(ByVal value As Boolean)
            m_IsModified = value
        End Set
    End Property

    ''' <summary>
    ''' As the Default property, editor(3) = True makes column 3 read-only; setting it also greys
    ''' the column's text, and clearing it turns the text back to the blue used for editable cells.
    ''' </summary>
    Default Public Property ReadOnlyColumn(ByVal Col As Integer) As Boolean
        Get
            Return dgv.Columns(Col).ReadOnly
        End Get
        Set(ByVal value As Boolean)
            With dgv.Columns(Col)
                .ReadOnly = value
                .DefaultCellStyle.ForeColor = IIf(value, SystemColors.GrayText, Drawing.Color.Blue)
            End With
        End Set
    End Property
    ' Gets or sets a value indicating whether a cell can be edited.
    Public Property ReadOnlyRow(ByVal Row As Integer) As Boolean
        Get
            Return dgv.Rows(Row).ReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Same as ReadOnlyColumn but for one row: read-only rows are greyed, editable rows
            ' shown in blue.
            With dgv.Rows(Row)
                .ReadOnly = value
                .DefaultCellStyle.ForeColor = IIf(value, SystemColors.GrayText, Drawing.Color.Blue)
            End With
        End Set
    End Property
#End Region
End Class
