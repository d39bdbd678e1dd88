''' <summary>
''' Lets the user tick stations and parameters in two checked lists and set an optional title
''' prefix. Every path that changes checks (context menu, All/None buttons, selection change)
''' recomputes whether OK is enabled, which requires at least one station and one parameter. The
''' title prefix is read from saved settings on load.
''' </summary>
Public Class frmSelectStaPCode

    Private Sub chk_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles chkParameter.ItemCheck, chkStation.ItemCheck

        ' Clears the highlight so only the check marks show which items are chosen.
        CType(sender, System.Windows.Forms.CheckedListBox).ClearSelected()

    End Sub

    Private Sub mnuChkList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuChkList.ItemClicked

        Dim sourceTS As Control
        Dim sourceCL As CheckedListBox

        ' SourceControl is whichever list opened the menu, so one menu serves both lists.
        sourceTS = CType(sender, ContextMenuStrip).SourceControl
        sourceCL = CType(sourceTS, CheckedListBox)

        Dim i As Integer
        For i = 0 To sourceCL.Items.Count - 1
            ' Check All ticks every item; any other menu item clears them all.
            sourceCL.SetItemChecked(i, CBool(e.ClickedItem Is mnuCheckAll))
        Next i

        btnOK.Enabled = ((chkStation.CheckedItems.Count > 0) And (chkParameter.CheckedItems.Count > 0))

    End Sub

    Private Sub chk_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkParameter.SelectedValueChanged, chkStation.SelectedValueChanged

        btnOK.Enabled = ((chkStation.CheckedItems.Count > 0) And (chkParameter.CheckedItems.Count > 0))

    End Sub

    Private Sub btnStaAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStaAll.Click, btnStaNone.Click, btnParmAll.Click, btnParmNone.Click

        ' Sta buttons act on the station list and Parm buttons on the parameter list; All buttons
        ' tick, None buttons clear.
        Dim chklist As CheckedListBox = CType(IIf(sender Is btnStaAll Or sender Is btnStaNone, chkStation, chkParameter), CheckedListBox)
        Dim checkMe As Boolean = CBool(sender Is btnStaAll Or sender Is btnParmAll)

        Dim i As Integer
        For i = 0 To chklist.Items.Count - 1
            chklist.SetItemChecked(i, checkMe)
        Next i

        btnOK.Enabled = ((chkStation.CheckedItems.Count > 0) And (chkParameter.CheckedItems.Count > 0))

    End Sub

    Private Sub frmSelectStaPCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Looks up the saved prefix by this form's name and falls back to "Branch ID: ~" when none
        ' is stored.
        txtTitle.Text = GetSetting("WRDBGRAPH", Me.Name, "TitlePrefix", "Branch ID: ~")

        btnOK.Enabled = ((chkStation.CheckedItems.Count > 0) And (chkParameter.CheckedItems.Count > 0))

    End Sub

    Private Sub chkTitle_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkTitle.CheckedChanged

        txtTitle.Enabled = chkTitle.Checked

    End Sub
End Class
