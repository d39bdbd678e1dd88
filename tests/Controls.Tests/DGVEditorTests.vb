Imports WRDB.Controls
Imports Xunit

''' <summary>
''' xUnit makes a new instance for each test, so every test gets its own form, grid and editor, and
''' Dispose closes them.
''' </summary>
Public Class DGVEditorTests
    Implements IDisposable

    Private ReadOnly frm As New Form With {.Width = 600, .Height = 400}
    Private ReadOnly dgv As New DataGridView With {.Dock = DockStyle.Fill}
    Private ReadOnly ed As DGVEditor

    Public Sub New()
        frm.Controls.Add(dgv)
        frm.Show()
        ed = New DGVEditor(dgv)
        ' The text is split at "~" into four columns. The True flag and the 6 give six rows with
        ' numbered row headers, as SetHeadingsMakesTypedNumberedColumns checks.
        ed.SetHeadings("Station~Date~Result~Valid?", True, 6)
        ' Column 0 gets ST0..ST3 and column 2 gets 1..4. Rows 4 and 5 stay empty for the paste,
        ' series and insert tests.
        For r As Integer = 0 To 3
            dgv(0, r).Value = "ST" & r
            dgv(2, r).Value = CDbl(r + 1)
        Next
        ' Lets pending layout and window messages run before a test starts acting on the grid.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    ' A click on the context-menu item as the mouse makes it (Mono's PerformClick raises no ItemClicked).
    Private Sub Menu(ByVal name As String)
        ' Items are found by their Name key, so each test depends on the names the editor gives
        ' its menu items.
        Dim itm As ToolStripItem = dgv.ContextMenuStrip.Items(name)
        ' Calls ToolStrip.OnItemClicked on the item's owner, the way a real mouse click reaches
        ' the editor's handler.
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(itm.Owner, New Object() {New ToolStripItemClickedEventArgs(itm)})
    End Sub

    ''' <summary>
    ''' Selects the inclusive block from (c1, r1) to (c2, r2). CellSelect mode allows single cells
    ''' to be selected. ClearSelection comes after setting CurrentCell, because setting the current
    ''' cell selects it.
    ''' </summary>
    Private Sub SelectBlock(ByVal c1 As Integer, ByVal r1 As Integer, ByVal c2 As Integer, ByVal r2 As Integer)
        dgv.SelectionMode = DataGridViewSelectionMode.CellSelect
        dgv.CurrentCell = dgv(c1, r1)
        dgv.ClearSelection()
        For r As Integer = r1 To r2
            For c As Integer = c1 To c2
                dgv(c, r).Selected = True
            Next
        Next
    End Sub

    <Fact>
    Public Sub SetHeadingsMakesTypedNumberedColumns()
        Assert.Equal(4, dgv.ColumnCount)
        Assert.Equal(6, dgv.RowCount)
        Assert.Equal(GetType(DateTime), dgv.Columns(1).ValueType)
        Assert.IsType(Of DataGridViewCheckBoxColumn)(dgv.Columns(3))
        Assert.Equal(GetType(Double), dgv.Columns(2).ValueType)
        ' Row headers count from 1, so the sixth row (index 5) shows "6".
        Assert.Equal("6", dgv.Rows(5).HeaderCell.Value)
    End Sub

    <Fact>
    Public Sub SetColumnFormatSwapsColumnKinds()
        ' A List column becomes a combo box column holding the given items, and it keeps its
        ' heading.
        ed.SetColumnFormat(DGVEditor.enumColumnTypes.List, 0, New List(Of String) From {"ST0", "ST1"})
        Assert.Equal(2, CType(dgv.Columns(0), DataGridViewComboBoxColumn).Items.Count)
        Assert.Equal("Station", dgv.Columns(0).HeaderText)
        ed.SetColumnFormat(DGVEditor.enumColumnTypes.Color, 2)
        Assert.Contains("Red", CType(dgv.Columns(2), DataGridViewColorPickerColumn).Items.Cast(Of String))
        ed.SetColumnFormat(DGVEditor.enumColumnTypes.Calendar, 1)
        Assert.IsType(Of DataGridViewCalendarColumn)(dgv.Columns(1))
        ed.SetColumnFormat(DGVEditor.enumColumnTypes.ComboBoxEdit, 0, New List(Of String) From {"A", "B"})
        ' ComboBoxEdit changes the cells rather than the column type, so the check looks at a
        ' cell.
        Assert.IsType(Of DataGridViewComboBoxEditCell)(dgv(0, 3))
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ValidationMarksBadCellRed()
        ed.SetColumnValidation(2, GetType(Double), False, 0.0, 100.0)
        dgv.CurrentCell = dgv(2, 0)
        dgv.BeginEdit(True)
        dgv.EditingControl.Text = "abc"
        ' CancelEdit throws away the bad text. The 150 typed next is committed when the current
        ' cell moves, and that is when it is validated.
        dgv.CancelEdit()
        dgv.CurrentCell = dgv(2, 0)
        dgv.BeginEdit(True)
        dgv.EditingControl.Text = "150"
        dgv.CurrentCell = dgv(0, 0)
        Assert.Equal(Color.Red, dgv(2, 0).Style.BackColor)
        Assert.StartsWith("This is outside the allowable range", dgv(2, 0).ToolTipText)
        dgv(2, 1).Value = "x"
        ' A value set in code is checked only when the cell is formatted. Reading FormattedValue
        ' forces that check, which sets ToolTipText.
        Dim unused = dgv(2, 1).FormattedValue
        Assert.Equal("You must enter a valid number.", dgv(2, 1).ToolTipText)
        ' An empty cell passes where the rule allows no value
        ed.SetColumnValidation(2, GetType(Double), True)
        dgv(2, 4).Value = DBNull.Value
        unused = dgv(2, 4).FormattedValue
        Assert.Equal("", dgv(2, 4).ToolTipText)
    End Sub

    <Fact>
    Public Sub FillThenUndo()
        ' Fill copies the block's first value down: 1.0 from row 0 into rows 0..3. Undo puts back
        ' row 3's 4.0.
        SelectBlock(2, 0, 2, 3)
        Menu("Fill")
        For r As Integer = 0 To 3
            Assert.Equal(1.0, CDbl(dgv(2, r).Value))
        Next
        ed.Undo()
        Assert.Equal(4.0, CDbl(dgv(2, 3).Value))
    End Sub

    <Fact>
    Public Sub CopyAndPasteThroughClipboard()
        SelectBlock(0, 0, 2, 1)
        Menu("Copy")
        ' Copy writes tab-separated rows. The empty Date cell leaves two tabs between "ST0" and
        ' "1".
        Assert.StartsWith("ST0" & vbTab & vbTab & "1", Clipboard.GetText)
        ' Pasting this 2-row by 3-column text into one selected cell at (0,4) spreads it over rows
        ' 4..5. The empty middle field of the second row leaves DBNull in the Date column.
        Clipboard.SetText("7" & vbTab & "x" & vbTab & "8" & vbCrLf & "9" & vbTab & vbTab & "10" & vbCrLf)
        SelectBlock(0, 4, 0, 4)
        Menu("Paste")
        Assert.Equal("7", dgv(0, 4).Value)
        Assert.Equal("8", CStr(dgv(2, 4).Value))
        Assert.Equal("10", CStr(dgv(2, 5).Value))
        Assert.Equal(DBNull.Value, dgv(1, 5).Value)
    End Sub

    <Fact>
    Public Sub CopyAndPasteBlockInSameGrid()
        SelectBlock(0, 0, 2, 1)
        Menu("Copy")
        SelectBlock(0, 4, 0, 4)
        Menu("Paste")
        ' A copy within the same grid pastes the whole 3x2 block, so row 5 gets ST1 and 2.0.
        Assert.Equal({"ST0", "ST1"}, {dgv(0, 4).Value, dgv(0, 5).Value})
        Assert.Equal(2.0, CDbl(dgv(2, 5).Value))
    End Sub

    <Fact>
    Public Sub DeleteAndPasteOnlyInCtrlClickedCells()
        SelectBlock(0, 0, 0, 0)
        ' With a Ctrl-click style selection, Delete and Paste change only the selected cells.
        ' Cells between them, such as (0,1) and (2,0), keep their values.
        dgv(2, 1).Selected = True
        Menu("Delete")
        Assert.Equal({DBNull.Value, DBNull.Value}, {dgv(0, 0).Value, dgv(2, 1).Value})
        Assert.Equal({"ST1", 1.0}, {dgv(0, 1).Value, dgv(2, 0).Value})
        Clipboard.SetText("9")
        SelectBlock(0, 2, 0, 2)
        dgv(2, 3).Selected = True
        Menu("Paste")
        Assert.Equal({"9", "9"}, {CStr(dgv(0, 2).Value), CStr(dgv(2, 3).Value)})
        Assert.Equal({"ST3", 3.0}, {dgv(0, 3).Value, dgv(2, 2).Value})
    End Sub

    ' A mouse-down or key-down on the grid as Windows Forms raises it (the grid's own handling included).
    Private Sub Raise(ByVal method As String, ByVal e As EventArgs)
        ' The method is looked up on Control, and Invoke calls the most-derived override, so the
        ' grid's own handling runs before any event handlers.
        GetType(Control).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dgv, New Object() {e})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub RightClickInsideBlockKeepsIt()
        SelectBlock(0, 0, 2, 2)
        Dim r As Rectangle = dgv.GetCellDisplayRectangle(1, 1, False)
        ' Right-clicking 3 pixels inside cell (1,1) of the 3x3 block leaves all 9 cells selected.
        Raise("OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, r.X + 3, r.Y + 3, 0))
        Assert.Equal(9, dgv.SelectedCells.Count)
    End Sub

    <Fact>
    Public Sub ShortcutKeysCopyAndPaste()
        Clipboard.SetText("x")
        SelectBlock(0, 0, 2, 1)
        Raise("OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Control Or Keys.C))
        Assert.StartsWith("ST0" & vbTab & vbTab & "1", Clipboard.GetText)
        SelectBlock(0, 4, 0, 4)
        Raise("OnPreviewKeyDown", New PreviewKeyDownEventArgs(Keys.Control Or Keys.V))
        Assert.Equal({"ST0", "ST1"}, {dgv(0, 4).Value, dgv(0, 5).Value})
        ' The shortcut's letter starts no edit until its key is up
        Assert.False(dgv.BeginEdit(True))
        Raise("OnKeyUp", New KeyEventArgs(Keys.V))
        Assert.True(dgv.BeginEdit(True))
        dgv.CancelEdit()
    End Sub

    <Fact>
    Public Sub DeleteRowsAndUndo()
        ' Deleting rows 1 and 2 takes the grid from 6 rows to 4, and ST3 moves up to row 1. Undo
        ' restores both the rows and their values.
        SelectBlock(0, 1, 2, 2)
        Menu("DeleteRows")
        Assert.Equal(4, dgv.RowCount)
        Assert.Equal("ST3", dgv(0, 1).Value)
        ed.Undo()
        Assert.Equal(6, dgv.RowCount)
        Assert.Equal("ST1", dgv(0, 1).Value)
        Assert.Equal(3.0, CDbl(dgv(2, 2).Value))
    End Sub

    <Fact>
    Public Sub FindAndReplace()
        dgv(0, 2).Value = "abcST"
        SelectBlock(0, 0, 0, 0)
        ' The dialog answers are given in order. The pattern "*BC*" finds "abcST" in row 2, so the
        ' match ignores case.
        Using d As New DialogDriver(DialogDriver.Input("*BC*"))
            Menu("Find")
        End Using
        Assert.Equal(2, dgv.CurrentCell.RowIndex)
        Using d As New DialogDriver(DialogDriver.Input("ST"), DialogDriver.Input("Q"), DialogDriver.Ok())
            Menu("Replace")
            Assert.True(d.Done)
            Assert.Equal("A total of 4 replacements were made.", d.Messages.Last)
        End Using
        Assert.Equal("abcQ", dgv(0, 2).Value)
        Assert.Equal("Q3", dgv(0, 3).Value)
        ' Find Next from low in a column goes on at the top of the next columns
        Using d As New DialogDriver(DialogDriver.Input("*3*"))
            Menu("Find")
            Assert.Equal(3, dgv.CurrentCell.RowIndex)
            Menu("FindNext")
            Assert.Empty(d.Messages)
        End Using
        Assert.Equal(New Point(2, 2), dgv.CurrentCellAddress)
    End Sub

    <Fact>
    Public Sub NumberSeriesFromOneCell()
        ' A series from one cell starts at its value, 2, and steps by 0.5 up to 4. That gives 2,
        ' 2.5, 3, 3.5, 4 in rows 1..5, which exactly fills the six-row grid.
        SelectBlock(2, 1, 2, 1)
        Using d As New DialogDriver(DialogDriver.Input("0.5"), DialogDriver.Input("4"))
            Menu("Series")
            Assert.True(d.Done)
        End Using
        Assert.Equal(New Double() {2, 2.5, 3, 3.5, 4}, Enumerable.Range(1, 5).Select(Function(r) CDbl(dgv(2, r).Value)).ToArray)
    End Sub

    <Fact>
    Public Sub SeriesThenUndo()
        SelectBlock(2, 0, 2, 3)
        ' Over a selected block only the step is asked for. Starting at 1 with a step of 10 gives
        ' 1, 11, 21, 31, and Undo restores 1..4.
        Using d As New DialogDriver(DialogDriver.Input("10"))
            Menu("Series")
        End Using
        Assert.Equal(31.0, CDbl(dgv(2, 3).Value))
        ed.Undo()
        Assert.Equal(New Double() {1, 2, 3, 4}, Enumerable.Range(0, 4).Select(Function(r) CDbl(dgv(2, r).Value)).ToArray)
    End Sub

    <Fact>
    Public Sub StatsOfColumn()
        ' Selecting one cell gives statistics for its whole column: values 1..4 give count 4, mean
        ' 2.5 and max 4, shown with three decimals.
        SelectBlock(2, 0, 2, 0)
        Using d As New DialogDriver(DialogDriver.Ok())
            Menu("Stats")
            Dim msg As String = d.Messages.Single
            Assert.Contains("Count:" & vbTab & "4", msg)
            Assert.Contains("Mean:" & vbTab & "2.500", msg)
            Assert.Contains("Max:" & vbTab & "4.000", msg)
        End Using
    End Sub

    <Fact>
    Public Sub AppendAndInsertRows()
        ' Appending 3 rows takes the grid from 6 to 9, and the header numbering carries on to "9".
        Using d As New DialogDriver(DialogDriver.Input("3"))
            Menu("Append")
        End Using
        Assert.Equal(9, dgv.RowCount)
        Assert.Equal("9", dgv.Rows(8).HeaderCell.Value)
        SelectBlock(0, 1, 0, 2)
        ' Insert adds as many rows as are selected, here two, above the selection. This gives 11
        ' rows, moves ST1 from row 1 to row 3, and leaves the new cells as Nothing.
        Menu("Insert")
        Assert.Equal(11, dgv.RowCount)
        Assert.Null(dgv(0, 1).Value)
        Assert.Equal("ST1", dgv(0, 3).Value)
    End Sub
End Class
