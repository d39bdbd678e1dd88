''' <summary>
''' A list cell whose editing box also takes typed text; a typed value that is not yet in the list is added
''' to it when the cell is validated, so the grid accepts it.
''' </summary>
Public Class DataGridViewComboBoxEditCell
    Inherits DataGridViewComboBoxCell

    ''' <summary>
    ''' Attached with WithEvents so grid_CellValidating hears this grid's CellValidating. Only the
    ''' constructor that takes a grid sets it, and Clone copies it; while it is Nothing the handler
    ''' never runs, and typed text is not added to Items.
    ''' </summary>
    Private WithEvents grid As DataGridView

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Hooks the cell to _dgv at once, which attaches the validation handler.
    ''' </summary>
    Public Sub New(ByVal _dgv As DataGridView)
        grid = _dgv
    End Sub

    ''' <summary>
    ''' MyBase.Clone returns an object of this cell's own type, so the cast holds. Copying grid
    ''' through the WithEvents field attaches the handler for the copy as well, because every row's
    ''' cell is a copy of a template.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim x As DataGridViewComboBoxEditCell = MyBase.Clone()
        x.grid = grid
        Return x
    End Function

    ''' <summary>
    ''' The base call prepares the grid's combo editing control. Switching to DropDown lets the user
    ''' type. Setting Text afterwards makes the box open on the cell's formatted value even when
    ''' that value is not one of the Items.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' TryCast leaves cbo Nothing if the editing control is not a ComboBox; the style is then
        ' left as the base set it.
        Dim cbo As ComboBox = TryCast(DataGridView.EditingControl, ComboBox)
        If cbo IsNot Nothing Then
            cbo.DropDownStyle = ComboBoxStyle.DropDown
            cbo.Text = CStr(initialFormattedValue)
        End If
    End Sub

    ''' <summary>
    ''' Every copy hooked to the grid gets the event for every cell, so each copy acts only for its
    ''' own column and row.
    ''' </summary>
    Private Sub grid_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles grid.CellValidating
        If DataGridView IsNot grid OrElse e.ColumnIndex <> ColumnIndex OrElse e.RowIndex <> RowIndex Then Exit Sub
        Dim txt As String = CStr(e.FormattedValue)
        ' A combo cell's value must match an entry in Items. Typing "Other" into a list of "A" and
        ' "B" adds "Other" here, before the grid checks it. Empty text and duplicates are not
        ' added.
        If Not String.IsNullOrEmpty(txt) AndAlso Not Items.Contains(txt) Then Items.Add(txt)
        ' Writing the text back into the open box keeps the value being committed equal to what
        ' was typed.
        If grid.IsCurrentCellInEditMode Then grid.EditingControl.Text = txt
    End Sub
End Class

''' <summary>A list column whose cells also take typed text.</summary>
Public Class DataGridViewComboBoxEditColumn
    Inherits DataGridViewComboBoxColumn

    Public Sub New()
        ' New rows clone this template. It was built without a grid, so grid stays Nothing unless
        ' it is set on the template.
        CellTemplate = New DataGridViewComboBoxEditCell
    End Sub
End Class

''' <summary>A date column edited with a drop-down calendar.</summary>
Public Class DataGridViewCalendarColumn
    Inherits DataGridViewColumn

    Public Sub New()
        ' The column's cell template is a calendar cell, so each new row gets one.
        MyBase.New(New DataGridViewCalendarCell)
    End Sub
End Class

Public Class DataGridViewCalendarCell
    Inherits DataGridViewTextBoxCell

    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' EditType makes the grid create a CalendarEditingControl, so this CType succeeds.
        Dim ctl As CalendarEditingControl = CType(DataGridView.EditingControl, CalendarEditingControl)
        ' A null or non-date value opens the calendar on the current date and time instead of
        ' failing.
        If IsDate(Value) Then ctl.Value = CDate(Value) Else ctl.Value = Now
    End Sub

    ''' <summary>
    ''' The grid creates and reuses an editing control of this type when the cell enters edit mode.
    ''' </summary>
    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' With DateTime as the value type, the grid parses the committed short-date text back into a
    ''' date.
    ''' </summary>
    Public Overrides ReadOnly Property ValueType As Type
        Get
            Return GetType(DateTime)
        End Get
    End Property
End Class

''' <summary>The calendar (a DateTimePicker) that edits a DataGridViewCalendarCell.</summary>
Public Class CalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl

    Private grid As DataGridView
    Private changed As Boolean
    Private row As Integer

    Public Sub New()
        Format = DateTimePickerFormat.Short
    End Sub

    Public Property EditingControlFormattedValue As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            ' Only the date part is passed back to the grid; the time part is dropped.
            Return Value.ToShortDateString
        End Get
        Set(ByVal value As Object)
            ' Text that is not a date is ignored and the calendar keeps its current value.
            If IsDate(value) Then Me.Value = CDate(value)
        End Set
    End Property

    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function

    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = dataGridViewCellStyle.Font
        CalendarForeColor = dataGridViewCellStyle.ForeColor
        CalendarMonthBackground = dataGridViewCellStyle.BackColor
    End Sub

    Public Property EditingControlRowIndex As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return row
        End Get
        Set(ByVal value As Integer)
            row = value
        End Set
    End Property

    ' The calendar keeps the arrow, paging and date keys for itself.
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Masking with KeyCode removes Shift, Ctrl and Alt, so Shift+Left is also kept by the
        ' calendar.
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.End, Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                ' Any other key stays with the calendar only when the grid does not claim it.
                Return Not dataGridViewWantsInputKey
        End Select
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    Public ReadOnly Property RepositionEditingControlOnValueChange As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The control's size does not depend on its value, so the grid never moves it.
            Return False
        End Get
    End Property

    Public Property EditingControlDataGridView As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return grid
        End Get
        Set(ByVal value As DataGridView)
            grid = value
        End Set
    End Property

    Public Property EditingControlValueChanged As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return changed
        End Get
        Set(ByVal value As Boolean)
            changed = value
        End Set
    End Property

    Public ReadOnly Property EditingPanelCursor As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    ''' <summary>
    ''' Setting changed and marking the cell dirty lets the grid know the edit changed the value, so
    ''' it commits the new date when editing ends.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)
        changed = True
        ' grid is Nothing until the grid sets EditingControlDataGridView; value changes before
        ' that are only flagged.
        If grid IsNot Nothing Then grid.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub
End Class

''' <summary>
''' A list column of the named colours (sorted as in ColorPickerCombo); each cell shows its colour as
''' ColorPickerCombo draws its items.
''' </summary>
Public Class DataGridViewColorPickerColumn
    Inherits DataGridViewComboBoxColumn

    ''' <summary>
    ''' Cell values are colour names, which the cell's Paint turns back into colours with
    ''' Color.FromName.
    ''' </summary>
    Public Sub New()
        CellTemplate = New DataGridViewColorPickerCell
        For Each c As Color In ColorPickerCombo.SortedColors
            Items.Add(c.Name)
        Next
    End Sub
End Class

Public Class DataGridViewColorPickerCell
    Inherits DataGridViewComboBoxCell

    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        ' The base paints background, border and drop-down button but not the text, so the name
        ' does not show under the swatch.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts And Not DataGridViewPaintParts.ContentForeground)
        ' An empty cell keeps only the base painting.
        If String.IsNullOrEmpty(CStr(formattedValue)) Then Exit Sub
        ' The swatch leaves the drop-down button at the right uncovered.
        Dim r As New Rectangle(cellBounds.X + 2, cellBounds.Y + 2, Math.Max(cellBounds.Width - SystemInformation.VerticalScrollBarWidth - 4, 1), cellBounds.Height - 5)
        ' For a 120 by 22 cell with a 17-pixel scroll-bar width, r is 99 by 17, inset 2 pixels.
        ' Math.Max keeps the width at least 1 in a narrow column.
        ColorPickerCombo.DrawColorItem(graphics, r, Color.FromName(CStr(formattedValue)), cellStyle.Font)
    End Sub
End Class
