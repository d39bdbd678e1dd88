Imports System.IO
Imports WRDB.DBProviders
Imports Xunit

''' <summary>The MySQL provider on the MariaDB server of tests/DBProviders.Tests/mariadb-server.sh (127.0.0.1:3306, user wrdb).</summary>
Public Class MySQLTests

    <Fact>
    Public Sub CreateImportQueryListExportAndDrop()
        ' A fresh database name for each run, so runs never share tables; the DROP DATABASE at the
        ' end removes it again.
        Dim name As String = "wrdb_" & Guid.NewGuid.ToString("N")
        Dim db As clsDB = clsDB.GetDataProvider(clsDB.enumDBType.MySQL, "127.0.0.1", name, "wrdb", "wrdb-test")
        Assert.True(db.CreateDatabase(name))
        Dim dt As New DataTable("Template")
        dt.Columns.Add("Station_ID", GetType(String)).MaxLength = 25
        dt.Columns.Add("Result", GetType(Double))
        Assert.True(db.CreateTable("Data", dt))
        ' The trailing arguments fill the {0} and {1} places in the SQL text, so string values
        ' need their own quotes written around the place.
        db.ExecuteNonQuery("INSERT INTO Data (Station_ID, Result) VALUES ('{0}', {1})", "A", 1.5)
        Dim dir As String = Path.Combine(Path.GetTempPath, name)
        Directory.CreateDirectory(dir)
        ' C leaves Result empty: it still counts as one of the three records, adds nothing to the
        ' sum (1.5 + 2.25 = 3.75) and comes back as an empty cell in the export.
        Dim lines As String() = {"Station_ID" & vbTab & "Result", "A" & vbTab & "1.5", "B" & vbTab & "2.25", "C" & vbTab & ""}
        File.WriteAllLines(Path.Combine(dir, "in.txt"), lines)
        Assert.True(db.ImportTable("Imported", Path.Combine(dir, "in.txt"), dt))
        Assert.Equal(3, db.GetRecordCount("Imported"))
        Assert.Equal(3.75, CDbl(db.ExecuteScalar("SELECT SUM(Result) FROM Imported")))
        ' Names are lower-cased and sorted before the compare, so the case the server returns them
        ' in does not matter.
        Assert.Equal({"data", "imported"}, db.GetTableList().Select(Function(t) t.ToLower).OrderBy(Function(t) t).ToArray)
        ' Column names come back upper-case, whatever case the template used.
        Assert.Contains("RESULT", db.GetColumnList("Imported"))
        Assert.True(db.ExportTable("Imported", Path.Combine(dir, "out.txt"), "SELECT * FROM Imported ORDER BY Station_ID"))
        Assert.Equal(lines, File.ReadAllLines(Path.Combine(dir, "out.txt")))
        db.DropTable("Imported")
        Assert.False(db.TableExists("Imported"))
        db.ExecuteNonQuery("DROP DATABASE " & name)
    End Sub

End Class
