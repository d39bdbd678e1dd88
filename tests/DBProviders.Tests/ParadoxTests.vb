Imports System.IO
Imports WRDB.DBProviders
Imports Xunit

Public Class ParadoxTests

    <Fact>
    Public Sub TextToParadoxAndBack()
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbpdox_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim dt As New DataTable
        dt.Columns.Add("Station_ID", GetType(String)).MaxLength = 10
        dt.Columns.Add("Result", GetType(Double))
        dt.Columns.Add("Count", GetType(Integer))
        Dim pdox As String = Path.Combine(dir, "DATA.DB")
        ' The empty table is built from the template's three column types before anything is
        ' imported into it.
        Assert.True(clsDBParadox.CreateParadoxFile(pdox, dt))
        ' The header is upper-case because the export writes it that way and the last assert
        ' compares line by line; negative and zero values go through the round trip too.
        Dim lines As String() = {"STATION_ID" & vbTab & "RESULT" & vbTab & "COUNT", "A" & vbTab & "1.5" & vbTab & "3", "B" & vbTab & "-2.25" & vbTab & "40", "C" & vbTab & "0" & vbTab & "0"}
        Dim src As String = Path.Combine(dir, "in.txt")
        File.WriteAllLines(src, lines)
        Dim n As Integer
        ' n receives the number of rows imported: three data lines, the header not counted.
        Assert.True(clsDBParadox.ImportFromText(pdox, src, n))
        Assert.Equal(3, n)
        Dim dest As String = Path.Combine(dir, "out.txt")
        Assert.True(clsDBParadox.ExportToText(pdox, dest))
        Assert.Equal(lines, File.ReadAllLines(dest))
    End Sub

End Class
