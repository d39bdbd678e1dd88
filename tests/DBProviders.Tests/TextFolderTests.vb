Imports System.IO
Imports WRDB.DBProviders
Imports Xunit

Public Class TextFolderTests

    ''' <summary>A folder holding Data.{ext} with the given delimiter, opened as 004 clsTable opens it (folder with a trailing \).</summary>
    Private Shared Function OpenFolder(ByVal Kind As clsDB.enumDBType, ByVal Ext As String, ByVal Sep As String) As clsDB
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbtext_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        ' The first two rows use month/day/year text and the third year-month-day; RCode is empty
        ' or "<".
        File.WriteAllLines(Path.Combine(dir, "Data." & Ext), {
            String.Join(Sep, "Station_ID", "PCode", "Date_Time", "Result", "RCode"),
            String.Join(Sep, "ST1", "DO", "01/02/2020 10:00", "7.5", ""),
            String.Join(Sep, "ST1", "DO", "01/03/2020 10:00", "8", "<"),
            String.Join(Sep, "ST2", "TEMP", "2020-01-04 00:00", "12.25", "")})
        ' The provider's data source is the folder, not a file; the Data file inside it is queried
        ' as a table.
        Return clsDB.GetDataProvider(Kind, dir & "\")
    End Function

    Private Shared Sub QueryData(ByVal db As clsDB, ByVal Table As String)
        ' Column names come back upper-case.
        Assert.Contains("DATE_TIME", db.GetColumnList(Table))
        Assert.True(db.TableExists(Table))
        ' Only ST1/DO rows whose Date_Time lies between the two db.DateTime literals are selected.
        Dim sql As String = String.Format("SELECT Date_Time,RCode,Result FROM {0} WHERE Station_ID='{1}' AND PCode='{2}' AND Date_Time BETWEEN {3} AND {4} ORDER BY Date_Time",
                                          db.AddBrackets(Table), "ST1", "DO", db.DateTime(#1/2/2020 10:00:00 AM#), db.DateTime(#1/3/2020 10:00:00 AM#))
        Dim dt As New DataTable
        Assert.True(db.AddTable(dt, sql))
        ' Both ends of BETWEEN count: the 01/02 and 01/03 10:00 rows both match, giving 2 rows;
        ' ST2's TEMP row is excluded by station and PCode.
        Assert.Equal(2, dt.Rows.Count)
        ' The second row is the 01/03 record, with Result 8 and RCode "<".
        Assert.Equal(#1/3/2020 10:00:00 AM#, CDate(dt.Rows(1)("Date_Time")))
        Assert.Equal(8.0, CDbl(dt.Rows(1)("Result")))
        Assert.Equal("<", dt.Rows(1)("RCode"))
    End Sub

    <Fact>
    Public Sub CsvFolderQuery()
        ' The table name is the file name with its dot turned into #, in brackets.
        QueryData(OpenFolder(clsDB.enumDBType.CSV, "csv", ","), "[Data#csv]")
    End Sub

    <Fact>
    Public Sub TabFolderQuery()
        QueryData(OpenFolder(clsDB.enumDBType.Text, "txt", vbTab), "[Data#txt]")
    End Sub

End Class
