' Edits one calibration object through a dialog. On load, the two table lists are filled from the
' open tables, branch names come from the calibration's branch dictionary, and the four checked
' lists and the four-column EFDC grid are set up. Picking a measured table loads its stations,
' parameters, dates and depths into the form. Picking a branch restores the weighting parameter
' and the saved dates. On OK, the chosen dates are copied back and the required choices are
' checked before the dialog returns OK. The window position is restored on load and saved on close
' under the same key.
Imports System.Collections.Generic
Imports WRDB.Data
Imports WRDB.Excel
Imports WRDB.Controls

Partial Public Class frmCalibration
    Inherits System.Windows.Forms.Form

#Region " Members "
    ''' <summary>
    ''' Every handler reads and writes through this object, so the constructor must get a non-null
    ''' calibration before the form is shown.
    ''' </summary>
    Friend Property Calibration() As clsCalibration
    Friend IsEfdc As Boolean = False
    Friend IsWasp As Boolean = False
#End Region

#Region " Constructor "
    Public Sub New(ByVal Calib As clsCalibration)
        InitializeComponent()
        Calibration = Calib
    End Sub
#End Region

#Region " Form Events "
    Private Sub frmCalibration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Any failure while loading is reported through ErrorMsg, so the form still opens.
        Try
            GetWindowPos("WRDBGRAPH", Me)

            With Calibration
                ' Determine for tables set active branch
                cboTableMeas.Items.Clear()
                cboTableSim.Items.Clear()
                For Each tbl In OpenTables
                    ' Calibration-type tables are left out of both lists, so both combos hold the
                    ' same names in the same order.
                    If tbl.TableType <> clsTable.enumTableType.Calibration Then
                        cboTableMeas.Items.Add(tbl.TableName)
                        cboTableSim.Items.Add(tbl.TableName)
                    End If
                Next
                ' If the name matches an item, setting Text selects it, which runs
                ' cboTableMeas_SelectedIndexChanged and fills the measured lists.
                If Not .tblMeasured Is Nothing Then cboTableMeas.Text = .tblMeasured.TableName
                If Not .tblSimulated Is Nothing Then cboTableSim.Text = .tblSimulated.TableName

                ' Add branches
                For Each strKey In .dictBranches.Keys
                    cboBranch.Items.Add(strKey)
                Next
                ' Choosing index 0 raises cboBranch_SelectedIndexChanged for the first branch, and
                ' -1 is used when the dictionary is empty.
                cboBranch.SelectedIndex = IIf(cboBranch.Items.Count = 0, -1, 0)

                For i = 1 To 4
                    ' Choose is 1-based, so i = 1..4 maps in order to measured stations, measured
                    ' parameters, simulated stations and simulated parameters.
                    Dim chk As CheckedListBox = Choose(i, chkStationsMeas, chkParmsMeas, chkStationsSim, chkParmsSim)
                    chk.CheckOnClick = True
                    chk.SelectionMode = SelectionMode.One
                    chk.ClearSelected()
                Next

                ' Initialize Grid
                dgvEFDC = New DGVEditor(dgEFDC)
                ' The loop below assumes this creates four columns. Four weights of 25 in Fill
                ' mode give each column a quarter of the grid width.
                Call dgvEFDC.SetHeadings("I~J~DX~DY")
                Dim col As DataGridViewColumn
                For i As Integer = 0 To 3
                    col = dgEFDC.Columns(i)
                    col.FillWeight = 25
                    col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    col = Nothing
                Next

                ' EFDC Branch Mapping
                cboEfdcBranchType.Items.AddRange({"Longitudinal", "Lateral"})
                cboEfdcBranchType.SelectedIndex = 0

            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub frmCalibration_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        With Calibration
            ' The dates are stored before validation, so they are kept even when the warning
            ' leaves the dialog open.
            .MinDate = dtMinDate.Value
            .MaxDate = dtMaxDate.Value
        End With

        ' The dialog closes with OK only when there is at least one branch, at least one aggregate
        ' station, at least one aggregate parameter, and both tables are chosen.
        If cboBranch.Items.Count = 0 Or lstStationsAgg.Items.Count = 0 Or _
           lstParmsAgg.Items.Count = 0 Or cboTableMeas.SelectedIndex = -1 Or _
           cboTableSim.SelectedIndex = -1 Then

            WarningMsg( _
                "You must specify one or more or the following:\n\n" & _
                "\t\b Branch\n\t\b Aggregate Station\n\t\b Aggregate Parameter\n\t\b Measured Data Table\n\t\b Simulated Data Table")
        Else
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnNewBranch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNewBranch.Click

        With Calibration
            Dim strBranch As String = InputBox("Enter name of new branch:")
            If strBranch <> "" Then
                ' The uniqueness check runs on the replaced name, so entering "A;B" is rejected
                ' when "A:B" already exists.
                strBranch = strBranch.Replace(";", ":")
                If .dictBranches.ContainsKey(strBranch) Then WarningMsg("Branch name already exists; please specify unique name.") : Exit Sub

                ' Add branch to dictionary of branches
                .dictBranches.Add(strBranch, New clsBranch(strBranch))

                ' The combo is rebuilt from the dictionary keys so its order follows the
                ' dictionary. Setting Text then selects the new branch.
                cboBranch.Items.Clear()
                For Each strKey In .dictBranches.Keys
                    cboBranch.Items.Add(strKey)
                Next
                cboBranch.Text = strBranch
            End If
        End With
    End Sub

    Private Sub btnDeleteBranch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteBranch.Click
        If cboBranch.SelectedIndex = -1 Then Exit Sub
        With cboBranch
            ' The selected text is the dictionary key, so the combo and the dictionary stay in
            ' step. The first remaining branch, if any, is then selected.
            Calibration.dictBranches.Remove(.Text)
            .Items.Remove(.Text)
            .SelectedIndex = IIf(.Items.Count = 0, -1, 0)
        End With
    End Sub

    Private Sub cboBranch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBranch.SelectedIndexChanged

        FillStationList()

        With Calibration
            ' Set Active Parameters Tab
            cboEFDCWeightingParm.Text = .WeightingParameter
            ' A stored date equal to today counts as unset, so the picker keeps its current value,
            ' such as the range from the measured table.
            If .MinDate <> Now.Date Then dtMinDate.Value = .MinDate
            If .MaxDate <> Now.Date Then dtMaxDate.Value = .MaxDate
        End With

    End Sub

    Private Sub cboTableMeas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTableMeas.SelectedIndexChanged

        For Each tbl As clsTable In OpenTables
            If tbl.TableName = cboTableMeas.Text Then

                ' Associate measured table with calibration object
                Calibration.tblMeasured = tbl

                ' Populate lists with table stations & parameters
                chkStationsMeas.Items.Clear()
                chkStationsMeas.Items.AddRange(tbl.GetStationList("").ToArray)
                chkParmsMeas.Items.Clear()
                chkParmsMeas.Items.AddRange(tbl.GetPCodeList("").ToArray)

                ' Determine date range
                Dim Max As DateTime, Min As DateTime
                ' The pickers change only when the table reports a date range.
                If tbl.GetDateRange(Min, Max) Then
                    dtMinDate.Value = Min
                    dtMaxDate.Value = Max
                End If

                ' Determine depth range
                Dim dblMinDepth As Double, dblMaxDepth As Double
                ' Bounds equal to Double.MinValue or Double.MaxValue are treated as having no
                ' depth data, which disables the depth group.
                If tbl.GetDepthRange(dblMinDepth, dblMaxDepth) AndAlso dblMinDepth <> Double.MinValue AndAlso dblMaxDepth <> Double.MaxValue Then
                    txtMinDepth.Text = dblMinDepth
                    txtMaxDepth.Text = dblMaxDepth
                    If ActiveParameter() IsNot Nothing Then
                        ActiveParameter.MinDepth = dblMinDepth
                        ActiveParameter.MaxDepth = dblMaxDepth
                    End If
                    grpDepth.Enabled = True
                Else
                    grpDepth.Enabled = False
                End If

                ' Only the first table whose name matches is used.
                Exit For
            End If
        Next

        ' Update labels
        UpdateLabels()
    End Sub

#End Region

End Class
