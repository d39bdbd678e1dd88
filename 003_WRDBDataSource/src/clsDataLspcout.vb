' Reads LSPC output text files, where each station has its own file in one folder and all of them
' share the same extension. Initialize opens the given file and builds a sorted list of stations
' from the file names around it. Open scans the header for the constituent block between "TT
' Label" and "TT", then hands the same StreamReader to a tab-delimited CsvReader for the data
' rows. Read turns each row into Station_ID, a date-time string and the constituent values. When a
' file runs out, Read can move on to the next station's file. Rewind and MinDate/MaxDate reopen
' the current file and so move the read position.
Imports System.IO
Imports LumenWorks.Framework.IO.Csv
Imports System.Data

Public Class clsDataLspcOut
    Inherits clsData

    ''' <summary>
    ''' Shared with the CsvReader. The header lines Open consumes through ReadLine are therefore
    ''' never seen as records.
    ''' </summary>
    Protected sr As StreamReader
    Private WithEvents csv As CsvReader
    Protected mFileLength As Integer
    Protected mLastLineRead As String
    ''' <summary>
    ''' Used as the StreamReader buffer size. Because it is nonzero, it also switches on the
    ''' CsvReader's trimming flag.
    ''' </summary>
    Protected cBufferSize As Integer = 100000

    Public Overrides Sub Initialize(ByVal _FileName As String)
        MyBase.Initialize(_FileName)
        mDataType = enumDataType.LspcOut
        Open(_FileName)
        mStationIDs.Clear()
        ' Every top-level file in the folder with the same extension counts as a station, named by
        ' its file name without extension. Sorting fixes the order in which Read moves from one
        ' station to the next.
        For Each lFile As String In My.Computer.FileSystem.GetFiles(IO.Path.GetDirectoryName(_FileName), FileIO.SearchOption.SearchTopLevelOnly, "*" & IO.Path.GetExtension(_FileName))
            mStationIDs.Add(System.IO.Path.GetFileNameWithoutExtension(lFile))
        Next
        mStationIDs.Sort()
        mActiveStationID = System.IO.Path.GetFileNameWithoutExtension(_FileName)
    End Sub

    Public Overrides Property ActiveTable() As String
        Get
            Return MyBase.ActiveTable
        End Get
        Set(ByVal Value As String)
            ' LSPC files have no tables; in debug builds this flags any caller that sets one,
            ' while the value is still passed to the base.
            Debug.Assert(False, "Called LSPC ActiveTable!")
            MyBase.ActiveTable = Value
        End Set
    End Property

    Public Overrides Property ActiveStationID() As String
        Get
            Return MyBase.ActiveStationID
        End Get
        Set(ByVal Value As String)
            MyBase.ActiveStationID = Value
            ' Switching station reopens a different file, which rebuilds the field names and
            ' PCodes from that file's header.
            Open(IO.Path.Combine(IO.Path.GetDirectoryName(mFilename), mActiveStationID & IO.Path.GetExtension(mFilename)))
        End Set
    End Property

    Public Overrides Function PCodeFromField(ByVal FieldName As String) As String
        ' Keeps the text before the first space (or comma for .air files) and at most ten
        ' characters of it; for example, "Temperature degC" becomes "Temperatur".
        Return Left(FieldName.Split(CChar(IIf(FileName.ToLower.EndsWith(".air"), ",", " ")))(0), 10)
    End Function

    Friend Overridable Sub Open(ByVal _FileName As String)
        If Not My.Computer.FileSystem.FileExists(_FileName) Then Throw New ApplicationException("The LSPC file was not found: " & _FileName)

        mFilename = _FileName
        mRecordNum = -1
        If sr IsNot Nothing Then
            sr.Close()
            sr.Dispose()
        End If

        sr = New StreamReader(_FileName, System.Text.Encoding.ASCII, False, cBufferSize)
        mFileLength = sr.BaseStream.Length
        ' Passing 'T' as the comment character makes the CsvReader skip any later line that starts
        ' with T, such as header lines.
        csv = New CsvReader(sr, False, CChar(vbTab), CChar(""""), CChar("\"), "T"c, cBufferSize <> 0)
        mFieldNames.Clear()
        mPCodes.Clear()

        'Find constituent names
        mLastLineRead = ""
        ' A file that reaches its end before a "TT Label" line throws; this includes a file whose
        ' last line is that label.
        Do
            mLastLineRead = sr.ReadLine
            If sr.EndOfStream() Then
                sr.Close()
                Throw New ApplicationException("Unable to find constituent names in " & _FileName)
            End If
        Loop Until mLastLineRead.Trim = "TT Label"

        mFieldNames.Add("Station_ID")
        mFieldNames.Add("Date_Time")

        'Add constituent names
        Dim lConstituentName As String
        mLastLineRead = sr.ReadLine
        Do Until mLastLineRead.Trim = "TT"
            ' Drops the three-character "TT " prefix, so the constituents keep the same order as
            ' the value columns in the data rows.
            lConstituentName = mLastLineRead.Substring(3)
            mFieldNames.Add(lConstituentName)
            mPCodes.Add(PCodeFromField(lConstituentName))
            mLastLineRead = sr.ReadLine()
        Loop
    End Sub

    Public Overrides Sub Close()
        If sr IsNot Nothing Then sr.Close()
    End Sub

    'Overrides for access of data file
    Public Overrides Function Read() As Boolean
        Dim lHour As Integer
        Dim lMin As Integer
        Try
            If Not MyBase.Read() Then Return False 'Try to read next record in file
            ' Before any file has been opened, there is no parser, and the base result stands.
            If csv Is Nothing Then Return True

            If csv.EndOfStream Then 'no more records left in current file
                ' When the flag is set, reading stops at the end of this file; otherwise it moves
                ' on to the next station in sorted order.
                If mActiveStationIDSet Then Return False 'No more lines left and no more stations left
                'File completely read, advance to next available station
                Dim i As Integer = mStationIDs.IndexOf(mActiveStationID)
                If i = mStationIDs.Count - 1 Then Return False 'No more stations
                ActiveStationID = mStationIDs(i + 1)
                ' Cleared after the switch, so the next end of file again moves on to another
                ' station.
                mActiveStationIDSet = False
            End If
            Try
                With csv
                    .DefaultParseErrorAction = ParseErrorAction.RaiseEvent
                    If .ReadNextRecord() Then
                        mItems.Clear()
                        mItems.Add(.Item(0).Trim) 'Station_ID

                        ' Columns 1 to 5 hold year, month, day, hour and minute; column 6 is
                        ' skipped and values start at column 7.
                        lHour = CInt(.Item(4))
                        lMin = CInt(.Item(5))

                        ' Hour 24 means midnight at the end of the day. For example,
                        ' 2005,12,31,24,0 becomes "01/01/2006 00:00".
                        If lHour = 24 Then
                            Dim lDate As New Date(CInt(.Item(1)), CInt(.Item(2)), CInt(.Item(3)), 0, lMin, 0)
                            lDate = lDate.AddDays(1)
                            mItems.Add(lDate.ToString("MM/dd/yyyy HH:mm"))
                        Else
                            ' Other hours use the raw text in month/day/year order with padded
                            ' hour and minute; for example, 2005,3,5,7,0 becomes "3/5/2005 07:00".
                            mItems.Add(String.Format("{0}/{1}/{2} {3:00}:{4:00}", .Item(2), .Item(3), .Item(1), lHour, lMin)) 'DATE_TIME
                        End If


                        For i As Integer = 7 To .FieldCount - 1
                            mItems.Add(.Item(i).Trim()) 'PCODES
                        Next
                        Return True 'successfully read item
                    Else
                        Return False 'unable to read record, possibly end of file
                    End If
                End With
            Catch 'parse error
                ' A parse error ends reading silently, without the report that the outer handler
                ' makes.
                Return False
            End Try
        Catch e As Exception
            ErrorMsg("", e)
            Return False
        End Try
    End Function

    Public Overloads Function GetDataTable(ByVal StationID As String) As DataTable
        Dim lDataTable As DataTable = SetupDataTable(enumDataTableColumns.All)

        ActiveStationID = StationID
        ' Read may carry on into later stations' files, so rows from several stations can end up
        ' in one table.
        While Read()
            Dim lDataRow As DataRow = lDataTable.NewRow
            For lIndex As Integer = 0 To NumItems - 1
                lDataRow(lIndex) = Me(lIndex)
            Next
            lDataTable.Rows.Add(lDataRow)
        End While

        Return lDataTable
    End Function

    Public Overrides Function GetDataTable(ByVal StationID As String, ByVal PCode As String) As DataTable
        Dim lDate As Date = Nothing
        Dim lResult As Single = Nothing
        Dim lLocationIndex As Integer = -1
        ' The PCode index comes from the header already loaded, before the station switch; this
        ' relies on every station file having the same column order.
        If mPCodes.Contains(PCode) Then
            lLocationIndex = mPCodes.IndexOf(PCode)
        Else 'Code not found
            Throw New ApplicationException("LSPC file does not contain the column: " & PCode)
        End If

        ActiveStationID = StationID
        Dim lDataTable As DataTable = SetupDataTable(enumDataTableColumns.Date_Result)

        ' Each row holds a date and one Single value.
        While ReadItem(lLocationIndex, lDate, lResult)
            lDataTable.Rows.Add(lDate, lResult)
        End While
        Return lDataTable
    End Function

    ''' <summary>
    ''' Reads the next record; gives its date and the value of the PCode at PCodeIndex (an index into PCodes).
    ''' </summary>
    Private Function ReadItem(ByVal PCodeIndex As Integer, ByRef ItemDate As Date, ByRef ItemResult As Single) As Boolean
        If Not Read() Then Return False
        ItemDate = MyCDate(mItems(1))
        ' The offset of 2 skips Station_ID and Date_Time. Val turns text that is not numeric into
        ' 0 instead of throwing.
        ItemResult = CSng(Val(mItems(PCodeIndex + 2)))
        Return True
    End Function

    '<Summary>
    'Returns the earliest date in the LSPC out file
    '</Summary>
    Public Overrides ReadOnly Property MinDate() As Date
        Get
            ' The reader is left just after the first record, so callers must rewind again before
            ' a full read.
            Rewind()
            If Read() Then
                Return CDate(Me(1))
            Else
                Return MyBase.MinDate
            End If
        End Get
    End Property

    '<Summary>
    'Returns the last date in the LSPC out file
    '</Summary>
    Public Overrides ReadOnly Property MaxDate() As Date
        Get
            Rewind()
            Dim lLastDate As Date
            If Read() Then
                lLastDate = CDate(Me(1))
                With csv
                    ' The loop reads the parser directly instead of calling Read, so it stays
                    ' within the current station's file and leaves mItems holding the first
                    ' record.
                    Do While .ReadNextRecord()
                        ' Built from its parts, so hour 24 rolls over to the next day as in Read.
                        lLastDate = New Date(CInt(.Item(1)), CInt(.Item(2)), CInt(.Item(3))).AddHours(CInt(.Item(4))).AddMinutes(CInt(.Item(5))) 'DATE_TIME
                    Loop
                End With
                Return lLastDate
            Else
                Return MyBase.MaxDate
            End If
        End Get
    End Property

    Public Overrides Sub Rewind()
        MyBase.Rewind()
        ' This reopens the current station's file, not the first station's, and scans its header
        ' again.
        Open(mFilename)
    End Sub

    '<Summary>
    'Returns percentage of file that has been read
    '</Summary>
    Public Overrides Function PercentComplete() As Double
        ' Position counts the bytes the StreamReader has buffered, so the value moves in whole
        ' buffer steps; for example, after the first line of a 150,000-byte file it reports 67.
        Return CInt(sr.BaseStream.Position * 100 / mFileLength)
    End Function

#Region " IDisposable Support "
    'Allow to be explicitely disposed
    Private disposed As Boolean = False

    ''' <summary>
    ''' Only the StreamReader is released; the CsvReader is left in place, unused.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                sr.Close()
                sr.Dispose()
                sr = Nothing
            End If
        End If
        Me.disposed = True
    End Sub
#End Region

End Class
