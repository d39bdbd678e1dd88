Imports System.IO
Imports Xunit
Imports WRDB.Graph

''' <summary>The program's start with a .graph file, and opening tables of a database file.</summary>
Public Class StartTests

    ''' <summary>
    ''' Each call makes a new empty folder under the temp path, named from a GUID in "N" form (hex
    ''' digits, no dashes), so tests never share files.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbgraph_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>A graph saved by one window opens, with its series and its date axis, in the window the start makes with LoadFile.</summary>
    <Fact>
    Public Sub GraphFileNamedAtStartIsOpened()
        Dim dir As String = NewFolder()
        ' Four rows: three DO readings for S1 at different times and one for S2, so a series for
        ' S1 alone must hold exactly three points.
        File.WriteAllLines(Path.Combine(dir, "Data.csv"), {"Station_ID,PCode,Date_Time,Result,RCode",
            "S1,DO,2020-01-01 06:00,6,", "S1,DO,2020-01-01 18:00,8,", "S1,DO,2020-01-02 12:00,5,", "S2,DO,2020-01-01 00:00,7,"})
        Dim GraphFile As String = Path.Combine(dir, "DO.graph")

        Dim f As New frmGraph
        ' GraphForm is set before Show and cleared after Dispose, so during each block the shared
        ' form is the window being driven.
        GraphForm = f
        Try
            f.Show()
            ' Processes pending window messages so the shown form has settled before tables and
            ' series are added.
            Application.DoEvents()
            Dim tbl As New clsTable("", True)
            ' The folder is passed with a trailing backslash and the file name on its own; the
            ' call must report success before the table is used.
            Assert.True(tbl.CreateDatabaseTable(dir & "\", "Data.csv"))
            OpenTables.Add(tbl)
            ' Only S1/DO is plotted, which is the series the reopened window has to rebuild.
            f.AddSeries("S1", "DO")
            f.SaveSettings(GraphFile, False, False)
        Finally
            ' The table list is emptied between the windows, so the single table counted at 46 can
            ' only have come from reading the .graph file.
            OpenTables.Clear()
            f.Dispose()
            GraphForm = Nothing
        End Try

        f = New frmGraph
        ' LoadFile is set before Show, so the file is read while the window starts rather than by
        ' a later call.
        f.LoadFile = GraphFile
        GraphForm = f
        Try
            f.Show()
            Application.DoEvents()
            Dim tab As clsGraphTab = ActiveGraphTab()
            Assert.Equal(1, OpenTables.Count)
            Assert.Equal(1, tab.Series.Count)
            ' S1's rows sorted by time are 06:00 = 6, 18:00 = 8 and next day 12:00 = 5, so the
            ' third point (index 2) has Y = 5.
            Assert.Equal(3, tab.Zed.GraphPane.CurveList(0).NPts)
            Assert.Equal(5.0, tab.Zed.GraphPane.CurveList(0).Points(2).Y)
            Assert.Equal(ZedGraph.AxisType.Date, tab.Zed.GraphPane.XAxis.Type)
        Finally
            OpenTables.Clear()
            f.Dispose()
            GraphForm = Nothing
        End Try
    End Sub

    ''' <summary>frmSelectTable lists a database file's tables and opens the picked one as a table of the graph.</summary>
    <Fact>
    Public Sub SelectTableOpensTableOfDatabaseFile()
        Dim FileName As String = Path.Combine(NewFolder(), "wq.sdb")
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & FileName)
            cn.Open()
            Using cmd = cn.CreateCommand
                cmd.CommandText = "CREATE TABLE Results (Station_ID TEXT, PCode TEXT, Date_Time DATETIME, Result REAL, RCode TEXT);" &
                                  "INSERT INTO Results VALUES ('S1', 'TEMP', '2020-01-01 00:00:00', 10.5, NULL);" &
                                  "CREATE TABLE Other (x INTEGER);"
                cmd.ExecuteNonQuery()
            End Using
        End Using

        Using f As New frmSelectTable(FileName, True)
            f.Show()
            Application.DoEvents()
            ' Results was created before Other, yet the list is expected in name order.
            Assert.Equal({"Other", "Results"}, f.lstTables.Items.Cast(Of String).ToArray)
            f.lstTables.SelectedItem = "Results"
            f.btnOK.PerformClick()
            Assert.Equal(DialogResult.OK, f.DialogResult)
            Assert.Equal(1, f.SelectedTables.Count)
            ' ToString gives the file name followed by the table name in brackets.
            Assert.Equal("wq.sdb [Results]", f.SelectedTables(0).ToString)
            ' The one inserted row makes S1 the only station the opened table reports.
            Assert.Equal({"S1"}, f.SelectedTables(0).GetStationList("").ToArray)
        End Using
    End Sub

End Class
