Option Strict Off
Option Explicit On

Partial Public Class clsBMD

    ''' <summary>
    ''' Opens an existing BMD file to read it, or creates a new one to be filled through Conc, Time,
    ''' VarName, VarUnits and SegmentName and written out by Close. The layout is the one Close writes:
    ''' 78-byte header, 30-byte variable records, Single concentrations (time, segment, variable),
    ''' Double times (days since the seed date), min/max pairs per variable and per variable and
    ''' segment, then 15-character segment names. SeedYear gives the seed date (January 1) of a new
    ''' file, or of an existing file that holds none.
    ''' </summary>
    Public Sub Initialize(ByVal FileName As String, ByVal CreateFile As Boolean, ByVal SeedYear As Integer, ByVal InRam As Boolean, _
                          ByVal NumTimes As Integer, ByVal NumSegments As Integer, ByVal NumVars As Integer)
        _FileName = FileName
        _CreateFile = CreateFile
        _InRam = InRam
        ' Cleared first, so that neither branch below starts with concentrations or times left
        ' over from an earlier call on this object.
        _Conc = Nothing
        _Times = Nothing

        If CreateFile Then
            ' FileMode.Create truncates any existing file of that name; FileShare.None keeps other
            ' processes out until the file is closed.
            _File = New System.IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.None, BufferSize_Large)
            ' The reader and the writer wrap the same stream, so they share one file position.
            _BR = New System.IO.BinaryReader(_File, System.Text.Encoding.ASCII)
            _BW = New System.IO.BinaryWriter(_File, System.Text.Encoding.ASCII)
            _SeedDate = New DateTime(SeedYear, 1, 1)
            With _Header
                .Signature = "BMD"
                .SourceType = Chr(15)
                .Producer = Chr(9)
                .Version = 2
                .OldSeedTime = 0
                .SeedSecond = 0
                ' SeedSecond is 0, so the seed is the start of January 1 of SeedYear.
                .SeedJDay = GregorianToJulian(_SeedDate)
                .Spaces = Space(SpaceSize)
                .NumTimes = NumTimes
                .NumSegments = NumSegments
                .NumVars = NumVars
            End With
            ' Arrays are sized count minus one; a count of 0 gives ReDim (-1), which is an empty
            ' array.
            ReDim _Times(NumTimes - 1)
            ReDim _VarNames(NumVars - 1)
            ReDim _VarUnits(NumVars - 1)
            ReDim _SegmentNames(NumSegments - 1)
            ' This sets the file positions (such as locMinMaxOverVars and locSegmentNames) that
            ' the read path seeks to; ResetMinMax runs afterwards.
            ComputeLocs()
            ResetMinMax()
            ' For a new file nothing is read; the data arrive through the properties and are
            ' written by Close.
            Exit Sub
        End If

        ' Testing first gives a FileNotFoundException that carries the path.
        If Not My.Computer.FileSystem.FileExists(FileName) Then Throw New IO.FileNotFoundException("BMD file not found: " & FileName, FileName)
        ' InRam selects the large buffer; RandomAccess suits the seeks below, and FileShare.Read
        ' still lets others read the file.
        _File = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, IIf(InRam, BufferSize_Large, BufferSize_Small), IO.FileOptions.RandomAccess)
        _BR = New System.IO.BinaryReader(_File, System.Text.Encoding.ASCII)
        ' With no writer, an opened file is read-only.
        _BW = Nothing

        With _Header
            .Signature = New String(_BR.ReadChars(3))
            If .Signature <> "BMD" Then
                ' The reader and the stream are closed before throwing, so a rejected file is not
                ' left locked.
                _BR.Close()
                _File.Close()
                Throw New ApplicationException("Not a BMD file: " & FileName)
            End If
            .SourceType = New String(_BR.ReadChars(1))
            .Producer = New String(_BR.ReadChars(1))
            .Version = _BR.ReadSingle
            .OldSeedTime = _BR.ReadUInt32
            .SeedSecond = _BR.ReadInt32
            .SeedJDay = _BR.ReadInt32
            .Spaces = New String(_BR.ReadChars(SpaceSize))
            ' Fields are read in file order, where NumSegments comes before NumTimes.
            .NumSegments = _BR.ReadInt32
            .NumTimes = _BR.ReadInt32
            .NumVars = _BR.ReadInt32
            .StartTime = _BR.ReadDouble
            .EndTime = _BR.ReadDouble
            ' A SeedJDay of 0 means no seed is stored, so January 1 of SeedYear is used instead.
            ' Otherwise SeedSecond is added to the day; for example, 3600 puts the seed one hour
            ' after the date JulianToGregorian gives.
            If .SeedJDay <> 0 Then
                _SeedDate = JulianToGregorian(.SeedJDay).AddSeconds(.SeedSecond)
            Else
                _SeedDate = New DateTime(SeedYear, 1, 1)
            End If
        End With

        ReDim _VarNames(_Header.NumVars - 1)
        ReDim _VarUnits(_Header.NumVars - 1)
        For vIndex As Integer = 0 To _Header.NumVars - 1
            ' Fixed-width names may be padded with nulls or spaces; the nulls are removed
            ' everywhere in the field, then the ends are trimmed.
            _VarNames(vIndex) = New String(_BR.ReadChars(VarNameSize)).Replace(vbNullChar, "").Trim
            _VarUnits(vIndex) = New String(_BR.ReadChars(VarUnitSize)).Replace(vbNullChar, "").Trim
        Next

        ComputeLocs()

        ReDim _MinOverVars(_Header.NumVars - 1)
        ReDim _MaxOverVars(_Header.NumVars - 1)
        ReDim _MinOverVarSegs(_Header.NumVars - 1, _Header.NumSegments - 1)
        ReDim _MaxOverVarSegs(_Header.NumVars - 1, _Header.NumSegments - 1)
        ' The seek skips the concentrations and times and goes straight to the min/max block.
        _File.Seek(locMinMaxOverVars, IO.SeekOrigin.Begin)
        For vIndex As Integer = 0 To _Header.NumVars - 1
            _MinOverVars(vIndex) = _BR.ReadSingle
            _MaxOverVars(vIndex) = _BR.ReadSingle
        Next
        ' The pairs are variable-major: all segments of variable 0 come first, then all segments
        ' of variable 1.
        For vIndex As Integer = 0 To _Header.NumVars - 1
            For sIndex As Integer = 0 To _Header.NumSegments - 1
                _MinOverVarSegs(vIndex, sIndex) = _BR.ReadSingle
                _MaxOverVarSegs(vIndex, sIndex) = _BR.ReadSingle
            Next
        Next

        ReDim _SegmentNames(_Header.NumSegments - 1)
        _File.Seek(locSegmentNames, IO.SeekOrigin.Begin)
        For sIndex As Integer = 0 To _Header.NumSegments - 1
            ' Only the text before the first null is kept, so anything after a terminator in the
            ' 15-character field is ignored.
            _SegmentNames(sIndex) = New String(_BR.ReadChars(SegNameSize)).Split(vbNullChar)(0).Trim
        Next

        ' The times are read last, once the header and file positions are known.
        ReadTimes()
    End Sub

End Class
