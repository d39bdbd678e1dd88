' Handles the series form's menu, tool strip and grid events. It builds calculated series from the
' current grid row, reorders series, refreshes the Table column dropdown and passes tool and file
' commands on to the main graph form. Most handlers use dgSeries' current row as an index into
' ActiveGraphTab's Series list, so grid rows and series must stay in the same order. After
' changing the series list, handlers clear the grid, rebuild it with AddSeriesToGrid and then
' restore a current cell. mnuCalc_Click picks a Compute routine by the clicked menu item; that
' routine fills a new curve, which the graph tab then adds.
Imports System.IO
Imports ZedGraph
Imports WRDB.Project
Imports WRDB.Controls

Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form

#Region "Form menu and tool strip events"

    ''' <summary>Add series based on computations on existing one</summary>
    Private Sub mnuCalc_Click(sender As System.Object, e As System.EventArgs) _
            Handles mnuCalcScatterExponential.Click, mnuCalcScatterPower.Click, mnuCalcScatterLinear.Click, _
            mnuCalcSubtract.Click, mnuCalcSine.Click, mnuCalcProbNormal.Click, _
            mnuCalcProbLogPearson.Click, mnuCalcProbLogNormal.Click, mnuCalcPCodeLimit.Click, _
            mnuCalcMovingAvg.Click, mnuCalcDailyAvg.Click, mnuCalcConst.Click, mnuCalcAdd.Click, mnuCalcAdjust.Click

        ' The whole body sits in one Try, so a failed cast, a bad index or a Compute error is
        ' reported through ErrorMsg instead of escaping the click event.
        Try
            Dim gt As clsGraphTab = ActiveGraphTab()
            ' The current grid row maps directly to the Series list index, because the grid is
            ' rebuilt from that list in the same order further below.
            Dim s As clsSeries = gt.Series.Item(dgSeries.CurrentCellAddress.Y)
            ' A calculated series cannot be a source, so derived curves are never built from other
            ' derived curves.
            If s.IsCalc Then
                WarningMsg("You cannot create new calculated series from other calculated series.")
                Exit Sub
            End If

            'create a new series based on current series and add it to the graph
            Dim zeds As New LineItem(s.Label, New PointPairList, Color.Fuchsia, SymbolType.None, 1)
            Dim desc As String = ""
            ' The new curve copies visibility and axis assignment from its source, so it plots
            ' against the same X, Y and Y2 axes.
            zeds.IsVisible = s.ZedCurve.IsVisible
            zeds.IsX2Axis = s.ZedCurve.IsX2Axis
            zeds.IsY2Axis = s.ZedCurve.IsY2Axis
            zeds.YAxisIndex = s.ZedCurve.YAxisIndex

            If sender Is mnuCalcAdd Or sender Is mnuCalcSubtract Then
                Dim s2 As clsSeries = Nothing
                ' The first selected cell on a row other than the current one supplies a default
                ' second series.
                For i As Integer = 0 To dgSeries.SelectedCells.Count - 1
                    If Not dgSeries.SelectedCells(i).RowIndex = dgSeries.CurrentCellAddress.Y Then
                        s2 = gt.Series(dgSeries.SelectedCells(i).RowIndex)
                        Exit For
                    End If
                Next
                Dim frm As New frmSelect2Series
                frm.Text = String.Format("{0} Selected Series", IIf(sender Is mnuCalcAdd, "Add", "Subtract"))
                ' The "plus" or "minus" argument fills the {1} placeholder, and each vbCr in the
                ' result is then replaced with vbCrLf.
                frm.lblInfo.Text = StringFormat("A new series will be computed, comprised of two series you select above. " & _
                "If no data point is found in the second series at the same time/place as a point in the first, " & _
                "a value will be linearly interpolated in the second for comparison." & _
                "\n\nFor example, if you are comparing two BMD series or two WRDB table series, you can select " & _
                "the series in any order, and the computed differences will be equal to the values in the first series " & _
                "{1} coincident (or interpolated) values in the second series." & _
                "\n\nIf you are comparing a BMD series and WRDB table series, select the WRDB table series first " & _
                "and then the BMD series in order to have the differences computed in a logical manner.", _
                    IIf(sender Is mnuCalcAdd, "sum of", "difference between"), IIf(sender Is mnuCalcAdd, "plus", "minus")).Replace(vbCr, vbCrLf)
                ' Both list boxes get one entry per grid row, read from column 16, so a list index
                ' equals a row index and therefore a Series index.
                For Each tabRow As DataGridViewRow In dgSeries.Rows
                    Dim label As String = tabRow.Cells(16).Value
                    frm.lstSeries1.Items.Add(label)
                    frm.lstSeries2.Items.Add(label)
                Next
                ' On OK, the two chosen indices replace s and s2, and the label becomes, for
                ' example, "A + B". Cancel disposes the dialog and exits without adding a series.
                If frm.ShowDialog(Me) = DialogResult.OK Then
                    s = ActiveGraphTab().Series(frm.lstSeries1.SelectedIndex)
                    s2 = ActiveGraphTab().Series(frm.lstSeries2.SelectedIndex)
                    ComputeAdd_Subtract(sender Is mnuCalcAdd, s.ZedCurve, s2.ZedCurve, zeds, desc)
                    zeds.Label.Text = s.Label & IIf(sender Is mnuCalcAdd, " + ", " - ") & s2.Label
                    frm.Dispose()
                Else
                    frm.Dispose()
                    Exit Sub
                End If
                frm = Nothing
            ElseIf sender Is mnuCalcAdjust Then
                'prompt for operator and value
                Dim adjuster As String = ""
                ' Re-prompts until the entry is valid or empty, and passes the last entry back as
                ' the default. For example, "*1.5" passes, with '*' as the operator and "1.5"
                ' numeric; "5" fails the length test and "+x" fails IsNumeric.
                Do
                    adjuster = InputBox(String.Format("Enter arithmetic operator (one of +, -, *, or /) and then constant value to compute new calculated series to be associated with {0}:", s.Label), _
                        "Adjust by Constant Value", adjuster)
                    adjuster = adjuster.Trim
                    ' InputBox returns an empty string on Cancel, so Cancel and a blank entry both
                    ' abort.
                    If adjuster.Trim = "" Then
                        'user either cancelled or gave empty string -- ignore operation
                        Exit Sub
                    End If
                    If adjuster.Length >= 2 AndAlso "+-*/".Contains(adjuster.Substring(0, 1)) AndAlso IsNumeric(adjuster.Substring(1)) Then
                        'good enough -- quit looping and proceed
                        Exit Do
                    End If
                    WarningMsg("You must enter the arithmetic operator as the first character, and then the constant value to apply.")
                Loop
                ComputeAdjust(adjuster, s.ZedCurve, zeds, desc)
                ' Appends to the label copied from the source, giving, for example, "Flow -
                ' Adjusted *1.5".
                zeds.Label.Text &= " - Adjusted " & adjuster
            ElseIf sender Is mnuCalcConst Then
                Dim constant As String = InputBox(String.Format("Enter constant value for new calculated series to be associated with {0}:", s.Label), "Calculate Constant Value")
                ' Non-numeric or cancelled input aborts; Val then reads the number used both for
                ' the curve and for the label.
                If Not IsNumeric(constant) Then Exit Sub
                ComputeConstant(Val(constant), s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Constant=" & Val(constant)
            ElseIf sender Is mnuCalcPCodeLimit Then
                ' MinValue and MaxValue act as "no limit" markers; the test after the single-limit
                ' branch treats both unchanged as "no criteria set".
                Dim minReg As Double = Double.MinValue
                Dim maxReg As Double = Double.MaxValue
                ' WRDB4 and WRDB5 tables take their limits from a criteria object for the series'
                ' station, PCode and dates, and it is disposed once the curve is filled.
                If s.Table.TableType = clsTable.enumTableType.WRDB4 Or s.Table.TableType = clsTable.enumTableType.WRDB5 Then
                    'compute for all regs
                    Dim criteria As New clsCriteria(s.Table.WRDBProject, s.Table.TableName)
                    ComputeLimits(criteria, s.StationID, s.PCode, s.DateTime, s.ZedCurve, zeds, desc)
                    criteria.Dispose()
                Else
                    'compute for single limit
                    If s.Table.PCodeSupport.ContainsKey(s.PCode) Then
                        minReg = s.Table.PCodeSupport(s.PCode).MinCriteria
                        maxReg = s.Table.PCodeSupport(s.PCode).MaxCriteria
                        ComputeLimits(minReg, maxReg, s.ZedCurve, zeds, desc)
                    End If
                    If minReg = Double.MinValue And maxReg = Double.MaxValue Then
                        WarningMsg("No criteria limits have been set for PCode " & s.PCode)
                        Exit Sub
                    End If
                End If
                ' Replaces the copied label entirely instead of appending to it.
                zeds.Label.Text = s.PCode & " - Criteria Limits"
            ElseIf sender Is mnuCalcDailyAvg Then
                ' In ExpertMode the confirmation is skipped; otherwise Cancel aborts.
                If Not ExpertMode AndAlso WarningMsg("This will compute average daily values based on data found within each day and assign them to noon." & _
                "\n\nAre you sure you want to continue?") = DialogResult.Cancel Then Exit Sub
                ComputeDailyAvg(s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Daily Avg"
            ElseIf sender Is mnuCalcMovingAvg Then
                ' The default is 7 periods. Input that isn't numeric, or is below 2, aborts
                ' without adding a series.
                Dim periods As String = InputBox(String.Format("Enter the number of periods in the moving average to be associated with {0}:", s.Label), "Moving Average Curve Fit", 7)
                If Not IsNumeric(periods) Then Exit Sub
                If Val(periods) < 2 Then ErrorMsg("You must enter an integer number of periods greater than 1.", Nothing) : Exit Sub
                ComputeMovingAvg(Val(periods), s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Moving Avg=" & Val(periods)
            ElseIf sender Is mnuCalcSine Then
                ' The period is in days and defaults to 365.
                Dim period As String = InputBox(String.Format("Enter the sine curve period in days (e.g., 365 computes an annual cycle) to be associated with {0}:", s.Label), "Sine Curve Fit", 365)
                If Not IsNumeric(period) Then Exit Sub
                Dim sine As New structSineCurve
                sine.Period = Val(period)
                ComputeSineCurve(sine, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Sine Fit=" & sine.Period
            ElseIf sender Is mnuCalcScatterLinear Then
                ComputeScatterFit(enumCurveFit.Linear, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Linear Fit"
            ElseIf sender Is mnuCalcScatterPower Then
                ComputeScatterFit(enumCurveFit.Power, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Power Fit"
            ElseIf sender Is mnuCalcScatterExponential Then
                ComputeScatterFit(enumCurveFit.Exponential, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Exponential Fit"
            ElseIf sender Is mnuCalcProbNormal Then
                ' DirectCast requires the current series to be a clsSeriesProbability; any other
                ' series throws, and the Catch below reports it.
                ComputeProbFit(enumProbFit.Normal, DirectCast(s, clsSeriesProbability).ProbOption, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Normal Fit"
            ElseIf sender Is mnuCalcProbLogNormal Then
                ComputeProbFit(enumProbFit.LogNormal, DirectCast(s, clsSeriesProbability).ProbOption, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Log-Normal Fit"
            ElseIf sender Is mnuCalcProbLogPearson Then
                ComputeProbFit(enumProbFit.LogPearson3, DirectCast(s, clsSeriesProbability).ProbOption, s.ZedCurve, zeds, desc)
                zeds.Label.Text &= " - Log-Pearson III Fit"
            End If
            ' For Add and Subtract, s is by now the first series chosen in the dialog, not
            ' necessarily the grid's current row.
            gt.AddSeries(s, zeds, desc)
            ' AxisChange recomputes axis ranges for the new data before Refresh repaints.
            gt.Zed.AxisChange()
            gt.Zed.Refresh()
            EnableSeriesButtons()
            gt = Nothing

            'update our grid
            Dim pos As Integer = dgSeries.CurrentCellAddress.Y
            ' The grid is rebuilt from the updated Series list; the grid and graph are hidden
            ' during the rebuild and shown again afterwards.
            dgSeries.Rows.Clear()
            dgSeries.Visible = False
            ActiveGraphTab().Zed.Visible = False
            For Each s In ActiveGraphTab.Series
                AddSeriesToGrid(s)
            Next
            dgSeries.Visible = True
            ActiveGraphTab().Zed.Visible = True

            ' Moves the current cell, in column 2, to the row just after the one that was current
            ' before the rebuild.
            dgSeries.CurrentCell = dgSeries(2, pos + 1)
            dgSeries.HorizontalScrollingOffset = 0
            'assign list of files in dropdown for Table column
            UpdateTableList()

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>Provide option to add an existing series or create a new one</summary>
    Private Sub mnuAddExisting_Click(sender As Object, e As System.EventArgs) Handles mnuAddExisting.Click, mnuAddCreate.Click

        ' The sender's owner is the context menu, and its SourceControl is the button that opened
        ' it. The button decides the first argument (btnAddLeft gives True), and the menu item
        ' decides create versus add existing.
        Dim btn As Button = DirectCast(DirectCast(DirectCast(sender, ToolStripMenuItem).Owner, ContextMenuStrip).SourceControl, Button)
        AddSeries(btn Is btnAddLeft, sender Is mnuAddCreate)

    End Sub

    ''' <summary>
    ''' Fills column 6's dropdown with the names in lstFiles. A calculated series' row gets a single
    ''' list entry, "Calculated: label", as both its value and its choices; other rows show their
    ''' table's ToString. Row i corresponds to Series(i).
    ''' </summary>
    Private Sub UpdateTableList()

        Try
            Dim T As New List(Of String)
            For Each item As String In lstFiles.Items
                T.Add(item)
            Next
            dgvSeries.SetColumnFormat(DGVEditor.enumColumnTypes.List, 6, T)
            For i As Integer = 0 To ActiveGraphTab.Series.Count - 1
                Dim s As clsSeries = ActiveGraphTab.Series(i)
                If s.IsCalc Then
                    Dim text As String = "Calculated: " & s.Label
                    dgSeries.Item(6, i).Value = text
                    dgvSeries.SetCellFormatList(6, i, text, "", False)
                Else
                    dgSeries.Item(6, i).Value = s.Table.ToString
                End If
                s = Nothing
            Next
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>Save the grid after cells are changed by the context menu</summary>
    Private Sub dgvSeries_AfterContextMenu(sender As Object, e As ContextMenuEventArgs) Handles dgvSeries.AfterContextMenu
        ' After a paste or cut through the context menu, each selected cell is made current in
        ' turn before SaveGrid is called, so every changed cell is saved, not just the one that
        ' was current.
        Select Case e.ContextMenuType
            Case WRDB.Controls.ContextMenuEventArgs.ContextMenuTypeEnum.PasteClipboard, WRDB.Controls.ContextMenuEventArgs.ContextMenuTypeEnum.Cut, WRDB.Controls.ContextMenuEventArgs.ContextMenuTypeEnum.Paste

                For Each c As DataGridViewCell In dgSeries.SelectedCells
                    dgSeries.CurrentCell = c
                    SaveGrid()
                Next

        End Select
    End Sub

    ''' <summary>Move the series up or down in graph</summary>
    Private Sub btnTop_Click(sender As System.Object, e As System.EventArgs) Handles btnDown.Click, btnUp.Click, btnTop.Click, btnBottom.Click
        Dim prevRow As Integer = dgSeries.CurrentCellAddress.Y
        Dim series As List(Of clsSeries) = ActiveGraphTab.Series
        Dim s As clsSeries = series.Item(prevRow)
        Dim newPos As Integer
        ' Top gives 0 and Up gives prevRow-1 clamped at 0; Bottom gives Count and Down gives
        ' prevRow+1 clamped at Count. For example, with 5 series, Down on row 4 gives Min(5,5)=5.
        If sender Is btnTop Or sender Is btnUp Then newPos = Math.Max(IIf(sender Is btnTop, 0, prevRow - 1), 0) _
            Else newPos = Math.Min(IIf(sender Is btnBottom, series.Count, prevRow + 1), series.Count)
        ActiveGraphTab.SetSeriesOrder(s, newPos)
        series = Nothing
        dgSeries.Rows.Clear()
        For Each s In ActiveGraphTab.Series
            AddSeriesToGrid(s)
        Next s
        ' The grid selection is clamped to the last row, so a newPos of 5 with 5 rows selects row
        ' 4.
        dgSeries.CurrentCell = dgSeries(2, Math.Min(newPos, dgSeries.Rows.Count - 1))
        dgSeries.HorizontalScrollingOffset = 0
        ' After a reorder, the title and Y axes are reset, then the axes are recomputed and the
        ' graph repainted.
        With ActiveGraphTab()
            .SetGraphTitle()
            .ResetYAxes()
            .Zed.AxisChange()
            .Zed.Refresh()
        End With
    End Sub

    Private Sub mnuToolsBuildSingle_Click(sender As System.Object, e As System.EventArgs) Handles mnuToolsBuildSingle.Click
        ' This form closes first, and then the matching item on the main graph form runs the
        ' build.
        Me.Close()
        GraphForm.mnuToolsBuildSingle.PerformClick()
    End Sub

    Private Sub mnuToolsBuildMultiP_Click(sender As System.Object, e As System.EventArgs) Handles mnuToolsBuildMultiP.Click
        Me.Close()
        GraphForm.mnuToolsBuildMultiP.PerformClick()
    End Sub

    Private Sub mnuToolsBuildMultiSP_Click(sender As System.Object, e As System.EventArgs) Handles mnuToolsBuildMultiSP.Click
        Me.Close()
        GraphForm.mnuToolsBuildMultiSP.PerformClick()
    End Sub

    Private Sub mnuBuildCalibrate_Click(sender As System.Object, e As System.EventArgs) Handles mnuToolsBuildCalibrate.Click
        ' After the main form's calibration command runs, lstFiles is rebuilt from OpenTables in
        ' the same order, which mnuFiles_Opening relies on for indexing. The calibration table is
        ' selected by setting Text.
        GraphForm.mnuFileCalibration.PerformClick()
        lstFiles.Items.Clear()
        For Each tbl As clsTable In OpenTables
            lstFiles.Items.Add(tbl.ToString)
            If tbl.TableType = clsTable.enumTableType.Calibration Then lstFiles.Text = tbl.ToString
        Next
    End Sub

    ''' <summary>Set Close/Manage File menu options depending upon the type of file currently selected in listbox</summary>
    Private Sub mnuFiles_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuFiles.Opening
        ' With nothing selected, both menu items keep whatever visibility they had last.
        If lstFiles.SelectedIndex = -1 Then Exit Sub
        Dim tbl As clsTable = OpenTables.Item(lstFiles.SelectedIndex)
        ' Calibration files offer Manage instead of Close from this menu.
        If tbl.TableType = clsTable.enumTableType.Calibration Then
            mnuFilesClose.Visible = False
            mnuFilesManageCal.Visible = True
        Else
            mnuFilesClose.Visible = True
            mnuFilesManageCal.Visible = False
        End If
        tbl = Nothing
    End Sub

    ''' <summary>Close the selected file from the project</summary>
    Private Sub mnuFilesClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilesClose.Click
        ' Runs btnClose's own click handling.
        btnClose.PerformClick()
    End Sub

    ''' <summary>Manage series associated with calibration files</summary>
    Private Sub mnuFilesManageCal_Click(sender As Object, e As System.EventArgs) Handles mnuFilesManageCal.Click
        ' Runs the calibration build tool, which also rebuilds the file list and selects the
        ' calibration table.
        mnuToolsBuildCalibrate.PerformClick()
    End Sub

#End Region

End Class
