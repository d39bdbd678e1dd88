' Lets the user narrow the data read from the selected open table by date range, depth range,
' width percentage range and four code lists, and keeps the choice in MoreCriteria. The dialog is
' seeded from the table's own MIN/MAX values and distinct codes, then from whatever MoreCriteria
' already holds. On OK, only values that differ from what was shown are copied into a fresh
' clsMoreCriteria. The enum gives grid column indexes under three sets of names, so code written
' against each set addresses the same columns.
Imports WRDB.Controls
Imports WRDB.Data

Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Members without an initializer number from zero, so StaIX is 0 and Label is 16; each alias
    ''' takes the same integer as its target, so iSource, Table and TblNm are all 6.
    ''' </summary>
    Private Enum enumCol
        StaIX
        PCodX
        StaID
        PCodY
        Dates
        TmWin
        TblNm
        Visbl
        YAxis
        YIndx
        LColr
        LStyl
        LWdth
        SType
        SSize
        SFill
        Label
        'the same columns under the names frmSeries.6 uses
        iXStation = StaIX
        iXPCode = PCodX
        iYStation = StaID
        iYPCode = PCodY
        iDate = Dates
        iTimeWindow = TmWin
        iSource = TblNm
        iVisible = Visbl
        iYAxis = YAxis
        iYIndex = YIndx
        iColor = LColr
        iLine = LStyl
        iWidth = LWdth
        iSymbol = SType
        iSize = SSize
        iFill = SFill
        iLabel = Label
        'and under the names frmSeries.7 uses (PCode is the X PCode there; Units is the text column of series labels)
        StationID = StaIX
        PCode = PCodX
        BranchID = StaID
        PCodeY = PCodY
        Time = Dates
        DataWindow = TmWin
        Table = TblNm
        Show = Visbl
        Axis = YAxis
        AxisIndex = YIndx
        Color = LColr
        LineStyle = LStyl
        LineWidth = LWdth
        Symbol = SType
        Size = SSize
        Units = Label
    End Enum
#End Region

    ''' <summary>
    ''' Runs against the table at lstFiles.SelectedIndex in OpenTables, so a file must be selected
    ''' before the button is used.
    ''' </summary>
    Private Sub btnCriteria_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCriteria.Click
        Dim frmSCrit As frmSeriesCriteria = Nothing
        Try
            Dim tbl As clsTable = OpenTables(lstFiles.SelectedIndex)
            Dim reader As System.Data.Common.DbDataReader
            frmSCrit = New frmSeriesCriteria

            ' Fallback ranges used when the table gives no value; the same numbers are passed to
            ' TestNull so that an all-null column leaves them unchanged.
            Dim minDate As DateTime = Date.MinValue
            Dim maxDate As DateTime = Date.MaxValue
            Dim minDepth As Double = 0
            Dim maxDepth As Double = 9999
            Dim minWidth As Double = 0
            Dim maxWidth As Double = 9999
            Dim lst As ListBox
            Dim lColName As String

            ' DoEvents lets the wait cursor appear before the queries below block the UI thread.
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()
            '** Get min & max date, depth, width:
            reader = tbl.WRDBProject.DB.ExecuteReader("SELECT MIN(Date_Time),MAX(Date_Time),MIN(Depth_M),MAX(Depth_M),MIN(LEW_Pct),MAX(LEW_Pct) FROM {0}", tbl.TableName)
            If Not (reader Is Nothing) And reader.Read Then
                minDate = CDate(TestNull(reader.GetValue(0), Date.MinValue))
                maxDate = CDate(TestNull(reader.GetValue(1), Date.MaxValue))
                minDepth = CDbl(TestNull(reader.GetValue(2), 0))
                maxDepth = CDbl(TestNull(reader.GetValue(3), 9999))
                minWidth = CDbl(TestNull(reader.GetValue(4), 0))
                maxWidth = CDbl(TestNull(reader.GetValue(5), 9999))
            End If

            reader.Close()

            ' If any row lacks a depth or width, the lower bound drops to 0, so the default range
            ' still starts at zero instead of at the smallest recorded value.
            If tbl.WRDBProject.DB.ExecuteScalar("SELECT COUNT(*) FROM {0} WHERE Depth_M IS NULL", tbl.TableName) > 0 Then minDepth = 0
            If tbl.WRDBProject.DB.ExecuteScalar("SELECT COUNT(*) FROM {0} WHERE LEW_Pct IS NULL", tbl.TableName) > 0 Then minWidth = 0

            '** Plug the available parameters into the form:
            For i As Integer = 1 To 4 ' Each code table
                ' Choose is 1-based, so i = 1 pairs lstCCodes with column "CCode" and i = 4 pairs
                ' lstQCodes with "QCode".
                lst = CType(Choose(CDbl(i), frmSCrit.lstCCodes, frmSCrit.lstLCodes, frmSCrit.lstSCodes, frmSCrit.lstQCodes), ListBox)
                lColName = CType(Choose(CDbl(i), "CCode", "LCode", "SCode", "QCode"), String)

                ' "<null>" goes first in each list, so it appears above the codes from the table
                ' and can be selected like any other entry.
                lst.Items.Add("<null>")
                For j As Integer = 0 To lst.Items.Count - 1
                    lst.Items.AddRange(tbl.WRDBProject.DB.GetRecordList(tbl.TableName, lColName, "").ToArray)
                Next

            Next

            '**  Select values in the form that are also in the main form:
            With MoreCriteria
                ' MinValue and MaxValue act as "not set" markers in MoreCriteria; only a set value
                ' replaces the table's range.
                If .MinDate <> DateTime.MinValue Then minDate = .MinDate
                If .MaxDate <> DateTime.MaxValue Then maxDate = .MaxDate
                If .MinDepth <> Double.MinValue Then minDepth = .MinDepth
                If .MaxDepth <> Double.MaxValue Then maxDepth = .MaxDepth
                If .MinWidth <> Double.MinValue Then minWidth = .MinWidth
                If .MaxWidth <> Double.MaxValue Then maxWidth = .MaxWidth
                For i As Integer = 1 To 4 ' Each code table
                    lst = CType(Choose(CDbl(i), frmSCrit.lstCCodes, frmSCrit.lstLCodes, frmSCrit.lstSCodes, frmSCrit.lstQCodes), ListBox)
                    Dim lstSelect As List(Of String) = CType(Choose(CDbl(i), .lstCCodes, .lstLCodes, .lstSCodes, .lstQCodes), List(Of String))
                    ' Items are matched by their text, so a code kept from an earlier run is
                    ' re-selected only if the table still lists it.
                    For j As Integer = 0 To lst.Items.Count - 1
                        If lstSelect.Contains(CStr(lst.Items(j))) Then
                            lst.SetSelected(j, True)
                        End If
                    Next
                Next
            End With


            With frmSCrit
                ' Clamping keeps the values inside the pickers' allowed range, because assigning a
                ' DateTimePicker Value outside MinDate/MaxDate throws.
                If minDate < .dtStart.MinDate Then minDate = .dtStart.MinDate
                If maxDate > .dtEnd.MaxDate Then maxDate = .dtEnd.MaxDate
                .dtStart.Value = minDate
                .dtEnd.Value = maxDate
                .txtDepthMin.Text = CStr(minDepth)
                .txtDepthMax.Text = CStr(maxDepth)

                .txtWidthMin.Text = CStr(minWidth)
                .txtWidthMax.Text = CStr(maxWidth)
            End With
            Me.Cursor = Cursors.Default
            If frmSCrit.ShowDialog(Me) = DialogResult.OK Then
                ' A new object is built, so any bound left equal to its starting value keeps its
                ' "not set" marker.
                MoreCriteria = New clsMoreCriteria

                If frmSCrit.dtStart.Value <> minDate Then MoreCriteria.MinDate = frmSCrit.dtStart.Value
                If frmSCrit.dtEnd.Value <> maxDate Then MoreCriteria.MaxDate = frmSCrit.dtEnd.Value

                ' Val reads the leading number and returns 0 for text such as "abc"; for example,
                ' if the depth range shown was 0.5 to 12 and the user types 2 as the minimum,
                ' MinDepth becomes 2, while leaving 0.5 stores nothing.
                If frmSCrit.txtDepthMin.Text <> "" AndAlso CDbl(Val(frmSCrit.txtDepthMin.Text)) <> minDepth Then MoreCriteria.MinDepth = CDbl(Val(frmSCrit.txtDepthMin.Text))
                If frmSCrit.txtDepthMax.Text <> "" AndAlso CDbl(Val(frmSCrit.txtDepthMax.Text)) <> maxDepth Then MoreCriteria.MaxDepth = CDbl(Val(frmSCrit.txtDepthMax.Text))

                If frmSCrit.txtWidthMin.Text <> "" AndAlso CDbl(Val(frmSCrit.txtWidthMin.Text)) <> minWidth Then MoreCriteria.MinWidth = CDbl(Val(frmSCrit.txtWidthMin.Text))
                If frmSCrit.txtWidthMax.Text <> "" AndAlso CDbl(Val(frmSCrit.txtWidthMax.Text)) <> maxWidth Then MoreCriteria.MaxWidth = CDbl(Val(frmSCrit.txtWidthMax.Text))

                With MoreCriteria
                    For i As Integer = 1 To 4 ' Each code table
                        lst = CType(Choose(CDbl(i), frmSCrit.lstCCodes, frmSCrit.lstLCodes, frmSCrit.lstSCodes, frmSCrit.lstQCodes), ListBox)
                        Dim lstSelect As List(Of String) = CType(Choose(CDbl(i), .lstCCodes, .lstLCodes, .lstSCodes, .lstQCodes), List(Of String))
                        lstSelect.Clear() ' clear varialbe so the list comprised completely of items uniquely selected in "More Criteria" form

                        'If something is selected in the list and the list is not entirely selected:
                        If lst.SelectedItems.Count > 0 And lst.SelectedItems.Count < lst.Items.Count Then
                            ' If all 5 of 5 codes are selected, or none are, the list stays empty,
                            ' which means no restriction on that code.
                            For Each value As String In lst.SelectedItems
                                lstSelect.Add(value)
                            Next
                        End If
                    Next


                End With
            End If
            frmSCrit.Dispose()
            tbl = Nothing
            ' The tooltip is updated even after Cancel, so it always shows the current
            ' MoreCriteria.
            ToolTip1.SetToolTip(btnCriteria, "Additional criteria: " & MoreCriteria.ToString)
        Catch ex As Exception
            ' Any failure, including a failed query, is reported here instead of being raised to
            ' the caller.
            ErrorMsg("", ex)
        Finally
            Me.Cursor = Cursors.Default
            ' Disposing here also covers the path where an exception skipped the Dispose call
            ' above.
            If frmSCrit IsNot Nothing Then frmSCrit.Dispose()
        End Try
    End Sub

End Class
