Imports System.IO
Imports WRDB.DataSource
Imports Xunit

''' <summary>
''' BMD files written by clsBMD, LSPC .out and .air text and EFDC output are each opened through
''' clsData and checked against values worked out from what the test wrote.
''' </summary>
Public Class ModelOutputTests

    ''' <summary>Two segments, two variables, three hourly times; value = 100*t + 10*s + v.</summary>
    Private Shared Function WriteBMD(ByVal InRam As Boolean, Optional ByVal DOName As String = "DO") As String
        ' The .bmd path is NewFile's .tmp path with only the extension changed.
        Dim f As String = Path.ChangeExtension(TextReaderTests.NewFile("model.tmp"), ".bmd")
        ' InRam is passed straight through, so the same data can be written both ways and
        ' compared.
        Dim b As New clsBMD(f, True, 2000, InRam, 3, 2, 2)
        b.VarName(0) = DOName : b.VarUnits(0) = "mg/L"
        b.VarName(1) = "TEMP" : b.VarUnits(1) = ""
        b.SegmentName(0) = "Seg1" : b.SegmentName(1) = "Seg2"
        For t As Integer = 0 To 2
            ' Time t lies t hours after midnight on 1/1/2000.
            b.Time(t) = #1/1/2000#.AddHours(t)
            For s As Integer = 0 To 1
                For v As Integer = 0 To 1
                    ' Worked example: Seg2 (s = 1) and TEMP (v = 1) give 11, 111 and 211 for t =
                    ' 0, 1 and 2.
                    b.Conc(v, s, t) = CSng(100 * t + 10 * s + v)
                Next
            Next
        Next
        ' The path is handed on only after Close.
        b.Close()
        Return f
    End Function

    <Fact>
    Public Sub BmdWrittenByClsBMDReadByClsDataBMD()
        Dim d As clsData = clsData.Instantiate(WriteBMD(True))
        Assert.IsType(Of clsDataBMD)(d)
        ' Non-empty units join a variable's name in brackets: DO with mg/L becomes "DO (mg/L)",
        ' while TEMP with no units stays "TEMP"; the PCodes use the same names.
        Assert.Equal({"Station_ID", "Date_Time", "DO (mg/L)", "TEMP"}, d.FieldNames.ToArray)
        Assert.Equal({"Seg1", "Seg2"}, d.StationIDs.ToArray)
        Assert.Equal({"DO (mg/L)", "TEMP"}, d.PCodes.ToArray)
        Assert.Equal(#1/1/2000#, d.MinDate)
        Assert.Equal(#1/1/2000 2:00:00 AM#, d.MaxDate)
        Assert.True(d.Read())
        ' The first record is Seg1 at t = 0, so TEMP is 100·0 + 10·0 + 1 = 1, read as text.
        Assert.Equal("Seg1", d("Station_ID"))
        Assert.Equal("1", d("TEMP"))
        Dim dt As DataTable = d.GetDataTable("Seg2", "TEMP")
        Assert.Equal({11.0F, 111.0F, 211.0F}, dt.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("Result"))).ToArray)
        ' After Rewind the full table has 3 times × 2 segments = 6 rows, the last being Seg2 at t
        ' = 2 with TEMP 211.
        d.Rewind()
        Dim all As DataTable = d.GetDataTable()
        Assert.Equal(6, all.Rows.Count)
        Assert.Equal("Seg2", all.Rows(5)("Station_ID"))
        Assert.Equal("211", all.Rows(5)("TEMP"))
        d.Close()
    End Sub

    <Fact>
    Public Sub BmdDiskWrittenMatchesRamWrittenAndKeepsMinMax()
        ' The file written with InRam False is opened for reading by passing False as the second
        ' argument.
        Dim b As New clsBMD(WriteBMD(False), False)
        Assert.Equal(3, b.NumTimes)
        ' DO's lowest is 0 (Seg1, t = 0) and TEMP's highest is 211; within Seg2 alone DO starts at
        ' 10, and DO at Seg2, index 1 is 110.
        Assert.Equal(0.0F, b.VarMin("DO"))
        Assert.Equal(211.0F, b.VarMax("TEMP"))
        Assert.Equal(10.0F, b.VarSegMin("DO", "Seg2"))
        Assert.Equal(110.0F, b.Conc("DO", "Seg2", 1))
        ' 1:40 is 40 minutes after time 1 and 20 before time 2, and gives index 2.
        Assert.Equal(2, b.TimeIndex(#1/1/2000 1:40:00 AM#))
        b.Close()
        Dim d As New clsDataBMD
        d.Initialize(WriteBMD(True))
        ' Seg2 is asked for first, and both ends of the range count: 2 times × 2 stations = 4
        ' rows, with row 0 Seg2 at 1:00 (110) and row 3 Seg1 at 2:00 (200).
        Dim dt As DataTable = d.GetDataTable({"Seg2", "Seg1"}, "DO (mg/L)", #1/1/2000 1:00:00 AM#, #1/1/2000 2:00:00 AM#)
        Assert.Equal(4, dt.Rows.Count)
        Assert.Equal("Seg2", dt.Rows(0)("Station_ID"))
        Assert.Equal(110.0F, dt.Rows(0)("Result"))
        Assert.Equal(200.0F, dt.Rows(3)("Result"))
        d.Close()
        'a name longer than its 18 characters is cut, and its units and the records after it stay in place
        b = New clsBMD(WriteBMD(True, "DISSOLVED_OXYGEN_CONC"), False)
        Assert.Equal({"DISSOLVED_OXYGEN_C", "mg/L", "TEMP"}, {b.VarName(0), b.VarUnits(0), b.VarName(1)})
        Assert.Equal(211.0F, b.Conc("TEMP", "Seg2", 2))
        b.Close()
    End Sub

    <Fact>
    Public Sub NotABmdFileIsRefused()
        ' Text is written under a .tmp name and renamed to .bmd, so Instantiate meets a .bmd file
        ' holding no BMD data and must throw ApplicationException instead of returning a reader.
        Dim f As String = Path.ChangeExtension(TextReaderTests.NewFile("fake.tmp", "this is text, not model output"), ".bmd")
        File.Move(Path.ChangeExtension(f, ".tmp"), f)
        Dim ex As Exception = Assert.Throws(Of ApplicationException)(Sub() clsData.Instantiate(f))
        Assert.Contains("Not a BMD file", ex.Message)
    End Sub

    ''' <summary>
    ''' Five header lines starting with TT, the third and fourth naming a variable with its units,
    ''' then one line per value row with the station and a tab in front.
    ''' </summary>
    Private Shared Function LspcLines(ByVal Station As String, ByVal ParamArray Values() As String) As String()
        Dim lines As New List(Of String) From {"TT LSPC model output", "TT Label", "TT FLOW cfs", "TT WATER_TEMPERATURE degC", "TT"}
        For Each v As String In Values
            lines.Add(Station & vbTab & v)
        Next
        Return lines.ToArray
    End Function

    <Fact>
    Public Sub LspcOutTwoStationFiles()
        ' After the station each row holds year, month, day, hour, minute, an x column, flow and
        ' temperature; hour 24 of 12/31/2001 is read as 01/01/2002 00:00.
        Dim f As String = TextReaderTests.NewFile("101.out", LspcLines("101",
            "2001" & vbTab & "1" & vbTab & "1" & vbTab & "1" & vbTab & "0" & vbTab & "x" & vbTab & "5.5" & vbTab & "12.0",
            "2001" & vbTab & "12" & vbTab & "31" & vbTab & "24" & vbTab & "0" & vbTab & "x" & vbTab & "6.5" & vbTab & "13.0"))
        ' A second station file in the same folder; opening 101.out alone lists both stations and
        ' all three rows.
        File.WriteAllLines(Path.Combine(Path.GetDirectoryName(f), "102.out"), LspcLines("102",
            "2001" & vbTab & "2" & vbTab & "1" & vbTab & "1" & vbTab & "0" & vbTab & "x" & vbTab & "7.5" & vbTab & "14.0"))
        Dim d As clsData = clsData.Instantiate(f)
        Assert.IsType(Of clsDataLspcOut)(d)
        Assert.Equal({"Station_ID", "Date_Time", "FLOW cfs", "WATER_TEMPERATURE degC"}, d.FieldNames.ToArray)
        ' Field names keep the units, while the PCodes keep only the label, here cut to
        ' WATER_TEMP, its first ten characters.
        Assert.Equal({"FLOW", "WATER_TEMP"}, d.PCodes.ToArray)
        Assert.Equal({"101", "102"}, d.StationIDs.ToArray)
        Assert.Equal(#1/1/2001 1:00:00 AM#, d.MinDate)
        Assert.Equal(#1/1/2002#, d.MaxDate)
        d.Rewind()
        Dim all As DataTable = d.GetDataTable()
        Assert.Equal(3, all.Rows.Count)
        Assert.Equal("01/01/2002 00:00", all.Rows(1)("Date_Time"))
        Assert.Equal("102", all.Rows(2)("Station_ID"))
        ' Only 102's single row comes back, at 2/1/2001 01:00, with temperature 14.
        Dim dt As DataTable = d.GetDataTable("102", "WATER_TEMP")
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(#2/1/2001 1:00:00 AM#, dt.Rows(0)("Date_Time"))
        Assert.Equal(14.0F, dt.Rows(0)("Result"))
        'a station file of one record ends on that record
        d.ActiveStationID = "102"
        ' With 102 active, MaxDate is that file's last record, not 101's 01/01/2002.
        Assert.Equal(#2/1/2001 1:00:00 AM#, d.MaxDate)
        d.Close()
    End Sub

    <Fact>
    Public Sub LspcAirFile()
        ' Lines starting with c are headers, and the two variable lines give the PCodes; each a
        ' line holds year, month, day, hour and minute, then one value per variable; the station
        ' is the file name without its extension.
        Dim f As String = TextReaderTests.NewFile("gage1.air",
            "c LSPC weather",
            "c Label       Description",
            "c AIRTEMP                 deg F",
            "c PREC                    in",
            "",
            "c DATE/TIME             VALUES",
            "c yr mo dy hr mi",
            "a 2002 01 01 01 00 10.5 0.1",
            "a 2002 01 01 24 00 12.5 0.0")
        Dim d As clsData = clsData.Instantiate(f)
        Assert.IsType(Of clsDataLspcAir)(d)
        Assert.Equal({"AIRTEMP", "PREC"}, d.PCodes.ToArray)
        Assert.Equal({"gage1"}, d.StationIDs.ToArray)
        Dim all As DataTable = d.GetDataTable()
        Assert.Equal(2, all.Rows.Count)
        ' Hour 24 rolls over to 00:00 of the next day.
        Assert.Equal("01/02/2002 00:00", all.Rows(1)("Date_Time"))
        Assert.Equal("12.5", all.Rows(1)("AIRTEMP"))
        Assert.Equal(#1/1/2002 1:00:00 AM#, d.MinDate)
        Assert.Equal(#1/2/2002#, d.MaxDate)
        Dim dt As DataTable = d.GetDataTable("gage1", "PREC")
        Assert.Equal(0.1F, dt.Rows(0)("Result"))
        ' Reading the data leaves the PCode list as it was.
        Assert.Equal({"AIRTEMP", "PREC"}, d.PCodes.ToArray)
        d.Close()
    End Sub

    <Fact>
    Public Sub LspcAirMaxDateOfItsOwnFile()
        Dim f As String = TextReaderTests.NewFile("a1.air", "c Label       Description", "c AIRTEMP                 deg F", "", "c DATE/TIME             VALUES", "c yr mo dy hr mi", "a 2002 01 01 01 00 10.5")
        File.WriteAllText(Path.Combine(Path.GetDirectoryName(f), "a2.air"), File.ReadAllText(f).Replace("2002", "2003"))
        ' a2.air copies a1.air with its year moved to 2003, yet MaxDate of a1.air still ends at
        ' its own 2002 record.
        Assert.Equal(#1/1/2002 1:00:00 AM#, clsData.Instantiate(f).MaxDate)
    End Sub

    <Fact>
    Public Sub EfdcOutWithCallerYear()
        Dim f As String = TextReaderTests.NewFile("wq.out",
            "Year I J Day Layer TEM SAL",
            " 12  34  3  31.5   20.1  5.2",
            " 12  35  3  31.5   21.1  5.3",
            " 12  34  3  32.25  20.4  5.0")
        Dim d As New clsDataEFDC
        d.Initialize(f)
        ' CalendarYear is set after Initialize and before any date is read; day 31.5 counts from
        ' 1/1/2000 00:00, so it falls on 2/1/2000 12:00, and 32.25 falls on 2/2/2000 06:00.
        d.CalendarYear = 2000
        ' LEW_Pct and Depth_M are listed although the file has no such columns.
        Assert.Equal({"Station_ID", "Date_Time", "TEM", "SAL", "LEW_Pct", "Depth_M"}, d.FieldNames.ToArray)
        Assert.Equal({"Lyr= 3; I= 12; J= 34", "Lyr= 3; I= 12; J= 35"}, d.StationIDs.ToArray)
        Assert.Equal({"TEM", "SAL"}, d.PCodes.ToArray)
        Assert.Equal(#2/1/2000 12:00:00 PM#, d.MinDate)
        Assert.Equal(#2/2/2000 6:00:00 AM#, d.MaxDate)
        d.ActiveStationID = "Lyr= 3; I= 12; J= 34"
        Dim dt As DataTable = d.GetDataTable("Lyr= 3; I= 12; J= 34", "SAL")
        ' Only rows of station I 12, J 34 come back: SAL 5.2 at day 31.5 and 5.0 at day 32.25; the
        ' J = 35 row is left out.
        Assert.Equal({5.2F, 5.0F}, dt.Rows.Cast(Of DataRow).Select(Function(r) CSng(r("Result"))).ToArray)
        d.Close()
    End Sub

End Class
