Imports System.Drawing.Printing
Imports System.IO
Imports Xunit
Imports WRDB.Graph

''' <summary>Print and export, the Tools dialogs, Help and updates, driven from the graph window on a data file made here.</summary>
Public Class GraphPrintJobsTests
    Implements IDisposable

    ''' <summary>
    ''' The graph window under test, made new for each test by the constructor and disposed in
    ''' Dispose, and shared with the code under test through GraphForm.
    ''' </summary>
    Private ReadOnly f As frmGraph

    ''' <summary>The graph window with Data.csv open and DO at S1 and S2 drawn in its first tab.</summary>
    Public Sub New()
        ' A unique folder name from a new GUID keeps each test's Data.csv apart from any other
        ' run's.
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbprint_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' Three DO results per station, in time order: S1 at 1/1 06:00, 1/1 18:00 and 1/2 12:00,
        ' and S2 at 1/1 00:00, 1/2 00:00 and 1/2 12:00; the RCode column is left empty.
        File.WriteAllLines(Path.Combine(dir, "Data.csv"), {"Station_ID,PCode,Date_Time,Result,RCode",
            "S1,DO,2020-01-01 06:00,6,", "S1,DO,2020-01-01 18:00,8,", "S1,DO,2020-01-02 12:00,5,",
            "S2,DO,2020-01-01 00:00,7.5,", "S2,DO,2020-01-02 00:00,6,", "S2,DO,2020-01-02 12:00,4,"})
        Dim tbl As New clsTable("", True)
        ' CreateDatabaseTable takes the folder with a trailing backslash plus the file name, and
        ' the test stops here if the table cannot be made.
        Assert.True(tbl.CreateDatabaseTable(dir & "\", "Data.csv"))
        f = New frmGraph
        ' GraphForm is set before Show so the shared global points at this window from the start.
        GraphForm = f
        f.Show()
        ' DoEvents runs the queued window messages from Show before any series is added.
        Application.DoEvents()
        OpenTables.Add(tbl)
        For Each sta As String In {"S1", "S2"}
            ' One DO series for each station goes on left Y axis 1 of the active tab, and each
            ' AddSeries must return True.
            Assert.True(ActiveGraphTab.AddSeries(tbl, sta, "DO", Nothing, enumTimeWindow.All, sta, "DO", "", clsSeries.enumYAxis.Left, clsSeries.enumYAxisIndex.Axis_1, True))
        Next
        ActiveGraphTab.Refresh()
        f.EnableMenus()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The list of the other open forms is copied with ToList first, because closing a form
        ' changes Application.OpenForms while the loop is running; this also closes windows a test
        ' left open, such as the WRDB EXCEL one.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot f).ToList
            frm.Close()
        Next
        ' The table list, the window and GraphForm are all reset, so the next test's constructor
        ' starts from an empty state.
        OpenTables.Clear()
        f.Dispose()
        GraphForm = Nothing
    End Sub

    Private Shared Function Button(ByVal frm As Form, ByVal text As String) As Button
        ' Ampersand mnemonics are removed before comparing, so "&OK" matches "OK"; the result is
        ' Nothing when no button has that text.
        Return DialogDriver.AllControls(frm).OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = text)
    End Function

    ''' <summary>A modal form of type T: do what act says, then let the driver go on.</summary>
    Private Shared Function Answer(Of T As Form)(ByVal act As Action(Of T)) As Func(Of Form, Boolean)
        Return Function(frm As Form)
                   ' A form of another type returns False, which tells the driver that this
                   ' handler did not take it.
                   If Not TypeOf frm Is T Then Return False
                   act(DirectCast(frm, T))
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub PageSetupKeepsLayoutAndSetsPrintPage()
        ' Using disposes the layout form once the test has closed it.
        Using lay As New frmLayout With {.DefaultLayoutName = "Default"}
            lay.Show(f)
            lay.cboRows.Text = "2"
            lay.optPortrait.Checked = True
            lay.txtLeft.Text = "1"
            ' The settings are read back below only after Close, so clicking Close is what stores
            ' them.
            lay.btnClose.PerformClick()
        End Using
        Assert.Equal(2, Layouts("Default").NumRows)
        Assert.False(Layouts("Default").Landscape)
        Assert.False(f.PrintDoc.DefaultPageSettings.Landscape)
        ' PrintDocument margins are in hundredths of an inch, so the "1" typed into txtLeft shows
        ' up as 100.
        Assert.Equal(100, f.PrintDoc.DefaultPageSettings.Margins.Left)
    End Sub

    ''' <summary>File > Print: Page Setup, then the print dialog (its current page is asked for as one page here), then each tab in its cell.</summary>
    <Fact>
    Public Sub PrintDrawsEachTabOnItsPage()
        SaveSetting("WRDBGRAPH", "InfoMsgHidden", "Page Setup", "False")
        Dim preview As New PreviewPrintController
        ' PreviewPrintController draws the pages into in-memory images rather than sending them to
        ' a printer, and GetPreviewPageInfo returns them below.
        f.PrintDoc.PrintController = preview
        Dim printDialog As Func(Of Form, Boolean) = Function(x)
                                                        ' frmLayout is left out even when its caption reads
                                                        ' "Print", so that only its own Answer handler
                                                        ' closes it.
                                                        If x.Text <> "Print" OrElse TypeOf x Is frmLayout Then Return False
                                                        Button(x, "OK").PerformClick()
                                                        Return True
                                                    End Function
        ' The handlers are Page Setup first, then the print dialog, matching the order in which
        ' File > Print opens them.
        Using d As New DialogDriver(Answer(Of frmLayout)(Sub(x) x.btnClose.PerformClick()), printDialog)
            f.mnuFilePrint.PerformClick()
            Assert.True(d.Done)
            Assert.Empty(d.Messages)
        End Using
        Dim pages() As PreviewPageInfo = preview.GetPreviewPageInfo
        Assert.Single(pages)    'the current tab only: one graph per page
        ' The page image is copied into a Bitmap because GetPixel works only on a raster bitmap.
        Using bmp As New Bitmap(pages(0).Image)
            Dim info As Color = bmp.GetPixel(bmp.Width \ 2, bmp.Height \ 2)
            Assert.NotEqual(Color.White.ToArgb, info.ToArgb)                    'the graph fills the cell
            Assert.Equal(Color.White.ToArgb, bmp.GetPixel(bmp.Width - 3, bmp.Height - 3).ToArgb)     'the margin stays blank
        End Using
    End Sub

    <Fact>
    Public Sub SendImageWritesResizedFile()
        Dim png As String = Path.Combine(Path.GetTempPath, "wrdbimg_" & Guid.NewGuid.ToString("N") & ".png")
        Using d As New DialogDriver(Answer(Of frmImage)(Sub(x)
                                                              x.chkResize.Checked = True
                                                              ' 100 dpi times 3 by 2 inches gives the 300 by 200
                                                              ' pixel size checked below.
                                                              x.txtResolution.Text = "100" : x.txtWidth.Text = "3" : x.txtHeight.Text = "2"
                                                              x.cboLayout.SelectedIndex = 0
                                                              x.cboFormat.SelectedIndex = frmImage.enumFormat.File
                                                              x.btnOK.PerformClick()
                                                          End Sub), DialogDriver.SaveAs(png))
            f.mnuFileImage.PerformClick()
            Assert.True(d.Done)
        End Using
        ' Using releases the file lock that Image.FromFile holds.
        Using img As Image = Image.FromFile(png)
            ' Comparing the format GUID shows that the bytes really are PNG, not only that the
            ' name ends in .png.
            Assert.Equal(Imaging.ImageFormat.Png.Guid, img.RawFormat.Guid)
            Assert.Equal(New Size(300, 200), img.Size)
        End Using
    End Sub

    ''' <summary>Send Image resized to a fixed layout, from its second graph's tab: the image is the layout's page, both graphs side by side.</summary>
    <Fact>
    Public Sub SendImageOfFixedLayoutFromSecondTab()
        f.mnuTabCopy.PerformClick() 'Copy of Graph 1, now the selected tab
        ' One row and two columns give a page of two cells, one beside the other.
        Dim lay As New clsLayout("Two up") With {.NumRows = 1, .NumCols = 2}
        ' The first index picks page 0, and the cell index is (column, row); the cells name tabs
        ' by their text.
        lay.PageContents(0)(0, 0) = "Graph 1" : lay.PageContents(0)(1, 0) = "Copy of Graph 1"
        ' The layout goes into the shared Layouts collection and is taken out again in Finally, so
        ' other tests never see it.
        Layouts(lay.Name) = lay
        Dim png As String = Path.Combine(Path.GetTempPath, "wrdbimg_" & Guid.NewGuid.ToString("N") & ".png")
        Try
            Using New DialogDriver(Answer(Of frmImage)(Sub(x)
                                                             x.chkResize.Checked = True
                                                             ' 6 by 2 inches at 100 dpi gives 600 by 200 pixels,
                                                             ' so each cell is 300 wide and its centre lies at x
                                                             ' 150 or x 450, at y 100.
                                                             x.txtResolution.Text = "100" : x.txtWidth.Text = "6" : x.txtHeight.Text = "2"
                                                             x.cboLayout.Text = "Two up"
                                                             x.cboFormat.SelectedIndex = frmImage.enumFormat.File
                                                             x.btnOK.PerformClick()
                                                         End Sub), DialogDriver.SaveAs(png))
                f.mnuFileImage.PerformClick()
            End Using
            Using img As New Bitmap(png)
                Assert.Equal(New Size(600, 200), img.Size)
                Assert.NotEqual(Color.White.ToArgb, img.GetPixel(150, 100).ToArgb) 'Graph 1 in the left cell
                Assert.NotEqual(Color.White.ToArgb, img.GetPixel(450, 100).ToArgb) 'its copy in the right one
            End Using
        Finally
            Layouts.Remove(lay.Name)
        End Try
    End Sub

    ''' <summary>An auto-assigned layout of one graph a page prints each of the three graph tabs on its own page.</summary>
    <Fact>
    Public Sub AutoAssignPrintsEveryTab()
        ' Two copies plus the first tab make three graph tabs.
        f.mnuTabCopy.PerformClick() : f.mnuTabCopy.PerformClick()
        Layouts("One up") = New clsLayout("One up") With {.NumRows = 1, .NumCols = 1, .AutoAssign = True}
        Dim preview As New PreviewPrintController
        Try
            f.ActiveLayoutName = "One up"
            f.PrintDoc.PrintController = preview
            f.CurrentPageNum = 1 : f.MaxPageNum = 3 'All pages, as the print dialog sets them
            ' Print is called directly, with no print or Page Setup dialog in the way.
            f.PrintDoc.Print()
            Assert.Equal(3, preview.GetPreviewPageInfo.Length)
        Finally
            Layouts.Remove("One up")
        End Try
    End Sub

    <Fact>
    Public Sub SendToExcelShowsSeriesData()
        Using d As New DialogDriver()
            f.mnuFileExcel.PerformClick()
            ' Send to Excel opens its window without blocking, so the test waits until a form
            ' titled WRDB EXCEL exists.
            Assert.True(WaitFor(Function() Application.OpenForms.Cast(Of Form).Any(Function(x) x.Text = "WRDB EXCEL")))
            Assert.Empty(d.Messages)
        End Using
        Dim win As Form = Application.OpenForms.Cast(Of Form).First(Function(x) x.Text = "WRDB EXCEL")
        ' Every cell of every grid in the window is gathered, so the header can be found wherever
        ' it sits.
        Dim cells = DialogDriver.AllControls(win).OfType(Of DataGridView).SelectMany(Function(g) g.Rows.Cast(Of DataGridViewRow)).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)).ToList
        Dim head As DataGridViewCell = cells.First(Function(c) CStr(c.Value) = "DO at S1 Y")
        Dim sheet As DataGridView = head.DataGridView
        ' The three cells under the header hold S1's results as text, in file order: 6, 8, 5.
        Assert.Equal({"6", "8", "5"}, Enumerable.Range(1, 3).Select(Function(i) CStr(sheet(head.ColumnIndex, head.RowIndex + i).Value)))
    End Sub

    <Fact>
    Public Sub OptionsAreSavedAndReadBack()
        ' The stored value is flipped rather than set to a fixed value, so the test works from
        ' either starting state; Finally restores it.
        Dim before As String = GetSetting("WRDBGRAPH", "General", "ConfirmTables", "False")
        Try
            Using o As New frmOptions
                o.Show(f)
                o.chkConfirmTables.Checked = Not CBool(before)
                o.btnClose.PerformClick()
            End Using
            Using o As New frmOptions
                o.Show(f)
                Assert.Equal(Not CBool(before), o.chkConfirmTables.Checked)
            End Using
        Finally
            SaveSetting("WRDBGRAPH", "General", "ConfirmTables", before)
        End Try
    End Sub

    ''' <summary>A graph file opened as a template lists its tables, found or not, before they open.</summary>
    <Fact>
    Public Sub VerifyTablesListsTheGraphFilesTables()
        Dim file As String = Path.Combine(Path.GetTempPath, "wrdbverify_" & Guid.NewGuid.ToString("N") & ".graph")
        ' The graph file is written with the two DO series, so loading it brings back both of
        ' them.
        f.SaveSettings(file)
        Dim found As Object = Nothing
        Using d As New DialogDriver(Answer(Of frmVerifyTables)(Sub(x)
                                                                     ' The cell is read while the dialog is still open
                                                                     ' and must convert to True.
                                                                     found = x.dgTables(8, 0).Value
                                                                     x.OK_Button.PerformClick()
                                                                 End Sub))
            f.LoadSettings(file, False, True)
            Assert.True(d.Done)
            Assert.Empty(d.Messages)
        End Using
        Assert.True(CBool(found))
        Assert.Equal(2, ActiveGraphTab.Series.Count)
    End Sub

    <Fact>
    Public Sub BuildGraphsForPickedStations()
        Using d As New DialogDriver(Answer(Of frmSelectStaPCode)(Sub(x)
                                                                       ' Only S2 is unchecked, leaving S1 as the station to
                                                                       ' build a graph for.
                                                                       x.chkStation.SetItemChecked(x.chkStation.Items.IndexOf("S2"), False)
                                                                       x.btnOK.PerformClick()
                                                                   End Sub))
            f.mnuToolsBuildMultiSP.PerformClick()
            Assert.True(d.Done)
        End Using
        Dim tabs = f.TabGraph.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToList
        Assert.Contains("DO at S1", tabs)
        Assert.DoesNotContain("DO at S2", tabs)
    End Sub

    <Fact>
    Public Sub SubtractTwoSelectedSeries()
        ' frmSeries is shown owned by the graph window, and its Subtract menu opens the two-series
        ' dialog as a modal form.
        Using s As New frmSeries
            s.Show(f)
            Using d As New DialogDriver(Answer(Of frmSelect2Series)(Sub(x)
                                                                          x.lstSeries1.SelectedIndex = 0
                                                                          x.lstSeries2.SelectedIndex = 1
                                                                          x.btnOK.PerformClick()
                                                                      End Sub))
                s.mnuCalcSubtract.PerformClick()
                Assert.True(d.Done)
            End Using
        End Using
        Dim diff As clsSeries = ActiveGraphTab.Series.Cast(Of clsSeries).Single(Function(x) x.IsCalc)
        Assert.Equal("DO at S1 - DO at S2", diff.Label)
        ' S2 goes from 7.5 at 1/1 00:00 to 6 at 1/2 00:00, and 06:00 is a quarter of that span,
        ' giving 7.5 + 0.25 × (6 − 7.5) = 7.125; S1's first point at 06:00 is 6, so the first
        ' difference is −1.125, checked to 6 decimal places.
        Assert.Equal(6 - 7.125, diff.ZedCurve.Points(0).Y, 6)   'S2 interpolated at 1/1 06:00
    End Sub

    <Fact>
    Public Sub NewTabTakesTypeFromGraphTypeDialog()
        Using d As New DialogDriver(Answer(Of frmGraphType)(Sub(x)
                                                                  x.txtName.Text = "Hist"
                                                                  x.cboGraphType.SelectedIndex = enumGraphType.Histogram
                                                                  x.btnOK.PerformClick()
                                                              End Sub),
                                    Answer(Of frmSeries)(Sub(x) x.Close()))
            ' PromptNewTab is not public, so it is called by reflection with no arguments.
            GetType(frmGraph).GetMethod("PromptNewTab", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, Nothing)
            Assert.True(d.Done)
        End Using
        Assert.Equal("Hist", f.TabGraph.SelectedTab.Text)
        Assert.Equal(enumGraphType.Histogram, ActiveGraphTab.GraphType)
    End Sub

    ''' <summary>Help > Contents and What's This without a help file, and Help > About.</summary>
    <Fact>
    Public Sub HelpWithoutHelpFileTellsTheUser()
        Dim about As String = Nothing
        Using d As New DialogDriver(Answer(Of frmAbout)(Sub(x)
                                                              about = x.lblVersion.Text
                                                              x.btnOK.PerformClick()
                                                          End Sub))
            f.mnuHelpContents.PerformClick()
            f.mnuHelpAbout.PerformClick()
            Assert.True(d.Done)
            ' Help > Contents gives exactly one message, the one about the missing help file,
            ' while About is taken by the handler.
            Assert.Contains("WRDBGraph.chm) was not found", Assert.Single(d.Messages))
        End Using
        Assert.Matches("^Version \d", about)
        ' What's This opens no dialog; it only turns the window's cursor into the Help cursor.
        f.mnuHelpWhatsThis.PerformClick()
        Assert.Equal(Cursors.Help, f.Cursor)
    End Sub

    ''' <summary>Check for Updates in a folder of setups: the newer one of this version is fetched and the program closes to run it.</summary>
    <Fact>
    Public Sub UpdateFromFolderFetchesNewerSetup()
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbupd_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim v As Version = GetType(frmGraph).Assembly.GetName.Version
        Dim newer As String = String.Format("Setup WRDBGraph {0}_{1}_{2}_{3}.exe", v.Major, v.Minor, v.Build, v.Revision + 5)
        File.WriteAllText(Path.Combine(dir, newer), "setup")
        ' A second setup, with only revision + 1, is also newer than the running version but older
        ' than the first; the content check below shows that the highest one was chosen.
        File.WriteAllText(Path.Combine(dir, String.Format("Setup WRDBGraph {0}_{1}_{2}_{3}.exe", v.Major, v.Minor, v.Build, v.Revision + 1)), "older")
        Dim before As String = GetSetting("WRDBGRAPH", "General", "UpdateLocation", "")
        SaveSetting("WRDBGRAPH", "General", "UpdateLocation", dir.Replace("/", "\"))
        Try
            Using d As New DialogDriver()
                ' Exactly one message appears, and it names the version of the setup that was
                ' fetched.
                Assert.True(UpdatesInstalled(False))
                Assert.Contains("(Version " & New Version(v.Major, v.Minor, v.Build, v.Revision + 5).ToString & ")", Assert.Single(d.Messages))
            End Using
            Assert.EndsWith("Install.vbs""", ShutdownCommandline)
            ' The fetched file lands in "Setup Files" under the program folder, and its text
            ' "setup" proves that the + 5 file was copied.
            Assert.Equal("setup", File.ReadAllText(Path.Combine(My.Application.Info.DirectoryPath, "Setup Files", newer)))
        Finally
            ShutdownCommandline = ""
            ' When no location was stored before, the key is deleted rather than saved empty.
            If before = "" Then DeleteSetting("WRDBGRAPH", "General", "UpdateLocation") Else SaveSetting("WRDBGRAPH", "General", "UpdateLocation", before)
        End Try
    End Sub

End Class
