' Toolbar clicks, the animation slider, the graph tab menus and the Help menu of the graph window
' are handled here. Toolbar buttons do no work themselves: each is matched by name to a menu item
' whose click handler is then fired. The slider sets either a node number or a date and time on
' the active graph tab, then redraws it. The tab menus add, copy, remove, rename, reorder and
' apply settings across the graph tab pages. Each tab page holds a graph object in its Tag and the
' graph's control as its first child, and both must move together.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    'True if graphs or groups have been modified.

    Friend WithEvents mnuTabGraphRemove As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can bind to them; their clicks arrive through
    ''' tbMain_ItemClicked rather than through handlers of their own.
    ''' </summary>
    Friend WithEvents tbClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbOpenLast As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbZoomPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbZoomAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbSeries As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbOptions As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbTable As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbDateTime As System.Windows.Forms.ToolStripButton

    'Animation timer.

    'Toolstrip items clicked.
    Private Sub tbMain_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tbMain.ItemClicked

        'Pause the animation if necessary.
        tbAnimPause.PerformClick()

        ' Dispatch goes by item name, so a renamed button silently stops working. Only the first
        ' matching Case runs for a given name.
        Select Case e.ClickedItem.Name
            Case tbNewGroup.Name : mnuFileNew.PerformClick()
            Case tbOpenGroup.Name : mnuFileOpenGroup.PerformClick()
            Case tbSave.Name : mnuFileSaveGroup.PerformClick()
            Case tbSaveAs.Name : mnuFileSaveGroupAs.PerformClick()
            Case tbOpenLast.Name : mnuFileOpenLast.PerformClick()
            Case tbOpen.Name
                ' A registry value picks between opening a file and opening a table, and it
                ' defaults to "File" when nothing has been saved yet.
                If GetSetting("WRDBGRAPH", "General", "LastOpenType", "File") = "File" Then
                    mnuFileOpen.PerformClick()
                Else : mnuFileOpenTable.PerformClick()
                End If
            Case tbClose.Name : mnuFileClose.PerformClick()
            Case tbReplace.Name : mnuFileReplace.PerformClick()
            Case tbExtData.Name : mnuFileOpenExternal.PerformClick()
            Case tbCalib.Name : mnuFileCalibration.PerformClick()
            Case tbCopy.Name : mnuViewCopy.PerformClick()
            Case tbRefresh.Name : mnuViewRefresh.PerformClick()
            Case tbImage.Name : mnuFileImage.PerformClick()
            Case tbPrint.Name : mnuFilePrint.PerformClick()
            Case tbExcel.Name : mnuFileExcel.PerformClick()
            Case tbMovie.Name : mnuFileMovie.PerformClick()
            Case tbArchive.Name : mnuFileArchive.PerformClick()
            Case tbPageSetup.Name : mnuFilePrintSetup.PerformClick()
            Case tbPrint.Name : mnuFilePrint.PerformClick()
            Case tbZoomPrev.Name : mnuViewZoomPrev.PerformClick()
            Case tbZoomLimits.Name : mnuViewZoomLimits.PerformClick()
            Case tbZoomAll.Name : mnuViewZoomAll.PerformClick()
            Case tbSeries.Name : mnuToolsManage.PerformClick()
            Case tbOptions.Name : mnuToolsOptions.PerformClick()
            Case tbGridlines.Name : mnuViewGridlines.PerformClick()
            Case tbLegend.Name : mnuViewLegend.PerformClick()
            Case tbTable.Name : mnuViewData.PerformClick()
            Case tbStats.Name : mnuViewStats.PerformClick()
            Case tbGIS.Name : mnuToolsGIS.PerformClick()
            Case tbDateTime.Name : mnuGraphDateTime.PerformClick()
            Case tbIntervals.Name : mnuGraphIntervals.PerformClick()

            Case tbWhatsThis.Name : mnuHelpWhatsThis.PerformClick()
            Case tbHelp.Name : mnuHelpContents.PerformClick()

        End Select

    End Sub

    'Pause the animation when clicked.
    Private Sub trkAnim_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trkAnim.MouseDown
        ' Stopping the timer as soon as the thumb is grabbed keeps timer ticks from moving the
        ' slider while the user drags it.
        AnimTimer.Enabled = False
    End Sub

    'Slider changed.
    Private Sub trkAnim_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkAnim.ValueChanged

        Dim NodeNum As Integer
        Dim DecNum As Integer

        Try
            With ActiveGraphTab()
                'Change the node num for the selected series.
                If .GraphType = enumGraphType.TimeSeries Then
                    ' Maps the slider fraction onto node numbers. With Minimum 0, Maximum 100,
                    ' Value 25 and MaxNode 40, this gives 0.25 * 40 = 10. The Double result is
                    ' rounded when it is stored in the Integer.
                    NodeNum = trkAnim.Value * 1 / (trkAnim.Maximum - trkAnim.Minimum) * .AnimationInfo.MaxNode
                    .SetSeriesNode(NodeNum)
                    ' The tooltip shows the station of the first visible series only, and the loop
                    ' stops there.
                    For Each S As clsSeries In .Series
                        If S.Visible = True Then
                            ToolTip.SetToolTip(trkAnim, S.StationID)
                            Exit For
                        End If
                    Next
                    .AnimationInfo.NodeNum = NodeNum
                    'Change the animation time for the selected series.
                Else
                    With .AnimationInfo
                        ' Counts whole time steps from MinDate so the chosen time snaps to the
                        ' step grid. With range 0..100, Value 50, a 1440-minute span and TimeStep
                        ' 60, this gives round(0.5 * 1440 / 60) = 12 steps.
                        DecNum = Math.Round(trkAnim.Value / (trkAnim.Maximum - trkAnim.Minimum) _
                                            * (.MaxDate.Subtract(.MinDate).TotalMinutes) / .TimeStep)
                        ' Continuing that example, DateTime becomes MinDate plus 720 minutes.
                        .DateTime = .MinDate.AddMinutes(DecNum * .TimeStep)
                        ActiveGraphTab().SetSeriesDateTime(.DateTime, enumTimeWindow.None)
                        ToolTip.SetToolTip(trkAnim, .DateTime.ToString(MyDateTimeFormat))
                    End With
                End If
                'Turn the tooltip back on.
                ToolTip.Active = Not AnimTimer.Enabled
                ActiveGraphTab().SetGraphTitle()
                ActiveGraphTab.Zed.Refresh()
            End With
        Catch ex As Exception
            'Stop the animation timer.
            AnimTimer.Stop()
            ' The timer is stopped before the error is reported, so the animation does not carry
            ' on after a failure.
            ErrorMsg("", ex)
        End Try

    End Sub

    'Sender clicked on a tab menu.
    Private Sub mnuTabGraph_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabGraphAdd.Click, mnuTabGraphRemoveAllButThis.Click, mnuTabGraphRename.Click, mnuTabGraphCopy.Click, mnuTabGraphApplyAll.Click, mnuTabAdd.Click, mnuTabCopy.Click, mnuTabRemove.Click, mnuTabRemoveAllButThis.Click, mnuTabRename.Click, mnuTabApplyAll.Click, mnuTabRemoveAll.Click, mnuTabGraphRemoveAll.Click, mnuTabGraphRemove.Click

        ' One handler serves both the tab-strip menu and the graph menu, so every branch accepts
        ' either item of each pair.
        Try
            With TabGraph

                'Add a graph tab.
                If sender Is mnuTabGraphAdd Or sender Is mnuTabAdd Then
                    ' If no new tab is made, the selection moves to index TabCount - 2, the last
                    ' graph tab. Throughout this file, the final tab page is never treated as a
                    ' graph.
                    If PromptNewTab() = False Then TabGraph.SelectedIndex = TabGraph.TabCount - 2
                    'Copy the current graph tab.
                ElseIf sender Is mnuTabGraphCopy Or sender Is mnuTabCopy Then
                    ' The copy goes directly to the right of the current tab.
                    Dim Ind As Integer = .SelectedIndex + 1
                    .TabPages.Insert(Ind, "Copy of " & .SelectedTab.Text)
                    With .TabPages(Ind)
                        ' The clone gets its own control. That control is docked, added to the new
                        ' page, has its axes recalculated by AxisChange and is then repainted.
                        Dim NewGraph As clsGraphTab = clsGraphTab.Clone(ActiveGraphTab(TabGraph.SelectedIndex))
                        NewGraph.Zed.Dock = DockStyle.Fill
                        .Tag = NewGraph
                        .Controls.Add(NewGraph.Zed)
                        NewGraph.Zed.AxisChange()
                        NewGraph.Zed.Refresh()
                        .ImageIndex = 0
                    End With
                    .SelectedIndex = Ind
                    ActiveGraphTab.Name = .SelectedTab.Text
                    _IsModified = True
                    'Remove the current graph tab.
                ElseIf sender Is mnuTabGraphRemove Or sender Is mnuTabRemove Then
                    ' In expert mode the removal happens without asking. Otherwise it goes ahead
                    ' only when the warning returns OK.
                    If Not (ExpertMode = False AndAlso WarningMsg("Are you sure you want to permanently remove " & _
                                                             "the graph tab named " & .SelectedTab.Text & "?") <> Windows.Forms.DialogResult.OK) Then
                        .TabPages.Remove(.SelectedTab)
                        _IsModified = True
                    End If
                    'Remove all graph tabs except the current one.
                ElseIf sender Is mnuTabGraphRemoveAllButThis Or sender Is mnuTabRemoveAllButThis Then
                    If Not (ExpertMode = False AndAlso WarningMsg("Are you sure you want to permanently remove " & _
                                                             "all graph tabs except the current one named " & _
                                                             .SelectedTab.Text & "?") <> Windows.Forms.DialogResult.OK) Then
                        Dim current As Integer = .SelectedIndex
                        ' Removing from the highest index downward keeps the indices still to be
                        ' visited from shifting. Starting at TabCount - 2 keeps the final page.
                        For I As Integer = .TabCount - 2 To 0 Step -1
                            If I <> current Then .TabPages.RemoveAt(I)
                        Next
                        ' Only the kept tab and the final page remain, so the kept tab is now at
                        ' index 0.
                        .SelectedIndex = 0
                        _IsModified = True
                    End If
                    'Remove all graph tabs.
                ElseIf sender Is mnuTabGraphRemoveAll Or sender Is mnuTabRemoveAll Then
                    If Not (ExpertMode = False AndAlso WarningMsg("Are you sure you want to permanently remove all graph tabs?") <> Windows.Forms.DialogResult.OK) Then
                        Dim current As Integer = .SelectedIndex
                        For I As Integer = .TabCount - 2 To 0 Step -1
                            .TabPages.RemoveAt(I)
                        Next
                        ' A blank page is inserted and filled by AddGraphTab, so at least one
                        ' graph tab always exists after a remove-all.
                        .TabPages.Insert(0, "")
                        AddGraphTab(.TabPages(0))
                        .SelectedIndex = 0
                        _IsModified = True
                    End If
                    'Renames the current selected tab.
                ElseIf sender Is mnuTabGraphRename Or sender Is mnuTabRename Then
                    Dim Value As String = InputBox("Enter the new name for this tab:", "Rename Tab", .TabPages(.SelectedIndex).Text)
                    ' InputBox returns an empty string on Cancel, so both Cancel and blank input
                    ' leave the name unchanged.
                    If Value <> "" Then
                        .TabPages(.SelectedIndex).Text = Value
                        ActiveGraphTab.Name = Value
                        _IsModified = True
                    End If
                    'Set apply all menus to all graph tabs.
                ElseIf sender Is mnuTabGraphApplyAll Or sender Is mnuTabApplyAll Then
                    ' Both menu items are kept in the same checked state as the form-wide
                    ' ApplyToAllTabs flag.
                    ApplyToAllTabs = sender.Checked
                    mnuTabGraphApplyAll.Checked = ApplyToAllTabs
                    mnuTabApplyAll.Checked = ApplyToAllTabs
                End If

                ' Every branch ends by updating menu states and refreshing any open table or
                ' statistics window to match the new tab set. Focus then returns to the tab
                ' control.
                EnableMenus()
                EnableGraphMenus()

                If TableForm Is Nothing = False Then TableForm.Refresh()
                If StatsForm Is Nothing = False Then StatsForm.Refresh()

                .Select()

            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    'Move the current graph to a new location.
    Private Sub mnuTabGraphMove_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuTabGraphMove.DropDownItemClicked, mnuTabMove.DropDownItemClicked

        Try
            With TabGraph
                ' A move works by inserting a new page at the target, moving the graph control and
                ' the Tag onto it, and then removing the old page by reference.
                Dim Ind As Integer = .SelectedIndex
                Dim Page As TabPage = .SelectedTab
                'Select the appropriate tab.
                Select Case If(sender Is mnuTabGraphMove, mnuTabGraphMove.DropDownItems.IndexOf(e.ClickedItem), _
                               mnuTabMove.DropDownItems.IndexOf(e.ClickedItem))
                    Case 0
                        If Ind > 0 Then
                            .TabPages.Insert(0, Page.Text)
                            With .TabPages(0)
                                .ImageIndex = 0
                                ' Adding the control to the new page takes it off the old page, so
                                ' the graph survives when the old page is removed.
                                .Controls.Add(Page.Controls(0))
                                .Tag = Page.Tag
                            End With
                            .TabPages.Remove(Page)
                            .SelectedIndex = 0
                        End If
                    Case 1
                        If Ind > 0 Then
                            .TabPages.Insert(Ind - 1, Page.Text)
                            With .TabPages(Ind - 1)
                                .ImageIndex = 0
                                .Controls.Add(Page.Controls(0))
                                .Tag = Page.Tag
                            End With
                            .TabPages.Remove(Page)
                            .SelectedIndex = Ind - 1
                        End If
                    Case 2
                        ' The current tab can move right only if it is not the last graph tab,
                        ' because index Count - 2 is the highest graph tab.
                        If Ind < .TabPages.Count - 2 Then
                            ' The index is Ind + 2 because the old page still sits at Ind. With
                            ' A,B,C plus the final page and Ind 1, inserting at 3 gives
                            ' A,B,C,B',final. Removing B then leaves B' at index 2.
                            .TabPages.Insert(Ind + 2, Page.Text)
                            With .TabPages(Ind + 2)
                                .ImageIndex = 0
                                .Controls.Add(Page.Controls(0))
                                .Tag = Page.Tag
                            End With
                            .TabPages.Remove(Page)
                            .SelectedIndex = Ind + 1
                        End If
                    Case 3
                        If Ind < .TabPages.Count - 2 Then
                            ' Inserting just before the final page raises Count by one, so index
                            ' Count - 2 on the next line is the newly inserted page.
                            .TabPages.Insert(.TabPages.Count - 1, Page.Text)
                            With .TabPages(.TabPages.Count - 2)
                                .ImageIndex = 0
                                .Controls.Add(Page.Controls(0))
                                .Tag = Page.Tag
                            End With
                            .TabPages.Remove(Page)
                            .SelectedIndex = .TabPages.Count - 2
                        End If
                End Select
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    'User clicked on a help button.
    Private Sub mnuHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuHelpContents.Click, mnuHelpWhatsThis.Click, mnuHelpAbout.Click, mnuHelpWeb.Click, mnuHelpEMail.Click, mnuHelpUpdates.Click

        Try
            ' Actions are chosen by the item's position in the Help drop-down, so adding or
            ' reordering items shifts every case. Positions with no case fall through to the
            ' not-implemented warning.
            Select Case mnuHelp.DropDownItems.IndexOf(sender)
                Case 0 : ShowHelp()
                Case 1 : WhatsThisMode(Me)
                Case 3 : System.Diagnostics.Process.Start("http://www.product.example")
                Case 4 : System.Diagnostics.Process.Start("mailto:support@vendor.example")
                Case 6 : If UpdatesInstalled(True) Then Me.Close() 'True: a setup was fetched; the program shuts down so that it runs
                ' The About dialog is modal to this window and is disposed as soon as it closes.
                Case 7 : Dim Frm As New frmAbout : Frm.ShowDialog(Me) : Frm.Dispose() : Frm = Nothing
                Case Else : WarningMsg("This is not yet implemented.")
            End Select

        Catch ex As Exception
            ' Failures in any help action, such as being unable to start a browser or mail
            ' program, are reported instead of being allowed to escape the handler.
            ErrorMsg("", ex)
        End Try

    End Sub

End Class
