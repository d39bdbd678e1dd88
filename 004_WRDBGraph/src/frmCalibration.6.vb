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
        Calibration.MinDate = dtMinDate.Value
    End Sub

    Private Sub dtMaxDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtMaxDate.Validated
        Calibration.MaxDate = dtMaxDate.Value
    End Sub

    ''' <summary>An empty box means no depth limit (shown so by lstParmsAgg_SelectedIndexChanged).</summary>
    Private Sub txtMinDepth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMinDepth.Validated
        If ActiveParameter() Is Nothing Then Exit Sub
        ActiveParameter.MinDepth = IIf(txtMinDepth.Text.Trim = "", Double.MinValue, Val(txtMinDepth.Text))
    End Sub

    Private Sub txtMaxDepth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMaxDepth.Validated
        If ActiveParameter() Is Nothing Then Exit Sub
        ActiveParameter.MaxDepth = IIf(txtMaxDepth.Text.Trim = "", Double.MaxValue, Val(txtMaxDepth.Text))
    End Sub

    ''' <summary>
    ''' Builds one branch per listed EFDC index: for longitudinal branches the indices are J values and
    ''' the branch holds every simulated cell with that J (lateral: I values, every cell with that I).
    ''' Each cell becomes a station with the listed parameters, simulated by that cell and by the
    ''' simulated parameters of the same name.
    ''' </summary>
    Private Sub btnEfdcBuildBranches_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEfdcBuildBranches.Click
        Try
            Dim Longitudinal As Boolean = (cboEfdcBranchType.SelectedIndex <> 1)
            Dim Separators() As Char = {","c, " "c, ";"c}
            Dim ParmList() As String = txtEfdcParmList.Text.ToUpper.Split(Separators, StringSplitOptions.RemoveEmptyEntries)
            Dim LastBranch As String = ""
            For Each strIndex As String In txtEfdcIndices.Text.Split(Separators, StringSplitOptions.RemoveEmptyEntries)
                If Not IsNumeric(strIndex) Then Continue For
                Dim Index As Integer = CInt(Val(strIndex))
                Dim BranchName As String = String.Format("{0}={1}", IIf(Longitudinal, "J", "I"), Index)
                If Calibration.dictBranches.ContainsKey(BranchName) Then Continue For
                Dim Branch As New clsBranch(BranchName)
                For n As Integer = 0 To chkStationsSim.Items.Count - 1
                    Dim i, j As Integer
                    If Not TryGetEfdcIJ(n, i, j) OrElse CInt(IIf(Longitudinal, j, i)) <> Index Then Continue For
                    Dim StaName As String = chkStationsSim.Items(n).ToString
                    If Branch.dictStations.ContainsKey(StaName) Then Continue For
                    Dim Sta As New clsStation(StaName)
                    For Each ParmName As String In ParmList
                        If Sta.dictParameters.ContainsKey(ParmName) Then Continue For
                        Dim Parm As New clsParameter(ParmName)
                        Parm.lstStationsSim.Add(StaName)
                        For Each SimParm As String In chkParmsSim.Items
                            If SimParm.ToUpper = ParmName OrElse SimParm.ToUpper.EndsWith(" " & ParmName) Then Parm.lstParametersSim.Add(SimParm)
                        Next
                        Sta.dictParameters.Add(ParmName, Parm)
                    Next
                    Branch.dictStations.Add(StaName, Sta)
                Next
                Calibration.dictBranches.Add(BranchName, Branch)
                LastBranch = BranchName
            Next
            If LastBranch = "" Then Exit Sub
            cboBranch.Items.Clear()
            For Each strKey As String In Calibration.dictBranches.Keys
                cboBranch.Items.Add(strKey)
            Next
            cboBranch.Text = LastBranch
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

End Class
