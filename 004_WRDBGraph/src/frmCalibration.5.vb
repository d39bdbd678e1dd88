Partial Public Class frmCalibration

    ''' <summary>
    ''' Shows, above each station and parameter list, how many of its items are checked for the
    ''' active aggregate parameter, e.g. "Stations (2 of 14)".
    ''' </summary>
    Private Sub UpdateLabels()
        For Each Pair In {Tuple.Create(lblStaMeas, chkStationsMeas), Tuple.Create(lblParmMeas, chkParmsMeas),
                          Tuple.Create(lblStaSim, chkStationsSim), Tuple.Create(lblParmSim, chkParmsSim)}
            Dim BaseText As String = StringSplit(Pair.Item1.Text, " (")(0)
            Pair.Item1.Text = String.Format("{0} ({1} of {2})", BaseText, Pair.Item2.CheckedItems.Count, Pair.Item2.Items.Count)
        Next
    End Sub

    ''' <summary>
    ''' WASP simulations: the segment range combos show the I and J range of the saved simulated
    ''' stations (names "... - I=44-J=15-K=1"), and the parameter list (chkEFDCParms) checks the
    ''' saved simulated parameters.
    ''' </summary>
    Private Sub UpdateWaspChecklists()
        ClearCheckboxes(chkEFDCParms)
        Dim minI As Integer = Integer.MaxValue, maxI As Integer = Integer.MinValue
        Dim minJ As Integer = Integer.MaxValue, maxJ As Integer = Integer.MinValue
        If ActiveParameter() IsNot Nothing Then
            With ActiveParameter()
                For Each stationSim As String In .lstStationsSim
                    Dim i, j, k As Integer
                    If TryGetWaspIJK(stationSim, i, j, k) Then
                        minI = Math.Min(minI, i) : maxI = Math.Max(maxI, i)
                        minJ = Math.Min(minJ, j) : maxJ = Math.Max(maxJ, j)
                    End If
                Next
                For i As Integer = 0 To chkEFDCParms.Items.Count - 1
                    chkEFDCParms.SetItemChecked(i, .lstParametersSim.Contains(CStr(chkEFDCParms.Items(i))))
                Next
            End With
        End If
        If minI = Integer.MaxValue Then
            cboEFDCMinI.SelectedIndex = -1 : cboEFDCMaxI.SelectedIndex = -1
            cboEFDCMinJ.SelectedIndex = -1 : cboEFDCMaxJ.SelectedIndex = -1
        Else
            cboEFDCMinI.Text = CStr(minI) : cboEFDCMaxI.Text = CStr(maxI)
            cboEFDCMinJ.Text = CStr(minJ) : cboEFDCMaxJ.Text = CStr(maxJ)
        End If
    End Sub

End Class
