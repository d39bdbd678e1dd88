Imports System.IO
Imports WRDB.Controls
Imports WRDB.MSExcel
Imports Xunit
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ExcelTests
    Implements IDisposable

    ''' <summary>
    ''' Closes every form still open after a test, including windows the export opened. ToList
    ''' copies the collection first, because closing a form removes it from OpenForms during the
    ''' loop.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            f.Close()
        Next
    End Sub

    ' The workbook clsExcel filled (the stand-in Excel it made with CreateObject).
    Private Shared Function Book(ByVal xl As clsExcel) As Excel.Workbook
        ' Reads the private Book field through reflection. The Object that GetValue returns is
        ' converted to Workbook late-bound.
        Return GetType(clsExcel).GetField("Book", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(xl)
    End Function

    <Fact>
    Public Sub GridEditorSendsGridToExcel()
        Using frm As New Form, dgv As New DataGridView With {.Dock = DockStyle.Fill}
            frm.Controls.Add(dgv)
            frm.Show()
            Dim ed As New DGVEditor(dgv)
            ' Two columns without numbered row headers, and two rows.
            ed.SetHeadings("Station~Result", False, 2)
            dgv(0, 0).Value = "S1" : dgv(1, 0).Value = 1.5
            dgv(0, 1).Value = "S2" : dgv(1, 1).Value = 2.5
            dgv(1, 1).Style.BackColor = Color.Yellow
            Dim complete As Boolean = False
            ' The export ends later, so WaitFor polls until ProgressComplete has fired and the
            ' "WRDB EXCEL" window is open.
            AddHandler ed.ProgressComplete, Sub(s) complete = True
            ' No answers are given, so an empty Messages list shows that no message box came up.
            Using d As New DialogDriver()
                Dim itm As ToolStripItem = dgv.ContextMenuStrip.Items("Excel")
                GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(itm.Owner, New Object() {New ToolStripItemClickedEventArgs(itm)})
                Assert.True(WaitFor(Function() complete AndAlso Application.OpenForms.Cast(Of Form).Any(Function(f) f.Text = "WRDB EXCEL")))
                Assert.Empty(d.Messages)
            End Using
            ' The stand-in's window shows the sheet that arrived.
            Dim win As Form = Application.OpenForms.Cast(Of Form).First(Function(f) f.Text = "WRDB EXCEL")
            Dim sheet As DataGridView = DialogDriver.AllControls(win).OfType(Of DataGridView).First
            ' Sheet row 0 holds the headings, so grid row 1 shows up in sheet row 2. The number
            ' 2.5 arrives as the text "2.5".
            Assert.Equal("Station", sheet(0, 0).Value)
            Assert.Equal("Result", sheet(1, 0).Value)
            Assert.Equal("S2", sheet(0, 2).Value)
            Assert.Equal("2.5", sheet(1, 2).Value)
            ' Colours are compared by ARGB because Color equality also compares the colour's name,
            ' and Color.Yellow would not equal a colour built from ARGB values.
            Assert.Equal(Color.Yellow.ToArgb, sheet(1, 2).Style.BackColor.ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub DataTableToWorkbookFile()
        ' A GUID in "N" format gives each run its own file name in the temp folder.
        Dim file As String = Path.Combine(Path.GetTempPath, "wrdbxl_" & Guid.NewGuid.ToString("N") & ".xls")
        Dim dt As New DataTable
        dt.Columns.Add("Station_ID", GetType(String))
        dt.Columns.Add("Result", GetType(Double))
        dt.Rows.Add("A", 1.25)
        dt.Rows.Add("B", 7)
        Using d As New DialogDriver()
            Dim xl As New clsExcel(file)
            Assert.True(xl.ExportDataTable(dt))
            xl.Save()
            Assert.Empty(d.Messages)
            Dim ws As Excel.Worksheet = Book(xl).Worksheets(1)
            ' Cells are indexed from 1: row 1 holds the column names and row 3 the second data
            ' row.
            Assert.Equal("Result", ws.Cells(1, 2).Value)
            Assert.Equal("B", ws.Cells(3, 1).Value)
            Assert.Equal(New List(Of String) From {"Sheet1"}, xl.SheetNames)
        End Using
        ' After Save, the file holds a "[Sheet1]" section followed by tab-separated rows, with 7
        ' written as "7".
        Assert.Equal("[Sheet1]|Station_ID" & vbTab & "Result|A" & vbTab & "1.25|B" & vbTab & "7", String.Join("|", IO.File.ReadAllLines(file)))
    End Sub

    <Fact>
    Public Sub ZedChartToDataAndChartSheets()
        Using frm As New Form, zed As New ZedGraph.ZedGraphControl With {.Dock = DockStyle.Fill}
            frm.Controls.Add(zed)
            frm.Show()
            With zed.GraphPane
                .Title.Text = "DO at two stations"
                .YAxis.Title.Text = "DO (mg/L)"
                ' S1 has three points, a dashed line and circle markers. S2 has no markers, and
                ' its second Y is Double.MaxValue.
                .AddCurve("S1", New Double() {1, 2, 3}, New Double() {5, 6, 7}, Color.Blue, ZedGraph.SymbolType.Circle).Line.Style = Drawing2D.DashStyle.Dash
                .AddCurve("S2", New Double() {1, 2}, New Double() {8, Double.MaxValue}, Color.Red, ZedGraph.SymbolType.None)
                zed.AxisChange()
            End With
            Using d As New DialogDriver()
                Dim xl As New clsExcel
                Assert.True(xl.ExportZedChart(zed, "Test"))
                Assert.Empty(d.Messages)
                Dim wb As Excel.Workbook = Book(xl)
                ' The chart sheet comes before the data sheet. Worksheets(1) is still the data
                ' sheet, because chart sheets are not part of Worksheets.
                Assert.Equal(New String() {"Test Chart", "Test Data"}, wb.Sheets.Cast(Of Object).Select(Function(s) CStr(s.Name)).ToArray)
                Dim ws As Excel.Worksheet = wb.Worksheets(1)
                Assert.Equal("S1 X", ws.Cells(1, 1).Value)
                ' S1's Y values take rows 2..4 of column 2, so its third value, 7, sits in row 4
                ' as text.
                Assert.Equal("7", ws.Cells(4, 2).Value)
                Assert.Equal("S2 Y", ws.Cells(1, 5).Value)
                ' S2's Double.MaxValue point leaves its cell in row 3 empty.
                Assert.Null(ws.Cells(3, 5).Value)
                Dim ch As Excel.Chart = wb.Charts(1)
                Assert.Equal("DO at two stations", ch.ChartTitle.Text)
                Assert.Equal(2, ch.SeriesCollection.Count)
                With ch.SeriesCollection(1)
                    Assert.Equal("S1", .Name)
                    ' The X range is given in R1C1 notation: rows 2..4 of column 1 on the data
                    ' sheet.
                    Assert.Equal("Test Data!R2C1:R4C1", .XValues.ToString)
                    Assert.Equal(Excel.XlMarkerStyle.xlMarkerStyleCircle, .MarkerStyle)
                    Assert.Equal(Excel.XlLineStyle.xlDash, .Border.LineStyle)
                End With
                ' A curve with SymbolType.None becomes a line chart series without markers.
                Assert.Equal(Excel.XlChartType.xlXYScatterLinesNoMarkers, ch.SeriesCollection(2).ChartType)
                ' Axes(2, 1) is the value axis (xlValue) in the primary group (xlPrimary).
                Assert.Equal("DO (mg/L)", ch.Axes(2, 1).AxisTitle.Text)
            End Using
        End Using
    End Sub
    <Fact>
    Public Sub NewNamedWorkbookIsWrittenOnClose()
        Dim file As String = Path.Combine(Path.GetTempPath, "wrdbxl_" & Guid.NewGuid.ToString("N") & ".xls")
        Using d As New DialogDriver()
            ' Close saves first; releasing the stand-in's objects as COM objects then reports an error.
            Dim xl As New clsExcel(file, "Results")
            ' Close writes the new workbook to the file, with a "[Results]" section named after
            ' the sheet.
            xl.Close()
        End Using
        Assert.Contains("[Results]", IO.File.ReadAllLines(file))
    End Sub

    <Fact>
    Public Sub ChartIntoOpenedWorkbookKeepsItsSheets()
        Dim file As String = Path.Combine(Path.GetTempPath, "wrdbxl_" & Guid.NewGuid.ToString("N") & ".xls")
        ' An existing file with two sections is opened. The chart export adds a "[Test Data]"
        ' section and keeps the old lines.
        IO.File.WriteAllLines(file, {"[Notes]", "kept", "[More]", "also kept"})
        Using frm As New Form, zed As New ZedGraph.ZedGraphControl
            frm.Controls.Add(zed)
            zed.GraphPane.AddCurve("S1", New Double() {1, 2}, New Double() {5, 6}, Color.Blue)
            Using d As New DialogDriver()
                Dim xl As New clsExcel(file)
                Assert.True(xl.ExportZedChart(zed, "Test"))
                xl.Close()
            End Using
        End Using
        Dim lines() As String = IO.File.ReadAllLines(file)
        Assert.Contains("[Notes]", lines)
        Assert.Contains("also kept", lines)
        Assert.Contains("[Test Data]", lines)
    End Sub
End Class
