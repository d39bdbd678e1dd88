Option Strict On
Imports System.IO
Imports atcUtility
Imports atcData

Public Class clsDataYSI
    Inherits WRDB.DataSource.clsData
    Private _br As BinaryReader

    Const YSIErrorText As String = "An error occurred while trying to interpret the binary YSI data file. Please note that support for this format is relatively new and the file format is poorly documented. If you encounter problems, please contact the developer. Alternatively, use the YSI EcoWatch program to export information from the binary file to a text file which WRDB can more easily interpret."


    'Tried to use a dictionary here but the keys (integer field types) apparently are
    'not always the same between YSI monitors. Found different keys with the same name
    'on different monitors. i.e., key value 13 is daily avg. rainfall for site A but
    'key value 13 is dissolved O2 percent sat. for site B (not confirmed yet).
    Private FieldCode() As Byte = {1, 2, 3, 6, 7, 4, 5, 9, 8, 94, 10, 95, 12, 14, 15, 18, 17, 19, 117}
    Private RawDataFields As New List(Of enumFieldType)

    Public Enum enumFieldType
        Temp_C
        Temp_F
        Temp_K
        SpCond_ms_cm
        SpCond_us_cm
        Cond_ms_cm
        Cond_us_cm
        Resist_mOhm_cm
        Resist_kOhm_cm
        Resist_Ohm_cm
        TDS_g_L
        TDS_kg_L
        Sal_ppt
        DOSat_pct
        DO_mg_l
        pH_su
        pH_mV
        Orp_mV
        Site
    End Enum


    Public Overrides Sub Initialize(ByVal _Filename As String)
        Dim FieldPosition As Integer
        Dim FieldCodeByte As Byte
        Dim FieldName As String
        Dim FieldIndex As Integer

        Try
            MyBase.Initialize(_Filename)
            _br = New BinaryReader(File.Open(_Filename, FileMode.Open, FileAccess.Read))

            mDataType = WRDB.DataSource.clsData.enumDataType.YSI
            mFieldNames.Clear()
            mFieldNames.Add("Date_Time")
            RawDataFields.Clear()

            ' The header is an "A" plus 110 skipped bytes before the first field block.
            If _br.ReadByte <> CByte(Asc("A")) Then Throw New IOException("Unexpected data found in YSI .DAT file for file signature.")

            'some general file information not understood at this time
            _br.ReadBytes(110)

            FieldPosition = 1
            ' Each field block is "B", 2 skipped bytes, the code byte and 11 skipped bytes, 15
            ' bytes in all; blocks continue until the next byte is the first record's "D".
            Do
                If _br.ReadByte <> CByte(Asc("B")) Then Throw New IOException("Unexpected data found in YSI .DAT file for field marker.")
                _br.ReadBytes(2)
                FieldCodeByte = _br.ReadByte
                ' The position in FieldCode is the enumFieldType ordinal, so both lists must keep
                ' the same order; e.g. code byte 4 sits at index 5, which is Cond_ms_cm.
                FieldIndex = Array.IndexOf(FieldCode, FieldCodeByte)
                ' Unknown codes are still added, as -1, so that Read takes one Single for every
                ' header field and stays aligned with the record.
                RawDataFields.Add(CType(FieldIndex, enumFieldType))

                FieldName = "Unknown"
                If FieldIndex <> -1 Then FieldName = System.Enum.GetName(GetType(enumFieldType), FieldIndex) 'fieldname.tostring does not work, need to experiment with this more
                FieldName &= "(" & CByte(FieldCodeByte) & ")" 'show the byte value as part of the field name. This is field "type"

                _br.ReadBytes(11)

                FieldPosition += 1
            Loop While _br.PeekChar <> CInt(Asc("D"))

            ' These nine names must stay in the same order as the values Read adds after
            ' Date_Time.
            mPCodes.AddRange({"Temp", "Cond", "SpCond", "DO", "pH", "Site", "Salinity", "TDS", "DOPctSat"})
            mFieldNames.AddRange(mPCodes)
            mStationIDs.Add(Path.GetFileNameWithoutExtension(_Filename))
        Catch e As Exception
            ' The error is reported through ErrorMsg and not rethrown, so the caller gets no
            ' exception.
            If _br IsNot Nothing Then _br.Close()
            ErrorMsg(YSIErrorText, e)
        End Try
    End Sub

    Public Overrides Function Read() As Boolean
        Dim i As Integer
        Dim d As Single
        Dim TimJul_sec As UInteger
        Dim TimDate As Date
        Dim RawDataValues As List(Of Single)
        Dim DOPctSat As Single, Cond As Single

        Dim TempC As Single


        Try
            If MyBase.Read Then
                ' When one byte or none is left, the reader is closed and no further row is
                ' returned.
                If _br.BaseStream.Position >= _br.BaseStream.Length - 1 Then
                    _br.Close()
                    Read = False
                    Exit Function
                End If

                RawDataValues = New List(Of Single)

                mItems.Clear()
                ' Record layout is "D", a UInt32 of seconds, then one Single per header field;
                ' with 9 fields a record is 5 + 36 = 41 bytes.
                If _br.ReadByte <> CByte(Asc("D")) Then Throw New IOException("Unexpected data found in YSI .DAT file for record marker.")
                TimJul_sec = _br.ReadUInt32   'YSI EcoWatch program displays YSI Jul_Date and Jul_Time 
                'YSI websites claim date and time values are double precision numbers.
                'However, analysis shows the first 4 bytes = Jul_date and second 4 bytes = julian_time, 1 or 2 second interval.
                'Flipping byte ordering as little endian to big endian gives a 32 bit integer > 3 billion. Numerically close to a 
                'delta absolute time in seconds got from YSI website. But, there are differences in the Jul date and sec (~ +2sec)
                'between file reads and YSI website. Can't get good values or YSI values to compare!

                'Search for 32 bit integer and convert to usable date
                '  from YSI website: Jul_Date = abs_time_in_seconds + 212560800 seconds
                '  Slope of regression line for JulDate_J-m-d_Reader_as_UINT_vs_filerow = 8199 sec/row = time difference between readings in file 
                'Base time 2444304 = 3/1/1984 (348183-yyyyD).  This base date could be from the start of the file, 1st record, or 2nd record.
                TimDate = New Date(1984, 3, 1)
                ' Seconds count from 1984-03-01; 86400 gives 03/02/1984 00:00, and the format
                ' drops seconds.
                TimDate = TimDate.AddSeconds(TimJul_sec)
                mItems.Add(TimDate.ToString("MM/dd/yyyy HH:mm"))

                'read data and cound be displayed in WRDB, perhaps as an option
                For i = 0 To RawDataFields.Count - 1
                    d = _br.ReadSingle
                    RawDataValues.Add(CSng(d.ToString))
                Next

                'WRDB formatting and derived fields to retian basic WRDB presentation

                TempC = RawDataValues(RawDataFields.IndexOf(enumFieldType.Temp_C))
                ' Temp_C, DOSat_pct, Cond_ms_cm, pH_su and Site must all be in the header; if one
                ' is missing, IndexOf gives -1, the lookup throws, and the record is reported as
                ' an error.
                DOPctSat = RawDataValues(RawDataFields.IndexOf(enumFieldType.DOSat_pct))
                Cond = RawDataValues(RawDataFields.IndexOf(enumFieldType.Cond_ms_cm))


                mItems.Add(CStr(TempC))
                mItems.Add(CStr(Cond))
                mItems.Add(CStr(SpCond(Cond, TempC)))
                mItems.Add(CStr(DoConc(DOPctSat, TempC, Salinity(Cond, TempC))))
                mItems.Add(CStr(RawDataValues(RawDataFields.IndexOf(enumFieldType.pH_su))))
                mItems.Add(CStr(RawDataValues(RawDataFields.IndexOf(enumFieldType.Site))))
                mItems.Add(CStr(Salinity(Cond, TempC)))
                ' The SpCond value passed in is already scaled by 1000; 1236.1 gives 803.5.
                mItems.Add(CStr(TDS(SpCond(Cond, TempC))))
                mItems.Add(CStr(DOPctSat))

                Return True
            End If
        Catch e As Exception
            _br.Close()
            ErrorMsg(YSIErrorText, e)
            Read = False
        End Try
    End Function

    Public Overrides Sub Rewind()
        MyBase.Rewind()
        _br.Close()
        ' Reopening and re-reading the header leaves the stream at the first record. The date
        ' range found so far survives the base Initialize, which would reset it.
        Dim aMinDate As Date = mMinDate, aMaxDate As Date = mMaxDate
        Initialize(FileName)
        mMinDate = aMinDate : mMaxDate = aMaxDate
    End Sub

    Public Overrides Function PercentComplete() As Double
        Return _br.BaseStream.Position * 100.0 / _br.BaseStream.Length
    End Function

    Public Overrides Sub Close()
        MyBase.Close()
        _br.Close()
    End Sub

    ' The derived fields below should be moved to a more generic module for reuse by WRDB or other programs.
    ' Some are special cases, so JavaScript would not work well.

    Private Function SpCond(Cond_mS_cm As Single, Temp_C As Single) As Single
        ' Compensates to 25 °C at 1.91% per degree and scales by 1000; 1.0 at 15 °C gives 1000 /
        ' 0.809 ≈ 1236.1.
        Return CSng(Cond_mS_cm * 1000 / (1 + 0.0191 * (Temp_C - 25)))
    End Function

    Private Function DoSat(Temp_C As Single, Salinity_ppt As Single) As Single
        Dim TempKelvinx2 As Single
        Dim L As Single
        TempKelvinx2 = CSng(Temp_C + 273.15)
        ' Converts salinity to chlorinity; higher values lower the saturation.
        L = CSng(Salinity_ppt / 1.80655)
        DoSat = CSng(Math.Exp(-139.34411 + 157570.1 / TempKelvinx2 - 66423080 / Math.Pow(CDbl(TempKelvinx2), 2) +
                    12438000000.0 / Math.Pow(CDbl(TempKelvinx2), 3) - 862194900000.0 / Math.Pow(CDbl(TempKelvinx2), 4) -
                    L * (0.031929 - 19.428 / TempKelvinx2 + 3867.3 / Math.Pow(CDbl(TempKelvinx2), 2))))
    End Function

    Private Function DoConc(DoPctSat As Single, Temp_C As Single, Salinity_ppt As Single) As Single
        Dim DoConcentration As Single
        ' E.g. 80% of a 10 mg/L saturation gives 8 mg/L.
        DoConcentration = CSng(DoPctSat / 100 * DoSat(Temp_C, Salinity_ppt))
        Return DoConcentration
    End Function

    'Equations for the computation of practical salinity have been revised a few times during the history of research on seawater
    'properties. ... These values replaced the values referred to in the 1978 practical salinity scale (Lewis 1980, UNESCO,1981):...
    'The denominator of RT is 35, corresponding to a mass fraction Sp= 32.4356 H/oo for IAPSO standard seawater. --UNESCO 1983

    '35 ppt Caribbean
    '30 ppt North Atlantic
    '35 ppt Mediterranean
    '31 ppt Baltic
    '35 ppt Indian Ocean

    'The practical salinity scale is only defined between 2 and 42 unless pressure is greater than zero. --UNESCO 1983
    Private Function Salinity(Cond_mS_cm As Single, Temp_C As Single, Optional Pressure_dBar As Single = 0) As Single
        Dim a() As Single = {0.008, -0.1692, 25.3851, 14.0941, -7.0261, 2.7081}
        Dim b() As Single = {0.0005, -0.0056, -0.0066, -0.0375, 0.0636, -0.0144}
        Dim c As Single = 0.0162
        Dim d() As Single = {0.6766097, 2.00564E-02, 1.104259E-04, -0.69698E-06, 1.0031E-09}
        Dim e() As Single = {0.03426, 0.0004464, 0.4215, -0.003107}
        Dim f() As Single = {0.000207, -0.00000006370, 0.000000000003989}
        Dim R As Single, Rp As Single, Rt As Single
        Dim DeltaS As Single
        Dim Rtheta As Single
        Dim rt35 As Single

        ' 42.914 is the conductivity of standard seawater at salinity 35, 15 °C and zero pressure,
        ' so R = 1 at that point.
        R = CSng(Cond_mS_cm / 42.914)
        ' With the default pressure of 0, Rp is exactly 1.
        Rp = CSng(1 + Pressure_dBar * (f(0) + f(1) * Pressure_dBar + f(2) * Pressure_dBar ^ 2) /
                (1 + e(0) * Temp_C + e(1) * Temp_C ^ 2 + (e(2) + e(3) * Temp_C) * R))
        rt35 = CSng(d(0) + d(1) * Temp_C + d(2) * Temp_C ^ 2 + d(3) * Temp_C ^ 3 + d(4) * Temp_C ^ 4)
        Rt = R / (Rp * rt35)

        ' This correction is zero at 15 °C.
        DeltaS = CSng((Temp_C - 15) / (1 + c * (Temp_C - 15)) * (b(0) + b(1) * Rt ^ 0.5 + b(2) * Rt + b(3) * (Rt ^ 1.5) + b(4) * Rt ^ 2 + b(5) * Rt ^ 2.5))
        ' The a coefficients sum to 35 and the b coefficients sum to 0, so Rt = 1 at 15 °C gives
        ' exactly 35.
        Rtheta = CSng(a(0) + a(1) * Rt ^ 0.5 + a(2) * Rt + a(3) * (Rt ^ 1.5) + a(4) * Rt ^ 2 + a(5) * Rt ^ 2.5 + DeltaS)

        Return Rtheta
    End Function


    Private Function TDS(SpCond_mS_cm As Single) As Single
        Return CSng(SpCond_mS_cm * 0.65)
    End Function


End Class
