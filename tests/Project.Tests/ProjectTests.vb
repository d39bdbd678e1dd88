Imports System.IO
Imports WRDB.DBProviders
Imports WRDB.Project
Imports Xunit

Public Class ProjectTests

    ''' <summary>A temporary SQLite project in a new folder</summary>
    Private Shared Function NewProject() As clsProject
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbprj_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim prj As New clsProject("Test", True, "")
        Assert.True(prj.CreateTempProject(clsDB.enumDBType.SQLite, Path.Combine(dir, "Project.sqlite")))
        Return prj
    End Function

    <Fact>
    Public Sub TempProjectTableInsertCommitReadBack()
        Dim prj As clsProject = NewProject()
        ' The data table name is built from the project's prefix plus a name.
        Dim tbl As String = clsProject.DataPrefix & "Lab_Results"
        prj.CreateTable(tbl)
        Dim dt As New clsDataTable(prj, tbl)
        Dim rec As New clsDataRecord
        rec.StationID = "S1" : rec.PCode = "TP" : rec.DateTime = #5/1/2020 10:30:00 AM# : rec.Result = 0.25
        ' LEWPct is set to DBNull, and the check at 301 reads it back as a null column.
        rec.RCode = "<" : rec.CCode = "C" : rec.Agency = "EPA" : rec.LEWPct = DBNull.Value : rec.DepthM = 1.5
        dt.InsertRecordFast(rec)
        ' Result is passed as the string "7.5" and read back as the double 7.5. Agency and SCode
        ' in this form are what 305 and 306 check.
        dt.InsertRecordFast(New clsDataRecord("S2", #6/2/2020#, "DO", "7.5", "Q", "", Nothing, 2.0, "USGS", Nothing, Nothing, Nothing, "Avg", Nothing))
        dt.Close(clsDataTable.enumEndTransaction.Commit, False)
        ' The rows were already committed, so the rollback-and-close that follows leaves both rows
        ' in place.
        dt.Close(clsDataTable.enumEndTransaction.RollbackAndClose, True)

        ' {0} is filled with the table name. Ordering by Station_ID makes S1 the first row read.
        Dim r As Common.DbDataReader = prj.DB.ExecuteReader("SELECT Station_ID, PCode, Date_Time, Result, RCode, Agency, LEW_Pct, Depth_M, SCode FROM {0} ORDER BY Station_ID", tbl)
        Assert.True(r.Read)
        Assert.Equal("S1", r.GetString(0))
        Assert.Equal(#5/1/2020 10:30:00 AM#, r.GetDateTime(2))
        Assert.Equal(0.25, r.GetDouble(3))
        Assert.Equal("<", r.GetString(4))
        Assert.True(r.IsDBNull(6))
        Assert.True(r.Read)
        Assert.Equal("DO", r.GetString(1))
        Assert.Equal(7.5, r.GetDouble(3))
        Assert.Equal("USGS", r.GetString(5))
        Assert.Equal("Avg", r.GetString(8))
        Assert.False(r.Read)
        ' The reader is closed before the next query runs on the same database.
        r.Close()
        'a date range that starts on the record's own time keeps it (clsDB.DateTime writes SQLite dates as they are stored)
        Assert.Equal(1L, CLng(prj.DB.ExecuteScalar("SELECT COUNT(*) FROM {0} WHERE Date_Time BETWEEN {1} AND {2}", tbl, prj.DB.DateTime(#5/1/2020 10:30:00 AM#), prj.DB.DateTime(#5/2/2020#))))
    End Sub

    <Fact>
    Public Sub CancelLeavesTableEmptyAndPermanentCommitStampsRecords()
        Dim prj As clsProject = NewProject()
        Dim dt As New clsDataTable(prj, "Data")
        dt.InsertRecordFast(New clsDataRecord("S1", #1/1/2020#, "TP", 1.0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        ' Cancel discards the inserted record, leaving the table with 0 rows.
        dt.Close(clsDataTable.enumEndTransaction.Cancel, False)
        Assert.Equal(0L, CLng(prj.DB.ExecuteScalar("SELECT COUNT(*) FROM Data")))

        dt = New clsDataTable(prj, "Data")
        dt.InsertRecordFast(New clsDataRecord("S1", #1/1/2020#, "TP", 1.0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        ' With the second argument True, the commit fills Create_Update on every row. The total of
        ' 1 also shows the cancelled record never came back.
        dt.Close(clsDataTable.enumEndTransaction.Commit, True)
        Assert.Equal(0L, CLng(prj.DB.ExecuteScalar("SELECT COUNT(*) FROM Data WHERE Create_Update IS NULL")))
        Assert.Equal(1L, CLng(prj.DB.ExecuteScalar("SELECT COUNT(*) FROM Data")))
    End Sub

End Class
