Imports System
Imports System.Text
Imports System.IO

''' <summary>
''' EFDC Model Output
''' </summary>
Public Class clsDataEFDC
    Inherits DataSource.clsDataText

    ''' <summary>
    ''' Day numbers in column 3 count from January 1 of this year. Set it before Read, since
    ''' e.g. 31.5 with 2000 gives 02/01/2000 12:00.
    ''' </summary>
    Private _CalendarYear As Integer = 2000

    Public Overrides Sub Initialize(ByVal _Filename As String)
        MyBase.Initialize(_Filename)
        mDataType = clsData.enumDataType.EFDC
        Open(_Filename)
    End Sub

    Public Property CalendarYear As Integer
        Get
            Return _CalendarYear
        End Get
        Set(value As Integer)
            _CalendarYear = value
        End Set
    End Property

    Private Sub Open(ByVal _Filename As String)
        mFilename = _Filename
        mRecordNum = -1
        If sr IsNot Nothing Then
            sr.Close()
            sr.Dispose()
        End If
        ' Any earlier reader is closed first. The file is read as ASCII, without
        ' byte-order-mark detection.
        sr = New StreamReader(mFilename, System.Text.Encoding.ASCII, False, cBufferSize)
        mFileLength = sr.BaseStream.Length
        mDelimiters = " "

        mFieldNames.Clear()
        mLastLineRead = sr.ReadLine
        Dim lFields As String() = mLastLineRead.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        mFieldNames.Add("Station_ID")
        mFieldNames.Add("Date_Time")
        ' The header carries one more leading column than the data rows. E.g. an 8-token
        ' header and 7-token rows both give 7 names or items.
        For i As Integer = 5 To lFields.Length - 1 'Skip Year, I, J, Dates, and Layer Columns
            mFieldNames.Add(lFields(i))
        Next
        mFieldNames.Add("LEW_Pct")
        mFieldNames.Add("Depth_M")
    End Sub

    Public Overrides Function Read() As Boolean
        Try
            Dim lFields As String()
            Do
                If sr.EndOfStream Then
                    Return False
                End If
                mLastLineRead = sr.ReadLine
                mItems.Clear()
                lFields = mLastLineRead.Split(mDelimiters.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)

                ' Reading stops at the first line with fewer than 4 columns, even if data
                ' follows it.
                If lFields.Length < 4 Then
                    Return False 'Quit on first line that doesn't have enough columns, extra blank lines in EFDC_DLL output view BOTT and LWD.CPL files
                End If

                ' E.g. I=12, J=34, layer 3 gives "Lyr= 3; I= 12; J= 34". The padding must
                ' match mActiveStationID exactly for the filter below.
                mItems.Add(String.Format("Lyr={2,2}; I={0,3}; J={1,3}", lFields(0), lFields(1), lFields(2)))
                Dim lThisDateTime As New Date(_CalendarYear, 1, 1)
                lThisDateTime = lThisDateTime.AddDays(lFields(3))
                ' Seconds above 30 round up and exactly 30 rounds down, e.g. 10:15:45 gives
                ' 10:16 and 10:15:30 gives 10:15.
                lThisDateTime = New Date(lThisDateTime.Year, lThisDateTime.Month, lThisDateTime.Day, lThisDateTime.Hour, lThisDateTime.Minute, 0).AddMinutes(IIf(lThisDateTime.Second > 30, 1, 0)) 'Round to the nearest minute instead of just dropping the seconds
                mItems.Add(lThisDateTime.ToString("MM/dd/yyyy HH:mm:ss"))
                For i As Integer = 4 To lFields.Length - 1
                    mItems.Add(lFields(i))
                Next
                ' These two items must stay last to line up with LEW_Pct and Depth_M in Open.
                mItems.Add(lFields(0))
                mItems.Add(lFields(2))

                If Not mActiveStationIDSet OrElse mItems(0) = mActiveStationID Then Exit Do  'We only want one station if mActiveStationIDSet is set
            Loop
            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
        Return False
    End Function

    Public Overrides Sub Reopen(ByVal _Delimiters As String, ByVal _HasHeaders As Boolean)
        Open(mFilename) 'EFDC Model output delimiter is always a space and doesn't contain column names
    End Sub

    Public Overrides Sub Rewind()
        mRecordNum = -1
        Open(mFilename)
    End Sub
End Class
