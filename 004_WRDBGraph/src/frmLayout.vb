' Lets the user edit named print layouts: a grid of up to three rows and two columns of panes, the
' graph or calibration report shown in each pane page by page, orientation, margins and borders.
' On load, every pane combo is filled with the graph tab names, and the first layout is selected,
' or DefaultLayoutName when the list has it. Choosing another layout first writes the controls
' back into the layout being left, through SaveLayout, and then loads the new one. RefreshForm
' redraws the preview grid after any change, and UpdatePage shows the current page's panes. Close
' saves the layout and hands it to GraphForm as the active layout.
Imports System.Math
Imports System.Drawing.Printing

Public Class frmLayout
    ''' <summary>
    ''' Set by the caller before the form loads, and selected in FillLayoutList only when a layout
    ''' of that name exists.
    ''' </summary>
    Public DefaultLayoutName As String
    ''' <summary>
    ''' Names the layout whose values the controls currently hold, so the next switch saves them
    ''' into that layout and not into the newly selected one.
    ''' </summary>
    Private PriorLayoutName As String
    ''' <summary>
    ''' True while a layout is being copied into the controls, so the change handlers that fire
    ''' meanwhile do not run RefreshForm on a half-filled form.
    ''' </summary>
    Private FillingForm As Boolean = False

    Private Sub frmLayout_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        'Må löste hantering, men åtminstone hanteras stängning med ex Alt-F4
        If chkHide.Checked Then
            ' The key is the form caption, while Load reads the literal "Page Setup", so the two
            ' match only while the caption stays "Page Setup". Both states are written.
            SaveSetting("WRDBGRAPH", "InfoMsgHidden", Me.Text, chkHide.Checked)
        Else
            SaveSetting("WRDBGRAPH", "InfoMsgHidden", Me.Text, False)
        End If
    End Sub

    Private Sub frmLayout_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only with manual assignment, at least one pane inside the rows-by-columns grid must name
        ' something other than "None", or closing is cancelled. For example, with 2 rows and 1
        ' column only cells (0,0) and (0,1) are checked.
        If Not chkAuto.Checked Then
            Dim SinglePiece As Boolean = False
            For nRow As Integer = 0 To cboRows.Text - 1
                For nCol As Integer = 0 To cboCols.Text - 1
                    If GetCombo(nCol, nRow).Text <> "None" Then SinglePiece = True
                Next
            Next
            If Not SinglePiece Then
                WarningMsg("You must either automatically assign graphs to cells or select one or more graphs to be printed within the cells.")
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub frmLayout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nRow As Integer, nCol As Integer
        Dim cbo As ComboBox

        'Lagrar aktuellt value för "Dölj formulär innan utskrift", default False
        chkHide.Checked = GetSetting("WRDBGRAPH", "InfoMsgHidden", "Page Setup", "False")

        ' Build list of tabs to populate combo boxes with
        Dim ComboList As New List(Of String)
        ComboList.Add("None")
        ' Every tab but the last is offered. With 4 tabs the list is "None", tabs 0 to 2, then
        ' "Calibration Stats...", so index 0 is always "None".
        For nTab As Integer = 0 To GraphForm.TabGraph.TabCount - 2
            ComboList.Add(GraphForm.TabGraph.TabPages(nTab).Text)
        Next
        ComboList.Add("Calibration Stats...")

        For nRow = 0 To 2
            For nCol = 0 To 1
                cbo = GetCombo(nCol, nRow)
                cbo.Items.Clear()
                cbo.Items.AddRange(ComboList.ToArray)
                cbo.SelectedIndex = 0
                cbo = Nothing
            Next
        Next

        FillLayoutList()

        RefreshForm()

    End Sub

    Private Sub FillLayoutList()
        cboLayout.Items.Clear()
        Dim lay As clsLayout
        For Each lay In Layouts.Values
            cboLayout.Items.Add(lay.Name)
        Next
        ' Selecting index 0 raises SelectedIndexChanged, which loads that layout into the
        ' controls.
        cboLayout.SelectedIndex = IIf(cboLayout.Items.Count = 0, -1, 0)
        ' With no layouts, the grid and pane controls are disabled because there is nothing to
        ' edit.
        cboRows.Enabled = (cboLayout.SelectedIndex <> -1)
        cboCols.Enabled = (cboLayout.SelectedIndex <> -1)
        For nRow As Integer = 0 To 2
            For nCol As Integer = 0 To 1
                GetCombo(nCol, nRow).Enabled = (cboLayout.SelectedIndex <> -1)
            Next
        Next
        If cboLayout.Items.Contains(DefaultLayoutName) Then cboLayout.Text = DefaultLayoutName

    End Sub
    Private Sub cboLayout_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLayout.SelectedIndexChanged
        ' Saves the outgoing layout before its controls are overwritten. PriorLayoutName is empty
        ' on the first selection, and SaveLayout then does nothing.
        SaveLayout(PriorLayoutName)
        FillingForm = True
        Dim lay As clsLayout = Layouts(cboLayout.Text)

        cboRows.Text = lay.NumRows
        cboCols.Text = lay.NumCols
        chkAuto.Checked = lay.AutoAssign
        sclPage.Minimum = 0
        sclPage.Value = 0
        sclPage.Maximum = lay.PageContents.Count - 1
        optPortrait.Checked = False
        optLandscape.Checked = False
        If lay.Landscape Then
            optLandscape.Checked = True
        Else
            optPortrait.Checked = True
        End If
        With lay.Margins
            ' Margins are kept in hundredths of an inch and shown in inches, so 75 is shown as
            ' "0.75". Invariant formatting gives a period, which matches the way Val reads it back
            ' in SaveLayout.
            txtLeft.Text = (.Left / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            txtRight.Text = (.Right / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            txtTop.Text = (.Top / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
            txtBottom.Text = (.Bottom / 100).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End With
        txtRowCol.Text = lay.RowColMargin.ToString(System.Globalization.CultureInfo.InvariantCulture)
        chkBorders.Checked = lay.DrawBorders
        lay = Nothing
        FillingForm = False
        RefreshForm()
        ' Recorded last, after the controls hold this layout's values.
        PriorLayoutName = cboLayout.Text
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Dim LayoutName As String

        ' The suggested name uses the current count, so with 2 layouts it is "Layout 2". Cancel
        ' returns an empty string and nothing is added.
        LayoutName = InputBox("Enter the name of the new layout:", "New Layout", "Layout " & Layouts.Count)
        If LayoutName = "" Then Exit Sub

        For Each l As clsLayout In Layouts.Values
            If l.Name = LayoutName Then
                WarningMsg("That layout name already exists; please respecify.")
                Exit Sub
            End If
        Next

        Layouts.Add(LayoutName, New clsLayout(LayoutName))

        FillLayoutList()

        ' Setting the text selects the new entry, which loads its default values into the form.
        cboLayout.Text = LayoutName

    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If WarningMsg("Are you sure you want to delete the layout: {0}?", cboLayout.Text) = Windows.Forms.DialogResult.OK Then
            ' PriorLayoutName may still name the deleted layout. SaveLayout's ContainsKey guard
            ' then skips it when FillLayoutList selects another layout.
            Layouts.Remove(cboLayout.Text)
            FillLayoutList()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        SaveLayout(cboLayout.Text)
        GraphForm.ActiveLayoutName = cboLayout.Text
        ' The print document takes its orientation and margins from the layout just saved, so
        ' printing follows the edited settings.
        With Layouts(cboLayout.Text)
            GraphForm.PrintDoc.DefaultPageSettings.Landscape = .Landscape
            GraphForm.PrintDoc.DefaultPageSettings.Margins = .Margins
        End With
        Me.Close()
    End Sub
    Private Sub SaveLayout(ByVal LayoutName As String)
        If String.IsNullOrEmpty(LayoutName) OrElse Not Layouts.ContainsKey(LayoutName) Then Exit Sub
        With Layouts(LayoutName)
            If .Name <> LayoutName Then Exit Sub
            .NumRows = Val(cboRows.Text)
            .NumCols = Val(cboCols.Text)
            .Landscape = optLandscape.Checked
            .AutoAssign = chkAuto.Checked
            ' Margins is a class, so this local refers to the layout's own object and the
            ' assignments below change the layout. An input of "1.5" inches is stored as 150.
            Dim Margins As System.Drawing.Printing.Margins = .Margins
            Margins.Left = Val(txtLeft.Text) * 100
            Margins.Right = Val(txtRight.Text) * 100
            Margins.Top = Val(txtTop.Text) * 100
            Margins.Bottom = Val(txtBottom.Text) * 100
            .RowColMargin = Val(txtRowCol.Text)
            .DrawBorders = chkBorders.Checked
            ' Any save marks the graph document as modified, even if no value changed.
            GraphForm._IsModified = True
        End With
    End Sub

    Private Sub cntl_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboRows.SelectedIndexChanged, chkAuto.CheckedChanged, cboCols.SelectedIndexChanged, chkBorders.CheckedChanged, optPortrait.CheckedChanged
        RefreshForm()
    End Sub

    Private Sub RefreshForm()
        Dim nRow As Integer
        Dim nCol As Integer

        If FillingForm Then Exit Sub
        For nRow = 0 To 2
            With tblLayout.RowStyles(nRow)
                ' Used rows share the height equally and unused rows collapse to zero. With 2
                ' rows, rows 0 and 1 get 50 percent each and row 2 gets 0.
                If nRow <= Val(cboRows.Text) - 1 Then
                    .SizeType = SizeType.Percent
                    .Height = 50.0!
                Else
                    .SizeType = SizeType.Absolute
                    .Height = 0
                End If
            End With
        Next
        For nCol = 0 To 1
            With tblLayout.ColumnStyles(nCol)
                If nCol <= Val(cboCols.Text) - 1 Then
                    .SizeType = SizeType.Percent
                    .Width = 50.0!
                Else
                    .SizeType = SizeType.Absolute
                    .Width = 0
                End If
            End With
        Next
        ' The first layout in the list cannot be deleted, so at least one layout remains.
        btnDelete.Enabled = cboLayout.SelectedIndex > 0
        Dim lay As clsLayout = Layouts(cboLayout.Text)
        For nRow = 0 To 2
            For nCol = 0 To 1
                GetCombo(nCol, nRow).Visible = Not chkAuto.Checked
            Next
        Next
        lay = Nothing
        tblMultiPage.Visible = Not chkAuto.Checked
        With tblPreview
            .Visible = False
            ' Portrait shows a tall page: full height, 70 percent of the width with 15 percent on
            ' each side. Landscape shows a wide page: full width, 70 percent of the height.
            If optPortrait.Checked Then
                .RowStyles(0).Height = 0
                .RowStyles(1).Height = 100
                .RowStyles(2).Height = 0
                .ColumnStyles(0).Width = 15
                .ColumnStyles(1).Width = 70
                .ColumnStyles(2).Width = 15
            Else
                .RowStyles(0).Height = 15
                .RowStyles(1).Height = 70
                .RowStyles(2).Height = 15
                .ColumnStyles(0).Width = 0
                .ColumnStyles(1).Width = 100
                .ColumnStyles(2).Width = 0
            End If
            .Visible = True
        End With
        tblLayout.CellBorderStyle = IIf(chkBorders.Checked, TableLayoutPanelCellBorderStyle.Single, TableLayoutPanelCellBorderStyle.None)

        Dim lay2 As clsLayout = Layouts(cboLayout.Text)
        ' Every refresh goes back to the first page, and the scroll range becomes one step per
        ' page.
        sclPage.Minimum = 0
        sclPage.Maximum = lay2.PageContents.Count - 1
        sclPage.Value = 0
        lay2 = Nothing
        UpdatePage()
        UpdateCaption()
    End Sub

    ''' <summary>
    ''' Maps a (column, row) position in the 2 by 3 grid to its combo. Any other position gives
    ''' Nothing.
    ''' </summary>
    Private Function GetCombo(ByVal Col As Integer, ByVal Row As Integer) As ComboBox
        If Row = 0 And Col = 0 Then Return cboC0R0
        If Row = 0 And Col = 1 Then Return cboC1R0
        If Row = 1 And Col = 0 Then Return cboC0R1
        If Row = 1 And Col = 1 Then Return cboC1R1
        If Row = 2 And Col = 0 Then Return cboC0R2
        If Row = 2 And Col = 1 Then Return cboC1R2
        Return Nothing
    End Function

    ''' <summary>
    ''' SelectionChangeCommitted fires only for user choices, so the Text values set by UpdatePage
    ''' do not write back into the layout.
    ''' </summary>
    Private Sub cbo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboC0R0.SelectionChangeCommitted, cboC0R1.SelectionChangeCommitted, cboC0R2.SelectionChangeCommitted, cboC1R0.SelectionChangeCommitted, cboC1R1.SelectionChangeCommitted, cboC1R2.SelectionChangeCommitted
        Dim nRow As Integer, nCol As Integer

        For nCol = 0 To 1
            For nRow = 0 To 2
                If GetCombo(nCol, nRow) Is sender Then
                    If GetCombo(nCol, nRow).Text = "Calibration Stats..." Then
                        Dim dlg As New frmCalibrationRpt
                        Dim sCalib As String = Layouts(cboLayout.Text).PageContents(sclPage.Value)(nCol, nRow)
                        ' The dialog starts with the values parsed from the cell's stored
                        ' calibration string, if the cell has one.
                        clsCalibration.TryParseCalibrationString(sCalib, dlg.DefaultCalibration, dlg.DefaultBranch, dlg.DefaultStation, dlg.DefaultParameter)
                        If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                            Layouts(cboLayout.Text).PageContents(sclPage.Value)(nCol, nRow) = _
                                clsCalibration.GetCalibrationString(dlg.cboCalibration.Text, _
                                dlg.cboBranch.Text, dlg.cboStation.Text, dlg.cboParameter.Text)
                        Else 'cancel
                            ' Cancel resets the combo to "None" but leaves the cell's stored value
                            ' as it was.
                            GetCombo(nCol, nRow).SelectedIndex = 0
                        End If
                        dlg = Nothing
                    Else
                        ' Stores the chosen tab name in the current page's cell.
                        Layouts(cboLayout.Text).PageContents(sclPage.Value)(nCol, nRow) = GetCombo(nCol, nRow).Text
                    End If
                    Exit Sub
                End If
            Next
        Next

    End Sub

    Private Sub sclPage_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sclPage.ValueChanged
        ' A value of -1 is not a page index, so nothing is shown for it.
        If sclPage.Value = -1 Then Exit Sub
        UpdatePage()
        UpdateCaption()
    End Sub

    Private Sub btnRemovePage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemovePage.Click
        With Layouts(cboLayout.Text).PageContents
            ' A layout keeps at least one page, so removing stops when only one page is left.
            If .Count > 1 Then
                .RemoveAt(sclPage.Value)
                sclPage.Maximum -= 1
                UpdatePage()
            Else
                WarningMsg("You must keep at least one page in your layout.")
            End If
        End With
        UpdateCaption()

    End Sub


    Private Sub btnAddPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddPage.Click
        With Layouts(cboLayout.Text).PageContents
            .Add(New clsPaneContents)
            sclPage.Maximum += 1
            ' Moving to the new blank page raises ValueChanged, which shows its empty panes.
            sclPage.Value = sclPage.Maximum
        End With
        UpdateCaption()
    End Sub

    Private Sub UpdatePage()
        Dim nRow As Integer
        Dim nCol As Integer

        With Layouts(cboLayout.Text)
            For nRow = 0 To 2
                For nCol = 0 To 1
                    ' Calibration cells hold a longer string that starts with the label. The combo
                    ' shows only the label, and the full string stays in PageContents.
                    If .PageContents(sclPage.Value)(nCol, nRow).StartsWith("Calibration Stats...") Then
                        GetCombo(nCol, nRow).Text = "Calibration Stats..."
                    Else
                        GetCombo(nCol, nRow).Text = .PageContents(sclPage.Value)(nCol, nRow)
                    End If
                Next
            Next
        End With
    End Sub

    Private Sub UpdateCaption()
        ' "&&" shows a literal ampersand. With Value 0 and Maximum 2 the caption reads "Page 1 of
        ' 3".
        grpPreview.Text = String.Format("Preview && Pane Selection (Page {0} of {1}):", sclPage.Value + 1, sclPage.Maximum + 1)
    End Sub

End Class
