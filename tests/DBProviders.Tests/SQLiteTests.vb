Imports System.IO
Imports WRDB.DBProviders
Imports Xunit

Public Class SQLiteTests

    ''' <summary>
    ''' Each call makes its own temporary folder and empty database file, so the tests share nothing
    ''' and any text files written beside the database land in that folder.
    ''' </summary>
    Private Shared Function NewDatabase() As clsDB
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbtest_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, "test.sqlite")
        Dim db As clsDB = clsDB.GetDataProvider(clsDB.enumDBType.SQLite, file)
        Assert.True(db.CreateDatabase(file))
        Return db
    End Function

    ''' <summary>
    ''' Shared column layout for CreateTable and ImportTable: a Station_ID of at most 25 characters
    ''' and a double Result.
    ''' </summary>
    Private Shared Function Template() As DataTable
        Dim dt As New DataTable("Template")
        dt.Columns.Add("Station_ID", GetType(String)).MaxLength = 25
        dt.Columns.Add("Result", GetType(Double))
        Return dt
    End Function

    <Fact>
    Public Sub CreateInsertQueryListAndDrop()
        Dim db As clsDB = NewDatabase()
        Assert.True(db.CreateTable("Data", Template()))
        ' The quotes around {0} are part of the SQL text; the trailing arguments only fill the
        ' places.
        db.ExecuteNonQuery("INSERT INTO Data (Station_ID, Result) VALUES ('{0}', {1})", "A", 1.5)
        db.ExecuteNonQuery("INSERT INTO Data (Station_ID, Result) VALUES ('{0}', {1})", "B", 2.5)
        Assert.Equal(2L, CLng(db.ExecuteScalar("SELECT COUNT(*) FROM Data")))
        Dim dt As New DataTable
        Assert.True(db.AddTable(dt, "SELECT * FROM Data ORDER BY Station_ID"))
        ' The rows are ordered by Station_ID, so row 1 is B.
        Assert.Equal("B", dt.Rows(1)("Station_ID"))
        ' The reader is closed by Using before the next command runs on the same database.
        Using rdr = db.ExecuteReader("SELECT Result FROM Data WHERE Station_ID='{0}'", "A")
            Assert.True(rdr.Read())
            Assert.Equal(1.5, rdr.GetDouble(0))
        End Using
        ' 1.5 + 2.5 = 4.0.
        Assert.Equal(4.0, CDbl(db.ExecuteScalar("SELECT SUM(Result) FROM Data")))
        Assert.Contains("Data", db.GetTableList())
        ' Column names come back upper-case.
        Assert.Contains("RESULT", db.GetColumnList("Data"))
        db.DropTable("Data")
        Assert.False(db.TableExists("Data"))
    End Sub

    <Fact>
    Public Sub ImportTextThenExport()
        Dim db As clsDB = NewDatabase()
        ' DataSource is the database file's path, so the text files go into this test's own
        ' folder.
        Dim dir As String = Path.GetDirectoryName(db.DataSource)
        Dim src As String = Path.Combine(dir, "in.txt")
        ' C has an empty Result; it still counts as a record (3 in all) and comes back as an empty
        ' cell in the export.
        Dim lines As String() = {"Station_ID" & vbTab & "Result", "A" & vbTab & "1.5", "B" & vbTab & "2.25", "C" & vbTab & ""}
        File.WriteAllLines(src, lines)
        Assert.True(db.ImportTable("Imported", src, Template()))
        Assert.Equal(3, db.GetRecordCount("Imported"))
        Dim dest As String = Path.Combine(dir, "out.txt")
        Assert.True(db.ExportTable("Imported", dest, "SELECT * FROM Imported ORDER BY Station_ID"))
        Assert.Equal(lines, File.ReadAllLines(dest))
    End Sub

    <Fact>
    Public Sub ImportWithAShortLineKeepsTheGoodLines()
        Dim db As clsDB = NewDatabase()
        Dim src As String = Path.Combine(Path.GetDirectoryName(db.DataSource), "in.txt")
        ' "X" has no tab: of seven data lines six are complete, and the import keeps those six and
        ' still returns True.
        File.WriteAllLines(src, {"Station_ID" & vbTab & "Result", "A" & vbTab & "1", "B" & vbTab & "2", "C" & vbTab & "3", "X", "D" & vbTab & "4", "E" & vbTab & "5", "F" & vbTab & "6"})
        Environment.SetEnvironmentVariable("DISPLAY", Nothing) 'the error log is offered to no window here: the desktop's opener falls back to BROWSER
        Environment.SetEnvironmentVariable("BROWSER", "true")
        Assert.True(db.ImportTable("Imported", src, Template()))
        Assert.Equal(6, db.GetRecordCount("Imported"))
    End Sub

End Class
