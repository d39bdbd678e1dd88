Imports System.IO
Imports WRDB.DBProviders
Imports WRDB.Project
Imports Xunit

Public Class CriteriaTests

    ''' <summary>
    ''' Shared by the Stations table and the leading columns of the Criteria table; every one of
    ''' these columns is created as a string.
    ''' </summary>
    Private Const StationFields As String = "Station_ID,Station_Type,HUC,Branch_ID,Reach_ID,Agency,Remarks,Other,WaterBodyType,Basin_Name,County_Name,EcoRegion,PlanRegion"

    ''' <summary>
    ''' Project with data for S1/TP and S1/DO; PCodes TP (limit 0.2, 0-1) and DO (limit 0.5, 5-99);
    ''' RCode "&lt;" (non-detect result, multiplier 0.5); Criteria rows for station S1, TP: 0.01-0.1, group "Trout", and for July
    ''' at the same priority 0.02-0.08, group "Warm".
    ''' </summary>
    Private Shared Function NewCriteria() As clsCriteria
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbcrit_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim prj As New clsProject("Test", True, "")
        Assert.True(prj.CreateTempProject(clsDB.enumDBType.SQLite, Path.Combine(dir, "Project.sqlite")))
        ' Short aliases for the three column types used in the table definitions below.
        Dim S As clsDB.enumColType = clsDB.enumColType.String, D As clsDB.enumColType = clsDB.enumColType.Double, B As clsDB.enumColType = clsDB.enumColType.Boolean
        With prj.DB
            ' The '<' code is set up as a non-detect result with a multiplier of 0.5; that is the
            ' value NonDetectResultIsMultiplied traces.
            .CreateTable("RCodes", {"RCode", "Calc_Stats", "NonDetect_PCode", "NonDetect_Result", "Detect_Mult"}, {S, B, B, B, D})
            .ExecuteNonQuery("INSERT INTO RCodes VALUES ('<', 1, 0, 1, 0.5)")
            .CreateTable("PCodes", {"PCode", "Det_Limit", "Min_Criteria", "Max_Criteria"}, {S, D, D, D})
            .ExecuteNonQuery("INSERT INTO PCodes VALUES ('TP', 0.2, 0, 1)")
            .ExecuteNonQuery("INSERT INTO PCodes VALUES ('DO', 0.5, 5, 99)")
            Dim st() As String = StationFields.Split(","c)
            .CreateTable("Stations", st, Array.ConvertAll(st, Function(x) S))
            .ExecuteNonQuery("INSERT INTO Stations (Station_ID, Station_Type) VALUES ('S1', 'River')")
            ' Criteria gets the station columns plus six more; the type list is built the same
            ' way, so Priority and both limits are doubles.
            .CreateTable("Criteria", st.Concat({"PCode", "Month_List", "CritGroup", "Priority", "Min_Criteria", "Max_Criteria"}).ToArray,
                         Array.ConvertAll(st, Function(x) S).Concat({S, S, S, D, D, D}).ToArray)
            .ExecuteNonQuery("INSERT INTO Criteria (Station_ID, PCode, Month_List, CritGroup, Priority, Min_Criteria, Max_Criteria) VALUES ('S1', 'TP', '', 'Trout', 1, 0.01, 0.1)")
            ' The second Criteria row is written through an explicitly opened connection, which is
            ' closed again once the command has run.
            .Connection.Open()
            Using cmd As Common.DbCommand = .Connection.CreateCommand()
                cmd.CommandText = "INSERT INTO Criteria (Station_ID, PCode, Month_List, CritGroup, Priority, Min_Criteria, Max_Criteria) VALUES (?, ?, ?, ?, ?, ?, ?)"
                ' Values bind to the positional ? marks in order: Month_List "7", CritGroup Warm,
                ' Priority 1 (same as the Trout row), range 0.02 to 0.08.
                For Each v As Object In {"S1", "TP", "7", "Warm", 1, 0.02, 0.08}
                    Dim prm As Common.DbParameter = cmd.CreateParameter()
                    prm.Value = v
                    cmd.Parameters.Add(prm)
                Next
                cmd.ExecuteNonQuery()
            End Using
            .Connection.Close()
        End With
        ' One TP and one DO record for S1 on 5/1/2020 are committed before the criteria object is
        ' built over the "Data" table.
        Dim dt As New clsDataTable(prj, "Data")
        dt.InsertRecordFast(New clsDataRecord("S1", #5/1/2020#, "TP", 0.05, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        dt.InsertRecordFast(New clsDataRecord("S1", #5/1/2020#, "DO", 8.0, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
        dt.Close(clsDataTable.enumEndTransaction.Commit, False)
        Return New clsCriteria(prj, "Data")
    End Function

    <Fact>
    Public Sub StationCriterionFound()
        Using crit As clsCriteria = NewCriteria()
            Dim result As Double = 0.05, min, max As Double, group As String = ""
            ' May is outside the July row's month list, so only the year-round row matches, giving
            ' 0.01 to 0.1 and group Trout.
            Assert.True(crit.TryGetCriteria("S1", "TP", #5/1/2020#, "", result, min, max, group))
            Assert.Equal(0.01, min)
            Assert.Equal(0.1, max)
            Assert.Equal("Trout", group)
            ' In July the month's row comes before the year-round row of the same priority
            Assert.True(crit.TryGetCriteria("S1", "TP", #7/1/2020#, "", result, min, max, group))
            Assert.Equal("Warm", group)
            Assert.Equal(0.08, max)
            ' Without a Criteria row the PCode's own range applies
            Assert.True(crit.TryGetCriteria("S1", "DO", #5/1/2020#, "", result, min, max, group))
            ' DO has no Criteria row, so the range comes from its PCodes row: 5 to 99.
            Assert.Equal(5.0, min)
            Assert.Equal(99.0, max)
        End Using
    End Sub

    <Fact>
    Public Sub NonDetectResultIsMultiplied()
        Using crit As clsCriteria = NewCriteria()
            Dim result As Double = 0.3, min, max As Double, group As String = "", nondetect As Boolean
            ' The result goes in as 0.3 and comes back multiplied by the '<' code's 0.5. Because
            ' it is a floating-point product, it is compared to 10 decimal places.
            Assert.True(crit.TryGetCriteria("S1", "TP", #5/1/2020#, "<", result, min, max, group, nondetect))
            Assert.Equal(0.15, result, 10)
            Assert.True(nondetect)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownPCodeHasNoCriteria()
        Using crit As clsCriteria = NewCriteria()
            Dim result As Double = Double.MinValue, min, max As Double, group As String = "", nondetect As Boolean, calcstats As Boolean = True
            ' An unknown PCode returns False and reports through the out values rather than
            ' throwing.
            Assert.False(crit.TryGetCriteria("S1", "XX", #5/1/2020#, "", result, min, max, group, nondetect, calcstats))
            Assert.Equal("PCode Missing", group)
            ' The result started at Double.MinValue, so reading 0 shows it was overwritten.
            Assert.Equal(0.0, result)
            Assert.True(nondetect)
            Assert.False(calcstats)
            ' Min was never given a value here, so it still holds the starting value
            ' (Double.MinValue).
            Assert.Equal(Double.MinValue, min)
        End Using
    End Sub

End Class
