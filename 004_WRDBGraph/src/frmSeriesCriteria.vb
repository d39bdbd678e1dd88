''' <summary>
''' Dialog gathering date, depth, width and code criteria; OK or Cancel sets DialogResult before
''' closing, and Select All widens every range to its limit and clears all four code lists.
''' </summary>
Public Class frmSeriesCriteria

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        ' Uses the pickers' own MinDate and MaxDate, so the range spans everything the controls
        ' accept.
        dtStart.Value = dtStart.MinDate
        dtEnd.Value = dtEnd.MaxDate
        txtDepthMin.Text = 0
        txtDepthMax.Text = 9999
        txtWidthMin.Text = 0
        txtWidthMax.Text = 9999
        Dim i As Integer
        For i = 1 To 4
            ' Choose is 1-based, so i from 1 to 4 returns each list in turn.
            With CType(Choose(i, lstCCodes, lstLCodes, lstSCodes, lstQCodes), ListBox)
                .ClearSelected()
            End With
        Next
    End Sub

End Class
