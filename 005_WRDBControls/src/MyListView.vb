''' <summary>
''' Checkbox list view preset to a details layout with full-row selection and grid lines, plus
''' helpers that build columns, add tagged rows, resize columns and set every check box. A click can
''' toggle the row's check, and the selection is then cleared.
''' </summary>
Public Class MyListView : Inherits ListView
    Public Property HideSelectedRow As Boolean = True
    Public Property CheckOnClick As Boolean

    ''' <summary>
    ''' Basic setup for a list view
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Me.Activation = ItemActivation.Standard
        Me.CheckBoxes = True
        Me.FullRowSelect = True
        Me.GridLines = True
        Me.HeaderStyle = ColumnHeaderStyle.Nonclickable
        Me.MultiSelect = False
        Me.View = View.Details
    End Sub

    Private Sub MyListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        If Not Me.CheckBoxes Then Exit Sub

        ' Clearing the selection below raises this event again, but with no item selected the
        ' toggle is skipped.
        If CheckOnClick AndAlso Me.SelectedItems.Count = 1 _
        Then Me.SelectedItems(0).Checked = Not Me.SelectedItems(0).Checked

        If HideSelectedRow Then Me.SelectedItems.Clear()
    End Sub

    Public Sub AddColumns(ByVal ParamArray ColumnNames() As String)
        ' Clear removes items as well as columns. Width -1 sizes a column to its contents and -2
        ' to its header, and the last column gets -2, so AddColumns("Name","Value") gives Name -1
        ' and Value -2.
        Me.Clear()
        For i As Integer = 0 To ColumnNames.Length - 1
            Me.Columns.Add(ColumnNames(i), IIf(i = ColumnNames.Length - 1, -2, -1), HorizontalAlignment.Left)
        Next
    End Sub

    Public Sub AddRow(ByVal Tag As Object, ByVal ParamArray _Items() As String)
        ' The first string becomes the item text and the rest become subitems, so at least one
        ' string is required.
        Dim li As ListViewItem = Items.Add(_Items(0))   ' add the first

        For rr As Integer = 1 To _Items.Length - 1      ' add the rest
            li.SubItems.Add(_Items(rr))
        Next
        li.Tag = Tag
        li = Nothing
    End Sub

    Public Overloads Sub AutoResizeColumns(ByVal ExpandLast As Boolean)
        Me.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        If ExpandLast And Me.Columns.Count > 0 _
        Then Me.Columns(Me.Columns.Count - 1).Width = -2
    End Sub

    Public Sub CheckAll(ByVal Checked As Boolean)
        If Me.CheckBoxes = False Then Exit Sub

        For i As Integer = 0 To Me.Items.Count - 1
            Me.Items(i).Checked = Checked
        Next
    End Sub

End Class
