' Reads a delimited text file one record at a time into the shared mItems list, with column names
' in mFieldNames, and answers queries for station IDs, parameter codes, the date range and a
' date/result table for one station and code. Open picks one of two parsing paths: a CsvReader
' over the stream when the file is tabular with a single delimiter, or hand splitting in Read
' otherwise. Read follows whichever path Open chose. StationIDs, PCodes, MinDate, MaxDate and
' GetDataTable all call Rewind first, which reopens the file and reloads the headers. CSV parse
' errors go to csv_ParseError, which reports the failing line and makes Read return False.
Option Strict Off
Option Explicit On

Imports atcUtility
Imports System.IO
Imports System.Text
Imports LumenWorks.Framework.IO.Csv

Public Class clsDataText
    Inherits clsData

    ''' <summary>
    ''' The stream both parsing paths read from; the CsvReader is built over it, and PercentComplete
    ''' reads its BaseStream position.
    ''' </summary>
    Protected sr As StreamReader
    ''' <summary>
    ''' Byte length taken when the file is opened; PercentComplete divides by it.
    ''' </summary>
    Protected mFileLength As Int32
    ''' <summary>
    ''' Raw text of the last line taken by the hand-split path, before trimming and splitting.
    ''' </summary>
    Protected mLastLineRead As String
    Protected cBufferSize As Integer = 10000
    ''' <summary>
    ''' Each character is a separator; a single character on a tabular file selects the CsvReader
    ''' path.
    ''' </summary>
    Protected mDelimiters As String

    Private WithEvents csv As CsvReader
    ''' <summary>
    ''' Set by Open; cleared again if the CsvReader cannot read the header row.
    ''' </summary>
    Private mIsCSV As Boolean
    Private mIsTabular As Boolean
    Private disposed As Boolean = False

    Public Overloads Sub Initialize(ByVal _Filename As String, ByVal _Delimiters As String, _
                          ByVal _HasHeaders As Boolean, ByVal _IsTabular As Boolean)

        ' Open also runs the base Initialize, because it is called here without RewindOnly.
        MyBase.Initialize(_Filename)
        mDataType = enumDataType.Text
      
        Open(_Filename, _Delimiters, _HasHeaders, _IsTabular)
    End Sub

    ''' <summary>
    ''' Open the file using delimiters determined by its extension
    ''' </summary>
    ''' <param name="_Filename">name of file to open</param>
    ''' <remarks></remarks>
    Public Overrides Sub Initialize(ByVal _Filename As String)
        ' Extension picks the delimiter, compared in upper case: "data.csv" gives a comma, ".txt"
        ' a tab, anything else one space. Each choice is a single character and the file is
        ' treated as tabular with headers, so all of them start on the CsvReader path.
        Dim _Delimiters As String = ""
        Select Case Path.GetExtension(_Filename).ToUpper
            Case ".TXT" : _Delimiters = vbTab
            Case ".CSV" : _Delimiters = ","
            Case Else : _Delimiters = " "
        End Select
        mDataType = enumDataType.Text
        Open(_Filename, _Delimiters, True, True)
    End Sub

    Private Sub Open(ByVal _Filename As String, ByVal _Delimiters As String, _
                       ByVal _HasHeaders As Boolean, ByVal _IsTabular As Boolean, _
                       Optional ByVal RewindOnly As Boolean = False)
        Try
            ' Rewind passes RewindOnly so the base state is not reinitialized on every rewind.
            If Not RewindOnly Then
                MyBase.Initialize(_Filename)
            End If
            mDelimiters = _Delimiters
            mHasHeaders = _HasHeaders
            mIsTabular = _IsTabular
            mIsCSV = False

            ' The old reader is closed before a new one replaces it, so reopening does not leave
            ' the file held open.
            If Not sr Is Nothing Then
                sr.Close()
                sr.Dispose()
            End If
            sr = New StreamReader(mFilename, System.Text.Encoding.ASCII, False, cBufferSize)
            ' For example, "," takes the CsvReader path, while " ," (two characters) or a
            ' non-tabular file takes the hand-split path in Read.
            If _IsTabular AndAlso Not mDelimiters Is Nothing AndAlso mDelimiters.Length = 1 Then
                mIsCSV = True
                If Not csv Is Nothing Then csv.Dispose()
                ' Double quote is the quote character, backslash the escape and '#' the comment
                ' marker.
                csv = New CsvReader(sr, mHasHeaders, CType(mDelimiters, Char), Chr(34), "\"c, "#"c, True, cBufferSize)
                ' RaiseEvent sends parse errors to csv_ParseError instead of failing straight
                ' away.
                csv.DefaultParseErrorAction = ParseErrorAction.RaiseEvent
            End If
            mFileLength = sr.BaseStream.Length
            ' Cleared so a reopen with different settings does not append to the old names.
            mFieldNames.Clear()
            If mHasHeaders Then
                If mIsCSV Then
                    Try
                        Dim m() As String = csv.GetFieldHeaders
                        For i As Int32 = 0 To m.Length - 1
                            Dim hdr As String = m(i)
                            mFieldNames.Add(hdr)
                        Next
                    Catch ex As Exception
                        'maybe this text data file contains a comment char in the headers?
                        mIsCSV = False
                        ' Falls back to hand splitting: the CsvReader has already consumed the
                        ' stream, so a fresh reader is opened and Read takes the first non-blank,
                        ' non-comment line as the header row.
                        csv.Dispose()
                        sr.Close()
                        sr.Dispose()
                        sr = New StreamReader(mFilename, System.Text.Encoding.ASCII, False, cBufferSize)
                        If Read() Then
                            For Each hdr As String In mItems.ToArray
                                mFieldNames.Add(hdr)
                            Next
                        End If
                    End Try
                Else 'not CSV
                    If Read() Then
                        For Each hdr As String In mItems.ToArray
                            mFieldNames.Add(hdr)
                        Next
                    End If
                End If
            Else
                ' Without headers only the column count is known, so one empty name is stored per
                ' column.
                Dim fldcount As Integer
                If mIsCSV Then
                    fldcount = csv.FieldCount
                Else
                    If Read() Then
                        fldcount = mItems.Count
                    End If
                    ' The first line was read only to count its columns. Dropping the reader's
                    ' buffer and seeking the base stream back to 0 makes the next Read return that
                    ' line again as data. Seeking alone would leave stale buffered text.
                    sr.DiscardBufferedData()
                    sr.BaseStream.Seek(0, SeekOrigin.Begin)
                End If
                For i As Integer = 0 To fldcount - 1
                    mFieldNames.Add("")
                Next
            End If

        Catch ex As Exception
            ' Errors are reported and not rethrown, so the reader may be left half set up.
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Use Open function to close and reopen current file with specified delimiters/parameters
    ''' </summary>
    ''' <param name="_Delimiters"></param>
    ''' <param name="_HasHeaders"></param>
    ''' <remarks>be sure dates are in a recognizeable format (not dd-mm-yyyy)</remarks>
    Public Overridable Sub Reopen(ByVal _Delimiters As String, ByVal _HasHeaders As Boolean)
        ' Reopens only when the delimiters or the header flag change. The tabular flag is kept.
        If _Delimiters <> mDelimiters Or _HasHeaders <> mHasHeaders Then
            Open(mFilename, _Delimiters, _HasHeaders, mIsTabular)
        End If
    End Sub

    Public Overrides Sub Close()
        If Not (csv Is Nothing) Then
            csv.Dispose()
        End If
        If Not sr Is Nothing Then
            sr.Close()
            sr.Dispose()
        End If
    End Sub

    Public Overrides Function StationIDs() As System.Collections.Generic.List(Of String)
        ' Results are cached: the file is scanned on the first call. An empty result is rescanned
        ' on each call.
        If mStationIDs.Count = 0 Then
            Dim i As Integer = FieldIndex("STATION_ID")
            If i <> -1 Then
                Rewind()
                While Read()
                    ' Blank IDs are skipped, and Contains keeps one copy of each ID before the
                    ' list is sorted.
                    If i <> -1 AndAlso mItems(i) <> "" AndAlso Not mStationIDs.Contains(mItems(i)) Then
                        mStationIDs.Add(mItems(i))
                    End If
                End While
            End If
            mStationIDs.Sort()
            Rewind()
        End If
        Return mStationIDs
    End Function

    Public Overrides Function PCodes() As System.Collections.Generic.List(Of String)
        ' Long layout (a PCODE column): collects each distinct value in it. Wide layout: every
        ' header that IsWRDBField rejects counts as a parameter code.
        If mPCodes.Count = 0 Then
            Dim i As Integer = FieldIndex("PCODE")
            If i <> -1 Then
                Rewind()
                While Read()
                    If i <> -1 AndAlso mItems(i) <> "" AndAlso Not mPCodes.Contains(mItems(i)) Then
                        mPCodes.Add(mItems(i))
                    End If
                End While
            Else
                For Each hdr As String In mFieldNames
                    If Not IsWRDBField(hdr) Then
                        mPCodes.Add(hdr)
                    End If
                Next
            End If
            Rewind()
        End If
        ' The list is built in mPCodes, but the value returned comes from the base implementation.
        Return MyBase.PCodes
    End Function

    Public Overrides Function Read() As Boolean
        Try
            If mIsCSV Then
                ' The base Read has to succeed before a CSV record is taken.
                If Not MyBase.Read Then Return False
                Try
                    csv.DefaultParseErrorAction = ParseErrorAction.RaiseEvent
                    ' Fields are copied into mItems so callers see the same list on either path.
                    If csv.ReadNextRecord Then
                        mItems.Clear()
                        For i As Integer = 0 To csv.FieldCount - 1
                            mItems.Add(csv.Item(i))
                        Next
                        Return True
                    Else
                        Return False
                    End If
                Catch es As Exception
                    ' After csv_ParseError sets ThrowException, the library's exception lands here
                    ' and Read reports that no record was read.
                    Return False 'we've already told it what to do if there is a parse error
                End Try
            End If

            If sr.EndOfStream Then Return False
            ' Each line consumed, including skipped blank lines and lines starting with ';' or
            ' '#', adds one to mRecordNum.
            Do
                mRecordNum += 1
                mLastLineRead = sr.ReadLine()
            Loop Until sr.EndOfStream OrElse _
                        (mLastLineRead.Trim() <> "" AndAlso Not _
                        (mLastLineRead.StartsWith(";") Or mLastLineRead.StartsWith("#")))

            ' The loop also stops at end of stream on a blank or comment line, and that line is
            ' not returned as a record.
            If mLastLineRead.Trim() = "" OrElse _
                mLastLineRead.StartsWith(";") OrElse _
                mLastLineRead.StartsWith("#") Then Return False

            Dim r As String = mLastLineRead.Trim(" "c)
            ' When space is a delimiter, runs of spaces collapse to one: "1   2" becomes "1 2" and
            ' splits into two items instead of four.
            For Each del As Char In mDelimiters.ToCharArray
                If del = " "c Then
                    Do
                        r = r.Replace("  ", " ")
                    Loop While r.Contains("  ")
                End If
            Next
            mItems.Clear()
            ' Each item is trimmed. A lone "/" or "\" becomes empty. Outer double quotes are
            ' stripped, and inner ones turn into apostrophes, so the text "A"B" (with its outer
            ' quotes) yields A'B.
            For Each item As String In r.Split(mDelimiters.ToCharArray)
                item = item.Trim()
                If item = "/" Or item = "\" Then item = ""
                If item.Length >= 2 AndAlso item.StartsWith("""") And item.EndsWith("""") Then 'strip leading and trailing quotes
                    item = item.Substring(1, item.Length - 2)
                End If
                item = item.Replace("""", "'") 'replace internal quotes with '
                mItems.Add(item)
            Next
            Return True 'read succesful 
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False 'error reading
        End Try
    End Function

    Public Overrides ReadOnly Property MinDate() As Date
        Get
            ' Takes the first record's Date_Time as the earliest date, which needs the rows in
            ' date order, and leaves the reader just past that record.
            Rewind()
            If Read() Then
                Return CDate(Me("Date_Time"))
            Else
                Return MyBase.MinDate
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property MaxDate() As Date
        Get
            Dim maxDat As Date
            Rewind()
            If Read() Then
                ' The last record read is taken as the latest date, which also relies on date
                ' order. Read, not the CsvReader, so files split on several delimiters and EFDC
                ' files (which read their own lines) are scanned too.
                Do
                    ' Each record's date is converted, and the last one read is kept.
                    maxDat = CDate(Me("Date_Time"))
                Loop While Read()
                Return maxDat
            Else
                Return MyBase.MaxDate
            End If
        End Get
    End Property

    Public Overrides Sub Rewind()
        MyBase.Rewind()

        ' Reopening with RewindOnly reloads the headers, so the next Read returns the first data
        ' record.
        Open(mFilename, mDelimiters, mHasHeaders, mIsTabular, True)
    End Sub

    Public Overrides Function GetDataTable(ByVal StationID As String, ByVal PCode As String) As System.Data.DataTable
        ' If the file has no STATION_ID column, StationIDs is empty and this check throws. The
        ' station index used below is therefore valid.
        If Not StationIDs().Contains(StationID) Then
            Throw New ApplicationException("Text file does not contain the station: " & StationID)
        End If

        Dim PCodeFld As Integer = -1
        Dim PCodeStationFld As Integer = FieldIndex("STATION_ID")
        Dim PCodeNameFld As Integer = -1

        ' Wide layout: the code names its own column. Long layout: values come from RESULT, and
        ' rows are filtered on PCODE. A PCodeNameFld of -1 means no filter.
        If ContainsFieldName(PCode) Then
            PCodeFld = FieldIndex(PCode) 'each PCode is its own column
        ElseIf ContainsFieldName("RESULT") And ContainsFieldName("PCODE") Then 'no pcode columns, all data in RESULT column
            PCodeFld = FieldIndex("RESULT")
            PCodeNameFld = FieldIndex("PCODE")
        Else
            Throw New ApplicationException("Text file does not contain the column: " & PCode)
        End If

        Dim DateTimeFld As Integer = -1
        If ContainsFieldName("DATE_TIME") Then
            DateTimeFld = FieldIndex("DATE_TIME")
        Else
            Throw New ApplicationException("Text file does not contain the column: " & "DATE_TIME")
        End If

        ' Rows are added as the raw date text and result text, in that order.
        Dim dt As DataTable = SetupDataTable(enumDataTableColumns.Date_Result)
        Rewind()

        'add result into dt that matches pcodefld, datetimefld, and stationid (if specified)
        While Read()
            If (PCodeNameFld = -1 OrElse mItems(PCodeNameFld) = PCode) And mItems(PCodeStationFld) = StationID Then
                dt.Rows.Add(New Object() {mItems(DateTimeFld), mItems(PCodeFld)})
            End If
        End While

        Rewind()
        Return dt
    End Function

    Public Overrides Function PercentComplete() As Double
        ' The position counts bytes the reader has buffered, so it can run ahead of the record
        ' returned. For example, 2500 of 10000 bytes gives 25.
        Return CInt(sr.BaseStream.Position * 100 / mFileLength)
    End Function

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">True to release the managed resources as well. Only dispose once!</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The flag makes later calls do nothing. It is set even when disposing is False.
        If Not Me.disposed Then
            If disposing Then
                ' Release the managed resources you added in this derived class here.
                If Not sr Is Nothing Then
                    sr.Close()
                    sr.Dispose()
                    sr = Nothing
                End If
                If Not csv Is Nothing Then
                    csv.Dispose()
                    csv = Nothing
                End If
            End If
        End If
        Me.disposed = True
    End Sub

    ''' <summary>
    ''' Finds the line holding the error inside the library's raw buffer, reports it with a caret at
    ''' the error position, then asks the reader to throw so that Read's catch returns False.
    ''' </summary>
    Private Sub csv_ParseError(ByVal sender As Object, ByVal e As ParseErrorEventArgs) Handles csv.ParseError

        With e.Error
            Dim s, e2 As Integer
            ' Scans back for the nearest CR or LF. The line starts just after it, or at 0 if none
            ' is found.
            For i As Integer = .CurrentPosition - 3 To 0 Step -1
                If .RawData.Substring(i, 1) = vbCr Or .RawData.Substring(i, 1) = vbLf Then
                    s = i + 1
                    Exit For
                End If
            Next
            ' e2 is the character before the next line break. If none is found, it is the buffer's
            ' last character.
            e2 = .RawData.Length - 1
            For i As Integer = s To .RawData.Length - 1
                If .RawData.Substring(i, 1) = vbCr Or .RawData.Substring(i, 1) = vbLf Then
                    e2 = i - 1
                    Exit For
                End If
            Next

            Dim m As String = "Unable to parse import file; error occurred on line {0} and field number {1};\nyou can open the file in Excel or a text editor that displays line numbers\nand go to the line which is one larger than the record number (headers are not included);\n\nThe line at which the error occurred, and position of the error on that line (^), follows:\n\n{4}^{5}\n\nThe the current buffer being examined at the time of the error is displayed below;\nthe parsing error occurred at position {2} in that buffer:\n\n{3}"
            ' With line start 10, line end 30 and error position 18, {4} shows characters 10 to 18
            ' and {5} shows characters 18 to 30. Record and field indexes are shown counting from
            ' 1.
            ErrorMsg(String.Format(m, .CurrentRecordIndex + 1, .CurrentFieldIndex + 1, .CurrentPosition, .RawData, _
                                   .RawData.Substring(s, Math.Min(e2, .CurrentPosition) - s + 1).Replace(vbCr, "").Replace(vbLf, ""), _
                                   .RawData.Substring(.CurrentPosition, Math.Max(0, e2 - .CurrentPosition + 1))), Nothing)
            ' ThrowException makes the CsvReader raise an exception, which Read catches and turns
            ' into False.
            e.Action = ParseErrorAction.ThrowException
        End With
    End Sub
End Class
