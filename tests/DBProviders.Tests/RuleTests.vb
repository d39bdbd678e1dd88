Imports System.IO
Imports WRDB.DBProviders
Imports Xunit

Public Class RuleTests

    <Fact>
    Public Sub AliasesShareTheKindsValueAndToStringGivesTheKindsName()
        ' An alias has the same value as the kind it stands for, so the two compare equal.
        Assert.Equal(clsDB.enumDBType.SQL_Server, clsDB.enumDBType.SQL_Server_2000)
        Assert.Equal(clsDB.enumDBType.SQLite, clsDB.enumDBType.OleDB)
        Assert.Equal(clsDB.enumCastType.Number, clsDB.enumCastType.Double)
        ' The kinds hold values 0 to 14 in this order; where an alias shares a value, ToString
        ' still gives the kind's own name, e.g. SQL_Server rather than SQL_Server_2000.
        Dim kinds As String() = {"Paradox", "Access", "SQL_Server", "SQL_Server_CE", "Oracle", "Firebird", "Firebird_Embedded", "MySQL",
                                 "SQLite", "DBase", "Excel", "Text", "CSV", "dbSqlObdc", "Unknown"}
        For i As Integer = 0 To kinds.Length - 1
            Assert.Equal(kinds(i), CType(i, clsDB.enumDBType).ToString)
        Next
        ' Unknown must be the largest value, so no kind lies beyond it.
        Assert.Equal(CInt(clsDB.enumDBType.Unknown), [Enum].GetValues(GetType(clsDB.enumDBType)).Cast(Of Integer).Max)
    End Sub

    <Fact>
    Public Sub CastNoneLeavesTheField()
        Dim db As clsDB = clsDB.GetDataProvider(clsDB.enumDBType.SQLite)
        ' With None no CAST is wrapped round the name, while Double becomes FLOAT on SQLite.
        Assert.Equal("Result", db.CastAs("Result", clsDB.enumCastType.None))
        Assert.Equal("CAST(Result AS FLOAT)", db.CastAs("Result", clsDB.enumCastType.Double))
    End Sub

    <Fact>
    Public Sub TableExistsWithTwoNamesNeedsBoth()
        Dim file As String = Path.Combine(Path.GetTempPath, "wrdbrule_" & Guid.NewGuid.ToString("N") & ".sdb")
        Dim db As clsDB = clsDB.GetDataProvider(clsDB.enumDBType.SQLite, file)
        Assert.True(db.CreateDatabase(file))
        db.ExecuteNonQuery("CREATE TABLE Stations (Station_ID VARCHAR(10))")
        db.ExecuteNonQuery("CREATE TABLE PCodes (PCode VARCHAR(10))")
        ' True only when both tables exist; the second name is found though it is written in
        ' brackets.
        Assert.True(db.TableExists("Stations", "[PCodes]"))
        ' Stations exists but Branches does not, so the pair gives False.
        Assert.False(db.TableExists("Stations", "Branches"))
    End Sub

End Class
