''' <summary>
''' Lets the user choose which buttons of a toolbar are shown; each item is listed by its Tag
''' (its description) and its choice is kept in the settings section "Toolbar-" and the toolbar's
''' name, keyed by the item's name.
''' </summary>
Public Class frmToolbar

    Private ToolBar As ToolStrip

    Public Sub New(ByVal tb As ToolStrip)
        InitializeComponent()
        ToolBar = tb
    End Sub

    ''' <summary>
    ''' Shows or hides each toolbar item as last saved (all are shown by default).
    ''' </summary>
    Friend Shared Sub GetToolbarSettings(ByVal tb As ToolStrip)
        For Each Item As ToolStripItem In tb.Items
            Item.Available = CBool(GetSetting("WRDBGRAPH", "Toolbar-" & tb.Name, Item.Name, "True"))
        Next
    End Sub

    Private Sub frmToolbar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        GetWindowPos("WRDBGRAPH", Me)
        lstItems.Items.Clear()
        For Each Item As ToolStripItem In ToolBar.Items
            lstItems.Items.Add(CStr(IIf(TestNull(Item.Tag, "") = "", Item.Name, Item.Tag)), Item.Available)
        Next
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        For i As Integer = 0 To lstItems.Items.Count - 1
            lstItems.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        For i As Integer = 0 To ToolBar.Items.Count - 1
            ToolBar.Items(i).Available = lstItems.GetItemChecked(i)
            SaveSetting("WRDBGRAPH", "Toolbar-" & ToolBar.Name, ToolBar.Items(i).Name, lstItems.GetItemChecked(i).ToString)
        Next
    End Sub

    Private Sub frmToolbar_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
    End Sub

End Class
