Public Class clsDataLspcAir
    Inherits clsDataLspcOut

    Public Overrides Sub Initialize(ByVal _FileName As String)
        MyBase.Initialize(_FileName)
        mDataType = enumDataType.LspcAir
    End Sub

    Friend Overrides Sub Open(ByVal _FileName As String)
        If Not My.Computer.FileSystem.FileExists(_FileName) Then Throw New ApplicationException("The LSPC Air file was not found: " & _FileName)

        mFilename = _FileName
        mRecordNum = -1
        If sr IsNot Nothing Then
            sr.Close()
            sr.Dispose()
        End If

        sr = New IO.StreamReader(_FileName, System.Text.Encoding.ASCII, False, cBufferSize)
        mFileLength = sr.BaseStream.Length
        mFieldNames.Clear()
        mPCodes.Clear()

        'Find constituent names
        mLastLineRead = ""
        Do
            mLastLineRead = sr.ReadLine
            ' Header lines carry a two-character prefix that is dropped before trimming. Shorter
            ' lines are kept as read.
            If mLastLineRead.Length >= 2 Then mLastLineRead = mLastLineRead.Substring(2).Trim
            If sr.EndOfStream() Then
                sr.Close()
                sr.Dispose()
                Throw New ApplicationException("Unable to find constituent names in " & _FileName)
            End If
        Loop Until mLastLineRead.StartsWith("Label       ")

        mFieldNames.Add("Station_ID")
        mFieldNames.Add("Date_Time")

        'Add constituent names
        Dim lConstituentName As String
        mLastLineRead = sr.ReadLine
        If mLastLineRead.Length >= 2 Then mLastLineRead = mLastLineRead.Substring(2).Trim

        Do Until mLastLineRead = ""
            ' The name is the first 24 characters, so a shorter line raises an error.
            lConstituentName = mLastLineRead.Substring(0, 24).Trim
            mFieldNames.Add(lConstituentName)
            mPCodes.Add(lConstituentName)
            mLastLineRead = sr.ReadLine()
            If mLastLineRead.Length >= 2 Then mLastLineRead = mLastLineRead.Substring(2).Trim
        Loop

        ' This skips to the DATE/TIME and VALUES heading. The ReadLine after the loop consumes the
        ' units line, so data starts on the next read.
        Do Until (mLastLineRead.ToUpper.Contains("DATE/TIME") And mLastLineRead.ToUpper.Contains("VALUES")) Or sr.EndOfStream
            mLastLineRead = sr.ReadLine
        Loop

        'column names and units
        sr.ReadLine()
    End Sub

    'Overrides for access of data file
    Public Overrides Function Read() As Boolean
        Dim lAIRArr() As String
        Dim i As Integer

        Try
            If Not MyBase.Read() Then Return False 'Try to read next record in file
            If sr.EndOfStream Then 'no more records left in current file
                If mActiveStationIDSet Then Return False 'No more lines left and no more stations left
                'File completely read, advance to next available station
                i = mStationIDs.IndexOf(mActiveStationID)
                If i = mStationIDs.Count - 1 Then Return False 'No more stations
                ActiveStationID = mStationIDs(i + 1)
                mActiveStationIDSet = False
            End If
            With sr
                If .EndOfStream Then Return False 'No more data
                mLastLineRead = .ReadLine
                'Parse line into fields
                lAIRArr = mLastLineRead.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' Tokens are a leading token, then year, month, day, hour and minute, then one
                ' value per constituent, so the count is the field count plus four. With 3
                ' constituents there are 5 fields and 9 tokens.
                If lAIRArr.Length <> mFieldNames.Count + 4 Then
                    Throw New Exception("The AIR file has an invalid format; the last line read was: " & mLastLineRead)
                End If
                mItems.Clear()
                ' The station ID is the file name, not a column in the line.
                mItems.Add(System.IO.Path.GetFileNameWithoutExtension(mFilename))

                Dim lHour As Integer = CInt(lAIRArr(4))
                ' Hour 24 becomes 00:00 of the next day, and Date handles the month and year
                ' rollover. So 2001 12 31 24 00 becomes 01/01/2002 00:00.
                If lHour = 24 Then
                    Dim lDate As New Date(CInt(lAIRArr(1)), CInt(lAIRArr(2)), CInt(lAIRArr(3)), 0, CInt(lAIRArr(5)), 0)
                    lDate = lDate.AddDays(1)
                    mItems.Add(lDate.ToString("MM/dd/yyyy HH:mm"))
                Else
                    mItems.Add(String.Format("{0}/{1}/{2} {3:00}:{4:00}", lAIRArr(2), lAIRArr(3), lAIRArr(1), lHour, lAIRArr(5))) 'DATE_TIME
                End If

                For i = 6 To lAIRArr.Length - 1
                    mItems.Add(lAIRArr(i)) 'PCODES
                Next
                Return True 'successfully read item
            End With
        Catch e As Exception
            ErrorMsg("", e)
            Return False
        End Try
    End Function

    Public Overrides ReadOnly Property MaxDate() As Date
        Get
            ' This reads from the start to the last record of the station's own file. It returns
            ' 1/1/1901 if nothing is read and leaves the reader at the end.
            Rewind()
            MaxDate = CDate("1/1/1901")
            Do While Read()
                MaxDate = CDate(mItems(1))
                If sr.EndOfStream Then Exit Do
            Loop
        End Get
    End Property

End Class
