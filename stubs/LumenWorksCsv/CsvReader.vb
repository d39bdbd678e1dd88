' Stand-in for LumenWorks.Framework.IO.Csv (not served here): a small forward CSV reader with only the
' members 003's text and LSPC readers call. It reads its TextReader lazily, one record at a time, so a
' caller may read header lines from the same reader before the first record is asked for.
Imports System.IO
Imports System.Text

Namespace LumenWorks.Framework.IO.Csv

    Public Enum ParseErrorAction
        [RaiseEvent] = 0
        AdvanceToNextLine = 1
        ThrowException = 2
    End Enum

    Public Class MalformedCsvException
        Inherits Exception

        Private mRawData As String
        Private mCurrentPosition As Integer
        Private mCurrentRecordIndex As Long
        Private mCurrentFieldIndex As Integer

        Public Sub New(ByVal RawData As String, ByVal CurrentPosition As Integer, ByVal CurrentRecordIndex As Long, ByVal CurrentFieldIndex As Integer)
            MyBase.New(String.Format("The CSV appears to be corrupt near record {0} field {1} at position {2}.", CurrentRecordIndex, CurrentFieldIndex, CurrentPosition))
            mRawData = RawData
            mCurrentPosition = CurrentPosition
            mCurrentRecordIndex = CurrentRecordIndex
            mCurrentFieldIndex = CurrentFieldIndex
        End Sub

        ''' <summary>Raw text of the record being read, up to the end of the line where the error was found.</summary>
        Public ReadOnly Property RawData() As String
            Get
                Return mRawData
            End Get
        End Property

        ''' <summary>Position of the error in RawData.</summary>
        Public ReadOnly Property CurrentPosition() As Integer
            Get
                Return mCurrentPosition
            End Get
        End Property

        ''' <summary>Zero-based index of the data record being read (the header row is not counted).</summary>
        Public ReadOnly Property CurrentRecordIndex() As Long
            Get
                Return mCurrentRecordIndex
            End Get
        End Property

        Public ReadOnly Property CurrentFieldIndex() As Integer
            Get
                Return mCurrentFieldIndex
            End Get
        End Property
    End Class

    Public Class ParseErrorEventArgs
        Inherits EventArgs

        Private mError As MalformedCsvException

        ''' <summary>What the reader does after the handler returns: AdvanceToNextLine skips the bad line; anything else throws.</summary>
        Public Property Action As ParseErrorAction

        Public Sub New(ByVal [Error] As MalformedCsvException, ByVal DefaultAction As ParseErrorAction)
            mError = [Error]
            Action = DefaultAction
        End Sub

        Public ReadOnly Property [Error]() As MalformedCsvException
            Get
                Return mError
            End Get
        End Property
    End Class

    Public Class CsvReader
        Implements IDisposable

        Public Event ParseError As EventHandler(Of ParseErrorEventArgs)

        Public Property DefaultParseErrorAction As ParseErrorAction = ParseErrorAction.RaiseEvent

        Private mReader As TextReader
        Private mHasHeaders As Boolean
        Private mDelimiter, mQuote, mEscape, mComment As Char
        Private mTrimSpaces As Boolean
        Private mInitialized As Boolean
        Private mHeaders() As String = New String() {}
        Private mFieldCount As Integer = -1
        Private mFields() As String
        Private mPending() As String
        Private mRecordIndex As Long = -1
        Private mEof As Boolean
        Private mRaw As New StringBuilder

        Public Sub New(ByVal reader As TextReader, ByVal hasHeaders As Boolean, ByVal delimiter As Char, ByVal quote As Char, ByVal escape As Char, ByVal comment As Char, ByVal trimSpaces As Boolean)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            mReader = reader
            mHasHeaders = hasHeaders
            mDelimiter = delimiter
            mQuote = quote
            mEscape = escape
            mComment = comment
            mTrimSpaces = trimSpaces
        End Sub

        Public Sub New(ByVal reader As TextReader, ByVal hasHeaders As Boolean, ByVal delimiter As Char, ByVal quote As Char, ByVal escape As Char, ByVal comment As Char, ByVal trimSpaces As Boolean, ByVal bufferSize As Integer)
            Me.New(reader, hasHeaders, delimiter, quote, escape, comment, trimSpaces)
            ' bufferSize is only checked here and never used: this stub reads the TextReader one
            ' character at a time, unlike LumenWorks, which reads through a character buffer of
            ' that size.
            If bufferSize <= 0 Then Throw New ArgumentOutOfRangeException("bufferSize")
        End Sub

        ''' <summary>Number of fields of each record: from the header row, or else from the first record.</summary>
        Public ReadOnly Property FieldCount() As Integer
            Get
                EnsureInitialized()
                Return mFieldCount
            End Get
        End Property

        Public Function GetFieldHeaders() As String()
            EnsureInitialized()
            Return CType(mHeaders.Clone, String())
        End Function

        ''' <summary>True once no record is left to read (blank and comment lines left over don't count).</summary>
        Public ReadOnly Property EndOfStream() As Boolean
            Get
                Return mEof AndAlso mPending Is Nothing
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal field As Integer) As String
            Get
                If mFields Is Nothing Then Throw New InvalidOperationException("No current record: call ReadNextRecord first.")
                If field < 0 OrElse field >= mFields.Length Then Throw New ArgumentOutOfRangeException("field", field, "No such field.")
                Return mFields(field)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal field As String) As String
            Get
                EnsureInitialized()
                For i As Integer = 0 To mHeaders.Length - 1
                    If String.Compare(mHeaders(i), field, StringComparison.CurrentCultureIgnoreCase) = 0 Then Return Item(i)
                Next
                Throw New ArgumentException("Field " & field & " not found among the headers.", "field")
            End Get
        End Property

        Public Function ReadNextRecord() As Boolean
            EnsureInitialized()
            If mPending IsNot Nothing Then
                mFields = mPending
                mPending = Nothing
            Else
                mFields = ReadRecord()
                If mFields Is Nothing Then Return False
            End If
            mRecordIndex += 1
            Return True
        End Function

        Private Sub EnsureInitialized()
            If mInitialized Then Return
            mInitialized = True
            Dim aRecord() As String = ReadRecord()
            If aRecord Is Nothing Then
                mFieldCount = 0
                Return
            End If
            mFieldCount = aRecord.Length
            If mHasHeaders Then
                mHeaders = aRecord
            Else
                mPending = aRecord
            End If
        End Sub

        ''' <summary>Reads the next record, skipping blank and comment lines; Nothing at the end.</summary>
        Private Function ReadRecord() As String()
            Do
                If Not SkipEmptyAndCommentLines() Then
                    mEof = True
                    Return Nothing
                End If
                mRaw.Clear()
                Dim aFields As New List(Of String)
                Try
                    Dim aEnded As Boolean = False
                    Do Until aEnded
                        aFields.Add(ReadField(aEnded, aFields.Count))
                    Loop
                    If mFieldCount >= 0 AndAlso aFields.Count <> mFieldCount Then
                        ' A record with fewer fields than FieldCount raises this plain
                        ' MalformedCsvException here. LumenWorks instead raises its
                        ' MissingFieldCsvException subclass under its default
                        ' MissingFieldAction.ParseError.
                        Throw New MalformedCsvException(mRaw.ToString, Math.Max(0, mRaw.Length - 1), mRecordIndex + 1, Math.Min(aFields.Count, mFieldCount) - 1)
                    End If
                    mEof = Not SkipEmptyAndCommentLines()
                    Return aFields.ToArray
                Catch ex As MalformedCsvException
                    HandleParseError(ex)
                End Try
            Loop
        End Function

        Private Sub HandleParseError(ByVal ex As MalformedCsvException)
            Dim aAction As ParseErrorAction = DefaultParseErrorAction
            If aAction = ParseErrorAction.RaiseEvent Then
                Dim e As New ParseErrorEventArgs(ex, ParseErrorAction.ThrowException)
                RaiseEvent ParseError(Me, e)
                aAction = e.Action
            End If
            If aAction <> ParseErrorAction.AdvanceToNextLine Then Throw ex
        End Sub

        Private Function Peek() As Integer
            Return mReader.Peek
        End Function

        Private Function NextChar() As Integer
            Dim c As Integer = mReader.Read
            If c <> -1 Then mRaw.Append(ChrW(c))
            Return c
        End Function

        Private Function IsLineEnd(ByVal c As Integer) As Boolean
            Return c = 13 OrElse c = 10
        End Function

        Private Function IsTrimChar(ByVal c As Integer) As Boolean
            Return mTrimSpaces AndAlso (c = 32 OrElse c = 9) AndAlso c <> AscW(mDelimiter)
        End Function

        ''' <summary>Eats the rest of a line, with its CR, LF or CRLF.</summary>
        Private Sub SkipToLineEnd()
            Dim c As Integer
            Do
                c = NextChar()
            Loop Until c = -1 OrElse IsLineEnd(c)
            If c = 13 AndAlso Peek() = 10 Then NextChar()
        End Sub

        ''' <summary>False when the reader has nothing left but blank and comment lines.</summary>
        Private Function SkipEmptyAndCommentLines() As Boolean
            Do
                Dim c As Integer = Peek()
                If c = -1 Then Return False
                If IsLineEnd(c) Then
                    mReader.Read()
                ElseIf ChrW(c) = mComment Then
                    SkipToLineEnd()
                Else
                    Return True
                End If
            Loop
        End Function

        Private Function Malformed(ByVal FieldIndex As Integer) As MalformedCsvException
            Dim aPosition As Integer = Math.Max(0, mRaw.Length - 1)
            If Not IsLineEnd(AscW(mRaw(aPosition))) Then SkipToLineEnd()
            Return New MalformedCsvException(mRaw.ToString, aPosition, mRecordIndex + 1, FieldIndex)
        End Function

        ''' <summary>Reads one field; Ended is set when the field closes the record (line end or end of input).</summary>
        Private Function ReadField(ByRef Ended As Boolean, ByVal FieldIndex As Integer) As String
            Dim sb As New StringBuilder
            Dim c As Integer
            Do While IsTrimChar(Peek())
                NextChar()
            Loop
            If Peek() = AscW(mQuote) Then
                NextChar()
                Do
                    c = NextChar()
                    If c = -1 Then Throw Malformed(FieldIndex) 'quote never closed
                    If ChrW(c) = mEscape AndAlso mEscape <> mQuote AndAlso (Peek() = AscW(mQuote) OrElse Peek() = AscW(mEscape)) Then
                        sb.Append(ChrW(NextChar()))
                    ElseIf ChrW(c) = mQuote Then
                        If mEscape = mQuote AndAlso Peek() = AscW(mQuote) Then
                            sb.Append(ChrW(NextChar()))
                        Else
                            Exit Do
                        End If
                    Else
                        sb.Append(ChrW(c))
                    End If
                Loop
                Do While IsTrimChar(Peek())
                    NextChar()
                Loop
                c = NextChar()
                If c = -1 OrElse IsLineEnd(c) Then
                    If c = 13 AndAlso Peek() = 10 Then NextChar()
                    Ended = True
                ElseIf ChrW(c) <> mDelimiter Then
                    Throw Malformed(FieldIndex) 'text after the closing quote
                End If
                Return sb.ToString
            End If
            Do
                c = NextChar()
                If c = -1 OrElse IsLineEnd(c) Then
                    If c = 13 AndAlso Peek() = 10 Then NextChar()
                    Ended = True
                    Exit Do
                End If
                If ChrW(c) = mDelimiter Then Exit Do
                sb.Append(ChrW(c))
            Loop
            Dim aValue As String = sb.ToString
            If mTrimSpaces Then
                Dim n As Integer = aValue.Length
                Do While n > 0 AndAlso IsTrimChar(AscW(aValue(n - 1)))
                    n -= 1
                Loop
                aValue = aValue.Substring(0, n)
            End If
            Return aValue
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If mReader IsNot Nothing Then mReader.Dispose()
            mReader = Nothing
        End Sub
    End Class
End Namespace
