' Event handlers and helpers of the calibration form that keep, for the active branch, a
' dictionary of stations, each holding named parameters that map to measured and simulated
' parameter codes and station names. Choosing a simulated table inspects its station and parameter
' lists to decide whether it fits the EFDC or WASP layout, and switches the simulated panel to
' match. Menu commands add, delete or copy stations and parameters in ActiveBranch.dictStations.
' They then refill lstStationsAgg or lstParmsAgg and set its selection, which fires the selection
' handlers that reload the checklists and labels. Checklist edits are pushed back through
' SaveChecklists.
Partial Public Class frmCalibration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds the first open table whose name matches the combo text and loads its stations and
    ''' parameter codes into the simulated checklists. It first tries an EFDC reading (stations
    ''' parse to i,j and there is more than one distinct depth). If that fails it tries a WASP
    ''' reading (stations parse to i,j,k). The result picks which panel layout is shown.
    ''' </summary>
    Private Sub cboTableSim_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTableSim.SelectedIndexChanged
        Try
            For Each Tbl As clsTable In OpenTables
                If Tbl.TableName = cboTableSim.Text Then
                    ' Both flags are reset here so that a table chosen earlier cannot leave a
                    ' stale EFDC or WASP mode behind.
                    Calibration.tblSimulated = Tbl
                    IsEfdc = False : IsWasp = False
                    chkStationsSim.Items.Clear()
                    chkStationsSim.Items.AddRange(Tbl.GetStationList("").ToArray)
                    chkParmsSim.Items.Clear()
                    chkParmsSim.Items.AddRange(Tbl.GetPCodeList("").ToArray)

                    'Try to extract EFDC i,j,k or WASP ref..get list of unique i in one list
                    Dim lstI As New List(Of Integer)
                    Dim lstJ As New List(Of Integer)
                    Dim lstDepths As New List(Of String)
                    Dim lstParms As New List(Of String)
                    Dim i, j As Integer
                    Dim iW, jW, kW As Integer
                    Dim Depth, Parm As String
                    ' Collects the distinct i and j values over all station indices; for example,
                    ' stations parsing to (3,7), (5,7) and (3,8) give lstI {3,5} and lstJ {7,8}.
                    For s As Integer = 0 To chkStationsSim.Items.Count - 1
                        If TryGetEfdcIJ(s, i, j) Then
                            If Not lstI.Contains(i) Then lstI.Add(i)
                            If Not lstJ.Contains(j) Then lstJ.Add(j)
                        End If
                    Next
                    If lstI.Count > 0 And lstJ.Count > 0 Then
                        For p As Integer = 0 To chkParmsSim.Items.Count - 1
                            Depth = "" : Parm = ""
                            ' Parm gets added to lstParms whether or not the depth parse succeeds,
                            ' but only parameters that parse add a depth.
                            If TryGetEfdcDepth(p, Depth, Parm) Then
                                If Not lstDepths.Contains(Depth) Then lstDepths.Add(Depth)
                            End If
                            If Not lstParms.Contains(Parm) Then lstParms.Add(Parm)
                        Next
                        ' A single distinct depth is not enough for EFDC; such a table falls
                        ' through to the WASP test below.
                        If lstDepths.Count > 1 And lstParms.Count > 0 Then IsEfdc = True
                    End If
                    If Not IsEfdc Then
                        ' The EFDC lists are emptied so the WASP pass starts from scratch instead
                        ' of mixing both interpretations.
                        lstI.Clear()
                        lstJ.Clear()
                        lstDepths.Clear()
                        For s As Integer = 0 To chkStationsSim.Items.Count - 1
                            If TryGetWaspIJK(s, iW, jW, kW) Then
                                If Not lstI.Contains(iW) Then lstI.Add(iW)
                                If Not lstJ.Contains(jW) Then lstJ.Add(jW)
                                ' Layers are stored as text such as "K=3", so the later Sort
                                ' orders them as strings: "K=10" comes before "K=2".
                                If Not lstDepths.Contains("K=" & kW) Then lstDepths.Add("K=" & kW)
                            End If
                        Next
                        lstDepths.Sort()
                        If lstI.Count > 0 And lstJ.Count > 0 And lstDepths.Count > 0 Then
                            For p As Integer = 0 To chkParmsSim.Items.Count - 1
                                ' For WASP every parameter code is kept as-is, with no depth
                                ' parsing.
                                Parm = chkParmsSim.Items(p)
                                If Not lstParms.Contains(Parm) Then lstParms.Add(Parm)
                            Next
                            lstParms.Sort()
                            If lstParms.Count > 0 Then IsWasp = True
                        End If
                    End If

                    ' The same EFDC-named controls serve both EFDC and WASP; the min and max
                    ' combos get identical item lists.
                    If IsEfdc Or IsWasp Then
                        'Convert unique i list to strings; sort; add to both min and max cbo lists
                        lstI.Sort()
                        cboEFDCMinI.Items.Clear()
                        cboEFDCMaxI.Items.Clear()
                        For Each iInt As Integer In lstI
                            cboEFDCMinI.Items.Add(iInt)
                            cboEFDCMaxI.Items.Add(iInt)
                        Next
                        'Same for j
                        lstJ.Sort()
                        cboEFDCMinJ.Items.Clear()
                        cboEFDCMaxJ.Items.Clear()
                        For Each jInt As Integer In lstJ
                            cboEFDCMinJ.Items.Add(jInt)
                            cboEFDCMaxJ.Items.Add(jInt)
                        Next
                        'Load depth list
                        chkEFDCDepth.Items.Clear()
                        chkEFDCDepth.Items.AddRange(lstDepths.ToArray)
                        'Load param list
                        chkEFDCParms.Items.Clear()
                        chkEFDCParms.Items.AddRange(lstParms.ToArray)
                        cboEFDCWeightingParm.Items.Clear()
                        cboEFDCWeightingParm.Items.AddRange(lstParms.ToArray)
                        'Update the checklists component on the form
                        UpdateChecklists()
                        'Set the weighting parameter based on the class variable
                        cboEFDCWeightingParm.Text = Calibration.WeightingParameter

                        'Change forms if WASP or IsEfdc
                        tblSimGeneral.Visible = False
                        tabSim.Visible = True
                        ' Collapses row 1 and gives row 2 the full height, so the tabbed area
                        ' takes the space of the general panel; the Else branch does the reverse.
                        tblSim.RowStyles(1).Height = 0
                        tblSim.RowStyles(2).Height = 100
                    Else
                        tblSimGeneral.Visible = True
                        tabSim.Visible = False
                        tblSim.RowStyles(1).Height = 100
                        tblSim.RowStyles(2).Height = 0
                    End If

                    Dim dtMnSim, dtMxSim As DateTime
                    ' The date pickers are changed only when the table reports a date range.
                    If Tbl.GetDateRange(dtMnSim, dtMxSim) Then
                        dtMinDate.Value = dtMnSim
                        dtMaxDate.Value = dtMxSim
                    End If
                    Exit For
                End If
            Next
            ' Runs even when no table matched the combo text.
            UpdateLabels()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared handler for the four station and parameter checklists. sender is late-bound, so
    ''' SelectedIndex and SelectedItems are resolved at run time.
    ''' </summary>
    Private Sub chk_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkParmsMeas.SelectedIndexChanged, chkStationsSim.SelectedIndexChanged, chkStationsMeas.SelectedIndexChanged, chkParmsSim.SelectedIndexChanged
        ' The SelectedItems.Clear at the end of this handler can raise the event again with index
        ' -1; this check returns early in that case.
        If sender.SelectedIndex = -1 Then Exit Sub
        ' While an aggregate parameter is selected, the measured parameter list behaves as
        ' single-choice: all checks are cleared and only the clicked item is rechecked.
        If sender Is chkParmsMeas AndAlso lstParmsAgg.SelectedIndex <> -1 Then
            'Clear checks and rechecked the chosen selection (necessary for simulated parameters)
            ClearCheckboxes(chkParmsMeas)
            chkParmsMeas.SetItemChecked(chkParmsMeas.SelectedIndex, True)
        End If
        SaveChecklists()

        'General: when parameters or stations are checked,they should be added to the appropriate 
        'list for the active parameter or station.
        If sender Is chkParmsMeas Or sender Is chkParmsSim Then
            'Use selected parameter in case parm and station placemarks have diverged
            Dim ParmName As String = lstParmsAgg.Text
            ' The clicked item's text becomes the code added below. ParmName comes from the
            ' aggregate list instead, so the match uses the selected parameter even if the station
            ' list has moved on.
            Dim Parm As String = CType(sender, CheckedListBox).Text
            Dim lstParms As List(Of String) = Nothing
            For Each Sta As clsStation In ActiveBranch.dictStations.Values
                If Sta.dictParameters.ContainsKey(ParmName) Then
                    Dim p As clsParameter = Sta.dictParameters(ParmName)
                    If sender Is chkParmsMeas Then lstParms = p.lstParametersMeas Else lstParms = p.lstParametersSim
                    ' A code is seeded only into an empty list; stations that already have codes
                    ' for this parameter keep them unchanged.
                    If lstParms.Count = 0 Then lstParms.Add(Parm)
                    p = Nothing
                End If
            Next
        End If

        'Add the selected stations for a parameter that are checked in the list
        If sender Is chkStationsSim Then
            ' Copies the selected parameter's simulated-station list to every other parameter of
            ' the active station whose list is still empty. For example, if DO has [S1,S2], TEMP
            ' with [] gets [S1,S2] and PH with [S3] is left alone.
            For Each Parm As clsParameter In ActiveStation.dictParameters.Values
                If Parm.Name <> lstParmsAgg.Text AndAlso Parm.lstStationsSim.Count = 0 Then
                    Dim lstSta As List(Of String) = ActiveStation.dictParameters(lstParmsAgg.Text).lstStationsSim
                    Parm.lstStationsSim.Clear()
                    For s As Integer = 0 To lstSta.Count - 1
                        Parm.lstStationsSim.Add(lstSta(s))
                    Next
                End If
            Next
        End If

        'reset list box selections
        sender.SelectedItems.Clear()
    End Sub

    Private Sub lnkBuildMeas_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBuildMeas.LinkClicked
        BuildStations()
    End Sub

    ''' <summary>
    ''' Builds the station tree from the checked measured stations and parameters. A station or
    ''' parameter is created only when missing, and names are added to the lists only when absent,
    ''' so running it twice adds nothing new.
    ''' </summary>
    Private Sub BuildStations()
        'Somehow figured what stations and parameters are selected; that list of parameters is associated with a list of stations
        Try
            If cboBranch.SelectedIndex = -1 Then Exit Sub

            For Each Item In chkStationsMeas.CheckedItems
                Dim strName As String = Item
                ' The checklist text may carry a " - " suffix; only the first piece after
                ' splitting is used as the station key.
                strName = StringSplit(strName, " - ", False)(0)
                With ActiveBranch.dictStations
                    Dim sta As clsStation
                    If .ContainsKey(strName) Then
                        sta = .Item(strName)
                    Else
                        sta = New clsStation(strName)
                        ' New stations start with length 0 until the user types a length into
                        ' txtLength.
                        sta.Length = 0
                        .Add(strName, sta)
                    End If

                    For Each ParmName As String In chkParmsMeas.CheckedItems
                        With sta.dictParameters
                            Dim p As clsParameter
                            If .ContainsKey(ParmName) Then
                                p = .Item(ParmName)
                            Else
                                p = New clsParameter(ParmName)
                                .Add(ParmName, p)
                            End If
                            With p.lstStationsMeas
                                If Not .Contains(strName) Then .Add(strName)
                            End With
                            With p.lstParametersMeas
                                If Not .Contains(ParmName) Then .Add(ParmName)
                            End With
                        End With
                    Next
                End With
            Next

            ' Reloads the station list so that newly created stations show up.
            FillStationList()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub lstParmsAgg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstParmsAgg.SelectedIndexChanged
        Try
            UpdateChecklists()
            mnuDeleteParm.Enabled = (lstParmsAgg.SelectedIndex <> -1)
            mnuDeleteParmAll.Enabled = (lstParmsAgg.SelectedIndex <> -1)
            tblSimGeneral.Enabled = (lstParmsAgg.SelectedIndex <> -1)
            tblSimEFDC.Enabled = (lstParmsAgg.SelectedIndex <> -1)
            ' Double.MinValue and Double.MaxValue mark an unset depth bound, which is shown as an
            ' empty box.
            If Not ActiveParameter() Is Nothing AndAlso ActiveParameter.MinDepth <> Double.MinValue Then
                txtMinDepth.Text = ActiveParameter.MinDepth
            Else
                txtMinDepth.Text = ""
            End If
            If Not ActiveParameter() Is Nothing AndAlso ActiveParameter.MaxDepth <> Double.MaxValue Then
                txtMaxDepth.Text = ActiveParameter.MaxDepth
            Else
                txtMaxDepth.Text = ""
            End If
            UpdateLabels()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the parameter list for the newly selected station while trying to keep the same
    ''' parameter selected, so users can step through stations on one parameter.
    ''' </summary>
    Private Sub lstStationsAgg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstStationsAgg.SelectedIndexChanged
        Try
            If cboBranch.SelectedIndex = -1 Then Exit Sub

            'Prune parameter list first, then fill
            Dim ParmName As String = lstParmsAgg.Text
            lstParmsAgg.Items.Clear()
            For b As Integer = 1 To 4
                ' Choose is 1-based, so b = 1..4 clears each of the four checklists once.
                ClearCheckboxes(Choose(b, chkStationsMeas, chkParmsMeas, chkStationsSim, chkParmsSim))
            Next
            'Fill the checklists w current sta
            txtLength.Enabled = lstStationsAgg.SelectedIndex <> -1
            mnuDeleteSta.Enabled = lstStationsAgg.SelectedIndex <> -1
            mnuDeleteStaAll.Enabled = lstStationsAgg.SelectedIndex <> -1
            ' With no station selected, the menus are disabled and the lists are left empty.
            If lstStationsAgg.SelectedIndex = -1 Then Exit Sub
            Dim Sta As clsStation = ActiveStation()
            txtLength.Text = Sta.Length
            For Each Nm As String In Sta.dictParameters.Keys
                lstParmsAgg.Items.Add(Nm)
            Next
            ' Setting Text or SelectedIndex here fires lstParmsAgg_SelectedIndexChanged, which
            ' refills the checklists for the new selection.
            If lstParmsAgg.Items.Contains(ParmName) Then
                lstParmsAgg.Text = ParmName
            Else
                lstParmsAgg.SelectedIndex = IIf(lstParmsAgg.Items.Count = 0, -1, 0)
            End If
            Sta = Nothing
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the station context menu to its commands; "new from checked" reuses BuildStations.
    ''' </summary>
    Private Sub mnuStaList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuStaList.ItemClicked
        If e.ClickedItem Is mnuNewSta Then
            NewStation()
        ElseIf e.ClickedItem Is mnuNewStaChecked Then
            BuildStations()
        ElseIf e.ClickedItem Is mnuDeleteSta Then
            DeleteStation(False)
        ElseIf e.ClickedItem Is mnuDeleteStaAll Then
            DeleteStation(True)
        End If
    End Sub

    Private Sub mnuParmList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuParmList.ItemClicked
        If e.ClickedItem Is mnuNewParm Then
            NewParm(False)
        ElseIf e.ClickedItem Is mnuNewParmAll Then
            NewParm(True)
        ElseIf e.ClickedItem Is mnuDeleteParm Then
            DeleteParm(False)
        ElseIf e.ClickedItem Is mnuDeleteParmAll Then
            DeleteParm(True)
        ElseIf e.ClickedItem Is mnuAssignParm Then
            AssignParm()
        End If
    End Sub

    ''' <summary>
    ''' Names are upper-cased and have ";" replaced by ":". The duplicate check runs on the
    ''' converted name, so "st1" clashes with an existing "ST1". An empty entry from the input box
    ''' does nothing.
    ''' </summary>
    Private Sub NewStation()
        If cboBranch.SelectedIndex = -1 Then Exit Sub

        Dim bstrSta As String = InputBox("Enter name of new stations:")
        If bstrSta <> "" Then
            bstrSta = bstrSta.ToUpper
            bstrSta = bstrSta.Replace(";", ":")
            If ActiveBranch.dictStations.ContainsKey(bstrSta) Then
                WarningMsg("Station name already exists; please specify unique name.")
                Exit Sub
            End If
            Dim sta As New clsStation(bstrSta)
            'Add processing to clone all the parms associated with current station into new sta
            If Not ActiveStation() Is Nothing Then
                ' Copies each parameter of the current station with its code mappings but empties
                ' its station lists, so the new station starts with no linked stations.
                For Each parm As clsParameter In ActiveStation.dictParameters.Values
                    sta.dictParameters.Add(parm.Name, parm.Clone)
                    sta.dictParameters(parm.Name).lstStationsMeas.Clear()
                    sta.dictParameters(parm.Name).lstStationsSim.Clear()
                Next
            End If
            'Add the sta
            ActiveBranch.dictStations.Add(bstrSta, sta)
            lstStationsAgg.Items.Clear()
            For Each Nm As String In ActiveBranch.dictStations.Keys
                lstStationsAgg.Items.Add(Nm)
            Next
            ' Selecting the new name fires lstStationsAgg_SelectedIndexChanged, which loads its
            ' parameters.
            lstStationsAgg.Text = bstrSta
        End If
    End Sub

    ''' <summary>
    ''' Deletes either the selected station or every station in the branch, then selects the first
    ''' remaining station (or none), which fires the station selection handler.
    ''' </summary>
    Private Sub DeleteStation(ByVal AllStations As Boolean)
        If cboBranch.SelectedIndex = -1 Then Exit Sub

        'Get a reference to the listbox
        With lstStationsAgg
            If AllStations Then
                ActiveBranch.dictStations.Clear()
                .Items.Clear()
                ' The parameter list is cleared directly because with no stations left there is no
                ' station to reload it from.
                lstParmsAgg.Items.Clear()
            Else
                ActiveBranch.dictStations.Remove(.Text)
                .Items.Remove(.Text)
            End If
            .SelectedIndex = IIf(.Items.Count = 0, -1, 0)
        End With
    End Sub

    ''' <summary>
    ''' Adds a parameter named by the user, either to the active station alone or to every station
    ''' in the branch, seeding its measured and simulated codes from the loaded tables.
    ''' </summary>
    Private Sub NewParm(ByVal AllStations As Boolean)
        If ActiveStation() Is Nothing Then Exit Sub

        Try
            With Calibration
                'Get parm name from user
                Dim ParmName As String = InputBox("Enter name of new parameter:")
                If ParmName <> "" Then
                    ' Same conversion as station names: upper case, no semicolons. Duplicates are
                    ' checked only against the active station.
                    ParmName = ParmName.ToUpper
                    ParmName = ParmName.Replace(";", ":")
                    Dim Parm As New clsParameter(ParmName)
                    'Existing parm?
                    If ActiveStation.dictParameters.ContainsKey(ParmName) Then
                        WarningMsg("Parameter name already exists; please specify unique name.")
                        Exit Sub
                    End If

                    'Add any observed and simulated parameters that match the parm (i.e. end with)
                    'to the appropriate list for this specific parameter object. Note:
                    'this is done regardless of the AllStations setting
                    If Not .tblMeasured Is Nothing Then
                        For Each parmMeas As String In .tblMeasured.GetPCodeList("")
                            ' Measured codes must equal the name, ignoring case: for "DO", "do"
                            ' matches but "DO_MG" does not.
                            If ParmName.ToUpper = parmMeas.ToUpper _
                            And Not Parm.lstParametersMeas.Contains(parmMeas) Then
                                Parm.lstParametersMeas.Add(parmMeas)
                            End If
                        Next
                    End If
                    If Not .tblSimulated Is Nothing Then
                        For Each parmSim As String In .tblSimulated.GetPCodeList("")
                            ' Simulated codes only need to end with the name: for "DO", both "DO"
                            ' and "SURF_DO" match.
                            If parmSim.ToUpper.EndsWith(ParmName.ToUpper) _
                            And Not Parm.lstParametersSim.Contains(parmSim) Then
                                Parm.lstParametersSim.Add(parmSim)
                            End If
                        Next
                    End If
                    If AllStations Then
                        ' In this branch Parm itself is never stored; each station gets its own
                        ' new clsParameter, and Parm's codes are merged in without duplicates.
                        For Each sta As clsStation In ActiveBranch.dictStations.Values
                            'If sta Or parm doesn't exist for current, add it; then clone metadata from current to new sta/parm combo
                            If Not sta.dictParameters.ContainsKey(ParmName) Then
                                sta.dictParameters.Add(ParmName, New clsParameter(ParmName))
                            End If
                            For Each pc As String In Parm.lstParametersMeas
                                If Not sta.dictParameters(ParmName).lstParametersMeas.Contains(pc) Then sta.dictParameters(ParmName).lstParametersMeas.Add(pc)
                            Next
                            For Each pc As String In Parm.lstParametersSim
                                If Not sta.dictParameters(ParmName).lstParametersSim.Contains(pc) Then sta.dictParameters(ParmName).lstParametersSim.Add(pc)
                            Next
                            Dim Parm0 As clsParameter = Nothing
                            ' Station lists are copied from whichever parameter is selected in
                            ' lstParmsAgg at that station, if the station has it.
                            If sta.dictParameters.TryGetValue(lstParmsAgg.Text, Parm0) Then
                                Dim Parm1 As clsParameter = Nothing
                                If sta.dictParameters.TryGetValue(ParmName, Parm1) Then
                                    For Each StaMeas As String In Parm0.lstStationsMeas
                                        If Not Parm1.lstStationsMeas.Contains(StaMeas) Then Parm1.lstStationsMeas.Add(StaMeas)
                                    Next
                                    For Each StaSim As String In Parm0.lstStationsSim
                                        If Not Parm1.lstStationsSim.Contains(StaSim) Then Parm1.lstStationsSim.Add(StaSim)
                                    Next
                                End If
                            End If
                        Next
                    Else
                        ActiveStation.dictParameters.Add(ParmName, Parm)
                        ' ActiveParameter is read before lstParmsAgg is refilled, so it still
                        ' refers to the parameter selected before this command.
                        If Not ActiveParameter() Is Nothing Then
                            Parm.lstStationsMeas.AddRange(ActiveParameter.lstStationsMeas)
                            Parm.lstStationsSim.AddRange(ActiveParameter.lstStationsSim)
                        End If
                        'For other stations that have this same param as desired for the new one, 
                        'add to params and stations.
                        For Each sta As clsStation In ActiveBranch.dictStations.Values
                            If sta.Name <> ActiveStation.Name AndAlso sta.dictParameters.ContainsKey(ParmName) Then
                                For Each StaMeas As String In sta.dictParameters(ParmName).lstParametersMeas
                                    If Not ActiveStation.dictParameters(ParmName).lstParametersMeas.Contains(StaMeas) Then ActiveStation.dictParameters(ParmName).lstParametersMeas.Add(StaMeas)
                                Next
                                For Each StaSim As String In sta.dictParameters(ParmName).lstParametersSim
                                    If Not ActiveStation.dictParameters(ParmName).lstParametersSim.Contains(StaSim) Then ActiveStation.dictParameters(ParmName).lstParametersSim.Add(StaSim)
                                Next
                            End If
                        Next
                    End If

                    lstParmsAgg.Items.Clear()
                    For Each Nm As String In ActiveStation.dictParameters.Keys
                        lstParmsAgg.Items.Add(Nm)
                    Next
                    ' Selecting the new parameter fires its selection handler, which loads the
                    ' checklists.
                    lstParmsAgg.Text = ParmName
                End If
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected parameter by name from the active station or from every station, then
    ''' selects the first remaining one (or none).
    ''' </summary>
    Private Sub DeleteParm(ByVal AllStations As Boolean)
        With lstParmsAgg
            If AllStations Then
                For Each sta As clsStation In ActiveBranch.dictStations.Values
                    If sta.dictParameters.ContainsKey(.Text) Then _
                        sta.dictParameters.Remove(.Text)
                Next
            Else
                ActiveStation.dictParameters.Remove(.Text)
            End If
            .Items.Remove(.Text)
            .SelectedIndex = IIf(.Items.Count = 0, -1, 0)
        End With
    End Sub

    ''' <summary>
    ''' Copies the active parameter's measured and simulated code lists to the same-named parameter
    ''' at every station in the branch.
    ''' </summary>
    Private Sub AssignParm()
        Dim ParmMeas As New List(Of String)
        ' The lists are copied first because the active station's own parameter is also visited in
        ' the loop. Clearing it there would otherwise empty the source before AddRange reads it.
        ParmMeas.AddRange(ActiveParameter.lstParametersMeas)
        Dim ParmSim As New List(Of String)
        ParmSim.AddRange(ActiveParameter.lstParametersSim)
        For Each sta As clsStation In ActiveBranch.dictStations.Values
            If sta.dictParameters.ContainsKey(ActiveParameter.Name) Then
                With sta.dictParameters(ActiveParameter.Name)
                    .lstParametersMeas.Clear()
                    .lstParametersMeas.AddRange(ParmMeas)
                    .lstParametersSim.Clear()
                    .lstParametersSim.AddRange(ParmSim)
                End With
            End If
        Next
    End Sub

    ''' <summary>
    ''' Check-all and uncheck-all for whichever checklist opened the shared context menu. Lists with
    ''' 0 or 1 items are left unchanged.
    ''' </summary>
    Private Sub mnuChkList_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuChkList.ItemClicked
        Dim chk As CheckedListBox = CType(CType(sender, ContextMenuStrip).SourceControl, CheckedListBox)
        With chk
            If .Items.Count > 1 Then
                ' In EFDC mode the first depth entry is skipped, so bulk checks never change it.
                For x As Integer = IIf(chk Is chkEFDCDepth And IsEfdc, 1, 0) To .Items.Count - 1
                    ' Any menu item other than mnuCheckAll unchecks.
                    .SetItemChecked(x, e.ClickedItem Is mnuCheckAll)
                Next
                SaveChecklists()
            End If
        End With
    End Sub

    Private Sub txtLength_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLength.Validated
        If ActiveStation() Is Nothing Then Exit Sub 'Mono validates every box when the form closes
        ' Val reads the leading number and ignores the rest: "12.5 km" gives 12.5, and text with
        ' no leading digits gives 0.
        ActiveStation.Length = Val(txtLength.Text)
    End Sub

End Class
