Partial Public Class frmCalibration
    Inherits System.Windows.Forms.Form

    ''' <summary>The split button's own action is its menu's first item (the arrow opens the menu).</summary>
    Private Sub btnStationsAgg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStationsAgg.Click
        NewStation()
    End Sub

    Private Sub btnParmsAgg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnParmsAgg.Click
        NewParm(False)
    End Sub

    Private Sub dtMinDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtMinDate.Validated
        ' Validated fires after the control loses focus with valid input, so the calibration takes
        ' the date only then.
        Calibration.MinDate = dtMinDate.Value
    End Sub

    Private Sub dtMaxDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtMaxDate.Validated
        Calibration.MaxDate = dtMaxDate.Value
    End Sub

    ''' <summary>An empty box means no depth limit (shown so by lstParmsAgg_SelectedIndexChanged).</summary>
    Private Sub txtMinDepth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinDepth.Validated
        If ActiveParameter() Is Nothing Then Exit Sub
        ' An empty box stores Double.MinValue as the lower depth limit; Val reads the leading
        ' number, so text with none gives 0.
        ActiveParameter.MinDepth = IIf(txtMinDepth.Text.Trim = "", Double.MinValue, Val(txtMinDepth.Text))
    End Sub

    Private Sub txtMaxDepth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxDepth.Validated
        If ActiveParameter() Is Nothing Then Exit Sub
        ' An empty box stores Double.MaxValue, the unbounded upper limit that SaveSettings
        ' round-trips.
        ActiveParameter.MaxDepth = IIf(txtMaxDepth.Text.Trim = "", Double.MaxValue, Val(txtMaxDepth.Text))
    End Sub

End Class
