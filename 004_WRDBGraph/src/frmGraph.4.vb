' Handles the graph window's File, Graph, toolbar and Tools menu commands. Printing renders an
' HTML page into an off-screen browser, captures it as a bitmap and draws it on the printer
' graphics; the print handler first stores the requested page bounds in MinPageNum, MaxPageNum and
' CurrentPageNum, then calls PrintDoc.Print. Saving writes the group to GroupFileName, and
' PromptSave decides whether a close may go on. Each Graph menu dropdown has a matching toolbar
' button served by the same handler, and CheckDropDownItem keeps the two ticks in step. Handlers
' that change the scales call AxisChange before Refresh so ZedGraph recomputes the axes before it
' redraws.
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.IO
Imports System.Data
Imports ZedGraph
Imports System.Math
Imports WRDB.Controls

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    'Global Variables

#Region " Variables "

    'Printing variables

#End Region

#Region " Controls "

    ''' <summary>
    ''' Animation toolbar, shown or hidden from the toolbar menus; its visibility is also stored in
    ''' the active tab's AnimationInfo.ToolbarVisible.
    ''' </summary>
    Friend WithEvents tbAnim As WRDB.Controls.ToolStripEx
    ''' <summary>
    ''' Toolbar twins of the Graph menu dropdowns; each shares its handler with the menu item, so
    ''' the item order must match the menu's.
    ''' </summary>
    Friend WithEvents tbGraphType As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbTimeRange As System.Windows.Forms.ToolStripDropDownButton
    ''' <summary>
    ''' Enabled only while profiles are plotted against river mile (see the plot-versus handler).
    ''' </summary>
    Friend WithEvents tbRMileRange As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tbTimeWindow As System.Windows.Forms.ToolStripDropDownButton

#End Region

#Region "Main Form Menu and Toolbar Code"

#Region " Custom Mehtods - Printing"

    ''' <summary>
    ''' Prints a page region by imaging HTML: the browser is sized from PrintWidth and PrintHeight
    ''' (inches, as they are multiplied by DPI) at three times screen resolution, captured to a
    ''' bitmap, then drawn on g at the page margins plus XOffset and YOffset inches.
    ''' </summary>
    Private Sub PrintGraphPane(ByVal Html As String, ByVal BaseDimension As Double, ByVal PrintWidth As Double, ByVal PrintHeight As Double, ByVal XOffset As Double, ByVal YOffset As Double, ByVal g As Graphics)

        ' Screen DPI sets the browser's pixel size, because the browser lays out in screen pixels.
        Dim ScreenDPI As Integer
        Using ScreenGraphics As Graphics = Me.CreateGraphics
            ScreenDPI = CInt(ScreenGraphics.DpiX)
        End Using
        Dim PrintDPI As Integer = CInt(g.DpiX)
        Dim DPIRatio As Double

        ' Get page settings
        Dim PageSettings As PageSettings = PrintDoc.DefaultPageSettings

        ' Create web control (we're basically printing a view of the webpage)
        Dim wc As New WebBrowser

        ' Use 3:1 ratio for scaling image for better resolution
        DPIRatio = 3

        ' Set width and resolution to double print width
        ' We need a fixed width that results render in the same manner.
        ' Otherwise, webpage will expand horizontally to fill the available space,
        ' destroying the print layout.
        With wc
            ' Example: PrintWidth 8 at 96 screen DPI gives 8 × 96 × 3 = 2304 pixels wide.
            .ClientSize = New Size(CInt(PrintWidth * ScreenDPI * DPIRatio), CInt(PrintHeight * ScreenDPI * DPIRatio))
            .ScrollBarsEnabled = False
            ' Assigning DocumentText starts an asynchronous load; the page is not rendered yet.
            .DocumentText = Html

            ' Wait until document is loaded
            Do While .ReadyState <> WebBrowserReadyState.Complete
                ' The browser only completes loading while messages are pumped, so this loop runs
                ' on the UI thread with DoEvents; other queued form events can run during the
                ' wait.
                Application.DoEvents()
            Loop

            ' Image the document
            Dim GraphicsImage As New Bitmap(.ClientSize.Width, .ClientSize.Height)
            ' Giving the bitmap 288 DPI (96 × 3) makes DrawImage size it physically: 2304 pixels /
            ' 288 DPI = 8 inches, so the extra pixels add sharpness without enlarging the print.
            GraphicsImage.SetResolution(CSng(ScreenDPI * DPIRatio), CSng(ScreenDPI * DPIRatio))
            ' After capture the image is drawn with its corner at the page margin. Printer
            ' graphics start at the printable area's corner, so PrintableArea X and Y are
            ' subtracted from the margins; offsets in inches are multiplied by 100 to give the
            ' hundredths of an inch used by Margins.
            .DrawToBitmap(GraphicsImage, New Rectangle(0, 0, .ClientSize.Width, .ClientSize.Height))

            ' Draw Image at proper point
            g.DrawImage(GraphicsImage, New Point(CInt(PageSettings.Margins.Left - PageSettings.PrintableArea.X + XOffset * 100), _
                                                 CInt(PageSettings.Margins.Top - PageSettings.PrintableArea.Y + YOffset * 100)))

            ' Clean up
            .Dispose()
            ' The browser and the bitmap are both released before returning, since a new browser
            ' is made for each call.
            GraphicsImage.Dispose()
        End With


    End Sub

#End Region

#Region "File Menu Code"

    ''' <summary>
    ''' Runs the print command: optional layout dialog, then the print dialog, then the chosen range
    ''' is turned into page numbers and the document is printed. Any exception is reported through
    ''' ErrorMsg.
    ''' </summary>
    Private Sub mnuFilePrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrint.Click
        Try


            'Show instructions 
            Dim ShowInstructions As Boolean = Not CBool(GetSetting("WRDBGRAPH", "InfoMsgHidden", "Page Setup", "False"))
            ' The stored setting defaults to "False", so the layout dialog appears until that
            ' setting is saved as True.
            If ShowInstructions Then
                With New frmLayout
                    .DefaultLayoutName = ActiveLayoutName
                    .chkHide.Visible = True
                    ' The layout dialog's close button reads "Print" here because printing follows
                    ' it.
                    .btnClose.Text = "Print"
                    .ShowDialog(Me)
                    .Dispose()
                End With
            End If

            Dim dlgPrint As New PrintDialog

            'allow only current page unless autoassign is active or more than one page is set up
            dlgPrint.AllowCurrentPage = Layouts(ActiveLayoutName).AutoAssign Or Layouts(ActiveLayoutName).PageContents.Count > 1
            ' Page choices are offered only when the layout can have more than one page:
            ' auto-assigned tabs, or more than one page of contents.
            dlgPrint.AllowSomePages = Layouts(ActiveLayoutName).AutoAssign Or Layouts(ActiveLayoutName).PageContents.Count > 1
            dlgPrint.AllowSelection = False

            ' The Current Page option is shown only by the extended dialog, so this is needed for
            ' AllowCurrentPage to take effect.
            dlgPrint.UseEXDialog = True

            dlgPrint.Document = PrintDoc

            Dim Layout As clsLayout = Layouts(ActiveLayoutName)

            With dlgPrint.Document.PrinterSettings
                .FromPage = 1

                If Layout.AutoAssign Then
                    ' With auto-assign, pages number one per tab less one, e.g. 4 tabs give pages
                    ' 1 to 3; all pages are preselected when ApplyToAllTabs is set, otherwise the
                    ' current page.
                    .ToPage = GraphForm.TabGraph.TabCount - 1
                    SetPrintRange(dlgPrint.Document.PrinterSettings, CType(IIf(ApplyToAllTabs, PrintRange.AllPages, PrintRange.CurrentPage), PrintRange))
                Else
                    ' With a fixed layout, pages follow PageContents; all pages are preselected
                    ' only when there is more than one.
                    .ToPage = Layout.PageContents.Count
                    SetPrintRange(dlgPrint.Document.PrinterSettings, CType(IIf(.ToPage > 1, PrintRange.AllPages, PrintRange.CurrentPage), PrintRange))
                End If
            End With

            'Shows printer properties

            If dlgPrint.ShowDialog(Me) = DialogResult.OK Then

                PrintDoc = dlgPrint.Document

                With PrintDoc.PrinterSettings
                    ' Example: Current Page with the third tab selected (index 2) prints page 3
                    ' only; Pages 2 to 4 gives Min 2 and Max 4.
                    Select Case .PrintRange
                        Case PrintRange.AllPages 'All
                            MinPageNum = 1
                            MaxPageNum = CInt(IIf(Layout.AutoAssign, TabGraph.TabCount - 1, Layout.PageContents.Count))
                        Case PrintRange.CurrentPage 'Current Page
                            MinPageNum = TabGraph.SelectedIndex + 1
                            MaxPageNum = MinPageNum
                        Case PrintRange.SomePages 'Pages 
                            MinPageNum = .FromPage
                            MaxPageNum = .ToPage
                    End Select
                End With
                ' Printing starts at the first requested page.
                CurrentPageNum = MinPageNum

                ' The group file name becomes the document name shown in the print queue.
                PrintDoc.DocumentName = GroupFileName
                PrintDoc.Print()
            End If

            dlgPrint.Dispose()

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>Mono's PrinterSettings refuses PrintRange.CurrentPage: the current page is then asked for as that one page.</summary>
    Private Sub SetPrintRange(ByVal Settings As PrinterSettings, ByVal Range As PrintRange)
        Try
            Settings.PrintRange = Range
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            ' The selected tab's index is made 1-based, so tab index 0 becomes page 1.
            Settings.PrintRange = PrintRange.SomePages
            Settings.FromPage = TabGraph.SelectedIndex + 1
            Settings.ToPage = Settings.FromPage
        End Try
    End Sub

    ''' <summary>
    ''' Opens the layout dialog on its own, with the hide-instructions box hidden because no print
    ''' follows.
    ''' </summary>
    Private Sub mnuFilePrintSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFilePrintSetup.Click
        'Shows printer properties
        With New frmLayout
            .DefaultLayoutName = ActiveLayoutName
            .chkHide.Visible = False
            .ShowDialog(Me)
            .Dispose()
        End With

    End Sub

    Private Sub mnuFileSaveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveGroup.Click

        ' With no file name yet, the click is routed to Save As so the user picks a file and it is
        ' added to the recent list.
        If String.IsNullOrEmpty(GroupFileName) Then
            mnuFileSaveGroupAs.PerformClick()
        Else
            SaveSettings(GroupFileName, False, False)
        End If

    End Sub

    Private Sub mnuFileSaveGroupAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileSaveGroupAs.Click

        SaveAs()

    End Sub

    ''' <summary>
    ''' Asks for a .graph file name, saves the settings there and records it as GroupFileName.
    ''' Returns True only when a file was chosen and saved, and False on cancel or an empty name, so
    ''' PromptSave can stop a close.
    ''' </summary>
    Private Function SaveAs() As Boolean

        Dim SaveDlg As New SaveFileDialog

        'Set SaveDlg options
        SaveDlg.AddExtension = True
        SaveDlg.CheckPathExists = True
        SaveDlg.DefaultExt = ".graph"
        ' The last folder used is remembered, with AppDataPath used when none is stored yet.
        SaveDlg.InitialDirectory = GetSetting("WRDBGRAPH", "General", "LastOpenDir", AppDataPath)
        SaveDlg.Filter = "Graph Settings File (*.graph)|*.graph"
        SaveDlg.OverwritePrompt = True
        SaveDlg.Title = "Save Graph Specifications"
        SaveDlg.FileName = GroupFileName

        'Save selected file
        If SaveDlg.ShowDialog(Me) = DialogResult.OK Then
            'If file was not selected, return
            If SaveDlg.FileName = "" Then
                SaveDlg.Dispose()
                Return False
            Else
                'If file was selected: Save FileName as GroupFileName
                GroupFileName = SaveDlg.FileName
                ' The chosen file's folder becomes the starting folder for later open and save
                ' dialogs.
                SaveSetting("WRDBGRAPH", "General", "LastOpenDir", Path.GetDirectoryName(GroupFileName))
            End If

        Else 'Cancel clicked
            SaveDlg.Dispose()
            Return False
        End If
        SaveDlg.Dispose()
        SaveDlg = Nothing

        'Save settings to file
        SaveSettings(GroupFileName, False, False)

        'Add file to MRU
        mru.AddFile(GroupFileName)

        'Reset the Formn Title Bar
        ResetTitleBar()

        ' The title bar is reset only after GroupFileName has changed, so it shows the new name.
        Return True

    End Function

#Region " Prompt to Save"

    ''' <summary>
    ''' Returns True when the caller may go on (saved or changes discarded) and False to abort. An
    ''' exception or any other dialog result reaches End Function and returns False.
    ''' </summary>
    Private Function PromptSave() As Boolean

        Try

            ' With two tabs and no series on the active graph, there is nothing to save, so no
            ' prompt is shown.
            If TabGraph.TabCount = 2 AndAlso ActiveGraphTab.Series.Count = 0 Then Return True

            Select Case SaveChangesWarning(GroupFileName)
                Case DialogResult.Yes 'Save
                    If String.IsNullOrEmpty(GroupFileName) Then
                        ' An unnamed group falls back to Save As, whose result decides whether the
                        ' close goes on.
                        Return SaveAs()
                    Else
                        SaveSettings(GroupFileName, False, False)
                        Return True
                    End If
                Case DialogResult.No 'No
                    Return True
                Case DialogResult.Cancel 'Cancel
                    Return False
            End Select

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Function

#End Region

#End Region

#Region " Graph Menu Code"

    ''' <summary>
    ''' For profile graphs, asks for the date and time of the profile and applies it to every series
    ''' of the tab; other graph types open the date selection dialog.
    ''' </summary>
    Private Sub mnuGraphDateTime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGraphDateTime.Click

        Try

            Dim GraphTab As clsGraphTab = ActiveGraphTab()
            Dim AnimationInfo As clsAnimationInfo = GraphTab.AnimationInfo

            'Checks for menu clicked
            If GraphTab.GraphType = enumGraphType.Profile Then
                Dim InputText As String = ""

                ' InputBox returns "" on Cancel, so the loop ends on cancel or on text that parses
                ' as a date; other text asks again, e.g. "31/31/2000".
                Do
                    InputText = InputBox("Enter the date and time at which you wish to display the profile data:", _
                                          "Profile Date-Time", AnimationInfo.DateTime.ToString(MyDateTimeFormat))
                Loop Until InputText = "" Or IsDate(InputText)

                If InputText <> "" Then
                    AnimationInfo.DateTime = CDate(InputText)
                End If
                ' The stored time is reapplied even after a cancel, with -1 as the window
                ' argument.
                GraphTab.SetSeriesDateTime(AnimationInfo.DateTime, CType(-1, enumTimeWindow))
            Else
                With New frmSelectDate
                    If .ShowDialog(Me) = DialogResult.OK Then
                    End If
                    .Dispose()
                End With
            End If

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Histogram only: asks for a bin count, then regets each series' data with that count and
    ''' rescales the graph.
    ''' </summary>
    Private Sub mnuGraphIntervals_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGraphIntervals.Click

        Try

            Dim GraphTab As clsGraphTab = ActiveGraphTab()
            Dim AnimationInfo As clsAnimationInfo = GraphTab.AnimationInfo

            If GraphTab.GraphType = enumGraphType.Histogram Then

                ' Invalid entries re-prompt; CInt rounds, so "7.6" becomes 8 bins.
                Dim InputText As String = CStr(AnimationInfo.NumIntervals)

                'Get new value
                Do
                    InputText = InputBox("Enter the number of histogram intervals (bins) you want to use:", "Histogram Intervals", CStr(AnimationInfo.NumIntervals))
                Loop Until InputText = "" Or IsNumeric(InputText)

                'Update number of intervals
                If InputText <> "" Then
                    AnimationInfo.NumIntervals = CInt(InputText)
                End If

                'Update Series intervals
                For Each Series As clsSeriesHistogram In GraphTab.Series
                    ' Each series on a histogram tab is cast to clsSeriesHistogram; any other
                    ' series type throws and is reported by ErrorMsg.
                    Series.NumIntervals = AnimationInfo.NumIntervals
                    Series.GetData()
                Next

                'Update graph
                ActiveGraphTab.ZoomExtents(Nothing, Nothing)

                GraphTab.Zed.AxisChange()
                GraphTab.Zed.Refresh()
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Switches profile X values between river mile and segment number; the clicked item's position
    ''' is used as the enumProfileXPlot value, so menu order must match the enum.
    ''' </summary>
    Private Sub mnuGraphPlotVersus_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuGraphPlotVersus.DropDownItemClicked, _
                                                                                                                                                        tbPlotVersus.DropDownItemClicked
        Try

            ' Change plot direction

            Dim i As Integer = DirectCast(sender, ToolStripDropDownItem).DropDownItems.IndexOf(e.ClickedItem)
            Dim GraphTab As clsGraphTab = ActiveGraphTab()

            CheckDropDownItem(Me.mnuGraphPlotVersus, i)
            CheckDropDownItem(Me.tbPlotVersus, i)

            GraphTab.ProfileXPlot = CType(i, clsGraphTab.enumProfileXPlot)
            ' The river mile range choices apply only to the river mile axis, so they are disabled
            ' otherwise.
            mnuGraphRMileRange.Enabled = (GraphTab.ProfileXPlot = clsGraphTab.enumProfileXPlot.RiverMile)
            tbRMileRange.Enabled = (GraphTab.ProfileXPlot = clsGraphTab.enumProfileXPlot.RiverMile)

            Dim dXValue As Double

            ' Modify series

            For Each Series As clsSeriesLongProfile In GraphTab.Series
                Series.ProfXPlot = GraphTab.ProfileXPlot
                Series.GetData()
                ' dXValue ends as the first X of the last series that has points, in the new X
                ' units.
                If Series.ZedCurve.Points.Count > 0 Then dXValue = Series.ZedCurve.Points(0).X
            Next

            ' Modify pane items

            For Each line As LineItem In GraphTab.Zed.GraphPane.CurveList
                ' Curves labelled "HIDDEN" get both points set to that X, so they stay at the same
                ' X as each other in the new units.
                If line.Label.Text = "HIDDEN" Then
                    line.Points(0).X = dXValue
                    line.Points(1).X = dXValue
                End If
            Next

            'Set Axis Labels
            Dim AxisExtra As clsAxis.structAxisExtra = clsAxis.AxisExtra(GraphTab.Zed.GraphPane.XAxis.Tag)
            ' The title is replaced only when auto title is on, so a user-set title stays. Index 0
            ' gives "River Mile", 1 "Segment Number".
            If AxisExtra.AutoTitle Then GraphTab.Zed.GraphPane.XAxis.Title.Text = CStr(Choose(CInt(GraphTab.ProfileXPlot) + 1, "River Mile", "Segment Number"))

            ' Animation limits, menus and profile scales are reset after the series hold their new
            ' X values.
            ResetAnimationLimits()

            'Update YAxes
            EnableMenus()
            EnableGraphMenus()
            GraphTab.ResetProfileScales()

            GraphTab.Zed.AxisChange()
            GraphTab.Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a fixed river mile span ending at the current maximum: Max 50 with a span of 10 sets
    ''' Min to 40. Auto scaling is turned off first so AxisChange keeps these limits.
    ''' </summary>
    Private Sub mnuGraphRMileRange_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuGraphRMileRange.DropDownItemClicked, tbRMileRange.DropDownItemClicked

        Try

            Dim i As Integer = DirectCast(sender, ToolStripDropDownItem).DropDownItems.IndexOf(e.ClickedItem)

            With ActiveGraphTab.Zed.GraphPane.XAxis.Scale
                .MinAuto = False
                .MaxAuto = False
                .Min = .Max - RMRange(i)
            End With

            CheckDropDownItem(Me.mnuGraphRMileRange, i)
            CheckDropDownItem(Me.tbRMileRange, i)

            ActiveGraphTab.Zed.GraphPane.AxisChange()
            ActiveGraphTab.Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Shows a fixed span from the current minimum: Min 100 with a span of 30 sets Max to 130; auto
    ''' scaling is off so AxisChange does not widen it again.
    ''' </summary>
    Private Sub mnuGraphTimeRange_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuGraphTimeRange.DropDownItemClicked, tbTimeRange.DropDownItemClicked
        Try

            Dim i As Integer = DirectCast(sender, ToolStripDropDownItem).DropDownItems.IndexOf(e.ClickedItem)

            With ActiveGraphTab.Zed.GraphPane.XAxis.Scale
                .MinAuto = False
                .MaxAuto = False
                .Max = .Min + TimeRange(i)
            End With

            CheckDropDownItem(Me.mnuGraphTimeRange, i)
            CheckDropDownItem(Me.tbTimeRange, i)

            ActiveGraphTab.Zed.GraphPane.AxisChange()
            ActiveGraphTab.Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the tab's time window from the clicked item's position, applies it to the series, ticks
    ''' both controls and sets the animation step from the TimeWindow entry for that window.
    ''' </summary>
    Private Sub mnuGraphTimeWindow_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuGraphTimeWindow.DropDownItemClicked, tbTimeWindow.DropDownItemClicked
        Try

            With ActiveGraphTab.AnimationInfo

                .TimeWindow = CType(DirectCast(sender, ToolStripDropDownItem).DropDownItems.IndexOf(e.ClickedItem), enumTimeWindow)
                ActiveGraphTab.SetSeriesTimeWindow(.TimeWindow)

                CheckDropDownItem(Me.mnuGraphTimeWindow, CInt(.TimeWindow))
                CheckDropDownItem(Me.tbTimeWindow, CInt(.TimeWindow))

                ActiveGraphTab.Zed.Refresh()
                SetAnimationTimeStep(CInt(TimeWindow(CInt(.TimeWindow))))
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try

    End Sub

    Private Sub mnuGraphType_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuGraphType.DropDownItemClicked, tbGraphType.DropDownItemClicked
        ' After a successful change the series manager opens, since the change has removed all
        ' series.
        If ChangeGraphType(CType(DirectCast(sender, ToolStripDropDownItem).DropDownItems.IndexOf(e.ClickedItem), enumGraphType)) Then mnuToolsManage.PerformClick()

    End Sub

    ''' <summary>
    ''' Changes the active tab's graph type, removing its series. Unless ExpertMode is on, a tab
    ''' with series asks first, and Cancel returns False with nothing changed. Returns True on
    ''' success and False on an error.
    ''' </summary>
    Friend Function ChangeGraphType(ByVal GraphType As enumGraphType) As Boolean

        Try
            ' Change active graph

            Dim GraphTab As clsGraphTab = ActiveGraphTab()

            If GraphTab.Series.Count > 0 AndAlso Not ExpertMode Then
                If WarningMsg(String.Concat("Changing graph types will cause all existing series to be removed. Are you sure you ", _
                             "want to continue?")) = DialogResult.Cancel Then Return False
            End If

            ' Series and pane curves are cleared together so the list and the drawing stay in
            ' step.
            GraphTab.Series.Clear()
            GraphTab.Zed.GraphPane.CurveList.Clear()

            ' The new type is set before LoadSettings and ResetYAxes, so both run with the new
            ' type.
            GraphTab.GraphType = GraphType

            LoadSettings()

            GraphTab.ResetYAxes()

            GraphTab.Zed.AxisChange()
            GraphTab.Zed.Refresh()

            GraphTab.Zed.GraphPane.Title.Text = ""

            GraphTab.AnimationInfo.ToolbarVisible = False

            ' The animation toolbar is turned on only for the BMD graph types, and only when a BMD
            ' table is open.
            Select Case GraphTab.GraphType
                Case enumGraphType.BMDProfile, enumGraphType.BMDTimeSeries, enumGraphType.BMDRled
                    For Each table As clsTable In OpenTables
                        If table.TableType = clsTable.enumTableType.BMD Then
                            GraphTab.AnimationInfo.ToolbarVisible = True
                            Exit For
                        End If
                    Next table
            End Select

            EnableMenus()
            EnableGraphMenus()

            ' DoEvents lets pending repaints run before the controls are ticked.
            Application.DoEvents()

            GraphTab = Nothing

            'Set Toolbar and toolbar button
            CheckDropDownItem(mnuGraphType, GraphType)
            CheckDropDownItem(tbGraphType, GraphType)

            'Set form's modified flag
            _IsModified = True

            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try

    End Function

#End Region

#Region " Menus - Toolbars & Status Bar"

    ''' <summary>
    ''' Mirrors the menu and context items: setting the other item's Checked raises this handler
    ''' again, but with an equal value nothing more changes, so it does not loop.
    ''' </summary>
    Private Sub mnuToolbarAnim_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarAnim.CheckedChanged, _
                                                                                                                  mnuTbAnim.CheckedChanged
        mnuToolbarAnim.Checked = DirectCast(sender, ToolStripMenuItem).Checked
        mnuTbAnim.Checked = DirectCast(sender, ToolStripMenuItem).Checked

        Me.tbAnim.Visible = mnuToolbarAnim.Checked
        ' The visibility is stored on the active tab only when there is one.
        If Not ActiveGraphTab() Is Nothing Then ActiveGraphTab.AnimationInfo.ToolbarVisible = mnuToolbarAnim.Checked

        If tbAnim.Visible AndAlso Not CheckAnimationBMDSeries() Then

        End If

    End Sub

    ''' <summary>
    ''' Same mirroring for the main toolbar.
    ''' </summary>
    Private Sub mnuToolbarMain_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarMain.CheckedChanged, _
                                                                                                                  mnuTbMain.CheckedChanged
        mnuToolbarMain.Checked = DirectCast(sender, ToolStripMenuItem).Checked
        mnuTbMain.Checked = DirectCast(sender, ToolStripMenuItem).Checked

        Me.tbMain.Visible = mnuToolbarMain.Checked

    End Sub

    ''' <summary>
    ''' Same mirroring for the status bar.
    ''' </summary>
    Private Sub mnuToolbarStatus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarStatus.CheckedChanged, _
                                                                                                                   mnuTbStatus.CheckedChanged
        mnuToolbarStatus.Checked = DirectCast(sender, ToolStripMenuItem).Checked
        mnuTbStatus.Checked = DirectCast(sender, ToolStripMenuItem).Checked

        statusMain.Visible = mnuToolbarStatus.Checked

    End Sub

    ''' <summary>
    ''' Shows or hides button captions on the main toolbar, mirrored like the other toolbar items.
    ''' </summary>
    Private Sub mnuToolbarText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolbarText.CheckedChanged, _
                                                                                                                  mnuTbText.CheckedChanged
        mnuToolbarText.Checked = DirectCast(sender, ToolStripMenuItem).Checked
        mnuTbText.Checked = DirectCast(sender, ToolStripMenuItem).Checked

        For Each ToolItem As ToolStripItem In tbMain.Items
            If Not TypeOf (ToolItem) Is ToolStripSeparator Then
                ' Late binding through CObj sets the size and display properties on any item type;
                ' separators are skipped.
                With CObj(ToolItem)
                    If mnuToolbarText.Checked Then
                        .AutoSize = False
                        ' Captioned buttons get a fixed 44 by 33 size; turning captions off
                        ' restores automatic sizing.
                        .height = 33
                        .Width = 44
                        .DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
                    Else
                        .AutoSize = True
                        .DisplayStyle = ToolStripItemDisplayStyle.Image
                    End If
                End With
            End If
        Next

    End Sub

#End Region

#Region " mnuTools "

    Private Sub mnuToolsManage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsManage.Click

        ManageSeries(False)

    End Sub

    ''' <summary>
    ''' Opens the series dialog and, once it closes, updates everything that depends on the series:
    ''' animation limits, tab tooltips, any open table and statistics forms, menus, the series list
    ''' and axes. The group is marked modified whether or not anything changed.
    ''' </summary>
    Friend Sub ManageSeries(ByVal ShowOpen As Boolean)

        With New frmSeries
            .ShowOpen = ShowOpen
            .ShowDialog(Me)
            ' DoEvents lets the form repaint after the dialog closes, before the updates run.
            Application.DoEvents()

            ResetAnimationLimits()
            SetTabTooltip()

            If Not TableForm Is Nothing Then TableForm.Refresh()
            If Not StatsForm Is Nothing Then StatsForm.Refresh()

            EnableMenus()
            EnableGraphMenus()

            FillSeriesList()

            SetAxisProperties()

            _IsModified = True

            .Dispose()

            If tbAnim.Visible Then ResetAnimationLimits()
        End With

    End Sub

    ''' <summary>
    ''' Opens the options dialog and disposes it afterwards.
    ''' </summary>
    Private Sub mnuToolsOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsOptions.Click

        With New frmOptions
            .ShowDialog(Me)
            .Dispose()
        End With

    End Sub

#End Region

#End Region

End Class
