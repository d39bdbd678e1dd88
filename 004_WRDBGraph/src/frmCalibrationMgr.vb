''' <summary>
''' Lets the user list, create, edit and delete calibration datasets, which are kept as
''' calibration-type tables in OpenTables, and change each dataset's reporting settings. The name
''' combo box drives the form: selecting a name loads that calibration's fields into the controls,
''' and each settings control writes its value straight back to the calibration found through
''' CalibrationTable by the selected name. Full edits go through frmCalibration working on a clone,
''' and the stored calibration is replaced only when that dialog returns OK. Time aggregation and
''' percentiles are stored as the combo box index, so the option order set at load defines the
''' stored values.
''' </summary>
Public Class frmCalibrationMgr

    ''' <summary>
    ''' Items are added before any selection is made, so that selecting the first calibration at the
    ''' end fires SelectedIndexChanged and fills every control from it.
    ''' </summary>
    Private Sub frmCalibrationManage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Fill calibration analysis manager table name combo box
        For Each t As clsTable In OpenTables
            If t.TableType = clsTable.enumTableType.Calibration Then
                cboCalibrationName.Items.Add(t.TableName)
            End If
        Next

        'Time aggregation options
        cboTimeAgg.Items.AddRange(New String() {"None", "1 Hour", "1 Day", "1 Week", "1 Month"})
        ' Both settings handlers exit on -1, so an empty selection here never writes anything to a
        ' calibration.
        cboTimeAgg.SelectedIndex = -1

        'Preferred percentile options
        cboPercentiles.Items.AddRange(New String() {"5% and 95%", "10% and 90%", "20% and 80%"})
        cboPercentiles.SelectedIndex = -1

        'Select first cal if there are any
        cboCalibrationName.SelectedIndex = IIf(cboCalibrationName.Items.Count = 0, -1, 0)

    End Sub

    Private Sub cboCalibrationName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboCalibrationName.SelectedIndexChanged
        ' True only while a calibration is selected; this one flag enables or disables every
        ' control that reads or writes the selected calibration.
        Dim blnList As Boolean = (cboCalibrationName.SelectedIndex <> -1)

        btnEdit.Enabled = blnList
        btnDelete.Enabled = blnList

        cboTimeAgg.Enabled = blnList
        cboPercentiles.Enabled = blnList

        If blnList Then

            'load table
            Dim c As clsCalibration = CalibrationTable(cboCalibrationName.Text).Calibration

            If Not c.tblMeasured Is Nothing Then
                txtTblMeasured.Text = c.tblMeasured.ToString
            End If
            If Not c.tblSimulated Is Nothing Then
                txtTblSimulated.Text = c.tblSimulated.ToString
            End If
            txtNumBranches.Text = c.dictBranches.Values.Count
            ' Assigning the index fires cboTimeAgg_SelectedIndexChanged, which writes the same
            ' value back, e.g. a stored 2 selects "1 Day" and stores 2 again.
            cboTimeAgg.SelectedIndex = c.TimeAggregation
            cboPercentiles.SelectedIndex = c.PreferredPercentiles

            'Series labeling
            chkAutoPrefix.Checked = c.AutoSeriesPrefix
            txtPrefix.Text = c.SeriesPrefix
            txtSuffixMeas.Text = c.LegendSuffixMeasured
            txtSuffixSim.Text = c.LegendSuffixSimulated

            'Clear calibration resolved from OpenTables
            c = Nothing

            grpSeries.Enabled = True

        Else

            'Clear calibration controls
            txtTblMeasured.Text = ""
            txtTblSimulated.Text = ""
            txtNumBranches.Text = ""
            ' The settings handlers return early on -1, so clearing the boxes here leaves the
            ' stored calibration values unchanged.
            cboTimeAgg.SelectedIndex = -1
            cboPercentiles.SelectedIndex = -1
            grpSeries.Enabled = False

        End If

    End Sub

    Private Sub cboTimeAgg_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTimeAgg.SelectedIndexChanged

        Dim c As clsCalibration

        If cboTimeAgg.SelectedIndex = -1 Then
            Exit Sub
        End If

        'resolve calibration
        c = CalibrationTable(cboCalibrationName.Text).Calibration
        ' The stored value is the option's position, e.g. "1 Week" is index 3 and is saved as 3.
        c.TimeAggregation = cboTimeAgg.SelectedIndex

        'Clear local resolved copy of calibration
        c = Nothing

    End Sub

    Private Sub cboPercentiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPercentiles.SelectedIndexChanged

        Dim c As clsCalibration

        If cboPercentiles.SelectedIndex = -1 Then
            Exit Sub
        End If

        'resolve calibration
        c = CalibrationTable(cboCalibrationName.Text).Calibration
        ' Same scheme: "10% and 90%" is index 1 and is saved as 1.
        c.PreferredPercentiles = cboPercentiles.SelectedIndex

        'Clear local resolved copy of calibration
        c = Nothing

    End Sub

    ''' <summary>
    ''' The dialog edits a clone, so Cancel leaves the stored calibration exactly as it was.
    ''' </summary>
    Private Sub btnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEdit.Click

        'Load clone of calibration into edit form
        Dim f As frmCalibration = New frmCalibration(CalibrationTable(cboCalibrationName.Text).Calibration.Clone())
        With f
            .Text &= " - " & cboCalibrationName.Text
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                'save calibration
                CalibrationTable(cboCalibrationName.Text).Calibration = f.Calibration
                ' Clearing the selection first makes the Text assignment below select the item
                ' again and fire the change event, so the controls reload from the saved
                ' calibration.
                cboCalibrationName.SelectedIndex = -1
                cboCalibrationName.Text = f.Calibration.Name
            End If
            .Dispose()
        End With
        f = Nothing

    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click

        'Initialize entry with a default name and a number indicating which one
        Dim strName As String
        ' Counts existing calibration tables to suggest the next default name, e.g. two existing
        ' ones give "Calibration 3".
        Dim intCounter As Int32 = 0
        For Each t As clsTable In OpenTables
            If t.TableType = clsTable.enumTableType.Calibration Then
                intCounter += 1
            End If
        Next
        strName = InputBox("Enter the name that will be used to identify the new calibration dataset:", _
                           "New Calibration Dataset", _
                           "Calibration " & intCounter + 1)
        ' InputBox returns an empty string when cancelled, so both Cancel and a blank name abort
        ' here.
        If strName = "" Then Exit Sub

        'See if entry is unique
        If cboCalibrationName.Items.Contains(strName) Then
            WarningMsg("The connection name you entered ({0}) already exists; please enter a new name.", strName)
            Exit Sub
        End If

        'Open edit form
        Dim f As frmCalibration = New frmCalibration(New clsCalibration(strName))
        With f
            .Text &= " - " & strName
            If .ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                'Clear fields
                txtTblMeasured.Text = ""
                txtTblSimulated.Text = ""
                txtNumBranches.Text = ""

                'Save calibration
                Dim c As clsTable = New clsTable
                ' The new calibration only becomes visible to this form and to CalibrationTable
                ' lookups once its table is added to OpenTables.
                c.CreateCalibrationTable(f.Calibration)
                OpenTables.Add(c)
                cboCalibrationName.Items.Add(strName)
                ' Setting Text to the new item selects it, which loads its settings through
                ' SelectedIndexChanged.
                cboCalibrationName.Text = strName
            End If
            .Dispose()
        End With
        f = Nothing

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        If cboCalibrationName.SelectedIndex <> -1 AndAlso _
            WarningMsg("Are you sure you want to delete all settings for this calibration?") = Windows.Forms.DialogResult.OK Then
            ' The table is found by the selected text, so it must be removed from OpenTables
            ' before the item leaves the list and the text changes.
            OpenTables.Remove(CalibrationTable(cboCalibrationName.Text))
            cboCalibrationName.Items.Remove(cboCalibrationName.Text)
            ' With items left, the reselect below loads the first one; with none left, the index
            ' stays -1 and the controls remain cleared.
            cboCalibrationName.SelectedIndex = -1
            'Clear fields
            txtTblMeasured.Text = ""
            txtTblSimulated.Text = ""
            txtNumBranches.Text = ""
            cboTimeAgg.SelectedIndex = -1
            'Select the first analysis if there are any remaining
            cboCalibrationName.SelectedIndex = IIf(cboCalibrationName.Items.Count = 0, -1, 0)
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

#Region "Series Labeling"

    Private Sub chkAutoPrefix_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoPrefix.CheckedChanged
        ' Written straight through to the calibration; the manual prefix box is disabled while the
        ' prefix is automatic.
        CalibrationTable(cboCalibrationName.Text).Calibration.AutoSeriesPrefix = chkAutoPrefix.Checked
        txtPrefix.Enabled = Not chkAutoPrefix.Checked
    End Sub

    ''' <summary>
    ''' Validated runs when focus leaves the box, so the prefix is saved once per edit rather than
    ''' on each keystroke.
    ''' </summary>
    Private Sub txtPrefix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrefix.Validated
        If cboCalibrationName.SelectedIndex = -1 Then Exit Sub 'Mono validates every box when the form closes
        CalibrationTable(cboCalibrationName.Text).Calibration.SeriesPrefix = txtPrefix.Text
    End Sub

    Private Sub txtSuffixMeas_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuffixMeas.Validated
        If cboCalibrationName.SelectedIndex = -1 Then Exit Sub 'Mono validates every box when the form closes
        CalibrationTable(cboCalibrationName.Text).Calibration.LegendSuffixMeasured = txtSuffixMeas.Text
    End Sub

    Private Sub txtSuffixSim_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSuffixSim.Validated
        If cboCalibrationName.SelectedIndex = -1 Then Exit Sub 'Mono validates every box when the form closes
        CalibrationTable(cboCalibrationName.Text).Calibration.LegendSuffixSimulated = txtSuffixSim.Text
    End Sub

#End Region

    ''' <summary>
    ''' Opens the report modally with the current selection as its default calibration, then
    ''' disposes it.
    ''' </summary>
    Private Sub btnStats_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStats.Click

        Dim f As frmCalibrationRpt = New frmCalibrationRpt

        'Set selected dropdown calibration
        f.DefaultCalibration = cboCalibrationName.Text

        'Open form
        f.ShowDialog(Me)
        f.Dispose()
        f = Nothing

    End Sub

End Class
