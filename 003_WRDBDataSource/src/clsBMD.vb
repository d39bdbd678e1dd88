Option Strict Off
Option Explicit On

Partial Public Class clsBMD

    ''' <summary>
    ''' Field order and widths mirror the file header exactly, because Close writes the fields one
    ''' at a time in this order. The 3+1+1 characters, the 4-byte Single and UInt32, the two 4-byte
    ''' Integers and the 29 spaces add up to 50 bytes. That puts NumSegments at offset 50 and
    ''' EndTime at 70, as enumLocation records.
    ''' </summary>
    Private Structure structBMDHeader
        <VBFixedString(3), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)> Public Signature As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public SourceType As String
        <VBFixedString(1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)> Public Producer As String
        Public Version As Single
        Public OldSeedTime As UInt32
        Public SeedSecond As Integer
        Public SeedJDay As Integer
        <VBFixedString(29), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=29)> Public Spaces As String
        Public NumSegments As Integer
        Public NumTimes As Integer
        Public NumVars As Integer
        Public StartTime As Double
        Public EndTime As Double
    End Structure

    ''' <summary>
    ''' Total byte size of the header fields: 50 + three 4-byte counts (62) + two 8-byte doubles
    ''' (78). Variable records start at this offset.
    ''' </summary>
    Private Const HeaderSize As Integer = 78
    Private Const SpaceSize As Integer = 29
    ''' <summary>
    ''' Each variable record is an 18-character name followed by a 12-character units field
    ''' (VarNameSize + VarUnitSize).
    ''' </summary>
    Private Const VarSize As Integer = 30
    Private Const VarNameSize As Integer = 18
    Private Const VarUnitSize As Integer = 12
    Private Const ConcSize As Integer = 4
    Private Const TimeSize As Integer = 8
    ''' <summary>
    ''' Segment names are written as 15 characters, and the last one is always forced to a null
    ''' character.
    ''' </summary>
    Private Const SegNameSize As Integer = 15

    Private Const BufferSize_Large As Integer = 1024 * 100
    Private Const BufferSize_Small As Integer = 128
    Private Const MemoryError As String = "Insufficient memory available to process this BMD file in RAM; configure software to use disk-based option."

    ''' <summary>
    ''' Byte offsets of each data block in the file. ComputeLocs derives them from the header
    ''' counts, so they go stale whenever a count changes and ComputeLocs is not rerun.
    ''' </summary>
    Private locConc As Long
    Private locMinMaxOverVars As Long
    Private locMinMaxOverVarSegs As Long
    Private locSegmentNames As Long
    Private locTimes As Long


    Private _BR As System.IO.BinaryReader
    Private _BW As System.IO.BinaryWriter
    Private _File As System.IO.FileStream
    ''' <summary>
    ''' When True, Close rewrites the entire file from the in-memory header, names, times and
    ''' extrema. When False, Close only closes the streams.
    ''' </summary>
    Private _CreateFile As Boolean
    ''' <summary>
    ''' Chooses between keeping every concentration in _Conc and seeking in the file for each
    ''' access. The class switches this to False on its own when memory runs out.
    ''' </summary>
    Private _InRam As Boolean
    Private _FileName As String
    Private _Header As structBMDHeader
    Private _VarNames() As String
    Private _VarUnits() As String
    ''' <summary>
    ''' Indexed (time, segment, variable). With the last index varying fastest, the in-memory order
    ''' matches the file order, so Buffer.BlockCopy can move the whole block to or from bytes
    ''' unchanged.
    ''' </summary>
    Private _Conc(,,) As Single
    ''' <summary>
    ''' Time values as fractional days from _SeedDate. The Time setter can leave spare slots past
    ''' NumTimes, so only the first NumTimes entries are meaningful.
    ''' </summary>
    Private _Times() As Double
    ''' <summary>
    ''' Running extrema per variable and per variable/segment, initialised by ResetMinMax and
    ''' widened by RecalcMinMax.
    ''' </summary>
    Private _MinOverVars() As Single
    Private _MaxOverVars() As Single
    Private _MinOverVarSegs(,) As Single
    Private _MaxOverVarSegs(,) As Single
    Private _SegmentNames() As String
    Private _SeedDate As DateTime

    ''' <summary>
    ''' Raised when the in-memory concentration array cannot be allocated or filled. After it is
    ''' raised, accessors read and write the file directly.
    ''' </summary>
    Public Event RevertingToDiskBased()

    ''' <summary>
    ''' Byte offsets of header fields, consistent with the structure layout. For example, Signature,
    ''' SourceType, Producer and the 4-byte Version take bytes 0 to 8, so the seed time starts at 9.
    ''' </summary>
    Private Enum enumLocation
        locSeedTime = 9
        locNumSegments = 50
        locNumTimes = 54
        locNumVars = 58
        locStartTime = 62
        locEndTime = 70
        locVars = 78
    End Enum

    ''' <summary>
    ''' All setup, including opening streams and sizing arrays, happens in Initialize. The optional
    ''' counts default to zero.
    ''' </summary>
    Public Sub New(ByVal FileName As String, _
                   ByVal CreateFile As Boolean, _
          Optional ByVal SeedYear As Integer = 1970, _
          Optional ByVal InRam As Boolean = True, _
          Optional ByVal NumTimes As Integer = 0, _
          Optional ByVal NumSegments As Integer = 0, _
          Optional ByVal NumVars As Integer = 0)

        Initialize(FileName, CreateFile, SeedYear, InRam, NumTimes, NumSegments, NumVars)
    End Sub

    ''' <summary>
    ''' Creates no streams and allocates no arrays, so file-backed members have nothing to work with
    ''' until state is supplied some other way.
    ''' </summary>
    Public Sub New()
        'empty constructor
    End Sub

    ''' <summary>
    ''' Time values are days from the seed date, so 1.5 means the seed date plus 36 hours. The
    ''' result is rounded to the nearest minute.
    ''' </summary>
    Private Function GetDate(ByVal TimeValue As Double) As DateTime
        Return RoundDateTime(_SeedDate.AddDays(TimeValue))
    End Function

    ''' <summary>
    ''' Inverse of GetDate, without rounding: a date 36 hours after the seed gives 1.5.
    ''' </summary>
    Private Function GetDouble(ByVal DateTime As DateTime) As Double
        Return DateTime.Subtract(_SeedDate).TotalDays
    End Function

    ''' <summary>
    ''' For a created file, writes the whole layout: header, variable records, concentrations (RAM
    ''' mode only), times, per-variable extrema, per-variable/segment extrema and segment names. The
    ''' streams are closed even if writing throws.
    ''' </summary>
    Public Sub Close()

        Dim sIndex As Integer
        Dim vIndex As Integer
        Dim ConcBytes() As Byte

        Try
        ' Expects at least one time step, because the start and end times are taken from the first
        ' and last entries of _Times.
        If _CreateFile Then

            _Header.Signature = "BMD"
            _Header.SourceType = Chr(15)
            _Header.Producer = Chr(9)
            _Header.Version = 2
            _Header.StartTime = _Times(0)
            ' A StartTime or EndTime set through the properties is replaced here by the actual
            ' first and last time values.
            _Header.EndTime = _Times(_Header.NumTimes - 1)

            _BW.Seek(0, IO.SeekOrigin.Begin)

            _BW.Write(_Header.Signature.ToCharArray)
            _BW.Write(_Header.SourceType.ToCharArray)
            _BW.Write(_Header.Producer.ToCharArray)
            _BW.Write(_Header.Version)
            _BW.Write(_Header.OldSeedTime)
            _BW.Write(_Header.SeedSecond)
            _BW.Write(_Header.SeedJDay)
            _BW.Write(_Header.Spaces.ToCharArray)
            _BW.Write(_Header.NumSegments)
            _BW.Write(_Header.NumTimes)
            _BW.Write(_Header.NumVars)
            _BW.Write(_Header.StartTime)
            _BW.Write(_Header.EndTime)

            For vIndex = 0 To _Header.NumVars - 1
                ' Each name is trimmed, padded with null characters and cut to exactly 18
                ' characters, and each unit to 12. For example, "Flow" becomes "Flow" plus 14
                ' nulls, so every record is exactly VarSize long.
                _BW.Write((TestNull(_VarNames(vIndex), "").Trim.PadRight(VarNameSize, vbNullChar).Substring(0, VarNameSize) & TestNull(_VarUnits(vIndex), "").Trim.PadRight(VarUnitSize, vbNullChar).Substring(0, VarUnitSize)).ToCharArray)
            Next

            ' NumTimes can grow through the Conc and Time setters after the offsets were last
            ' computed. Recomputing here places the times and later blocks after the full
            ' concentration block.
            ComputeLocs()

            ConcBytes = Nothing

            If _InRam Then

                ' If no concentrations were ever stored in RAM, an all-zero array of the right
                ' shape is written instead.
                If _Conc Is Nothing Then ReDim _Conc(_Header.NumTimes - 1, _Header.NumSegments - 1, _Header.NumVars - 1)

                _File.Seek(locConc, IO.SeekOrigin.Begin)

                Try
                    ' The buffer holds NumTimes*NumSegments*NumVars Singles of 4 bytes, exactly
                    ' the size of _Conc, so one BlockCopy moves the whole array.
                    ReDim ConcBytes(_Header.NumTimes * _Header.NumSegments * _Header.NumVars * ConcSize - 1)
                    Buffer.BlockCopy(_Conc, 0, ConcBytes, 0, ConcBytes.Length)
                    _BW.Write(ConcBytes, 0, ConcBytes.Length)
                Catch oEx As OutOfMemoryException
                    Throw New OutOfMemoryException(MemoryError, oEx)
                Finally
                    If ConcBytes IsNot Nothing Then Array.Clear(ConcBytes, 0, ConcBytes.Length)
                End Try

                ' Recomputed from _Conc before the extrema are written. In RAM mode, values
                ' assigned through VarMin, VarMax and similar are overwritten.
                RecalcMinMax()

            Else
                ' In disk mode the setters have already written each concentration at its final
                ' offset, so writing resumes at the times block.
                _File.Seek(locTimes, IO.SeekOrigin.Begin)
            End If

            Try
                ' Only NumTimes*8 bytes are copied, so spare capacity left in _Times by the Time
                ' setter is not written.
                ReDim ConcBytes(_Header.NumTimes * TimeSize - 1)
                Buffer.BlockCopy(_Times, 0, ConcBytes, 0, ConcBytes.Length)
                _BW.Write(ConcBytes, 0, ConcBytes.Length)
            Catch oEx As OutOfMemoryException
                Throw New OutOfMemoryException(MemoryError, oEx)
            Finally
                If ConcBytes IsNot Nothing Then Array.Clear(ConcBytes, 0, ConcBytes.Length)
            End Try

            ' Per-variable minimum then maximum, 8 bytes per variable, matching the gap
            ' ComputeLocs reserves before locMinMaxOverVarSegs.
            For vIndex = 0 To _Header.NumVars - 1
                _BW.Write(_MinOverVars(vIndex))
                _BW.Write(_MaxOverVars(vIndex))
            Next

            ' Variable-major order: every segment of variable 0, then variable 1, and so on, each
            ' as a min/max pair.
            For vIndex = 0 To _Header.NumVars - 1
                For sIndex = 0 To _Header.NumSegments - 1
                    _BW.Write(_MinOverVarSegs(vIndex, sIndex))
                    _BW.Write(_MaxOverVarSegs(vIndex, sIndex))
                Next
            Next

            ' Each name comes out as 15 characters through NullString, so at most 14 characters of
            ' the name survive.
            For sIndex = 0 To _Header.NumSegments - 1
                _BW.Write(NullString(_SegmentNames(sIndex), SegNameSize))
            Next

        End If

        Finally
        ' Runs on success and on failure, so a failed Close still releases the file handle.
        If Not _BR Is Nothing Then _BR.Close()
        If Not _BW Is Nothing Then _BW.Close()

        _File.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns exactly length characters. Shorter strings are padded with null characters by ReDim
    ''' Preserve and longer ones are truncated, then the final character is set to null. For
    ''' example, "Seg1" with length 15 gives "Seg1" plus 11 nulls.
    ''' </summary>
    Private Function NullString(ByVal s As String, ByVal length As Integer) As Char()
        Dim c() As Char = s.ToCharArray
        ReDim Preserve c(length - 1)
        c(length - 1) = vbNullChar
        NullString = c
    End Function

    ''' <summary>
    ''' Derives each block offset from the counts. With 2 variables, 3 segments and 10 times:
    ''' locConc = 78+60 = 138, locTimes = 138+240 = 378, min/max over variables = 378+80 = 458, over
    ''' variable/segments = 458+16 = 474, segment names = 474+48 = 522. CLng keeps the products in
    ''' 64-bit arithmetic.
    ''' </summary>
    Private Sub ComputeLocs()
        locConc = HeaderSize + VarSize * CLng(_Header.NumVars)
        locTimes = locConc + CLng(_Header.NumVars) * CLng(_Header.NumSegments) * _Header.NumTimes * ConcSize
        locMinMaxOverVars = locTimes + CLng(_Header.NumTimes) * TimeSize
        locMinMaxOverVarSegs = locMinMaxOverVars + CLng(_Header.NumVars) * ConcSize * 2
        locSegmentNames = locMinMaxOverVarSegs + CLng(_Header.NumVars) * CLng(_Header.NumSegments) * ConcSize * 2
    End Sub

    Private Function GregorianToJulian(ByVal DateTime As DateTime) As Integer
        Dim JulDate As DateTime
        Dim TS As System.TimeSpan

        JulDate = New DateTime(1, 1, 1)
        TS = New System.TimeSpan(DateTime.Ticks - JulDate.Ticks)
        ' Whole days since 0001-01-01 plus DATESHIFT. TotalDays is a Double, and the implicit
        ' conversion to Integer rounds rather than truncates any fractional day.
        GregorianToJulian = TS.TotalDays + DATESHIFT
    End Function

    Private Const DATESHIFT As Integer = 1721439
    ''' <summary>
    ''' Reverses GregorianToJulian: subtracting DATESHIFT gives days after 0001-01-01, so DATESHIFT
    ''' itself maps to that date.
    ''' </summary>
    Private Function JulianToGregorian(ByVal Julian As Integer) As DateTime
        Dim Days As Integer
        Dim GregDate As DateTime

        Days = Julian - DATESHIFT
        GregDate = New DateTime(1, 1, 1)
        JulianToGregorian = GregDate.AddDays(Days)
    End Function

    ''' <summary>
    ''' Loads the times block into _Times through one byte buffer. It relies on locTimes and
    ''' NumTimes already describing the file.
    ''' </summary>
    Private Sub ReadTimes()
        _File.Seek(locTimes, IO.SeekOrigin.Begin)

        Dim bytes() As Byte = Nothing

        Try
            ReDim _Times(_Header.NumTimes - 1)
            ReDim bytes(_Header.NumTimes * 8 - 1)
            _BR.Read(bytes, 0, bytes.Length)
            Buffer.BlockCopy(bytes, 0, _Times, 0, bytes.Length)
        Catch oEx As OutOfMemoryException
            Throw New OutOfMemoryException(MemoryError, oEx)
        Finally
            If bytes IsNot Nothing Then Array.Clear(bytes, 0, bytes.Length)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the entire concentration block into _Conc the first time it is needed. A False result
    ''' tells the caller to fall back to a file seek for this and later accesses.
    ''' </summary>
    Private Function ReadConcs() As Boolean

        Dim ConcBytes() As Byte

        ' Already loaded (or assigned in RAM), so the file is not read again.
        If Not _Conc Is Nothing Then Return True
        If Not RedimConcs() Then Return False

        _File.Seek(locConc, IO.SeekOrigin.Begin)

        ConcBytes = Nothing

        Try
            ReDim ConcBytes(_Header.NumVars * _Header.NumSegments * _Header.NumTimes * ConcSize - 1)
            _BR.Read(ConcBytes, 0, ConcBytes.Length)
            Buffer.BlockCopy(ConcBytes, 0, _Conc, 0, ConcBytes.Length)
        Catch oEx As OutOfMemoryException
            ' If the read buffer cannot be allocated, the partly built array is dropped and the
            ' object switches permanently to disk access before returning False.
            _Conc = Nothing
            _InRam = False
            RaiseEvent RevertingToDiskBased()
            Return False
        Finally
            If ConcBytes IsNot Nothing Then Array.Clear(ConcBytes, 0, ConcBytes.Length)
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Allocates _Conc when RAM mode needs it. It also returns True when nothing is needed, so
    ''' callers test _InRam first and only then call this.
    ''' </summary>
    Private Function RedimConcs() As Boolean
        ' Or evaluates both sides. Either an existing array or disk mode means there is nothing to
        ' allocate.
        If Not _Conc Is Nothing Or Not _InRam Then Return True

        Try
            ReDim _Conc(_Header.NumTimes - 1, _Header.NumSegments - 1, _Header.NumVars - 1)
            Return True
        Catch oEx As OutOfMemoryException
            If Not _CreateFile Then
            _BR.Close()
            _File.Close()
            ' For a file opened for reading, the stream is reopened with a small buffer and the
            ' random-access hint, because every later value will be fetched by its own seek.
            _File = New System.IO.FileStream(_FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, BufferSize_Small, IO.FileOptions.RandomAccess)
            _BR = New System.IO.BinaryReader(_File, System.Text.Encoding.ASCII)
            End If
            RaiseEvent RevertingToDiskBased()
            _InRam = False
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Resizes all extrema arrays to the current counts and seeds each minimum with Single.MaxValue
    ''' and each maximum with Single.MinValue. If no value is ever applied, those values remain.
    ''' </summary>
    Private Sub ResetMinMax()

        Dim vIndex As Integer
        Dim sIndex As Integer

        ReDim _MinOverVars(_Header.NumVars - 1)
        ReDim _MaxOverVars(_Header.NumVars - 1)

        For vIndex = 0 To _Header.NumVars - 1
            _MinOverVars(vIndex) = Single.MaxValue
            _MaxOverVars(vIndex) = Single.MinValue
        Next vIndex

        ReDim _MinOverVarSegs(_Header.NumVars - 1, _Header.NumSegments - 1)
        ReDim _MaxOverVarSegs(_Header.NumVars - 1, _Header.NumSegments - 1)

        For vIndex = 0 To _Header.NumVars - 1
            For sIndex = 0 To _Header.NumSegments - 1
                _MinOverVarSegs(vIndex, sIndex) = Single.MaxValue
                _MaxOverVarSegs(vIndex, sIndex) = Single.MinValue
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every extremum from _Conc by visiting every time, segment and variable. It is a
    ''' no-op in disk mode, where the extrema are only updated as values are written.
    ''' </summary>
    Private Sub RecalcMinMax()

        Dim tIndex As Integer
        Dim sIndex As Integer
        Dim vIndex As Integer

        If Not _InRam Then Exit Sub

        ResetMinMax()

        For tIndex = 0 To _Header.NumTimes - 1
            For sIndex = 0 To _Header.NumSegments - 1
                For vIndex = 0 To _Header.NumVars - 1
                    RecalcMinMax(vIndex, sIndex, _Conc(tIndex, sIndex, vIndex))
                Next
            Next sIndex
        Next tIndex
    End Sub

    ''' <summary>
    ''' Widens the running extrema with a single value. Any value that is larger or smaller than the
    ''' current bound replaces it, so the bounds only ever expand.
    ''' </summary>
    Private Sub RecalcMinMax(ByVal VarIndex As Integer, ByVal SegIndex As Integer, ByVal Conc As Single)
        _MinOverVars(VarIndex) = Math.Min(_MinOverVars(VarIndex), Conc)
        _MaxOverVars(VarIndex) = Math.Max(_MaxOverVars(VarIndex), Conc)

        _MinOverVarSegs(VarIndex, SegIndex) = Math.Min(_MinOverVarSegs(VarIndex, SegIndex), Conc)
        _MaxOverVarSegs(VarIndex, SegIndex) = Math.Max(_MaxOverVarSegs(VarIndex, SegIndex), Conc)

    End Sub

    ''' <summary>
    ''' Names are resolved with IndexOf, so an unknown name becomes -1 and is rejected by
    ''' CheckIndices in the index-based overload.
    ''' </summary>
    Default Public Property Conc(ByVal VarName As String, ByVal SegName As String, ByVal TimeIndex As Integer) As Single
        Get
            Return Conc(VarIndex(VarName), SegmentIndex(SegName), TimeIndex)
        End Get
        Set(ByVal Value As Single)
            Conc(VarIndex(VarName), SegmentIndex(SegName), TimeIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns every segment's value for one variable at the time step nearest the given date.
    ''' </summary>
    Default Public ReadOnly Property Conc(ByVal VarName As String, ByVal DateTime As DateTime) As Single()
        Get
            Return Conc(VarIndex(VarName), DateTime)
        End Get
    End Property

    Default Public ReadOnly Property Conc(ByVal VarIndex As Integer, ByVal DateTime As DateTime) As Single()
        Get
            ' TimeIndex clamps dates outside the stored range to the first or last step, so any
            ' date maps to an existing time step.
            Dim tIndex As Integer = TimeIndex(DateTime)
            Dim sIndex As Integer
            CheckIndices(VarIndex, , tIndex)
            Dim Values() As Single = New Single(_Header.NumSegments - 1) {}
            If tIndex >= 0 And tIndex <= _Header.NumTimes - 1 Then
                For sIndex = 0 To _Header.NumSegments - 1
                    Values(sIndex) = Conc(VarIndex, sIndex, tIndex)
                Next sIndex
            End If
            Return Values
        End Get
    End Property

    ''' <summary>
    ''' Integer.MinValue marks an index the caller does not want checked. Disk-mode setters use this
    ''' to skip the time check so that writes can extend the file.
    ''' </summary>
    Private Sub CheckIndices(Optional ByVal VarIndex As Integer = Integer.MinValue, Optional ByVal SegIndex As Integer = Integer.MinValue, Optional ByVal TimeIndex As Integer = Integer.MinValue)
        If (VarIndex <> Integer.MinValue AndAlso (VarIndex < 0 OrElse VarIndex > _Header.NumVars - 1)) OrElse (SegIndex <> Integer.MinValue AndAlso (SegIndex < 0 OrElse SegIndex > _Header.NumSegments - 1)) OrElse (TimeIndex <> Integer.MinValue AndAlso (TimeIndex < 0 OrElse TimeIndex > _Header.NumTimes - 1)) Then
            Debug.Print("Vars: {0}/{1}; Segs: {2}/{3}; Times: {4}/{5}", VarIndex, _Header.NumVars, SegIndex, _Header.NumSegments, TimeIndex, _Header.NumTimes)
            Throw New ApplicationException("Out of bounds exception: invalid indices were used when trying to retrieve concentration.")
        End If
    End Sub

    ''' <summary>
    ''' Scalar access to one concentration. RAM mode lazily loads the whole block. Disk mode reads
    ''' or writes 4 bytes at the computed offset.
    ''' </summary>
    Default Public Property Conc(ByVal VarIndex As Integer, ByVal SegIndex As Integer, ByVal TimeIndex As Integer) As Single
        Get
            CheckIndices(VarIndex, SegIndex, TimeIndex)

            If _InRam AndAlso ReadConcs() Then
                Return _Conc(TimeIndex, SegIndex, VarIndex)
            Else
                ' File order is time, then segment, then variable. With 3 segments and 2
                ' variables, time 1, segment 2, variable 1 is at locConc + ((1*3+2)*2+1)*4 =
                ' locConc + 44.
                Dim ConcLoc As Long = locConc + ((CLng(TimeIndex) * CLng(_Header.NumSegments) + CLng(SegIndex)) * CLng(_Header.NumVars) + CLng(VarIndex)) * CLng(ConcSize)
                _File.Seek(ConcLoc, IO.SeekOrigin.Begin)
                Return _BR.ReadSingle
            End If
        End Get
        Set(ByVal Value As Single)
            ' In RAM mode the extrema are not updated per write; Close recomputes them from _Conc.
            If _InRam AndAlso RedimConcs() Then
                CheckIndices(VarIndex, SegIndex, TimeIndex)
                _Conc(TimeIndex, SegIndex, VarIndex) = Value
            Else
                ' The time index is deliberately not checked, so writing one past the last step
                ' appends a step. NumVars and NumSegments must already be final, because they fix
                ' the offset.
                CheckIndices(VarIndex, SegIndex)
                _File.Seek(locConc + ((CLng(TimeIndex) * CLng(_Header.NumSegments) + CLng(SegIndex)) * CLng(_Header.NumVars) + CLng(VarIndex)) * CLng(ConcSize), IO.SeekOrigin.Begin)
                _BW.Write(Value)
                RecalcMinMax(VarIndex, SegIndex, Value)
                ' Tracks the highest time written so NumTimes, and the offsets ComputeLocs derives
                ' from it at Close, cover every appended step.
                If TimeIndex + 1 > _Header.NumTimes Then _Header.NumTimes = TimeIndex + 1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets all variables for one named segment at one time index.
    ''' </summary>
    Default Public Property Conc(ByVal SegName As String, ByVal TimeIndex As Integer) As Single()
        Get
            Return Conc(SegmentIndex(SegName), TimeIndex)
        End Get
        Set(ByVal Value() As Single)
            Conc(SegmentIndex(SegName), TimeIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a time series for one segment and variable by calling the scalar getter once per
    ''' step. In disk mode this means one seek per time step.
    ''' </summary>
    Default Public ReadOnly Property Conc(ByVal SegName As String, ByVal VarName As String) As Single()
        Get
            Dim sIndex As Integer = SegmentIndex(SegName)
            Dim vIndex As Integer = VarIndex(VarName)
            Dim tIndex As Integer
            Dim Values() As Single = New Single(_Header.NumTimes - 1) {}
            For tIndex = 0 To _Header.NumTimes - 1
                Values(tIndex) = Conc(vIndex, sIndex, tIndex)
            Next tIndex
            Return Values
        End Get
    End Property

    ''' <summary>
    ''' All variables for one segment and time are contiguous in the file, so disk mode reads them
    ''' with a single NumVars*4-byte read instead of one seek per variable.
    ''' </summary>
    Default Public Property Conc(ByVal SegIndex As Integer, ByVal TimeIndex As Integer) As Single()
        Get
            CheckIndices(, SegIndex, TimeIndex)

            Dim vIndex As Integer

            Dim Values() As Single = New Single(_Header.NumVars - 1) {}

            If _InRam AndAlso ReadConcs() Then
                For vIndex = 0 To _Header.NumVars - 1
                    Values(vIndex) = _Conc(TimeIndex, SegIndex, vIndex)
                Next
                Return Values
            End If

            ' Offset of variable 0 for this segment and time. With 3 segments and 2 variables,
            ' time 1, segment 2 starts at locConc + (1*3+2)*2*4 = locConc + 40.
            _File.Seek(locConc + (CLng(TimeIndex) * CLng(_Header.NumSegments) + CLng(SegIndex)) * CLng(_Header.NumVars) * CLng(ConcSize), IO.SeekOrigin.Begin)

            Dim bytes() As Byte = Nothing

            ReDim bytes(_Header.NumVars * ConcSize - 1)
            _BR.Read(bytes, 0, bytes.Length)
            Buffer.BlockCopy(bytes, 0, Values, 0, bytes.Length)
            Return Values
        End Get
        Set(ByVal Value() As Single)

            Dim vIndex As Integer

            ' RAM path: Value must hold at least NumVars entries. Only the first NumVars are
            ' stored.
            If _InRam AndAlso RedimConcs() Then
                CheckIndices(, SegIndex, TimeIndex)
                For vIndex = 0 To _Header.NumVars - 1
                    _Conc(TimeIndex, SegIndex, vIndex) = Value(vIndex)
                Next vIndex
            Else
                ' As in the scalar setter, the time index is left unchecked so writes can append
                ' new steps.
                CheckIndices(, SegIndex)

                _File.Seek(locConc + (CLng(TimeIndex) * CLng(_Header.NumSegments) + CLng(SegIndex)) * CLng(_Header.NumVars) * CLng(ConcSize), IO.SeekOrigin.Begin)

                Dim bytes() As Byte = Nothing

                ReDim bytes(_Header.NumVars * ConcSize - 1)
                Buffer.BlockCopy(Value, 0, bytes, 0, _Header.NumVars * ConcSize)
                _BW.Write(bytes)

                For vIndex = 0 To _Header.NumVars - 1
                    RecalcMinMax(vIndex, SegIndex, Value(vIndex))
                Next vIndex

                If TimeIndex + 1 > _Header.NumTimes Then _Header.NumTimes = TimeIndex + 1
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a whole time step as a [segment, variable] array, which matches the file's
    ''' layout within one step and allows a single block copy.
    ''' </summary>
    Default Public Property Conc(ByVal TimeIndex As Integer, Optional ByVal ForceSeek As Boolean = False) As Single(,)
        Get
            Dim vIndex As Integer
            Dim sIndex As Integer

            CheckIndices(, , TimeIndex)

            Dim Values(,) As Single = New Single(_Header.NumSegments - 1, _Header.NumVars - 1) {}

            If _InRam AndAlso ReadConcs() Then
                For vIndex = 0 To _Header.NumVars - 1
                    For sIndex = 0 To _Header.NumSegments - 1
                        Values(sIndex, vIndex) = _Conc(TimeIndex, sIndex, vIndex)
                    Next
                Next
                Return Values
            End If

            ' Only seeks for step 0 or when ForceSeek is set. Otherwise the read continues from
            ' where the stream was left, so steps must be read in order with no other file access
            ' in between, unless ForceSeek is passed.
            If TimeIndex = 0 OrElse ForceSeek Then
                _File.Seek(locConc + CLng(TimeIndex) * CLng(_Header.NumSegments) * CLng(_Header.NumVars) * CLng(ConcSize), IO.SeekOrigin.Begin)
            End If

            Dim bytes() As Byte = Nothing

            Try
                ReDim bytes(_Header.NumVars * _Header.NumSegments * ConcSize - 1)
                _BR.Read(bytes, 0, bytes.Length)
                ' Values is [segment, variable] with the variable varying fastest, the same order
                ' as the bytes, so the copy needs no rearranging.
                Buffer.BlockCopy(bytes, 0, Values, 0, bytes.Length)
            Catch oEx As OutOfMemoryException
                Throw New OutOfMemoryException(MemoryError, oEx)
            Finally
                If Not bytes Is Nothing Then bytes = Nothing
            End Try

            Return Values

        End Get
        Set(ByVal Value(,) As Single)
            Dim sIndex As Integer, vIndex As Integer

            If _InRam AndAlso RedimConcs() Then
                CheckIndices(, , TimeIndex)
                For vIndex = 0 To _Header.NumVars - 1
                    For sIndex = 0 To _Header.NumSegments - 1
                        _Conc(TimeIndex, sIndex, vIndex) = Value(sIndex, vIndex)
                    Next
                Next
            Else
                ' The same sequential rule applies when writing: without ForceSeek, step n is
                ' written where step n-1 ended.
                If TimeIndex = 0 OrElse ForceSeek Then
                    _File.Seek(locConc + CLng(TimeIndex) * CLng(_Header.NumSegments) * CLng(_Header.NumVars) * CLng(ConcSize), IO.SeekOrigin.Begin)
                End If

                Dim bytes() As Byte = Nothing

                Try
                    ReDim bytes(_Header.NumVars * _Header.NumSegments * ConcSize - 1)
                    Buffer.BlockCopy(Value, 0, bytes, 0, bytes.Length)
                    _BW.Write(bytes, 0, bytes.Length)
                Catch oEx As OutOfMemoryException
                    Throw New OutOfMemoryException(MemoryError, oEx)
                Finally
                    If bytes IsNot Nothing Then bytes = Nothing
                End Try

                For sIndex = 0 To _Header.NumSegments - 1
                    For vIndex = 0 To _Header.NumVars - 1
                        RecalcMinMax(vIndex, sIndex, Value(sIndex, vIndex))
                        ' Grows NumTimes when the written step lies past the current end.
                        If TimeIndex + 1 > _Header.NumTimes Then _Header.NumTimes = TimeIndex + 1
                    Next vIndex
                Next sIndex

            End If

        End Set
    End Property

    ''' <summary>
    ''' Stored as days from the seed date. The getter rounds to the nearest minute.
    ''' </summary>
    Public Property EndTime() As DateTime
        Get
            EndTime = GetDate(_Header.EndTime)
        End Get
        Set(ByVal Value As DateTime)
            _Header.EndTime = GetDouble(Value)
        End Set
    End Property

    ''' <summary>
    ''' Resizing discards existing segment names, concentrations (in RAM mode) and extrema. Set this
    ''' before any names or values.
    ''' </summary>
    Public Property NumSegments() As Integer
        Get
            NumSegments = _Header.NumSegments
        End Get
        Set(ByVal Value As Integer)
            _Header.NumSegments = Value
            ReDim _SegmentNames(Value - 1)
            ' This setter is the only one that reallocates _Conc, so NumTimes and NumVars should
            ' already hold their final values when it runs.
            If _InRam Then ReDim _Conc(_Header.NumTimes - 1, _Header.NumSegments - 1, _Header.NumVars - 1)
            ComputeLocs()
            ResetMinMax()
        End Set
    End Property

    ''' <summary>
    ''' Resizes _Times with all values cleared and recomputes offsets. Concentrations and extrema
    ''' are left as they are.
    ''' </summary>
    Public Property NumTimes() As Integer
        Get
            NumTimes = _Header.NumTimes
        End Get
        Set(ByVal Value As Integer)
            _Header.NumTimes = Value
            ReDim _Times(Value - 1)
            ComputeLocs()
        End Set
    End Property

    ''' <summary>
    ''' Clears names, units and extrema for the new count, but does not resize _Conc.
    ''' </summary>
    Public Property NumVars() As Integer
        Get
            NumVars = _Header.NumVars
        End Get
        Set(ByVal Value As Integer)
            _Header.NumVars = Value
            ReDim _VarNames(Value - 1)
            ReDim _VarUnits(Value - 1)
            ComputeLocs()
            ResetMinMax()
        End Set
    End Property

    Public Property SegmentName(ByVal SegIndex As Integer) As String
        Get
            SegmentName = _SegmentNames(SegIndex)
        End Get
        Set(ByVal Value As String)
            _SegmentNames(SegIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the internal array itself, so changes a caller makes to its elements change the
    ''' names the object writes.
    ''' </summary>
    Public ReadOnly Property SegmentNames() As String()
        Get
            Return _SegmentNames
        End Get
    End Property

    ''' <summary>
    ''' Exact match via Array.IndexOf. Returns the first match for duplicate names and -1 when the
    ''' name is absent.
    ''' </summary>
    Public Function SegmentIndex(ByVal SegmentName As String) As Integer
        Return Array.IndexOf(_SegmentNames, SegmentName)
    End Function

    Public Property StartTime() As DateTime
        Get
            StartTime = GetDate(_Header.StartTime)
        End Get
        Set(ByVal Value As DateTime)
            _Header.StartTime = GetDouble(Value)
        End Set
    End Property

    Public Property VarName(ByVal VarIndex As Integer) As String
        Get
            VarName = _VarNames(VarIndex)
        End Get
        Set(ByVal Value As String)
            _VarNames(VarIndex) = Value
        End Set
    End Property

    Public Property VarUnits(ByVal VarIndex As Integer) As String
        Get
            VarUnits = _VarUnits(VarIndex)
        End Get
        Set(ByVal Value As String)
            _VarUnits(VarIndex) = Value
        End Set
    End Property

    Public Function VarIndex(ByVal VarName As String) As Integer
        Return Array.IndexOf(_VarNames, VarName)
    End Function

    ''' <summary>
    ''' Reads the times block on first use. An index past the last step returns 1/1/1901 instead of
    ''' throwing.
    ''' </summary>
    Public Property Time(ByVal TimeIndex As Integer) As DateTime
        Get
            If _Times Is Nothing Then ReadTimes()
            If TimeIndex > _Header.NumTimes - 1 Then Return CDate("1/1/1901")
            Time = GetDate(_Times(TimeIndex))
        End Get
        Set(ByVal Value As DateTime)
            ' Grows capacity 500 slots at a time so that sequential appends rarely reallocate.
            ' _Times must already be allocated, through NumTimes, Times or a load.
            If TimeIndex > UBound(_Times) Then ReDim Preserve _Times(UBound(_Times) + 500)
            If TimeIndex + 1 > _Header.NumTimes Then _Header.NumTimes = TimeIndex + 1
            _Times(TimeIndex) = GetDouble(Value)
        End Set
    End Property

    ''' <summary>
    ''' The getter converts only the first NumTimes values. The setter replaces all times, sets
    ''' NumTimes to the array length and recomputes offsets.
    ''' </summary>
    Public Property Times() As DateTime()
        Get
            If _Times Is Nothing Then ReadTimes()
            Dim Values() As DateTime = New Date(_Header.NumTimes - 1) {}
            Dim tIndex As Integer
            For tIndex = 0 To _Header.NumTimes - 1
                Values(tIndex) = GetDate(_Times(tIndex))
            Next
            Return Values
        End Get
        Set(ByVal Value As DateTime())
            ReDim _Times(Value.Length - 1)
            Dim tIndex As Integer
            For tIndex = 0 To Value.Length - 1
                _Times(tIndex) = GetDouble(Value(tIndex))
            Next
            _Header.NumTimes = Value.Length
            ComputeLocs()
        End Set
    End Property

    ''' <summary>
    ''' Returns the index of the stored time nearest the given date. Times must be in ascending
    ''' order for the binary search to work. Dates outside the range clamp to the first or last
    ''' index.
    ''' </summary>
    Public Function TimeIndex(ByVal DateTime As DateTime) As Integer
        If _Times Is Nothing Then ReadTimes()
        Dim myDouble As Double = GetDouble(DateTime)
        If myDouble < _Times(0) Then
            Return 0
        ElseIf myDouble > _Times(_Header.NumTimes - 1) Then
            Return _Header.NumTimes - 1
        Else
            Dim ti As Integer = Array.BinarySearch(_Times, 0, _Header.NumTimes, myDouble)
            ' A miss gives the bitwise complement of the insertion point. Xor -1 recovers the
            ' index of the first larger time, so for times 0, 1, 2 and a query of 1.3 the search
            ' returns -3 and ti becomes 2.
            If ti < 0 Then ti = ti Xor -1
            If ti > _Header.NumTimes - 1 Then
                Return _Header.NumTimes - 1
            ElseIf ti > 0 Then
                ' Steps back when the earlier neighbour is strictly closer. Continuing the
                ' example, |1-1.3| = 0.3 < |2-1.3| = 0.7, so 1 is returned. An exact tie keeps the
                ' later index.
                If Math.Abs(_Times(ti - 1) - myDouble) < Math.Abs(_Times(ti) - myDouble) Then ti -= 1
            End If
            Return ti
        End If
    End Function

    ''' <summary>
    ''' Name overloads skip CheckIndices, so an unknown name reaches the array as -1 and raises an
    ''' index error.
    ''' </summary>
    Public Property VarMin(ByVal VarName As String) As Single
        Get
            Return VarMin(VarIndex(VarName))
        End Get
        Set(ByVal value As Single)
            VarMin(VarIndex(VarName)) = value
        End Set
    End Property

    Public Property VarMax(ByVal VarName As String) As Single
        Get
            Return VarMax(VarIndex(VarName))
        End Get
        Set(ByVal value As Single)
            VarMax(VarIndex(VarName)) = value
        End Set
    End Property

    Public Property VarSegMin(ByVal VarName As String, ByVal SegName As String) As Single
        Get
            Return VarSegMin(VarIndex(VarName), SegmentIndex(SegName))
        End Get
        Set(ByVal value As Single)
            VarSegMin(VarIndex(VarName), SegmentIndex(SegName)) = value
        End Set
    End Property

    Public Property VarSegMax(ByVal VarName As String, ByVal SegName As String) As Single
        Get
            Return VarSegMax(VarIndex(VarName), SegmentIndex(SegName))
        End Get
        Set(ByVal value As Single)
            VarSegMax(VarIndex(VarName), SegmentIndex(SegName)) = value
        End Set
    End Property

    ''' <summary>
    ''' Setting an extremum writes the stored value directly. In disk mode later writes may still
    ''' widen it, and in RAM mode Close recalculates it.
    ''' </summary>
    Public Property VarMax(ByVal VarIndex As Integer) As Single
        Get
            Return _MaxOverVars(VarIndex)
        End Get
        Set(ByVal Value As Single)
            _MaxOverVars(VarIndex) = Value
        End Set
    End Property

    Public Property VarMin(ByVal VarIndex As Integer) As Single
        Get
            Return _MinOverVars(VarIndex)
        End Get
        Set(ByVal Value As Single)
            _MinOverVars(VarIndex) = Value
        End Set
    End Property

    Public Property VarSegMax(ByVal VarIndex As Integer, ByVal SegIndex As Integer) As Single
        Get
            Return _MaxOverVarSegs(VarIndex, SegIndex)
        End Get
        Set(ByVal Value As Single)
            _MaxOverVarSegs(VarIndex, SegIndex) = Value
        End Set
    End Property

    Public Property VarSegMin(ByVal VarIndex As Integer, ByVal SegIndex As Integer) As Single
        Get
            Return _MinOverVarSegs(VarIndex, SegIndex)
        End Get
        Set(ByVal Value As Single)
            _MinOverVarSegs(VarIndex, SegIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Only flips the flag. No data is loaded or freed, so switching on with _Conc empty defers
    ''' loading until the next access through ReadConcs.
    ''' </summary>
    Public Property InRam() As Boolean
        Get
            Return _InRam
        End Get
        Set(ByVal RamStatus As Boolean)
            _InRam = RamStatus
        End Set
    End Property

    ''' <summary>
    ''' Rounds to the nearest whole minute and drops seconds and fractions. For example, 10:15:45
    ''' becomes 10:16:00 and 10:15:29 becomes 10:15:00. The DateTime Kind is not carried over.
    ''' </summary>
    Private Function RoundDateTime(ByVal Original As DateTime) As DateTime

        If Original.Second >= 30 Then Original = Original.AddMinutes(1.0#)

        RoundDateTime = New DateTime(Original.Year, Original.Month, Original.Day, Original.Hour, Original.Minute, 0)

    End Function

End Class
