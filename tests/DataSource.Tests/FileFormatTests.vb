Imports System.IO
Imports WRDB.DataSource
Imports WRDB.DBProviders
Imports Xunit

Public Class FileFormatTests

    <Fact>
    Public Sub YsiSondeDat()
        ' The .dat path is NewFile's path with only the extension changed; the BinaryWriter
        ' creates the file there.
        Dim f As String = Path.ChangeExtension(TextReaderTests.NewFile("sonde.tmp"), ".dat")
        Using bw As New BinaryWriter(File.Create(f))
            bw.Write(CByte(AscW("A"c)))
            ' An "A" record followed by 110 zero bytes, since New Byte(109) has indexes 0 to 109.
            bw.Write(New Byte(109) {})
            ' Each "B" record is 15 bytes: the letter, two zero bytes, the code and eleven zero
            ' bytes.
            For Each code As Byte In {117, 1, 4, 14, 18} 'Site, Temp_C, Cond_ms_cm, DOSat_pct, pH_su
                bw.Write(CByte(AscW("B"c)))
                bw.Write(New Byte(1) {})
                bw.Write(code)
                bw.Write(New Byte(10) {})
            Next
            ' Two "D" records, each a 4-byte unsigned time and five Singles in the order of the
            ' codes above; the times are 3600 apart, which the asserts read as one hour.
            For r As Integer = 0 To 1
                bw.Write(CByte(AscW("D"c)))
                bw.Write(CUInt(86400 + 3600 * r))
                ' Row r carries Site 3, temperature 25, conductivity 1 + r, DO saturation 100 and
                ' pH 7.
                For Each v As Single In {3.0F, 25.0F, 1.0F + r, 100.0F, 7.0F}
                    bw.Write(v)
                Next
            Next
        End Using
        Dim d As clsData = clsData.Instantiate(f)
        Assert.IsType(Of clsDataYSI)(d)
        ' Date_Time comes first, and SpCond, Salinity and TDS are listed although no code was
        ' written for them.
        Assert.Equal({"Date_Time", "Temp", "Cond", "SpCond", "DO", "pH", "Site", "Salinity", "TDS", "DOPctSat"}, d.FieldNames.ToArray)
        Dim dt As DataTable = d.GetDataTable()
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("03/02/1984 01:00", dt.Rows(1)("Date_Time"))
        ' Row 1's conductivity of 2 comes out as SpCond "2000" and TDS "1300"; cells in this table
        ' are text.
        Assert.Equal("2000", dt.Rows(1)("SpCond"))
        Assert.Equal("1300", dt.Rows(1)("TDS"))
        Assert.Equal("3", dt.Rows(0)("Site"))
        Assert.InRange(CDbl(dt.Rows(0)("DO")), 8.1, 8.3) 'saturation at 25 C, fresh water
        ' Row 0 falls at midnight on 03/02/1984 and row 1 one hour later.
        Assert.Equal(#3/2/1984#, d.MinDate)
        Assert.Equal(#3/2/1984 1:00:00 AM#, d.MaxDate)
        ' The single station's DO series gives the same saturation value as the wide table.
        Assert.InRange(CSng(d.GetDataTable(d.StationIDs.Single, "DO").Rows(1)("Result")), 8.1, 8.3)
        d.Close()
    End Sub

    <Fact>
    Public Sub ParadoxWrittenByClsDBParadoxReadByClsDataParadox()
        Dim txt As String = TextReaderTests.NewFile("import.txt",
            "Station_ID" & vbTab & "Date_Time" & vbTab & "PCode" & vbTab & "Result",
            "ST1" & vbTab & "06/01/2010 09:30" & vbTab & "DO" & vbTab & "8.25",
            "ST2" & vbTab & "06/02/2010 10:00" & vbTab & "DO" & vbTab & "7.5")
        ' The Paradox file sits in the same folder as the text file.
        Dim db As String = Path.Combine(Path.GetDirectoryName(txt), "RESULTS.DB")
        Dim template As New DataTable
        template.Columns.Add("Station_ID", GetType(String)).MaxLength = 10
        template.Columns.Add("Date_Time", GetType(Date))
        template.Columns.Add("PCode", GetType(String)).MaxLength = 10
        template.Columns.Add("Result", GetType(Double))
        Assert.True(clsDBParadox.CreateParadoxFile(db, template))
        Dim n As Integer
        ' n is 2: the data lines, without the header.
        Assert.True(clsDBParadox.ImportFromText(db, txt, n))
        Assert.Equal(2, n)

        Dim d As clsData = clsData.Instantiate(db)
        Assert.IsType(Of clsDataParadox)(d)
        ' The names come back upper-case, though the template used mixed case.
        Assert.Equal({"STATION_ID", "DATE_TIME", "PCODE", "RESULT"}, d.FieldNames.ToArray)
        Assert.Equal({"ST1", "ST2"}, d.StationIDs.ToArray)
        Assert.Equal({"DO"}, d.PCodes.ToArray)
        Assert.Equal(#6/1/2010 9:30:00 AM#, d.MinDate)
        Assert.Equal(#6/2/2010 10:00:00 AM#, d.MaxDate)
        ' Only ST1's DO row comes back, and its Result is 8.25.
        Dim dt As DataTable = d.GetDataTable("ST1", "DO")
        Assert.Equal(8.25F, dt.Rows(0)("Result"))
        d.Close()
    End Sub

    <Fact>
    Public Sub ParadoxNegativeCurrencyAndFourByteDate()
        Dim txt As String = TextReaderTests.NewFile("costs.txt",
            "Station_ID" & vbTab & "Cost" & vbTab & "Day",
            "ST1" & vbTab & "-12.5" & vbTab & "06/01/2010 09:30")
        Dim db As String = Path.Combine(Path.GetDirectoryName(txt), "COSTS.DB")
        Dim template As New DataTable
        template.Columns.Add("Station_ID", GetType(String)).MaxLength = 10
        template.Columns.Add("Cost", GetType(Double))
        template.Columns.Add("Day", GetType(Integer))
        Assert.True(clsDBParadox.CreateParadoxFile(db, template))
        ' The writer makes no Currency or 4-byte Date fields: the header's (type, size) pairs of
        ' Cost (Number, 8) and then Day (Long, 4) are turned into Currency and Date.
        Dim b() As Byte = File.ReadAllBytes(db)
        ' The offset where the six bytes first appear; First throws if they appear nowhere, so the
        ' test fails when the header is laid out otherwise.
        Dim at As Integer = Enumerable.Range(0, b.Length - 5).First(Function(i) b(i) = 1 AndAlso b(i + 1) = 10 AndAlso b(i + 2) = 6 AndAlso b(i + 3) = 8 AndAlso b(i + 4) = 4 AndAlso b(i + 5) = 4)
        b(at + 2) = 5
        b(at + 4) = 2
        ' The changed bytes are written back before the import, so both the import and the reader
        ' see the Currency and Date fields.
        File.WriteAllBytes(db, b)
        Dim n As Integer
        Assert.True(clsDBParadox.ImportFromText(db, txt, n))

        Dim d As clsData = clsData.Instantiate(db)
        Assert.True(d.Read())
        ' The Currency field keeps its negative value and returns it as the text "-12.5".
        Assert.Equal("-12.5", d(1))
        ' The Date field keeps only the day: the 09:30 from the text is gone.
        Assert.Equal(#6/1/2010#, CDate(d(2)))
        d.Close()
    End Sub

End Class
