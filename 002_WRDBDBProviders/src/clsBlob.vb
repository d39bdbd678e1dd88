Public Class clsBlob
	Public Enum enumObjectType
		Null = 0 'Null object
		File = 1 'Regular file
		TimeSeries 'Time series
		ValueSeries 'Value-time series
	End Enum

	''' <summary>
	''' Matching ignores case. An empty name means no object, and any other name, such as a file
	''' extension, is treated as a plain file. A Nothing name throws on ToUpper.
	''' </summary>
	Public Shared Function ObjectType(ByVal ObjectName As String) As enumObjectType
		Select Case ObjectName.ToUpper
			Case ""
				Return enumObjectType.Null
			Case "TMSER"
				Return enumObjectType.TimeSeries
			Case "VLSER"
				Return enumObjectType.ValueSeries
			Case Else
				Return enumObjectType.File
		End Select
	End Function

	''' <summary>
	''' File and Null both map to an empty name, so a File sent through here and back through
	''' ObjectType returns as Null.
	''' </summary>
	Public Shared Function ObjectName(ByVal ObjectType As enumObjectType) As String
		Select Case ObjectType
			Case enumObjectType.TimeSeries
				Return "TMSER"
			Case enumObjectType.ValueSeries
				Return "VLSER"
			Case Else
				Return ""
		End Select
	End Function

	''' <summary>
	''' Save data into a file or ext file
	''' </summary>
	''' <param name="ObjectType">Object type</param>
	''' <param name="FileName">File name, if the object is a time series or value-time series, an extension .txt will be substituted</param>
	''' <param name="Data">Data</param>
	''' <param name="BaseDate">(Optional) Base date of a time series, default is 1/1/0001</param>
	''' <remarks></remarks>
	Public Shared Sub SaveBlob(ByVal ObjectType As enumObjectType, ByRef FileName As String, ByVal Data() As Byte, Optional ByVal BaseDate As Date = #12:00:00 PM#)
		Select Case ObjectType
			Case enumObjectType.File
				My.Computer.FileSystem.WriteAllBytes(FileName, Data, False)
			Case Else
				' A Nothing date is 1/1/0001 at midnight. In that case nothing is written and
				' FileName keeps its extension. The noon default does not equal it.
				If BaseDate = Nothing Then Exit Sub
				' FileName is ByRef, so the caller gets back the .txt path that was actually
				' written.
				FileName = System.IO.Path.ChangeExtension(FileName, "txt")


				Dim sw As New System.IO.StreamWriter(FileName)
				Dim Seconds As Integer
				sw.WriteLine("Date_Time" & vbTab & "Result")
				Dim i As Integer
				Dim nRecords As Integer

				Select Case ObjectType
					Case enumObjectType.TimeSeries
						'Each entry consists of four bytes of second values and four bytes of floating point single numbers
						nRecords = CInt(Data.Length / 8)
						For i = 0 To nRecords - 1
							Seconds = BitConverter.ToInt32(Data, i * 8)
							Dim Value As Single = BitConverter.ToSingle(Data, i * 8 + 4)
							sw.WriteLine(BaseDate.AddSeconds(Seconds).ToString("yyyy-MM-dd HH:mm:ss") & vbTab & Value)
						Next
					Case enumObjectType.ValueSeries
						'Each entry consists of four bytes of duration and four bytes of floating pointing single numbers
						'Duration = 0 indicates the current timestamp and value is the same as last timestamp and value
						nRecords = CInt(Data.Length / 4 - 1)
						Dim Duration As Integer = BitConverter.ToInt32(Data, 0)
						For i = 0 To nRecords - 1
							Dim Value As Single = BitConverter.ToSingle(Data, i * 4 + 4)
							sw.WriteLine(BaseDate.AddSeconds(Duration * i).ToString("yyyy-MM-dd HH:mm:ss") & vbTab & Value)
						Next
				End Select
				sw.Close()
				sw.Dispose()
		End Select
	End Sub

	''' <summary>
	''' Save data into a file or .ext file
	''' </summary>
	''' <param name="ObjectName">Object type: TMSER or VLSER or File</param>
	''' <param name="FileName">File name, if the object is a time series or value-time series, an extension .txt will be substituted</param>
	''' <param name="Data">Data</param>
	''' <param name="BaseDate">(Optional) Base date of a time series, default is 1/1/0001</param>
	Public Shared Sub SaveBlob(ByVal ObjectName As String, ByRef FileName As String, ByVal Data() As Byte, Optional ByVal BaseDate As Date = #12:00:00 PM#)
		SaveBlob(ObjectType(ObjectName), FileName, Data, BaseDate)
	End Sub

	''' <summary>
	''' Load data from a file or .ext file
	''' </summary>
	''' <param name="ObjectType">Object type returned by the function: TMSER or VLSER or the extension of the blob file</param>
	''' <param name="FileName">File name, if the object is a time series or value-time series, the original extension will be substituted by .txt</param>
	''' <param name="BaseDate">(Optional) Base date if converting text file to binary time series file, default is 1/1/0001</param>
	''' <param name="NumRec">(Optional) Return number of records</param>
	Public Shared Function LoadBlob(ByRef ObjectType As enumObjectType, ByVal FileName As String, Optional ByVal BaseDate As Date = #12:00:00 PM#, Optional ByRef NumRec As Integer = 0) As Byte()
		'Binary Object
		Select Case ObjectType
			Case enumObjectType.Null
				Return Nothing
			Case enumObjectType.File
				Return My.Computer.FileSystem.ReadAllBytes(FileName)
			Case Else
				FileName = IO.Path.ChangeExtension(FileName, "txt")
		End Select

		If My.Computer.FileSystem.FileExists(FileName) Then
			Dim Text As String = My.Computer.FileSystem.ReadAllText(FileName)
			' Commas become tabs so comma-separated files load as well. Lines are then split
			' on carriage returns.
			Text = Text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Replace(",", vbTab)
			If Not Text.EndsWith(vbCr) Then Text &= vbCr
			Dim lines() As String = Text.Split(New Char() {vbCr})
			' The header and the empty string after the final line break are not counted. A
			' header, 3 rows and a trailing newline split into 5 pieces, giving NumRec 3.
			NumRec = lines.Length - 2
			Dim Data() As Byte = Nothing
			Select Case ObjectType
				Case enumObjectType.TimeSeries
					ReDim Data(NumRec * 8 - 1)
				Case enumObjectType.ValueSeries
					ReDim Data(4 + NumRec * 4 - 1) 'First 4 bytes is duration
			End Select
			Dim firstDuration As Integer = 0
			Dim previousTimestamp As Date = Nothing
			For i = 1 To lines.Length - 2 'First line is the header and last line is an empty string
				Dim value() As String = lines(i).Split(New Char() {vbTab})
				' Any row that is not exactly a date and a number aborts the whole load.
				If value.Length <> 2 OrElse IsDate(value(0)) = False OrElse IsNumeric(value(1)) = False Then
					Throw New Exception("Invalid time series data: " & lines(i))
				End If
				Select Case ObjectType
					Case enumObjectType.TimeSeries
						' Offsets are whole seconds from BaseDate. An offset outside the
						' Integer range, about 68 years, throws an OverflowException.
						Dim secs As Integer = CInt(CDate(value(0)).Subtract(BaseDate).TotalSeconds)
						Dim sngValue As Single = CSng(Val(value(1)))
						Array.Copy(BitConverter.GetBytes(secs), 0, Data, (i - 1) * 8, 4)
						Array.Copy(BitConverter.GetBytes(sngValue), 0, Data, (i - 1) * 8 + 4, 4)
					Case enumObjectType.ValueSeries
						Dim secs As Integer = CInt(CDate(value(0)).Subtract(BaseDate).TotalSeconds)
						Dim sngValue As Single = CSng(Val(value(1)))
						If i = 1 Then
							'First line must be the BaseDate value
						ElseIf i = 2 Then
							'First tN
							firstDuration = CInt(CDate(value(0)).Subtract(previousTimestamp).TotalSeconds)
							' The header slot gets the second row's offset from BaseDate. This
							' equals the interval only when the first row is at BaseDate.
							Array.Copy(BitConverter.GetBytes(secs), 0, Data, 0, 4)
						Else
							'The second value must be first tN
							If CDate(value(0)).Subtract(previousTimestamp).TotalSeconds <> firstDuration Then
								'Regular time interval needed, reRead to create a TimeSeries
								Text = ""
								ReDim lines(0)
								ReDim value(0)
								' ObjectType is ByRef, so the caller learns the data came back
								' as a TimeSeries. The recursive call rereads the file and
								' sets NumRec again.
								ObjectType = clsBlob.enumObjectType.TimeSeries
								Return LoadBlob(ObjectType, FileName, BaseDate, NumRec)
							End If
						End If
						Array.Copy(BitConverter.GetBytes(sngValue), 0, Data, 4 + (i - 1) * 4, 4)
						' This is set after each row so the interval check compares
						' consecutive rows.
						previousTimestamp = CDate(value(0))
				End Select
			Next
			Return Data
		Else
			'Text file does not exist
			Return Nothing
		End If
	End Function
End Class
