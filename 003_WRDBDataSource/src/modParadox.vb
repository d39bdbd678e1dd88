Option Explicit On

Module modParadox
    ''' <summary>
    ''' Field values of the last record read by GetNextRecord, in field order, with DBNull for
    ''' all-zero fields.
    ''' </summary>
    Friend mItems As New List(Of Object)

    ''' <summary>
    ''' The value times 1024 is the block size in bytes used by the readers and writers; 16 gives
    ''' 16384.
    ''' </summary>
    Friend Enum enumBlockSize As Byte
        _1024 = 1
        _2048 = 2
        _3072 = 3
        _4096 = 4
        _16384 = &H10
        _32768 = &H11
    End Enum

    Friend Enum enumFileVersion As Byte
        v3 = 3
        v35 = 4
        v4_1 = 5
        v4_2 = 6
        v4_3 = 7
        v4_4 = 8
        v4_5 = 9
        v5_1 = 10
        v5_2 = 11
        v4 = v4_5
        v5 = v5_2
        v7 = 12
    End Enum

    ''' <summary>
    ''' v4 is 265; v5 and v7 follow at 267 and 268.
    ''' </summary>
    Friend Enum enumFileVersion2 As Short
        v4 = &H109
        v5 = v4 + 2
        v7 = v5 + 1
    End Enum

    Friend Enum enumFileType As Byte
        IndexedDB = 0
        PrimaryPX = 1
        NonIndexedDB = 2
        SecondaryNonIncrXnn = 3
        SecondaryYnn = 4
        SecondaryIncrXnn = 5
        SecondaryNonIncrXGn = 6
        SecondaryYGn = 7
        SecondaryIncrXGn = 8
    End Enum

    Friend Enum enumFieldType As Byte
        pxfAlpha = 1
        pxfDate = 2
        pxfShort = 3
        pxfLong = 4
        pxfCurrency = 5
        pxfNumber = 6
        pxfLogical = 9
        pxfMemoBLOb = &HC
        pxfBLOb = &HD
        pxfFmtMemoBLOb = &HE
        pxfOLE = &HF
        pxfGraphic = &H10
        pxfTime = &H14
        pxfTimestamp = &H15
        pxfAutoInc = &H16
        pxfBCD = &H17
        pxfBytes = &H18
    End Enum

    Private Function FileFormatIsOK(ByVal Hdr As PDoxHeader) As Boolean
        ' Only block size codes 1 to 4 (1024 to 4096 bytes) pass.
        FileFormatIsOK = ((Hdr.blockSizeCode >= 1) And (Hdr.blockSizeCode <= 4))
    End Function

    Private Function FileIsEncrypted(ByVal Hdr As PDoxHeader) As Boolean
        ' Default return value
        FileIsEncrypted = False

        With Hdr

            ' Which encryption type?
            If .fileVersionID <= enumFileVersion.v35 Or Not ItemIn(.fileType, enumFileType.IndexedDB, enumFileType.NonIndexedDB, enumFileType.SecondaryNonIncrXnn, enumFileType.SecondaryIncrXnn) Then
                ' Encryption 1 used in files created under <= v3.5 or in files other than data and incremental index files
                FileIsEncrypted = (.encryption1 <> 0)
            Else
                ' Encryption 2 used in data and incremental index files created under later versions
                FileIsEncrypted = (.encryption2 <> 0)
            End If
        End With
    End Function

#Region " Paradox File Create APIs "
    Friend Sub InitializeHeader(ByVal TableName As String, ByVal FieldList As List(Of clsParadoxField), ByRef Hdr As PDoxHeader, ByRef Hdr2 As PDoxHeader2)
        ' Code 16 gives 16384-byte blocks after a 2048-byte header. Fields skipped below keep
        ' whatever value the caller's Hdr already had.
        Hdr.blockSizeCode = enumBlockSize._16384
        Hdr.dosCodePage = 850
        Hdr.encryption1 = &HFF00FF00
        Hdr.fileType = enumFileType.NonIndexedDB
        ' &H10C equals enumFileVersion2.v7 (&H109 + 3).
        Hdr.fileVerID2 = &H10C
        Hdr.fileVerID3 = &H10C
        Hdr.fileVersionID = enumFileVersion.v7
        Hdr.fldInfoPtr = 120
        Hdr.headerSize = &H800
        Hdr.hiFieldID = 16
        Hdr.hiFieldIDinfo = &H1FB
        Hdr.numFields = CShort(FieldList.Count)
        ' recordSize is reset before the loop adds each field size. Example: fields of 10, 8 and 4
        ' bytes give 22.
        Hdr.recordSize = 0
        Hdr.sortOrder = &H0
        Hdr.tableNamePtrPtr = 0
        Hdr.unknown12x13 = &H3
        Hdr.unknown3Ex3F = &HF1F
        Hdr.unknown50x53 = &H27A00
        Hdr.unknown56x57 = &H20
        Hdr.unknown6Cx6F = &H2190101
        ' NOTE: Skip Hdr.indexFieldNumber
        ' NOTE: Skip Hdr.primaryIndexWorkspace
        ' NOTE: Skip Hdr.unknownPtr1A
        ' NOTE: Skip Hdr.unknown1Ex1F 
        ' NOTE: Skip Hdr.unknown20
        ' NOTE: Skip Hdr.primaryKeyFields
        ' NOTE: Skip Hdr.modifiedFlags2
        ' NOTE: skip Hdr.unknown2Bx2C 'aka "updates count"
        ' NOTE: Skip Hdr.changeCount1
        ' NOTE: Skip Hdr.unknown2F
        ' NOTE: Skip Hdr.writeProtected
        ' NOTE: Skip Hdr.auxPassuint16s
        ' NOTE: Skip Hdr.cryptInfoStartPtr
        ' NOTE Skip Hdr.cryptInfoEndPtr
        ' NOTE: Skip Hdr.unknown48
        ' NOTE: Skip Hdr.autoIncVal
        ' NOTE: SKIP Hdr.unknown4Dx4E
        ' NOTE: Skip Hdr.indexUpdateRequired
        ' NOTE: Skip Hdr.unknown54
        ' NOTE: Skip Hdr.refIntegrity
        ' NOTE: Skip Hdr.encryption2
        ' NOTE: Skip Hdr.fileUpdateTime 
        ' NOTE: Skip Hdr.sometimesNumFields
        ' NOTE: Skip Hdr.changeCount4
        ' NOTE: Skip Hdr.unknown72x73
        ' NOTE: Skip Hdr.unknown74x77

        ReDim Hdr2.fieldInfo(FieldList.Count - 1)
        ReDim Hdr2.fieldName(FieldList.Count - 1)
        ReDim Hdr2.fieldNamePtr(FieldList.Count - 1)
        ReDim Hdr2.fieldNumber(FieldList.Count - 1)
        Hdr2.sortOrderStr = Chr(&H61) & Chr(&H73) & Chr(&H63) & Chr(&H69) & Chr(&H69) & Chr(&H0)
        Hdr2.tableName = TableName
        Hdr2.tableNamePtr = 0

        For FieldCtr As Integer = 0 To FieldList.Count - 1
            With Hdr2.fieldInfo(FieldCtr)
                ' CByte throws OverflowException for sizes above 255.
                .fSize = CByte(FieldList(FieldCtr).fSize)
                .fType = FieldList(FieldCtr).fType
                Hdr.recordSize += .fSize
            End With

            Hdr2.fieldName(FieldCtr) = FieldList(FieldCtr).fName
            Hdr2.fieldNamePtr(FieldCtr) = 0
            ' Field numbers are one-based.
            Hdr2.fieldNumber(FieldCtr) = CShort(FieldCtr + 1)
        Next

    End Sub
#End Region

    Friend Function GetHeader(ByRef br As System.IO.BinaryReader, ByRef Hdr As PDoxHeader, ByRef Hdr2 As PDoxHeader2) As Boolean
        Dim FldCtr As Integer, FldNamePart As String

        ' File header is stored in two sequential structures:
        ' - PDoxHeader holds the fixed header fields (record size, header size, file type, block size, record count, etc.)
        ' - PDoxHeader2 follows it and holds the field types and sizes, the table name pointer, the field name pointers,
        '   the table name, the null-terminated field names, the field numbers and the sort order string

        ' Read in the file header record
        ReadStructure(br, Hdr)

        ' Assure that at least minimal entries are correct
        Hdr.fldInfoPtr = 120

        ' Allocate space in field array
        ReDim Hdr2.fieldInfo(Hdr.numFields - 1)

        ' Read in fields array
        For FldCtr = 0 To Hdr.numFields - 1
            With Hdr2.fieldInfo(FldCtr)
                ' Two bytes per field on disk: type, then size.
                .fType = CType(br.ReadByte(), enumFieldType)
                .fSize = br.ReadByte()
            End With
        Next

        ' Read in file name pointer
        Hdr2.tableNamePtr = br.ReadInt32()

        ' Read in field name pointer
        ReDim Hdr2.fieldNamePtr(Hdr.numFields - 1)
        For FldCtr = 0 To Hdr.numFields - 1
            Hdr2.fieldNamePtr(FldCtr) = br.ReadInt32()
        Next

        ' Read in table name
        Hdr2.tableName = ""
        ' At least one character is read before checking, and the loop stops with the null still
        ' unread; the next loop skips it and any padding.
        Do
            Hdr2.tableName &= br.ReadChar()
        Loop Until (br.PeekChar() = 0)

        ' Skip through zero bytes until get to start of field names directly after table name
        Do
            br.ReadByte()
        Loop Until br.PeekChar <> 0

        ' Loop thru number of fields in each record
        ReDim Hdr2.fieldName(Hdr.numFields - 1)
        For FldCtr = 0 To Hdr.numFields - 1
            ' Read in field names, each separated by a null
            Do
                FldNamePart = br.ReadChar()
                Hdr2.fieldName(FldCtr) = Hdr2.fieldName(FldCtr) & FldNamePart
            Loop Until (br.PeekChar() = 0)
            ' Consumes the null that ends each name.
            br.ReadChar()
        Next

        ' Read in the number of each field
        ReDim Hdr2.fieldNumber(Hdr.numFields - 1)
        For FldCtr = 0 To Hdr.numFields - 1
            Hdr2.fieldNumber(FldCtr) = br.ReadInt16()
        Next

        ' Read in sort order string, if any
        Hdr2.sortOrderStr = ""
        Do
            Hdr2.sortOrderStr = Hdr2.sortOrderStr & br.ReadChar()
        Loop Until (br.PeekChar() = 0)

        Return True

    End Function

    Friend Function GetNextRecord(ByRef br As System.IO.BinaryReader, ByRef Hdr As PDoxHeader, ByVal Hdr2 As PDoxHeader2, ByRef Block As PDoxDataBlock, ByRef BlockNum As Integer) As Boolean
        Dim FldNum As Integer

        ' Get the next record from the specified Paradox database
        '
        ' - Assumes that the file pointer is pointing to the right record
        Static CurrRecOffset As Integer
        Static RecordCount As Integer
        Static CurrBlockNum As Integer

        ' mItems holds only the current record; the caller must take the values before the next
        ' call.
        mItems.Clear()
        ' The block is reloaded when reading starts (BlockNum 0) or when the caller's BlockNum no
        ' longer matches the loaded block, which happens once its records are used up.
        If BlockNum = 0 Or BlockNum <> CurrBlockNum Then
            If BlockNum = 0 Then
                BlockNum = 1
            Else
                BlockNum = Block.nextBlock
                ' nextBlock 0 marks the last block, so reading ends here.
                If BlockNum = 0 Then Return False
            End If

            ' Blocks follow the header back to back, each blockSizeCode kilobytes long. Example:
            ' with headerSize 2048 and code 16, block 3 starts at 2048 + 2 × 16384 = 34816.
            br.BaseStream.Seek(Hdr.headerSize + ((BlockNum - 1) * CInt(Hdr.blockSizeCode) * 1024), IO.SeekOrigin.Begin)
            Block.nextBlock = br.ReadUInt16()
            Block.prevBlock = br.ReadUInt16()
            Block.lastRecOffset = br.ReadInt16()
            ' The data area excludes the 6 bytes of nextBlock, prevBlock and lastRecOffset: 16384
            ' - 6 = 16378 bytes for code 16.
            ReDim Block.fileData((CInt(Hdr.blockSizeCode) * 1024) - 6 - 1)
            Block.fileData = br.ReadBytes(Block.fileData.Length)
            CurrRecOffset = 0
            RecordCount = 0
            CurrBlockNum = BlockNum
        End If

        ' Loop thru number of fields in each record
        For FldNum = 0 To Hdr.numFields - 1
            mItems.Add(GetField(Hdr, Hdr2, Block, CurrRecOffset, FldNum))
        Next

        ' Increment record count so will know next record to get
        RecordCount += 1
        ' Records in a block run from offset 0 to lastRecOffset, so the block holds lastRecOffset
        ' / recordSize + 1 records. Example: recordSize 20 and lastRecOffset 60 give 4 records;
        ' after the fourth, 4 > 3 moves BlockNum on, and the next call follows Block.nextBlock
        ' rather than this incremented number.
        If (RecordCount) > (Block.lastRecOffset / Hdr.recordSize) Then BlockNum = BlockNum + 1

        GetNextRecord = True

    End Function

    Friend Function GetField(ByRef Hdr As PDoxHeader, ByRef Hdr2 As PDoxHeader2, ByRef Block As PDoxDataBlock, ByRef ptr As Integer, ByVal f As Integer) As Object
        ' This function can also be used to read in individual fields
        ' Note: The ptr will get incremented as fields are read in.

        ' Grab the block as a whole and extract a field at a time
        Dim DataBytes() As Byte
        Dim FieldSize As Integer, PosNumber As Boolean, AllBytesZero As Boolean
        Dim ByteIndex As Integer, NumDbl As Double
        Dim DateCalc As Date

        With Hdr2.fieldInfo(f)
            FieldSize = CInt(.fSize)

            ' Handle bizarre size calc for BCD fields
            If (.fType = enumFieldType.pxfBCD) Then FieldSize = 17

            ' Get field's bytes
            ReDim DataBytes(FieldSize - 1)
            ' ptr moves by FieldSize for every field, null or not, so calls for fields 0 to
            ' numFields - 1 walk one whole record.
            Buffer.BlockCopy(Block.fileData, ptr, DataBytes, 0, FieldSize)

            ' Don't do anything special if key is all 0's
            AllBytesZero = True
            For ByteIndex = 0 To FieldSize - 1
                If DataBytes(ByteIndex) <> 0 Then
                    AllBytesZero = False
                    Exit For
                End If
            Next

            ' For number data types, toggle signed bit, or negate all bytes for numbers stored as negative
            PosNumber = False
            Select Case .fType ' enumFieldType
                ' Numeric, date and flag types are stored big-endian with the top bit of the first
                ' byte flipped; text types are used as stored.
                Case enumFieldType.pxfDate, enumFieldType.pxfShort, enumFieldType.pxfLong, enumFieldType.pxfCurrency, enumFieldType.pxfNumber, enumFieldType.pxfLogical, enumFieldType.pxfTime, enumFieldType.pxfTimestamp, enumFieldType.pxfAutoInc
                    If Not AllBytesZero Then
                        If .fType = enumFieldType.pxfNumber Or .fType = enumFieldType.pxfCurrency Then
                            ' Check for negative numbers: sign bit not set
                            PosNumber = ((DataBytes(0) And &H80) <> &H80)
                            If PosNumber Then
                                ' Negative numbers are stored with all bits inverted
                                For ByteIndex = 0 To FieldSize - 1
                                    DataBytes(ByteIndex) = DataBytes(ByteIndex) Xor &HFF
                                Next
                            End If
                        Else
                            DataBytes(0) = DataBytes(0) Xor &H80
                        End If

                        ' Reverse bytes for integers, doubles, and dates
                        System.Array.Reverse(DataBytes)
                    End If
            End Select

            ' Advance pointer past field
            ptr += FieldSize
            If AllBytesZero Then
                GetField = DBNull.Value
            Else
                Select Case .fType
                    Case enumFieldType.pxfAlpha, enumFieldType.pxfMemoBLOb
                        GetField = System.Text.Encoding.ASCII.GetString(DataBytes).TrimEnd(Chr(0))

                    Case enumFieldType.pxfShort
                        GetField = BitConverter.ToInt16(DataBytes, 0)

                    Case enumFieldType.pxfLong, enumFieldType.pxfAutoInc
                        GetField = BitConverter.ToInt32(DataBytes, 0)

                    Case enumFieldType.pxfCurrency
                        GetField = BitConverter.ToDouble(DataBytes, 0) * If(PosNumber, 1, -1)

                    Case enumFieldType.pxfNumber
                        NumDbl = BitConverter.ToDouble(DataBytes, 0)
                        If Not PosNumber Then NumDbl *= -1
                        ' Values are rounded to 5 decimal places.
                        GetField = Math.Round(NumDbl, 5)

                    Case enumFieldType.pxfDate, enumFieldType.pxfTimestamp
                        ' Missing date in table is all zero, not what Paradox uses
                        ' Subtract one day to read in correct date
                        DateCalc = New Date(1, 1, 1)
                        If AllBytesZero Then
                            DateCalc = CDate("1/1/1900")
                        Else
                            ' Stored values are milliseconds since 1/1/0001 plus one day. Example:
                            ' 172800000 ms gives 1/3/0001, and the subtraction yields 1/2/0001.
                            ' A 4-byte date field holds days instead, with day 1 being 1/1/0001.
                            If FieldSize = 4 Then DateCalc = DateCalc.AddDays(BitConverter.ToInt32(DataBytes, 0)) Else DateCalc = DateCalc.AddMilliseconds(BitConverter.ToDouble(DataBytes, 0))
                            DateCalc = DateCalc.AddDays(-1)
                        End If
                        GetField = DateCalc

                    Case enumFieldType.pxfLogical
                        GetField = BitConverter.ToBoolean(DataBytes, 0)

                    Case Else
                        GetField = "UNKNOWN"
                End Select
            End If
        End With

    End Function

    ''' <summary>
    ''' The layout mirrors GetHeader, and all of it has to fit in headerSize bytes, since block 1
    ''' starts there. Example: 10 fields with 10-character names take 120 + 20 + 4 + 40 + 261 + 110
    ''' + 20 bytes plus the sort string, about 575 bytes.
    ''' </summary>
    Friend Function PutHeader(ByRef bw As System.IO.BinaryWriter, ByRef Hdr As PDoxHeader, ByRef Hdr2 As PDoxHeader2) As Boolean
        Dim FldCtr As Integer, ChrCtr As Integer

        ' Put the specified Paradox database file header into file
        bw.Seek(0, IO.SeekOrigin.Begin)
        WriteStructure(bw, Hdr)

        ' Write out array of FldInfoRec containing field types and sizes
        For FldCtr = 0 To Hdr.numFields - 1
            With Hdr2.fieldInfo(FldCtr)
                bw.Write(CByte(.fType))
                bw.Write(.fSize)
            End With
        Next

        ' Put out file name pointer
        bw.Write(Hdr2.tableNamePtr)

        ' Put in field name pointers
        For FldCtr = 0 To Hdr.numFields - 1
            bw.Write(Hdr2.fieldNamePtr(FldCtr))
        Next

        ' Put table name and pad with nulls to 261 bytes
        For ChrCtr = 0 To 260
            If ChrCtr <= Hdr2.tableName.Length - 1 Then
                bw.Write(CByte(Asc(Hdr2.tableName.Chars(ChrCtr))))
            Else
                bw.Write(CByte(0))
            End If
        Next

        ' Put out each field name
        For FldCtr = 0 To Hdr.numFields - 1
            ' Write out field names, each separated by a null
            For ChrCtr = 0 To Hdr2.fieldName(FldCtr).Length - 1
                bw.Write(CByte(Asc(Hdr2.fieldName(FldCtr).Chars(ChrCtr))))
            Next
            bw.Write(CByte(0))
        Next

        ' Put in field numbers
        For FldCtr = 0 To Hdr.numFields - 1
            bw.Write(CShort(Hdr2.fieldNumber(FldCtr)))
        Next

        ' Put table's sort order
        For ChrCtr = 0 To Hdr2.sortOrderStr.Length - 1
            bw.Write(CByte(Asc(Hdr2.sortOrderStr.Chars(ChrCtr))))
        Next
        bw.Write(CByte(0))

        Return True

    End Function

    Friend Function PutNextRecord(ByRef bw As System.IO.BinaryWriter, ByRef Hdr As PDoxHeader, ByRef Hdr2 As PDoxHeader2, ByRef Block As PDoxDataBlock, ByRef BlockNum As Integer, ByVal Fields() As String) As Boolean
        Dim FldNum As Integer

        ' Output a record into a file.
        Static CurrRecOffset As Integer
        Static RecordCount As Integer

        If BlockNum = 0 Or ((RecordCount + 1) * Hdr.recordSize > (Hdr.blockSizeCode * 1024) - 6) Then
            ' Single block contains: 6 bytes of block overhead and (blockSize - 6) bytes of data
            ' Since we require integer number of records per block, it follows that
            '               recordSize * r + 6 <= blockSize
            ' Hence the condition for too big for new block is
            '               (recordSize * (r + 1)) > (blockSize - 6)

            ' Write out block and start a new one for record
            If Hdr.numRecords > 0 Then WriteBlock(bw, Hdr, Block, BlockNum, False)
            ' The filled block is written only once records exist, so the first call writes
            ' nothing; the block holding the last records is never written here and must be
            ' written by the caller with IsLastBlock True.
            BlockNum = BlockNum + 1
            ReDim Block.fileData((CInt(Hdr.blockSizeCode) * 1024) - 6 - 1)
            CurrRecOffset = 0
            RecordCount = 0
        End If

        ' lastRecOffset is the start of the record being added, so after the last one it marks the
        ' final record. Example: the third 20-byte record sets it to 40.
        Block.lastRecOffset = CShort(RecordCount * Hdr.recordSize)
        For FldNum = 0 To Hdr.numFields - 1
            If PutField(Hdr, Hdr2, Block, CurrRecOffset, FldNum, Fields(FldNum)) = False Then Return False
        Next

        RecordCount += 1
        Hdr.numRecords += 1
        Return True

    End Function

    Friend Sub WriteBlock(ByRef bw As System.IO.BinaryWriter, ByRef Hdr As PDoxHeader, ByRef Block As PDoxDataBlock, ByVal BlockNum As Integer, ByVal IsLastBlock As Boolean)
        ' Output to hard drive the specified database block.
        bw.BaseStream.Seek(Hdr.headerSize + ((BlockNum - 1) * CInt(Hdr.blockSizeCode) * 1024), IO.SeekOrigin.Begin)

        ' Blocks are chained in number order: block 1 gets prevBlock 0, and the last block gets
        ' nextBlock 0, which ends reading in GetNextRecord.
        Block.nextBlock = CUShort(IIf(IsLastBlock, 0, BlockNum + 1))
        Block.prevBlock = CUShort(BlockNum - 1)

        bw.Write(Block.nextBlock)
        bw.Write(Block.prevBlock)
        bw.Write(Block.lastRecOffset)
        bw.Write(Block.fileData)

        With Hdr
            ' The header's block counts follow the highest block written, so PutHeader must run
            ' after the last WriteBlock for the file to list every block.
            .fileBlocks = CUShort(BlockNum)
            .firstBlock = 1
            .nextBlock = CUShort(BlockNum)
            .lastBlock = CUShort(BlockNum)
            .maxBlocks = CUShort(BlockNum)
        End With
    End Sub

    Friend Function PutField(ByRef Hdr As PDoxHeader, ByRef Hdr2 As PDoxHeader2, ByRef Block As PDoxDataBlock, ByRef ptr As Integer, ByVal f As Integer, ByVal Value As String) As Boolean
        ' This function can also be used to write out individual fields
        ' Note: The ptr will get incremented as fields are put out.

        Dim DataBytes() As Byte, IsNumNegative As Boolean, AllBytesZero As Boolean
        Dim OrigDate As Date, DateTick As TimeSpan, FieldSize As Integer, ByteIndex As Integer
        With Hdr2.fieldInfo(f)
            ' Which field are we putting out?
            FieldSize = CInt(.fSize) ' size of each field

            ' Handle bizarre size calc for BCD fields
            If (.fType = enumFieldType.pxfBCD) Then FieldSize = 17

            ' Numeric, flag and date conversions below replace DataBytes with 2, 4, 8 or 1 bytes,
            ' so fSize must equal that width for the checks and the copy that follow.
            ReDim DataBytes(FieldSize - 1)
            IsNumNegative = False

            ' Convert field into type for output
            If Not String.IsNullOrEmpty(Value) Then
                Select Case .fType
                    Case enumFieldType.pxfAlpha, enumFieldType.pxfMemoBLOb
                        ' Text is cut at FieldSize bytes and padded with nulls, which GetField
                        ' trims when reading.
                        For ByteIndex = 0 To FieldSize - 1
                            If ByteIndex <= Value.Length - 1 Then
                                DataBytes(ByteIndex) = CByte(Asc(Value.Chars(ByteIndex)))
                            Else
                                DataBytes(ByteIndex) = CByte(0)
                            End If
                        Next

                    Case enumFieldType.pxfShort
                        ' Val takes the leading number of the text and gives 0 for non-numeric
                        ' text; the conversion throws OverflowException outside the Int16 range.
                        DataBytes = BitConverter.GetBytes(CType(Val(Value), Int16))

                    Case enumFieldType.pxfLong, enumFieldType.pxfAutoInc
                        DataBytes = BitConverter.GetBytes(CType(Val(Value), Int32))

                    Case enumFieldType.pxfCurrency, enumFieldType.pxfNumber
                        IsNumNegative = (Val(Value) < 0)
                        ' The sign is kept apart and only the magnitude is converted; the bytes
                        ' are inverted below when IsNumNegative is set.
                        DataBytes = BitConverter.GetBytes(CDbl(Math.Abs(Val(Value))))

                    Case enumFieldType.pxfLogical
                        If TypeOf Value Is String Then
                            ' Only "T", "t", "1" and the exact text of CStr(True) end up True; any
                            ' other text, including other spellings of true, becomes False.
                            If Value.ToString.ToUpper = "T" Or Value = "1" Then Value = CStr(True)
                            If Value.ToString.ToUpper = "F" Or Value = "0" Then Value = CStr(False)
                            If Value <> CStr(True) And Value <> CStr(False) Then Value = CStr(False)
                        End If
                        DataBytes = BitConverter.GetBytes(CBool(Value))

                    Case enumFieldType.pxfDate, enumFieldType.pxfTimestamp
                        OrigDate = New Date(1, 1, 1)
                        ' Text that is not a date is stored as 1/1/1900.
                        If Not IsDate(Value) Then Value = "1/1/1900"
                        DateTick = CDate(Value).Subtract(OrigDate)
                        ' 86400000 is one day in milliseconds, matching the day GetField
                        ' subtracts. Example: 1/2/0001 is 86400000 ms after 1/1/0001 and is stored
                        ' as 172800000.
                        ' A 4-byte date field holds the day number instead, 1/1/0001 being day 1.
                        If FieldSize = 4 Then DataBytes = BitConverter.GetBytes(CInt(Math.Floor(DateTick.TotalDays)) + 1) Else DataBytes = BitConverter.GetBytes(CDbl(DateTick.TotalMilliseconds + 86400000))

                    Case Else
                        ' Non-empty values of other field types end here, as CBool of this text
                        ' throws InvalidCastException. Empty values of such types are written as
                        ' zeros.
                        Return CBool("UNKNOWN")
                End Select
            End If

            Select Case .fType
                Case enumFieldType.pxfDate, enumFieldType.pxfShort, enumFieldType.pxfLong, enumFieldType.pxfCurrency, enumFieldType.pxfNumber, enumFieldType.pxfLogical, enumFieldType.pxfTime, enumFieldType.pxfTimestamp, enumFieldType.pxfAutoInc
                    ' Only an empty value leaves every byte zero and skips the bit flip, so GetField
                    ' reads it back as DBNull; zero and False are flipped and read back as such.
                    AllBytesZero = String.IsNullOrEmpty(Value)

                    ' Reverse bytes for integers and doubles and toggle the signed bit
                    If Not AllBytesZero Then
                        System.Array.Reverse(DataBytes)
                        If .fType = enumFieldType.pxfNumber Or .fType = enumFieldType.pxfCurrency Then
                            ' Negative numbers are stored with all bits inverted
                            If IsNumNegative Then
                                For ByteIndex = 0 To FieldSize - 1
                                    DataBytes(ByteIndex) = DataBytes(ByteIndex) Xor &HFF
                                Next
                            End If
                        End If
                        DataBytes(0) = DataBytes(0) Xor &H80
                    End If
            End Select

            ' Write field value into record
            System.Buffer.BlockCopy(DataBytes, 0, Block.fileData, ptr, FieldSize)
            ptr = ptr + FieldSize
        End With
        Return True

    End Function

#Region " Specialized ByteIO functions "
    ''' <summary>
    ''' On disk a block is 6 bytes of links and lastRecOffset, followed by fileData.
    ''' </summary>
    Friend Structure PDoxDataBlock
        Dim nextBlock As UShort
        Dim prevBlock As UShort
        Dim lastRecOffset As Short
        Dim fileData() As Byte
    End Structure

    Friend Structure FldInfoRec
        Dim fType As enumFieldType
        Dim fSize As Byte
    End Structure

    ''' <summary>
    ''' Field order and widths must match the file byte for byte, since ReadStructure and
    ''' WriteStructure move the fields one after another with no padding; together they take 120
    ''' bytes.
    ''' </summary>
    Friend Structure PDoxHeader
        Dim recordSize As UShort                ' Number of bytes of data for each record
        Dim headerSize As UShort                ' Total size of header in bytes
        Dim fileType As enumFileType            ' See enumFileType
        Dim blockSizeCode As enumBlockSize      ' See enumBlockSize
        Dim numRecords As Integer               ' Number of records in file
        Dim nextBlock As UShort
        Dim fileBlocks As UShort
        Dim firstBlock As UShort
        Dim lastBlock As UShort
        Dim unknown12x13 As UShort
        Dim modifiedFlags1 As Byte
        Dim indexFieldNumber As Byte
        Dim primaryIndexWorkspace As Integer
        Dim unknownPtr1A As Integer
        Dim unknown1Ex1F As Short
        Dim unknown20 As Byte
        Dim numFields As Short                  ' Number of fields in each record
        Dim primaryKeyFields As Short
        Dim encryption1 As Integer
        Dim sortOrder As Byte
        Dim modifiedFlags2 As Byte
        Dim unknown2Bx2C As Short
        Dim changeCount1 As Byte
        Dim changeCount2 As Byte
        Dim unknown2F As Byte
        Dim tableNamePtrPtr As Integer
        Dim fldInfoPtr As Integer               ' Offset to start of FldInfoRec array
        Dim writeProtected As Byte
        Dim fileVersionID As enumFileVersion    ' See enumFileVersion
        Dim maxBlocks As UShort
        Dim unknown3C As Byte
        Dim auxPassuint16s As Byte
        Dim unknown3Ex3F As Short
        Dim cryptInfoStartPtr As Integer
        Dim cryptInfoEndPtr As Integer
        Dim unknown48 As Byte
        Dim autoIncVal As Integer
        Dim unknown4Dx4E As Short
        Dim indexUpdateRequired As Byte
        Dim unknown50x53 As Integer
        Dim unknown54 As Byte
        Dim refIntegrity As Byte
        Dim unknown56x57 As Short
        Dim fileVerID2 As Short
        Dim fileVerID3 As Short
        Dim encryption2 As Integer
        Dim fileUpdateTime As Integer
        Dim hiFieldID As UShort
        Dim hiFieldIDinfo As UShort
        Dim sometimesNumFields As Short
        Dim dosCodePage As UShort
        Dim unknown6Cx6F As Integer
        Dim changeCount4 As Short
        Dim unknown72x73 As Short
        Dim unknown74x77 As Integer
    End Structure

    ''' <summary>
    ''' Read and written piece by piece by GetHeader and PutHeader, not by ReadStructure.
    ''' </summary>
    Friend Structure PDoxHeader2
        Dim fieldInfo() As FldInfoRec
        Dim tableNamePtr As Integer                 ' file pointer to table name
        Dim fieldNamePtr() As Integer               ' field name pointers
        Dim tableName As String                     ' table name (folder name is not part)
        Dim fieldName() As String                   ' Null-terminated strings
        Dim fieldNumber() As Short                  ' One-based
        Dim sortOrderStr As String                  ' i.e. "ascii" & vbNullChar
    End Structure

#End Region

#Region " Specialized ByteIO helper functions "
    ''' <summary>
    ''' Writes fields in the same order ReadStructure reads them, with no padding.
    ''' </summary>
    Friend Sub WriteStructure(ByRef bw As System.IO.BinaryWriter, ByRef struct As Object)

        ' Write each field of the structure in declaration order
        Dim t As Type = struct.GetType
        Dim fis() As Reflection.FieldInfo = t.GetFields

        For Each fi As Reflection.FieldInfo In fis
            bw.Write(fi.GetValue(struct))
        Next

    End Sub

    Friend Sub ReadStructure(ByRef br As System.IO.BinaryReader, ByRef struct As Object)
        Try
            ' The header is always read from offset 0, whatever the stream position, and this
            ' leaves the reader at offset 120 where GetHeader continues.
            br.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            ' SetValue on a value type changes only the boxed copy, so the box is assigned back to
            ' struct at the end; because struct is ByRef, the caller's header receives it.
            Dim BoxedStruct As ValueType = CType(struct, ValueType)
            Dim t As Type = BoxedStruct.GetType()
            Dim fis() As Reflection.FieldInfo = t.GetFields()
            For FieldCtr As Integer = 0 To fis.Length - 1
                If fis(FieldCtr).FieldType Is GetType(Boolean) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadBoolean())
                ElseIf fis(FieldCtr).FieldType Is GetType(Byte) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadByte())
                ElseIf fis(FieldCtr).FieldType Is GetType(UInt16) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadUInt16())
                ElseIf fis(FieldCtr).FieldType Is GetType(UInt32) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadUInt32())
                ElseIf fis(FieldCtr).FieldType Is GetType(UInt64) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadUInt64())
                ElseIf fis(FieldCtr).FieldType Is GetType(Int16) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadInt16())
                ElseIf fis(FieldCtr).FieldType Is GetType(Int32) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadInt32())
                ElseIf fis(FieldCtr).FieldType Is GetType(Int64) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadInt64())
                ElseIf fis(FieldCtr).FieldType Is GetType(Single) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadSingle())
                ElseIf fis(FieldCtr).FieldType Is GetType(Double) Then
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadDouble())
                ElseIf fis(FieldCtr).FieldType.IsEnum Then
                    ' Enum fields are read as a single byte, so every enum used in a header
                    ' structure must have Byte as its underlying type.
                    fis(FieldCtr).SetValue(BoxedStruct, br.ReadByte())
                Else
                    Debug.Assert(False, fis(FieldCtr).FieldType.ToString())
                End If
            Next
            struct = BoxedStruct
        Catch ex As Exception
            Throw New ApplicationException("Unable to read Paradox file header; the file may be corrupted.", ex)
        End Try
    End Sub

    Private Function ItemIn(ByVal Target As Object, ByVal ParamArray Items() As Object) As Boolean
        ItemIn = False
        For Each Item As Object In Items
            ' The late-bound comparison goes by value, so an enum matches the same number given as
            ' another numeric type.
            If Target = Item Then
                Return True
            End If
        Next
    End Function


    ''' <summary>
    ''' Throws when the file is missing or empty, but returns 0 when it exists and cannot be opened.
    ''' </summary>
    Friend Function NumRecords(ByVal PDoxFilename As String) As Integer
        ' Open file, see if it exists, and start reading it
        Dim fs As IO.FileStream = Nothing
        Dim br As System.IO.BinaryReader = Nothing
        Dim pdxH As New PDoxHeader
        Dim pdxH2 As New PDoxHeader2

        ' Step 1 - Open ParaDox database files
        Try
            If Not My.Computer.FileSystem.FileExists(PDoxFilename) Then Throw New System.IO.FileNotFoundException("File not found", PDoxFilename)

            Try
                fs = New IO.FileStream(PDoxFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 1024)
            Catch ex As Exception
                Return 0
            End Try

            ' Test that file is not corrupted in some way
            If (fs.Length = 0) Then Throw New ApplicationException(String.Format("Paradox file appears to be corrupt ({0}). Please use table repair utility.", PDoxFilename))

            ' Get the header information from the paradox file
            br = New IO.BinaryReader(fs)
            If GetHeader(br, pdxH, pdxH2) Then
                Return pdxH.numRecords
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw
        Finally
            pdxH = Nothing
            pdxH2 = Nothing
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
                If br IsNot Nothing Then br.Close()
            End If
        End Try
    End Function
#End Region

End Module
