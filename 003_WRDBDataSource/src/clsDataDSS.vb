' Reads one regular-interval time series at a time from a HEC-DSS file through the native DSS
' routines and FORTRAN unit helpers. Initialize runs the catalog routine, then reads the .DSC text
' file beside the data file to collect a description and the list of pathnames, which become the
' table names. Setting ActiveTable to one pathname calls getData, which fills the parallel arrays
' mDate_Time and mResult and the units. The setter then takes the station ID, parameter code and
' date range from the pathname and those arrays. Read steps through the arrays, and GetDataTable
' and PercentComplete build on Read and the same arrays.
Imports System
Imports System.IO

''' <summary>
''' A HEC DSS File
''' </summary>
Public Class clsDataDSS
    Inherits DataSource.clsData

    Private mDescription As String
    Private mUnits As String
    ''' <summary>
    ''' Parallel arrays filled by getData, where entry i of mDate_Time is the time stamp of value i
    ''' of mResult.
    ''' </summary>
    Private mDate_Time() As Date
    Private mResult() As Single

    Private Const PartA As Short = 1
    Private Const PartB As Short = 2
    Private Const PartC As Short = 3
    Private Const PartD As Short = 4
    Private Const PartE As Short = 5
    Private Const PartF As Short = 6

    Private Sub getData(ByVal DataPath As String)
        Const iunitsize As Integer = 10

        ' ZOPEN receives element 1 by reference, so the array serves as the library's working
        ' table for the open file, and every later Z call on that file passes the same element.
        Dim ListOfPathnames(600) As Integer
        Dim DSS_File As String
        Dim DSSPath As String
        Dim ErrMsg As String
        Dim istat As Integer
        Dim temp As Integer
        Dim lThisDate As Date
        Dim lTimeInterval As String
        Dim lTimeIntervalMinutes As Single
        Dim nvals As Integer
        Dim timegone As Integer
        Dim Err As Integer
        Dim lExist As Integer
        Dim lDataType As Integer
        Dim lError As Boolean = False

        ErrMsg = ""
        DSS_File = mFilename
        ' Opens unit 10 on a .msg file next to the data file, and ZSET then points the library's
        ' MUNIT message output at that unit. The unit is closed again on every exit path below.
        istat = FORTRANOPENFILE(DSS_File & ".msg", Len(DSS_File & ".msg"), iunitsize)
        If istat <> 0 Then Throw New IO.FileNotFoundException("Unable to create message file: " & Trim(DSS_File & ".msg") & "; operation aborted.")

        ZSET("MUNIT", 5, " ", 1, iunitsize)

        ZOPEN(ListOfPathnames(1), DSS_File, Len(DSS_File), istat)
        'if the DSS file is opened ok
        Select Case istat
            Case 0
            Case -1
                ErrMsg = "Unable to create DSS file"
            Case -2
                ErrMsg = "Unable to connect to DSS file"
            Case -3
                ErrMsg = "Incompatible DSS version"
            Case -10
                ErrMsg = "No DSS file name was provided"
            Case Is > 0
                ErrMsg = "Error executing FORTRAN open statement"
        End Select
        ' Any nonzero status, including positive FORTRAN open codes, closes the message unit
        ' before throwing.
        If istat <> 0 Then
            temp = FORTRANCLOSEFILE(iunitsize)
            Throw New IO.IOException(ErrMsg & ": " & Trim(DSS_File) & "; operation aborted.")
        End If

        Dim DataSetUnits As New Compatibility.VB6.FixedLengthString(20)
        mUnits = ""
        Dim cStartDate As New Compatibility.VB6.FixedLengthString(12)
        Dim cStartTime As New Compatibility.VB6.FixedLengthString(4)
        Dim cUnits As New Compatibility.VB6.FixedLengthString(8)
        Dim cDataType As New Compatibility.VB6.FixedLengthString(8)
        DSSPath = DataPath

        ' ZDTYPE reports the record kind in DataSetUnits and the number of values in Err, and that
        ' number later sizes both arrays.
        ZDTYPE(ListOfPathnames(1), DSSPath, Len(DSSPath), Err, lExist, DataSetUnits.Value, Len(DataSetUnits.Value), lDataType)

        ' Anything other than RTS skips reading but still falls through to the closes below, and
        ' the exception is raised only after them.
        If Trim(DataSetUnits.Value) <> "RTS" Then
            lError = True 'If filetype is not "RTS" then we have a problem
        Else
            ' Splitting /A/B/C/D/E/F/ on slashes leaves an empty string at index 0, so the D part
            ' is at index 4 and the E part at index 5. The start date comes from D and the
            ' interval from E.
            cStartDate.Value = DSSPath.Split("/"c)(4)
            cStartTime.Value = "0000"
            nvals = Err
            ReDim mResult(nvals - 1)
            ' ZRRTS writes nvals values starting at mResult(0), which is passed by reference. It
            ' returns in timegone an offset that is later converted from minutes to days.
            ZRRTS(ListOfPathnames(1), DSSPath, Len(DSSPath), cStartDate.Value, Len(cStartDate.Value), cStartTime.Value, Len(cStartTime.Value), nvals, mResult(0), cUnits.Value, Len(cUnits.Value), cDataType.Value, Len(cDataType.Value), timegone, istat)

            Select Case istat
                Case 11
                    ErrMsg = "No values were requested"
                Case 12
                    ErrMsg = "Non-standard time interval in 'E' part of pathname"
                Case 15
                    ErrMsg = "Starting date or time not recognized"
                Case 20
                    ErrMsg = "Data not recognized as regular-interval time series"
                Case 24
                    ErrMsg = "Pathname given does not meet regular-interval time series conventions"
                Case 53
                    ErrMsg = "The data could not be uncompressed"
            End Select

            ' Status codes up to 10 are let through. Above 10, the DSS file and the message unit
            ' are closed before throwing, and a code not listed above leaves ErrMsg empty.
            If istat > 10 Then
                ZCLOSE(ListOfPathnames(1))
                temp = FORTRANCLOSEFILE(iunitsize)
                Throw New IO.InvalidDataException(ErrMsg & ": " & Trim(DSSPath) & "; operation aborted.")
            End If

            ReDim mDate_Time(Err - 1)
            ' Reshapes the fixed 12-character start date with spaces, so 01JAN2000 becomes 01 JAN
            ' 2000 plus trailing padding before MyCDate converts it.
            Dim lJulianDateStr() As String = {Left(cStartDate.Value, 2), " ", Mid(cStartDate.Value, 3, 3), " ", Mid(cStartDate.Value, 6)}
            lThisDate = MyCDate(String.Concat(lJulianDateStr))
            ' Dividing timegone by 60 and 24 turns minutes into OLE Automation days; 90 minutes
            ' adds 0.0625 days, so a midnight start gives a first stamp of 01:30.
            Dim lFirstDate As Date = Date.FromOADate(lThisDate.ToOADate + timegone / 60 / 24)
            lTimeInterval = DSSPath.Split("/"c)(5)
            ' Despite its name, lTimeIntervalMinutes holds days: "15MIN" gives 15/1440,
            ' "1HOUR" gives 1/24, "1WEEK" gives 7. MON and YEAR count as 30 and 365 days here,
            ' but the stamps below step by calendar months and years.
            If Right(lTimeInterval, 3) = "MIN" Then
                lTimeIntervalMinutes = Val(Left(lTimeInterval, Len(lTimeInterval) - 3)) / 60 / 24
            Else
                If Right(lTimeInterval, 4) = "HOUR" Then
                    lTimeIntervalMinutes = Val(Left(lTimeInterval, Len(lTimeInterval) - 4)) / 24
                Else
                    If Right(lTimeInterval, 3) = "DAY" Then
                        lTimeIntervalMinutes = Val(Left(lTimeInterval, Len(lTimeInterval) - 3))
                    Else
                        If Right(lTimeInterval, 4) = "WEEK" Then
                            lTimeIntervalMinutes = Val(Left(lTimeInterval, Len(lTimeInterval) - 4)) * 7
                        Else
                            If Right(lTimeInterval, 3) = "MON" Then
                                lTimeIntervalMinutes = Val(Left(lTimeInterval, Len(lTimeInterval) - 3)) * 30
                            Else
                                If Right(lTimeInterval, 4) = "YEAR" Then
                                    lTimeIntervalMinutes = Val(Left(lTimeInterval, Len(lTimeInterval) - 4)) * 365
                                Else
                                    ZCLOSE(ListOfPathnames(1))
                                    temp = FORTRANCLOSEFILE(iunitsize)
                                    Throw New IO.InvalidDataException("Invalid time interval: " & lTimeInterval)
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' MON and YEAR intervals step by calendar arithmetic, so 1MON from 31 Jan gives the
            ' last day of February next. Other intervals add the index times the interval in days,
            ' so with 15MIN the value at index 4 lands one hour after the first.
            For lIndex As Integer = 0 To nvals - 1
                If Right(lTimeInterval, 3) = "MON" Then
                    mDate_Time(lIndex) = RoundDateTime(lFirstDate.AddMonths(lIndex * CInt(Val(Left(lTimeInterval, Len(lTimeInterval) - 3)))))
                ElseIf Right(lTimeInterval, 4) = "YEAR" Then
                    mDate_Time(lIndex) = RoundDateTime(lFirstDate.AddYears(lIndex * CInt(Val(Left(lTimeInterval, Len(lTimeInterval) - 4)))))
                Else
                    mDate_Time(lIndex) = RoundDateTime(Date.FromOADate(lFirstDate.ToOADate + Date.FromOADate(lIndex * lTimeIntervalMinutes).ToOADate))
                End If
            Next

            ' The units come from the ZRRTS output, not from ZDTYPE.
            mUnits = cUnits.Value
        End If

        ' Both the normal path and the non-RTS path close the DSS file and the message unit here.
        ZCLOSE(ListOfPathnames(1))
        temp = FORTRANCLOSEFILE(iunitsize)

        If lError Then
            Throw New IO.InvalidDataException("The selected data path does not contain Regular Time Series data.")
        End If
    End Sub

    Private Function getCatalog() As Boolean
        Const iunitsize As Integer = 10

        Dim ListOfPathnames(600) As Integer
        Dim DSS_File As String
        Dim istat As Integer
        Dim MaxCatItems As Integer
        Dim NtypesFound As Integer
        Dim NumPathsFound As Integer
        Dim temp As Integer
        Dim ibdate As Integer
        Dim Err As Integer

        ' Get the file name of the dss file to read
        DSS_File = mFilename

        ' Opens the same message unit and DSS file as getData; only the catalog result is checked
        ' here, not these open statuses.
        istat = FORTRANOPENFILE(DSS_File & ".msg", Len(DSS_File & ".msg"), iunitsize)
        ZSET("MUNIT", 5, " ", 1, iunitsize)
        ZOPEN(ListOfPathnames(1), DSS_File, Len(DSS_File), istat)

        Dim Err1 As Integer
        Dim DPartCatalog As Integer
        Dim isort As Integer
        Dim maxpath As Integer
        Dim pathwildcard As New Compatibility.VB6.FixedLengthString(132)
        Dim ibuffLen As Integer

        maxpath = 12
        pathwildcard.Value = DSS_File
        ibuffLen = Len(Trim(pathwildcard.Value))
        isort = -1
        DPartCatalog = 0
        MaxCatItems = 0
        ' ZOPNCA gets the data file name, unit 12 (maxpath) and isort -1. Err must come back as
        ' -1, or everything opened so far is closed and loading fails.
        ZOPNCA(pathwildcard.Value, ibuffLen, maxpath, isort, Err, NtypesFound, DPartCatalog, MaxCatItems, NumPathsFound, Err1, ibdate)

        If Err <> -1 Then
            temp = FORTRANCLOSEFILE(maxpath)
            ZCLOSE(ListOfPathnames(1))
            temp = FORTRANCLOSEFILE(iunitsize)
            Throw New IO.FileLoadException("Unable to open catalog: " & DSS_File & "; operation aborted.")
        End If

        Dim cCatRecord As New Compatibility.VB6.FixedLengthString(120)
        Dim nskip As Integer
        nskip = 0
        cCatRecord.Value = " "
        Dim len1 As Integer
        len1 = Len(cCatRecord.Value)
        Dim nminpath As Integer
        Dim nfreespace As Integer
        nminpath = -1
        nfreespace = -1
        ' ZCAT writes the catalog for the open file using unit 12 and the D-part unit that ZOPNCA
        ' reported.
        ZCAT(ListOfPathnames(1), maxpath, DPartCatalog, nskip, cCatRecord.Value, len1, nminpath, nfreespace, Err1, ibdate)

        ' Units close in reverse order: catalog unit 12, then the D-part unit only when paths were
        ' found, then the DSS file, then message unit 10.
        temp = FORTRANCLOSEFILE(maxpath)
        If NumPathsFound <> 0 Then
            temp = FORTRANCLOSEFILE(DPartCatalog)
        End If
        ZCLOSE(ListOfPathnames(1))
        temp = FORTRANCLOSEFILE(iunitsize)
    End Function

    Public Overrides Sub Initialize(ByVal _Filename As String) 'Opens the tables, counts number of records, reads names of fields
        MyBase.Initialize(_Filename) 'Just copies values to local variables, nothing is read in from file
        mDataType = clsData.enumDataType.DSS
        ' The catalog routine runs before the .DSC file beside mFilename is opened and parsed.
        getCatalog()
        Dim inReader As StreamReader = Nothing
        Dim ch As String
        Try
            System.Windows.Forms.Application.UseWaitCursor = True
            inReader = New StreamReader(IO.Path.ChangeExtension(mFilename, ".DSC"))         ' Assume came in as the .DSS file
            ' Non-empty header lines pile up in mDescription until a line starting with " Number".
            ' The line after it is skipped, and every remaining line is taken from character 18 on
            ' as a pathname and table name.
            Do
                ch = inReader.ReadLine
                If ch <> "" Then mDescription &= ch
            Loop While Not ch.StartsWith(" Number")

            inReader.ReadLine()
            Do While Not inReader.EndOfStream
                ch = inReader.ReadLine
                mTableNames.Add(ch.Substring(18))
            Loop
            ' Every table exposes the same two fields, matching the two items Read adds.
            mFieldNames.Clear()
            mFieldNames.Add("Date_Time")
            mFieldNames.Add("Result")


        Catch ex As Exception
            ' Errors pass on to the caller; Finally still closes the reader and clears the wait
            ' cursor.
            Throw
        Finally
            If inReader IsNot Nothing Then
                inReader.Close()
                inReader = Nothing
            End If
            Windows.Forms.Application.UseWaitCursor = False
        End Try

    End Sub

    Public Overrides Function Read() As Boolean 'Reads in the next record and tests to see if there is a record after that. Return false on error or no more data
        Try
            Do While True
                If Not MyBase.Read Then
                    Return False
                End If
                ' A position past the last value ends reading.
                If mRecordNum > mResult.Length - 1 Then
                    Return False
                End If
                mItems.Clear()
                mItems.Add(mDate_Time(mRecordNum).ToString(MyDateTimeFormat))
                mItems.Add(mResult(mRecordNum))
                ' Values not above -900 are skipped because the loop moves on instead of
                ' returning, so Read returns True only for a value above -900.
                If mResult(mRecordNum) > -900 Then Exit Do
            Loop
            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
        Return False
    End Function

    Public Overrides Function GetDataTable(ByVal StationID As String, ByVal PCode As String) As DataTable
        GetDataTable = SetupDataTable(clsData.enumDataTableColumns.Date_Result)
        ' Rows come from repeated Read calls from the current position, so StationID and PCode
        ' filter nothing and the table holds the active pathname's series.
        While Read()
            GetDataTable.Rows.Add(New Object() {mItems(0), mItems(1)})
        End While
    End Function

    Overrides Property ActiveTable() As String
        Get
            Return MyBase.ActiveTable
        End Get
        Set(ByVal value As String)
            ' getData must run before the arrays are indexed. The station ID is the B part of the
            ' pathname, the parameter code is the C part, and the date range runs from the first
            ' stamp to the last.
            MyBase.ActiveTable = value
            getData(value)
            mStationIDs.Clear()
            mStationIDs.Add(ActiveTable.Split("/"c)(2))
            mPCodes.Clear()
            mPCodes.Add(ActiveTable.Split("/"c)(3))
            mMinDate = mDate_Time(0)
            mMaxDate = mDate_Time(mDate_Time.Length - 1)
        End Set
    End Property

    Public Overrides Function PercentComplete() As Double
        ' Divides by the last index, so with 101 values record 50 gives 50 percent and record 100
        ' gives 100.
        Return mRecordNum * 100.0 / (mResult.Length - 1)
    End Function

End Class
