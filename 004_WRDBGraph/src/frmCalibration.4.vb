Imports HTMLstream
Imports MapWinUtility
Imports WRDB.Data
Imports WRDB.Winforms


Partial Public Class frmCalibration
    Inherits System.Windows.Forms.Form

    '  '
    '  ' - EFDC Form Control Methods ----------------------------------------------
    '  '

    Private Sub cboEfdcBranchType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboEfdcBranchType.SelectedIndexChanged

        If cboEfdcBranchType.SelectedIndex = 0 Then
            lblEfdcIndices.Text = "List of desired J values:"
        Else
            lblEfdcIndices.Text = "List of desired I values:"
        End If


    End Sub

    ''' <summary>
    ''' Reset and repopulate the station/cell name, assuming a valid range
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboEFDC_SelectedIndexCommitted(sender As System.Object, e As System.EventArgs) Handles cboEFDCMinI.SelectionChangeCommitted, cboEFDCMaxI.SelectionChangeCommitted, cboEFDCMinJ.SelectionChangeCommitted, _
        cboEFDCMaxJ.SelectionChangeCommitted

        'Reset the checkbox for the EFDC stations
        GetCheckedStations()

    End Sub

    ''' <summary>
    ''' Sets min and max text to match the value selected
    ''' </summary>
    ''' <remarks>
    ''' Requires that cboEFDCMinI and cboEFDCMinJ be filled with range of data
    ''' </remarks>
    Private Sub GetCheckedStations()

        ClearCheckboxes(chkStationsSim)

        'Ensure max >= min
        If Val(cboEFDCMinI.Text) > Val(cboEFDCMaxI.Text) Or cboEFDCMaxI.Text = "" Then
            cboEFDCMaxI.Text = cboEFDCMinI.Text
        End If
        If Val(cboEFDCMinJ.Text) > Val(cboEFDCMaxJ.Text) Or cboEFDCMaxJ.Text = "" Then
            cboEFDCMaxJ.Text = cboEFDCMinJ.Text
        End If

        'Fill the checkbox for the EFDC stations using min/max i/j limits
        If ActiveParameter() Is Nothing Then Exit Sub
        ActiveParameter.lstStationsSim.Clear()

        ' Simulated stations are rebuilt only when all four range combos have a selection. A
        ' partial range leaves every parameter's station list untouched.
        If cboEFDCMinI.SelectedIndex <> -1 AndAlso cboEFDCMaxI.SelectedIndex <> -1 AndAlso cboEFDCMinJ.SelectedIndex <> -1 AndAlso cboEFDCMaxJ.SelectedIndex <> -1 Then
            ' Every parameter of the active station gets the same cell list, not just the active
            ' parameter.
            For Each parmSim As clsParameter In ActiveStation.dictParameters.Values

                ''Initialize the simulated-parm list
                parmSim.lstStationsSim.Clear()

                ''Add EFDC stations to the simulated-parm list
                Dim i0 As Integer = CInt(cboEFDCMinI.Text)
                Dim i1 As Integer = CInt(cboEFDCMaxI.Text)
                For i As Integer = i0 To i1
                    Dim j0 As Integer = CInt(cboEFDCMinJ.Text)
                    Dim j1 As Integer = CInt(cboEFDCMaxJ.Text)
                    For j As Integer = j0 To j1
                        Dim name As String = ""
                        If IsEfdc Then
                            'EFDC
                            If TryGetEfdcStationName(i, j, name) Then
                                ' The " - " suffix is dropped so stored names match
                                ' SaveChecklist's form. Contains keeps a name from being added
                                ' twice when several cells or layers resolve to it.
                                name = StringSplit(name, " - ", False)(0)
                                If Not parmSim.lstStationsSim.Contains(name) Then
                                    parmSim.lstStationsSim.Add(name)
                                End If
                            End If
                        ElseIf IsWasp Then
                            'WASP: Must loop over kmin-kmax, too
                            For k As Integer = 0 To Me.chkEFDCDepth.CheckedItems.Count - 1
                                'Note: k is discovered here from the chkEFDCDepth checklist, but kmin/kmax were limited to these values in cboEFDC_selectionIndexChanged
                                '  by matching the items in chkEFDCDepth [using chkEDFCDepth.Items.IndexOf(cboEfdcKMin.Text)]
                                If TryGetWaspStationName(i, j, CInt(CStr(Me.chkEFDCDepth.CheckedItems(k)).Replace("K=", "")), name) Then
                                    name = StringSplit(name, " - ", False)(0)
                                    If Not parmSim.lstStationsSim.Contains(name) Then
                                        parmSim.lstStationsSim.Add(name)
                                    End If
                                End If
                            Next

                        End If
                    Next
                Next
            Next

        Else
            'Do nothing: 
            ' For EFDC, don't add any stations unless i/j-min/max are populated (to prevent the all-grid-cells default)
            ' For WASP in general, the i/j/k-min/max not related to stations - "default" does not apply; plus there is no all-grid-cells option

        End If

        'Update the Checklists
        UpdateLabels()

    End Sub

    ''' <summary>
    ''' Sets max items to be > min items (2nd item in list)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub cboEFDC_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboEFDCMinI.SelectedIndexChanged, cboEFDCMaxI.SelectedIndexChanged

        If cboEFDCMinI.SelectedIndex <> -1 And cboEFDCMaxI.SelectedIndex <> -1 Then
            'Get entered i values
            Dim iMin As Integer
            Dim iMax As Integer
            iMin = CInt(cboEFDCMinI.Text)
            iMax = CInt(cboEFDCMaxI.Text)

            'Get alternate j values
            Dim ja, jb As Integer
            Dim listJ As New List(Of Integer)
            For i As Integer = 0 To Me.chkStationsSim.Items.Count - 1
                If IIf(IsEfdc, TryGetEfdcIJ(i, ja, jb), TryGetWaspIJK(i, ja, jb, 0)) AndAlso ja >= iMin AndAlso ja <= iMax AndAlso Not listJ.Contains(jb) AndAlso Not listJ.Contains(jb) Then
                    listJ.Add(jb)
                End If
            Next
            listJ.Sort()

            'Populate j min/max options
            For iMinMax As Integer = 1 To 2
                ' Choose returns Object. Pass 1 fills the min J combo and pass 2 fills the max J
                ' combo from the same sorted list.
                Dim cboJ As ComboBox = Choose(iMinMax, cboEFDCMinJ, cboEFDCMaxJ)
                Dim strCurrentJ As String = cboJ.Text
                cboJ.Items.Clear()
                For Each j As Integer In listJ
                    cboJ.Items.Add(j)
                Next

                'Set the j min/max value to the current value, or to the first item
                If cboJ.FindStringExact(strCurrentJ) <> -1 Then
                    cboJ.Text = strCurrentJ
                Else
                    If cboJ.Items.Count = 0 Then
                        cboJ.SelectedIndex = -1
                    Else
                        cboJ.SelectedIndex = 0
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the weighting parameter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cboEFDCWeightingParm_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles cboEFDCWeightingParm.SelectionChangeCommitted
        ' sender is Object, so SelectedIndex is resolved by late binding.
        If sender.SelectedIndex = -1 Then Exit Sub

        Calibration.WeightingParameter = cboEFDCWeightingParm.Text

    End Sub

    ''' <summary>
    ''' Filters the displayed list of EFDC parameter names based on the selected depth
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' Upon selection, the list is filtered, and all EFDC parameters are unchecked
    ''' If the 'Depth-Averaged' item is checked, all other depths are unchecked
    ''' If any other other depth is checked, the 'Depth-Averaged' item is unchecked
    ''' </remarks>
    Private Sub chkEFDCDepth_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles chkEFDCDepth.SelectedIndexChanged

        Dim chk As CheckedListBox = chkEFDCDepth
        ' Clearing the selection at the end of this handler raises SelectedIndexChanged again with
        ' index -1. This guard ends that second call.
        If chk.SelectedIndex = -1 Then Exit Sub

        If IsEfdc Then
            'Check the 'Depth-Averaged' index-0 option, unchecking all others
            If chk.SelectedIndex = 0 Then
                For i As Integer = 1 To chk.Items.Count - 1
                    chk.SetItemChecked(i, False)
                Next
                ClearCheckboxes(chkEFDCParms)
            Else
                'Otherwise, depth selected, and we must uncheck the 'Depth-Average' index-0 option
                chk.SetItemChecked(0, False)
                ' When no depth remains checked, the parameter checks are cleared too, so none are
                ' saved without a depth.
                If chk.CheckedItems.Count < 1 Then ClearCheckboxes(chkEFDCParms)
            End If
        ElseIf IsWasp Then
            'WASP can use this to filter simulated stations  (EFDC cannot)
            GetCheckedStations()
            ' For WASP the depth list only filters cells. Leaving here skips SaveChecklists and
            ' the selection reset below.
            Exit Sub
        End If

        'Save the updated status of the checklists
        SaveChecklists()

        'Clear the selection (to alleviate confusion)
        chk.SelectedItems.Clear()
        chk = Nothing

    End Sub

    ''' <summary>
    ''' Filters the displayed list of EFDC depths based on the selected parameter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Selecting an item in this list unchecks all other items in the list</remarks>
    Private Sub chkEFDCParms_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles chkEFDCParms.SelectedIndexChanged

        If sender.SelectedIndex = -1 Then Exit Sub

        'Uncheck all other parmeters
        ClearCheckboxes(chkEFDCParms)
        chkEFDCParms.SetItemChecked(chkEFDCParms.SelectedIndex, True)

        'Save the updated status of the checklists
        SaveChecklists()

        'Clear the selection (to alleviate confusion)
        sender.SelectedItems.Clear()

    End Sub

    Private Sub lnkEfdcBuildParmSim_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)

        'Step 1: add active-parameter-simulated to all other stations
        Const ADD_PARM_TO_ALL_STATIONS = True
        ' The constant is True, so every parameter of every station in the branch gains the active
        ' parameter's simulated names. Names already present are kept.
        If ADD_PARM_TO_ALL_STATIONS Then

            For Each sta In ActiveBranch.dictStations.Values
                For Each parmSim In sta.dictParameters.Values

                    ''Add EFDC params to the corresponding simulated-parm list
                    Dim lst = parmSim.lstParametersSim
                    For Each p In ActiveParameter.lstParametersSim
                        If Not lst.Contains(p) Then
                            lst.Add(p)
                        End If
                    Next
                Next
            Next
        End If


    End Sub

    ''' <summary>
    ''' Step 1 gives every station of the current branch the active parameter's simulated names
    ''' (lnkEfdcBuildParmSim). Step 2 builds a branch per index in txtEfdcIndices: a longitudinal
    ''' branch "J=n" holds the cells of that J in order of I, a lateral branch "I=n" those of that I
    ''' in order of J. Each cell is a station whose Length is the distance to its centre along the
    ''' branch (DX or DY of the cells listed in the grid), with the parameters of txtEfdcParmList:
    ''' simulated names at the checked depths (depth-averaged when none is checked) and the
    ''' measured PCode of the same name.
    ''' </summary>
    Private Sub btnEfdcBuildBranches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEfdcBuildBranches.Click
        Try
            If ActiveParameter() IsNot Nothing Then lnkEfdcBuildParmSim_LinkClicked(sender, Nothing)

            Dim Lateral As Boolean = (cboEfdcBranchType.SelectedIndex = 1)
            Dim Sizes As New Dictionary(Of String, Double)
            For Each r As DataGridViewRow In dgEFDC.Rows
                If Not r.IsNewRow AndAlso IsNumeric(r.Cells(0).Value) AndAlso IsNumeric(r.Cells(1).Value) Then
                    Sizes(CInt(r.Cells(0).Value) & "," & CInt(r.Cells(1).Value)) = Val(TestNull(r.Cells(IIf(Lateral, 3, 2)).Value, 0))
                End If
            Next
            Dim Depths As New List(Of String)
            For Each Depth As String In chkEFDCDepth.CheckedItems
                Depths.Add(Depth)
            Next
            If Depths.Count = 0 Then Depths.Add(DEPTH_AVERAGED)
            Dim PCodesMeas As New List(Of String)
            If Calibration.tblMeasured IsNot Nothing Then PCodesMeas = Calibration.tblMeasured.GetPCodeList("")
            Dim Delims() As Char = {","c, " "c}
            Dim BranchName As String = ""

            For Each strIndex As String In txtEfdcIndices.Text.Split(Delims, StringSplitOptions.RemoveEmptyEntries)
                If Not IsNumeric(strIndex) Then Continue For
                Dim n As Integer = CInt(strIndex)
                'cells of the branch, keyed by their place along it
                Dim Cells As New SortedDictionary(Of Integer, Integer)
                For s As Integer = 0 To chkStationsSim.Items.Count - 1
                    Dim i, j As Integer
                    If TryGetEfdcIJ(s, i, j) AndAlso IIf(Lateral, i, j) = n Then Cells(IIf(Lateral, j, i)) = 0
                Next
                If Cells.Count = 0 Then Continue For
                BranchName = IIf(Lateral, "I=", "J=") & n
                Dim Branch As New clsBranch(BranchName)
                Dim Length As Double = 0
                For Each Along As Integer In Cells.Keys
                    Dim i As Integer = IIf(Lateral, n, Along), j As Integer = IIf(Lateral, Along, n)
                    Dim StaName As String = ""
                    TryGetEfdcStationName(i, j, StaName)
                    StaName = StringSplit(StaName, " - ", False)(0)
                    Dim Size As Double = 0
                    Sizes.TryGetValue(i & "," & j, Size)
                    Dim Sta As New clsStation(StaName)
                    Sta.Length = Length + Size / 2
                    Length += Size
                    For Each ParmName As String In txtEfdcParmList.Text.ToUpper.Split(Delims, StringSplitOptions.RemoveEmptyEntries)
                        Dim Parm As New clsParameter(ParmName)
                        Parm.lstStationsSim.Add(StaName)
                        For Each Depth As String In Depths
                            Dim SimName As String = ""
                            If TryGetEfdcParmName(Depth, ParmName, SimName) Then Parm.lstParametersSim.Add(SimName)
                        Next
                        For Each PCode As String In PCodesMeas
                            If PCode.ToUpper = ParmName Then Parm.lstParametersMeas.Add(PCode)
                        Next
                        Sta.dictParameters(ParmName) = Parm
                    Next
                    Branch.dictStations(StaName) = Sta
                Next
                Calibration.dictBranches(BranchName) = Branch
            Next

            cboBranch.Items.Clear()
            For Each strKey As String In Calibration.dictBranches.Keys
                cboBranch.Items.Add(strKey)
            Next
            If BranchName <> "" Then cboBranch.Text = BranchName
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Capitalizes the user-entered list of EFDC parameters
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' This saveguards the parse function against uppercase differences
    ''' </remarks>
    Private Sub txtEfdcParmList_Validated(sender As System.Object, e As System.EventArgs) Handles txtEfdcParmList.Validated
        ' The list is stored upper-case, so later parsing compares in one case.
        txtEfdcParmList.Text = txtEfdcParmList.Text.ToUpper
    End Sub

    ''' <summary>
    ''' Tries to convert the given item into something that is recognizable by EFDC
    ''' </summary>
    ''' <param name="index">Index of the parameter in the chkEFDCParms control</param>
    ''' <param name="depth">Resulting depth value string</param>
    ''' <param name="parm">Resulting parameter string</param>
    ''' <returns>Boolean success</returns>
    ''' <remarks></remarks>
    Private Function TryGetEfdcDepth(ByVal index As Integer, _
                                     ByRef depth As String, _
                                     ByRef parm As String) As Boolean
        ' The index refers to chkParmsSim, not chkEFDCParms.
        Return TryGetEfdcDepth(chkParmsSim.Items.Item(index).ToString, depth, parm)

    End Function
    ''' <summary>
    ''' Tries to convert the given item into something that is recognizable by EFDC
    ''' </summary>
    ''' <param name="name">The name of the item</param>
    ''' <param name="depth">Resulting depth value string</param>
    ''' <param name="parm">Resulting parameter string</param>
    ''' <returns>Boolean test result</returns>
    ''' <remarks></remarks>
    Private Function TryGetEfdcDepth(ByVal name As String, _
                                     ByRef depth As String, _
                                     ByRef parm As String) As Boolean

        ' Each branch splits a fixed prefix into a depth and a parameter, with one separator
        ' character between them. For example, "Bot DO" gives depth "Bot" and parm "DO". The
        ' Length test requires at least one character after that separator.
        If name.StartsWith("Bot") And name.Length > 4 Then
            depth = name.Substring(0, 3)
            parm = name.Substring(4)
            Return True
            '^ "Bot...."

        ElseIf name.StartsWith("K=") And name.Length > 5 Then
            ' The depth is the first four characters, so the K value must take exactly two
            ' characters. For example, "K= 3 DO" gives depth "K= 3" and parm "DO".
            depth = name.Substring(0, 4)
            parm = name.Substring(5)
            Return True
            '^ "K=...."

        ElseIf name.StartsWith("Surf ") And name.Length > 5 Then
            depth = name.Substring(0, 4)
            parm = name.Substring(5)
            Return True
            '^ "Surf ...."

        ElseIf name.StartsWith("layer K=") And name.Length > 11 Then
            ' "layer K=" is eight characters plus a two-character K value, so the depth is ten
            ' characters and the parameter starts at index 11.
            depth = name.Substring(0, 10)
            parm = name.Substring(11)
            Return True
            '^ "layer K=...."

        Else
            'Assume depth-independent
            depth = DEPTH_AVERAGED
            parm = name
            Return True
        End If

    End Function
    ''' <summary>
    ''' Tries to convert the given chkStationsSim control item into something that is recognizable by EFDC
    ''' </summary>
    ''' <param name="index">Index of the item in the chkStationsSim control</param>
    ''' <param name="i">Output i value</param>
    ''' <param name="j">Output j value</param>
    ''' <returns>Boolean test result</returns>
    ''' <remarks></remarks>
    Private Function TryGetEfdcIJ(ByVal index As Integer, _
                                          ByRef i As Integer, _
                                          ByRef j As Integer) As Boolean

        Return TryGetEfdcIJ(chkStationsSim.Items.Item(index).ToString, i, j)

    End Function
    ''' <summary>
    ''' Tries to convert the given item into something that is recognizable by EFDC
    ''' </summary>
    ''' <param name="name">The name of the item</param>
    ''' <param name="i">Output i value</param>
    ''' <param name="j">Output j value</param>
    ''' <returns>Boolean test result</returns>
    ''' <remarks></remarks>
    Private Function TryGetEfdcIJ(ByVal name As String, _
                                          ByRef i As Integer, _
                                          ByRef j As Integer) As Boolean

        If name.Contains("I=") And name.Contains("J=") And name.Length >= 11 Then

            'Get i and j values
            Dim iVal As String = name.Substring(2, 3) 'Format: I=  1 J=  1
            Dim jVal As String = name.Substring(8, 3)

            'Assign the values to i and j
            If IsNumeric(iVal) And IsNumeric(jVal) Then
                i = CInt(Val(iVal))
                j = CInt(Val(jVal))
                Return True
            End If
        End If

        Return False

    End Function
    Private Function TryGetWaspIJK(ByVal index As Integer, _
                                          ByRef i As Integer, _
                                          ByRef j As Integer, _
                                          ByRef k As Integer) As Boolean

        Return TryGetWaspIJK(chkStationsSim.Items.Item(index).ToString, i, j, k)
    End Function
    Private Function TryGetWaspIJK(ByVal name As String, _
                                          ByRef i As Integer, _
                                          ByRef j As Integer, _
                                          ByRef k As Integer) As Boolean
        'Format: WASP: Branch.penn.204 - I=44-J=15-K=1

        If name.Contains("I=") And name.Contains("J=") And name.Contains("K=") Then
            name = StringSplit(name, " - ", False)(0) 'Get name minus checksum
            Dim str() As String = name.Split("="c)
            If str.Length >= 4 Then

                Dim strI As String = str(1).Replace("J", "")
                Dim strJ As String = str(2).Replace("K", "")
                Dim strK As String = str(3)

                If IsNumeric(strI) And IsNumeric(strJ) And IsNumeric(strK) Then
                    i = CInt(Val(strI))
                    j = CInt(Val(strJ))
                    k = CInt(Val(strK))
                    Return True
                End If
            End If
        End If

        Return False

    End Function


    ''' <summary>
    ''' Gets the corresponding parameter from the datagrid, if able
    ''' </summary>
    ''' <param name="depth"></param>
    ''' <param name="parm"></param>
    ''' <returns>Index of corresponding parameter in the datagrid</returns>
    ''' <remarks></remarks>
    Private Function TryGetEfdcParmIndex(ByVal depth As String, ByVal parm As String, ByRef index As Integer) As Boolean

        'Find the name corresponding to the given depth/parameter combination
        Dim name As String = ""
        If TryGetEfdcParmName(depth, parm, name) Then

            'Get the corresponding item index
            index = chkParmsSim.Items.IndexOf(name)
            Return True

        Else
            'No matching name
            Return False

        End If

    End Function
    ''' <summary>
    ''' Tries to build parameter name from depth and parameter
    ''' </summary>
    ''' <param name="depth">The EFDC depth</param>
    ''' <param name="parm">The EFDC parameter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function TryGetEfdcParmName(ByVal depth As String, ByVal parm As String, ByRef name As String) As Boolean

        'Find the existing parameter that matches the given depth/parameter
        For i As Integer = 0 To chkParmsSim.Items.Count - 1
            Dim str As String = chkParmsSim.Items.Item(i)
            ' This is the inverse of TryGetEfdcDepth. Depth "Bot" with parm "DO" matches "Bot DO".
            ' A depth-averaged parameter is listed under its bare name, with no depth prefix.
            If str = String.Format("{0} {1}", depth, parm) Or (depth = DEPTH_AVERAGED And str = parm) Then
                name = str
                Return True
            End If
        Next

        'No matching name
        Return False

    End Function
    Private Function TryGetEfdcStationIndex(ByVal i As Integer, ByVal j As Integer, ByRef index As Integer) As Boolean
        'Find the existing ij that matches the given ij pair
        For n As Integer = 0 To chkStationsSim.Items.Count - 1
            Dim str As String = chkStationsSim.Items.Item(n)
            ' The format pads both values to width 3, so i=5 and j=12 produce "I=  5 J= 12".
            ' StartsWith lets any trailing " - ..." suffix on the item still match.
            If str.StartsWith(String.Format("I={0,3} J={1,3}", i, j)) Then
                index = n
                Return True
            End If
        Next
        'No matching name
        Return False
    End Function
    Private Function TryGetEfdcStationName(ByVal i As Integer, ByVal j As Integer, ByRef name As String) As Boolean
        Dim index As Integer
        If TryGetEfdcStationIndex(i, j, index) Then
            name = CStr(chkStationsSim.Items.Item(index))
            Return True
        Else
            Return False
        End If
    End Function

    Private Function TryGetWaspParmIndex(ByVal parm As String, ByRef index As Integer) As Boolean
        index = chkParmsSim.Items.IndexOf(parm)
        Return index <> -1
    End Function
    ''' <summary>
    ''' WASP parameter names are used unchanged, so this always succeeds.
    ''' </summary>
    Private Function TryGetWaspParmName(ByVal parm As String, ByRef name As String) As Boolean
        name = parm
        Return True
    End Function

    Private Function TryGetWaspStationIndex(ByVal i As Integer, ByVal j As Integer, ByVal k As Integer, ByRef index As Integer) As Boolean
        For n As Integer = 0 To chkStationsSim.Items.Count - 1
            Dim str As String = chkStationsSim.Items.Item(n)
            Dim i_, j_, k_ As Integer
            If TryGetWaspIJK(str, i_, j_, k_) AndAlso i_ = i AndAlso j_ = j AndAlso k_ = k Then
                index = n
                Return True
            End If
        Next

        Return False
    End Function
    Private Function TryGetWaspStationName(ByVal i As Integer, ByVal j As Integer, ByVal k As Integer, ByRef name As String) As Boolean
        Dim index As Integer
        If TryGetWaspStationIndex(i, j, k, index) Then
            name = CStr(chkStationsSim.Items.Item(index))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the active selected branch; returns nothing otherwise
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ActiveBranch() As clsBranch
        ' With no branch selected, nothing is returned. Otherwise the combo text is the key into
        ' dictBranches.
        If cboBranch.SelectedIndex = -1 Then Return Nothing
        Return Calibration.dictBranches.Item(cboBranch.Text)
    End Function

    ''' <summary>
    ''' Returns the active selected station; returns nothing otherwise
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ActiveStation() As clsStation
        If ActiveBranch() IsNot Nothing AndAlso lstStationsAgg.SelectedIndex <> -1 Then
            Return ActiveBranch.dictStations.Item(lstStationsAgg.Text)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the active selected parameter; returns nothing otherwise
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ActiveParameter() As clsParameter
        ' Each call resolves branch and station again, so it reflects the current list selections.
        If ActiveBranch() IsNot Nothing AndAlso ActiveStation() IsNot Nothing AndAlso lstParmsAgg.SelectedIndex <> -1 Then
            Return ActiveStation.dictParameters.Item(lstParmsAgg.Text)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Populates the list of stations from the selected branch
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillStationList()

        If cboBranch.SelectedIndex = -1 Then Exit Sub

        lstStationsAgg.Items.Clear()
        For Each stationName As String In ActiveBranch.dictStations.Keys
            lstStationsAgg.Items.Add(stationName)
        Next
        ' The first station is selected when any exist, and none when the branch has no stations.
        lstStationsAgg.SelectedIndex = IIf(lstStationsAgg.Items.Count = 0, -1, 0)

    End Sub

    ''' <summary>
    ''' Saves the active checklists to the current parameter
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveChecklists()

        If ActiveParameter() Is Nothing Then Exit Sub

        ' With evaluates ActiveParameter once, so every list below is saved to the same object.
        With ActiveParameter()

            '' 1. Save station and parameter lists
            SaveChecklist(chkStationsMeas, .lstStationsMeas)
            SaveChecklist(chkParmsMeas, .lstParametersMeas)
            ' For EFDC and WASP the simulated stations are not saved here. GetCheckedStations
            ' writes them from the cell range instead.
            If IsEfdc Then
                'Save simulated parameters
                .lstParametersSim.Clear()
                For Each itemDepth As String In chkEFDCDepth.CheckedItems
                    For Each itemParm As String In chkEFDCParms.CheckedItems
                        Dim itemName As String = ""
                        If TryGetEfdcParmName(itemDepth, itemParm, itemName) Then
                            .lstParametersSim.Add(itemName)
                        End If
                    Next
                Next
            ElseIf IsWasp Then
                'Save simulated parameters
                .lstParametersSim.Clear()
                For Each itemParm As String In chkEFDCParms.CheckedItems  'For WASP, chkEFDCParms is really the parameter list, not limited to EFDC
                    .lstParametersSim.Add(itemParm)
                Next
            Else
                'Save sim lists
                SaveChecklist(chkStationsSim, .lstStationsSim)
                SaveChecklist(chkParmsSim, .lstParametersSim)
            End If
        End With

        UpdateLabels()

    End Sub

    ''' <summary>
    ''' Saves the individual checklist to the given list
    ''' </summary>
    ''' <param name="chk"></param>
    ''' <param name="lst"></param>
    ''' <remarks>
    ''' Note: Attempts to remove the 'checksum' appeneded to stations from EFDC files;
    ''' The StringSplit function should gracefully ignore any item without the associated
    ''' checksum in the original string
    ''' </remarks>
    Private Sub SaveChecklist(ByVal chk As CheckedListBox, ByRef lst As List(Of String))


        With lst
            .Clear()
            For Each item As String In chk.CheckedItems
                ' Only station lists carry the " - " suffix, so parameter names are stored
                ' unchanged.
                If chk Is chkStationsMeas Or chk Is chkStationsSim Then
                    .Add(StringSplit(item, " - ", False)(0))
                Else
                    .Add(item)
                End If
            Next
        End With

    End Sub


    ''' <summary>
    ''' Updates the checklists to match the currently selected parameters lists
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateChecklists()

        For iPanel As Integer = 1 To 2

            Dim chk As CheckedListBox = Choose(iPanel, chkStationsMeas, chkParmsMeas)

            If ActiveParameter() Is Nothing Then

                ClearCheckboxes(chk)

            Else
                With ActiveParameter()

                    Dim lst As List(Of String) = Choose(iPanel, .lstStationsMeas, .lstParametersMeas)
                    For i As Integer = 0 To chk.Items.Count - 1
                        Dim item As String = chk.Items(i)

                        'Note: Only the measured stations should include a 'checksum' (EFDC-specific item)
                        '  Thus, only remove the checksum in chkStation lists
                        If iPanel = 1 Then
                            item = StringSplit(item, " - ", False)(0)
                        End If

                        'Check the appropriate checklist item
                        chk.SetItemChecked(i, lst.Contains(item))
                    Next

                End With

            End If

            ' The selection is cleared so that only the check marks show the saved state.
            chk.ClearSelected()
        Next

        'Saveguard if active calibration is EFDC
        If IsEfdc Then
            UpdateEfdcChecklists()
            Exit Sub
        ElseIf IsWasp Then
            UpdateWaspChecklists()
            Exit Sub
        End If

        For iPanel As Integer = 1 To 2

            Dim chk As CheckedListBox = Choose(iPanel, chkStationsSim, chkParmsSim)

            If ActiveParameter() Is Nothing Then
                ClearCheckboxes(chk)
            Else
                With ActiveParameter()

                    Dim lst As List(Of String) = Choose(iPanel, .lstStationsSim, .lstParametersSim)
                    For i As Integer = 0 To chk.Items.Count - 1
                        Dim item As String = chk.Items(i)
                        If iPanel = 1 Then
                            item = StringSplit(item, " - ", False)(0)
                        End If

                        'Check the appropriate checklist item
                        chk.SetItemChecked(i, lst.Contains(item))
                    Next

                End With
            End If

            chk.ClearSelected()
        Next

    End Sub

    ''' <summary>
    ''' Updates the station/parameter checkboxes
    ''' </summary>
    ''' <remarks>For EFDC, since the station list simulated cells is populated by alternate values in the checklist, 
    ''' do not use simple set-matching to set the checklist when that happens</remarks>
    Private Sub UpdateEfdcChecklists()

        'Get the currently selected parameter; if no parameter, clear lists
        If ActiveParameter() Is Nothing Then
            cboEFDCMinI.SelectedIndex = -1
            cboEFDCMaxI.SelectedIndex = -1
            cboEFDCMinJ.SelectedIndex = -1
            cboEFDCMaxJ.SelectedIndex = -1

            ClearCheckboxes(chkEFDCDepth)
            ClearCheckboxes(chkEFDCParms)

        Else

            With ActiveParameter()

                '' 1. Station List: Update EFDC station min/max text to match the sim list
                Dim minI As Integer = Integer.MaxValue
                Dim maxI As Integer = Integer.MinValue
                Dim minJ As Integer = Integer.MaxValue
                Dim maxJ As Integer = Integer.MinValue
                For Each stationSim As String In .lstStationsSim
                    Dim i As Integer = 0 : Dim j As Integer = 0
                    If TryGetEfdcIJ(stationSim, i, j) Then
                        minI = Math.Min(minI, i)
                        maxI = Math.Max(maxI, i)
                        minJ = Math.Min(minJ, j)
                        maxJ = Math.Max(maxJ, j)
                    End If
                Next
                ' When no saved station parses as a cell, all range combos are emptied.
                If minI = Integer.MaxValue Then
                    cboEFDCMinI.SelectedIndex = -1
                    cboEFDCMaxI.SelectedIndex = -1
                    cboEFDCMinJ.SelectedIndex = -1
                    cboEFDCMaxJ.SelectedIndex = -1
                Else
                    cboEFDCMinI.Text = CStr(minI)
                    cboEFDCMaxI.Text = CStr(maxI)
                    cboEFDCMinJ.Text = CStr(minJ)
                    cboEFDCMaxJ.Text = CStr(maxJ)
                End If

                ' The checks are cleared first, so only depths and parameters found in the saved
                ' list end up checked.
                ClearCheckboxes(chkEFDCDepth)
                ClearCheckboxes(chkEFDCParms)

                '' 2.  Parameter list
                '' a. Update EFDC depth list to match the sim list
                '' b. Update EFDC parameter list to match the sim list
                For Each parmSim As String In .lstParametersSim
                    Dim depth As String = "" : Dim parm As String = ""
                    If TryGetEfdcDepth(parmSim, depth, parm) Then
                        With chkEFDCDepth
                            For i As Integer = 0 To .Items.Count - 1
                                If .Items.Item(i) = depth Then
                                    .SetItemChecked(i, True)
                                End If
                            Next
                        End With

                        With chkEFDCParms
                            For i As Integer = 0 To .Items.Count - 1
                                If .Items.Item(i) = parm Then
                                    .SetItemChecked(i, True)
                                End If
                            Next
                        End With
                    End If
                Next

            End With

        End If

    End Sub

End Class
