Imports System.IO
Imports WRDB.DataSource
Imports Xunit

Public Class TextReaderTests

    ''' <summary>
    ''' Each call makes its own folder under the temp path, named with a fresh GUID, so tests that
    ''' reuse a file name such as data.csv never share a file. The lines are joined with CRLF, and
    ''' the last one also ends in CRLF.
    ''' </summary>
    Friend Shared Function NewFile(ByVal Name As String, ByVal ParamArray Lines() As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbds_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim file As String = Path.Combine(dir, Name)
        IO.File.WriteAllText(file, String.Join(vbCrLf, Lines) & vbCrLf)
        Return file
    End Function

    <Fact>
    Public Sub CsvCommaLongLayout()
        Dim f As String = NewFile("data.csv",
            "Station_ID,Date_Time,PCode,Result",
            "S1,01/01/2020 08:00,DO,5.5",
            "S2,01/02/2020 10:00,DO,6.5",
            "S1,01/03/2020 09:00,TEMP,20.5")
        ' Instantiate chooses the reader from the file itself, and a .csv file here must come back
        ' as the text reader.
        Dim d As clsData = clsData.Instantiate(f)
        Assert.IsType(Of clsDataText)(d)
        Assert.Equal({"Station_ID", "Date_Time", "PCode", "Result"}, d.FieldNames.ToArray)
        ' Read moves to the first data record, because the header row only supplies the field
        ' names. The indexer gives the field's text as it was read.
        Assert.True(d.Read())
        Assert.Equal("S1", d("Station_ID"))
        Assert.Equal("5.5", d("Result"))
        ' S1 appears twice in the file but is listed only once.
        Assert.Equal({"S1", "S2"}, d.StationIDs.ToArray)
        Assert.Equal({"DO", "TEMP"}, d.PCodes.ToArray)
        ' Dates are read month first: 01/03/2020 09:00 is 3 January, the latest of the three rows.
        Assert.Equal(#1/1/2020 8:00:00 AM#, d.MinDate)
        Assert.Equal(#1/3/2020 9:00:00 AM#, d.MaxDate)
        ' Filtered by station and parameter, only the S1 TEMP row is left. Its Result comes back
        ' as a Single (20.5F), not as the text the indexer gave.
        Dim dt As DataTable = d.GetDataTable("S1", "TEMP")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(20.5F, dt.Rows(0)("Result"))
        ' The earlier Read already consumed the first record, so Rewind is needed for the full
        ' table to hold all three rows.
        d.Rewind()
        Assert.Equal(3, d.GetDataTable().Rows.Count)
        d.Close()
    End Sub

    <Fact>
    Public Sub TxtTabOneColumnPerParameter()
        ' Columns after Date_Time are parameters: each row holds one value per parameter, so DO
        ' and Temp become the PCodes.
        Dim f As String = NewFile("data.txt",
            "Station_ID" & vbTab & "Date_Time" & vbTab & "DO" & vbTab & "Temp",
            "S1" & vbTab & "05/01/2021 00:00" & vbTab & "7.1" & vbTab & "18",
            "S1" & vbTab & "05/02/2021 00:00" & vbTab & "6.9" & vbTab & "19")
        Dim d As clsData = clsData.Instantiate(f)
        Assert.IsType(Of clsDataText)(d)
        Assert.Equal({"DO", "Temp"}, d.PCodes.ToArray)
        Assert.Equal({"S1"}, d.StationIDs.ToArray)
        Dim dt As DataTable = d.GetDataTable("S1", "Temp")
        Assert.Equal(2, dt.Rows.Count)
        ' The second row's Temp text 19 becomes 19.0 as a Single.
        Assert.Equal(19.0F, dt.Rows(1)("Result"))
        Assert.Equal(#5/2/2021#, d.MaxDate)
        d.Close()
    End Sub

    <Fact>
    Public Sub OneColumnPerParameterKeepsToTheStation()
        ' Both stations share the same date, so only the station filter keeps LK2's DO value of
        ' 5.5 out.
        Dim f As String = NewFile("two.csv", "Station_ID,Date_Time,DO,TEMP", "LK1,01/01/2020 00:00,7.5,20", "LK2,01/01/2020 00:00,5.5,22")
        Dim dt As DataTable = clsData.Instantiate(f).GetDataTable("LK1", "DO")
        Assert.Equal({7.5F}, dt.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("Result"))).ToArray)
    End Sub

    <Fact>
    Public Sub SeveralDelimiterCharacters()
        Dim f As String = NewFile("data.dat",
            "Station_ID;Date_Time|PCode;Result",
            "# a comment",
            "A;03/01/2019 12:00|PH;7.2",
            "B;03/04/2019 12:00|PH;7.8")
        Dim d As New clsDataText
        ' Each character of the delimiter string splits fields, so ';' and '|' both work within
        ' one line. The line starting with # is skipped and is not counted as a row.
        d.Initialize(f, ";|", True, True)
        Assert.Equal(4, d.FieldNames.Count)
        Dim dt As DataTable = d.GetDataTable()
        Assert.Equal(2, dt.Rows.Count)
        ' Unfiltered, Result stays the text 7.8.
        Assert.Equal("7.8", dt.Rows(1)("Result"))
        Assert.Equal({"A", "B"}, d.StationIDs.ToArray)
        Assert.Equal(#3/1/2019 12:00:00 PM#, d.MinDate)
        Assert.Equal(#3/4/2019 12:00:00 PM#, d.MaxDate)
        d.Close()
    End Sub

    <Fact>
    Public Sub CsvQuotesEscapesCommentsAndSpaces()
        ' The header has spaces around its names. The first record has a quoted station that holds
        ' a comma and a value with backslash-escaped quotes. A blank line and a # line must both
        ' be skipped.
        Dim f As String = NewFile("q.csv",
            "Station_ID, Date_Time , Agency, Result",
            "# skipped",
            "  ""S,1"" ,01/01/2020 00:00, ""say \""hi\"""" , 1",
            "",
            "S2,01/02/2020 00:00,plain,2")
        Dim d As clsData = clsData.Instantiate(f)
        ' ' Date_Time ' is trimmed to Date_Time.
        Assert.Equal("Date_Time", d.FieldNames(1))
        Dim dt As DataTable = d.GetDataTable()
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("S,1", dt.Rows(0)("Station_ID"))
        Assert.Equal("say ""hi""", dt.Rows(0)("Agency"))
        Assert.Equal("2", dt.Rows(1)("Result"))
        d.Close()
    End Sub

    <Fact>
    Public Sub CsvWithoutHeaderRowKeepsItsFirstRecord()
        Dim f As String = NewFile("nohdr.csv", "S1,01/01/2020 00:00,1.5", "S2,01/02/2020 00:00,2.5")
        Dim d As New clsDataText
        ' With no header row, each field name is empty, one per column, and the first line is read
        ' as data.
        d.Initialize(f, ",", False, True)
        Assert.Equal({"", "", ""}, d.FieldNames.ToArray)
        Assert.True(d.Read())
        Assert.Equal("S1", d(0))
        Assert.True(d.Read())
        Assert.Equal("2.5", d(2))
        ' After the second record, Read returns False.
        Assert.False(d.Read())
        d.Close()
    End Sub

    <Fact>
    Public Sub ReopenWithSeveralDelimitersAfterOne()
        Dim f As String = NewFile("re.dat", "Station_ID;Date_Time|Result", "A;03/01/2019 12:00|7.2")
        Dim d As New clsDataText
        ' Opened with a comma, the header has no comma and would be a single field. Reopen
        ' re-reads it with ';' and '|' and yields three fields.
        d.Initialize(f, ",", True, True)
        d.Reopen(";|", True)
        Assert.Equal(3, d.FieldNames.Count)
        Assert.True(d.Read())
        Assert.Equal("7.2", d(2))
        d.Close()
    End Sub

    <Fact>
    Public Sub CsvParseErrorOnLastLineIsReported()
        Dim f As String = NewFile("bad.csv", "Station_ID,Note")
        ' The last record opens a quote, crosses a bare LF, has text after the closing quote and
        ' has no final newline, so it can't be parsed.
        IO.File.AppendAllText(f, "A,""two" & vbLf & "lines"",extra")
        Using dlg As New DialogDriver()
            Dim d As New clsDataText
            d.Initialize(f, ",", True, True)
            ' The bad record yields no row, and the message shown must name the failure and quote
            ' the offending text.
            Assert.False(d.Read())
            d.Close()
            Assert.Contains(dlg.Messages, Function(m) m.Contains("Unable to parse import file") AndAlso m.Contains("lines"",extra"))
        End Using
    End Sub

End Class
