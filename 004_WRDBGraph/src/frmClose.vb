''' <summary>
''' Lists the open tables (filled by the caller); the selected ones are read back on OK.
''' </summary>
Public Class frmClose

    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click
        For i As Integer = 0 To lstTables.Items.Count - 1
            lstTables.SetSelected(i, True)
        Next
    End Sub

    Private Sub lstTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTables.DoubleClick
        If lstTables.SelectedItems.Count > 0 Then btnOK.PerformClick()
    End Sub

End Class
