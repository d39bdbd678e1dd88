''' <summary>
''' Abstract base that reads records from many file formats through one forward-only cursor.
''' Instantiate picks a subclass from the file extension and calls Initialize. Callers then call
''' Read repeatedly, and each successful Read leaves the current record's values in mItems,
''' reachable by position or by field name through Items. The GetDataTable overloads,
''' GetMinMaxValues and GetMinMaxDates all drive that same cursor, and most of them rewind it, so
''' they should not be mixed into a caller's own Read loop. Field-name lookups are cached in
''' dictionaries built from mFieldNames on first use, and subclasses report loading progress through
''' RaiseProgress.
''' </summary>
Public MustInherit Class clsData
	Implements IDisposable

	Public Event Progress(ByVal Value As Integer, ByVal MaxValue As Integer, ByVal ProgressText As String)

	Protected mFilename As String
	Protected mRecordNum As Integer
	Protected mHasHeaders As Boolean
	Protected mFieldNames As List(Of String)
	Protected mItems As List(Of String)
	Protected mTableNames As List(Of String)
	Protected mStationIDs As List(Of String)
	Protected mPCodes As List(Of String)
	Protected mActiveTable As String
	Protected mActiveStationID As String
	Protected mActiveStationIDSet As Boolean
	Protected mDataType As enumDataType
	Protected mMinDate As Date
	Protected mMaxDate As Date
	''' <summary>
	''' In the base GetMinMaxValues these run parallel to mPCodes; Nothing means the extremes have
	''' not been computed yet.
	''' </summary>
	Protected mMinValue() As Single
	Protected mMaxValue() As Single
	''' <summary>
	''' Built once by the first FieldIndex call, so mFieldNames must be complete before any lookup
	''' by name.
	''' </summary>
	Protected dictFieldIndex As Dictionary(Of String, Integer)
	Protected dictPCodeIndex As Dictionary(Of String, Integer)

	Private WRDBFields() As String = {"Station_ID", "PCode", "Date_Time", "Result", "RCode", "CCode", "Agency", "LEW_Pct", "Depth_M"}
	Private WRDBFieldsUpper() As String = {"STATION_ID", "PCODE", "DATE_TIME", "RESULT", "RCODE", "CCODE", "AGENCY", "LEW_PCT", "DEPTH_M"}
	Private disposed As Boolean = False

	''' <summary>
	''' Chooses the column layout SetupDataTable builds: every field as text, or fixed typed
	''' Station/Date/Result columns.
	''' </summary>
	Protected Enum enumDataTableColumns
		All = 0
		Station_Result = 1
		Station_Date_Result = 2
		Date_Result = 3
	End Enum

	Public Enum enumDataType
		BMD = 0
		DSS = 1
		OleDB = 2
		Paradox = 3
		StoretXML = 4
		StoretStaXML = 5
		Text = 6
		WDM = 7
		LspcOut = 8
		LspcAir = 9
		EFDC = 10
		CuashiSta = 11
		YSI = 12
		''' <summary>
		''' SASIV and Access share the values of DSS and OleDB, so comparisons cannot tell an alias
		''' from its target.
		''' </summary>
		SASIV = DSS
		Access = OleDB
		CEDRWR = 13
		EIMCSV = 14
		DBFPar = 15
		DBFSta = 16
		DAT = 17
		dBase = 18
		DBF = 19
		None = 20
		Project = 21
		SqlDB = 22
	End Enum

	Public MustOverride Function PercentComplete() As Double

	Protected Sub RaiseProgress(ByVal Value As Integer, ByVal MaxValue As Integer, ByVal ProgressText As String)
		RaiseEvent Progress(Value, MaxValue, ProgressText)
	End Sub

	''' <summary>
	''' The extension is compared upper-cased. An unrecognised extension returns Nothing, and so
	''' does the EFDC branch when the year prompt is cancelled or answered with non-numeric text.
	''' </summary>
	Public Shared Function Instantiate(ByVal FileName As String) As clsData
		Dim aData As clsData = Nothing
		Dim aLine As String
		Dim aReader As IO.StreamReader
		Select Case IO.Path.GetExtension(FileName).ToUpper
			Case ".BMD"
				aData = New clsDataBMD
				aData.Initialize(FileName)
			Case ".DSS"
				aData = New clsDataDSS
				aData.Initialize(FileName)
			Case ".DB"
				aData = New clsDataParadox
				aData.Initialize(FileName)
			Case ".MDB", ".DBF", ".XLS", ".XLSX", ".XLSM"
				aData = New clsDataOleDB
				aData.Initialize(FileName)
			Case ".CSV", ".TXT"
				aData = New clsDataText
				aData.Initialize(FileName)
			Case ".WDM"
				aData = New clsDataWDM
				aData.Initialize(FileName)
			Case ".AIR"
				aData = New clsDataLspcAir
				aData.Initialize(FileName)
			Case ".DAT"
				aData = New clsDataYSI
				aData.Initialize(FileName)
			Case ".OUT"
				' Only the first line is read, to tell the two .OUT layouts apart; an empty file
				' gives Nothing and so falls to the EFDC branch.
				aReader = New IO.StreamReader(FileName)
				aLine = aReader.ReadLine
				aReader.Close()
				If aLine IsNot Nothing AndAlso aLine.StartsWith("TT") Then
					aData = New clsDataLspcOut
					aData.Initialize(FileName)
				Else
					' Turns off the wait cursor so the input box is usable while the program is
					' busy.
					Application.UseWaitCursor = False
					aLine = InputBox("Enter year associated with the beginning of the simulation from which julian days are derived:", "EFDC Base Year", CStr(Now.Year))
					If Not IsNumeric(aLine) Then Return Nothing
					aData = New clsDataEFDC
					aData.Initialize(FileName)
					' The year is assigned only after Initialize has run, so Initialize itself
					' runs without it.
					CType(aData, clsDataEFDC).CalendarYear = CInt(aLine)
				End If
		End Select
		Return aData
	End Function

	''' <summary>
	''' mRecordNum of -1 means positioned before the first record. The date bounds are set to
	''' sentinels that MinDate and MaxDate treat as not yet computed.
	''' </summary>
	Public Overridable Sub Initialize(ByVal _Filename As String)
		mFilename = _Filename
		mRecordNum = -1
		mFieldNames = New List(Of String)
		mItems = New List(Of String)
		mTableNames = New List(Of String)
		mStationIDs = New List(Of String)
		mPCodes = New List(Of String)
		mMinDate = Date.MinValue
		mMaxDate = Date.MaxValue
	End Sub

	''' <summary>
	''' The base only advances the counter; subclasses call it first and then fill mItems or return
	''' False at the end.
	''' </summary>
	Public Overridable Function Read() As Boolean
		mRecordNum += 1
		Return True
	End Function

	''' <summary>
	''' mRecordNum starts at -1, so after one Read this returns 1.
	''' </summary>
	Public ReadOnly Property NumRead() As Integer
		Get
			Return mRecordNum + 1
		End Get
	End Property

	Public ReadOnly Property NumItems() As Integer
		Get
			Return mItems.Count
		End Get
	End Property

	Public Overridable Sub Rewind()
		mRecordNum = -1
	End Sub

	''' <summary>
	''' The header flag is stored before rewinding, so the subclass Rewind sees the new value.
	''' </summary>
	Public Overridable Sub Rewind(ByVal _HasHeaders As Boolean)
		mHasHeaders = _HasHeaders
		Rewind()
	End Sub

	Public ReadOnly Property FileName() As String
		Get
			Return mFilename
		End Get
	End Property

	Public Overridable Function TableNames() As List(Of String)
		Return mTableNames
	End Function

	Public Overridable Function StationIDs() As List(Of String)
		Return mStationIDs
	End Function

	Public Overridable Function PCodes() As List(Of String)
		Return mPCodes
	End Function

	Public ReadOnly Property FieldNames() As List(Of String)
		Get
			Return mFieldNames
		End Get
	End Property

	''' <summary>
	''' Takes the first ten characters, e.g. "Temperature (C)" gives "Temperatur", so FieldIndex can
	''' also match a field by this shorter code.
	''' </summary>
	Public Overridable Function PCodeFromField(ByVal FieldName As String) As String
		Return Left(FieldName, 10).Trim
	End Function

	Public Function ContainsFieldName(ByVal FieldName As String) As Boolean
		Return FieldIndex(FieldName) <> -1
	End Function

	''' <summary>
	''' Tries an exact, case-insensitive field name first, then the PCode derived from each field.
	''' With fields "Station_ID" and "Temperature (C)", "temperatur" finds index 1 through the
	''' second map. Two field names differing only in case make the first Add throw. When two fields
	''' share a PCode, the first one keeps it.
	''' </summary>
	Public Overridable Function FieldIndex(ByVal FieldName As String) As Integer
		If dictFieldIndex Is Nothing Then
			dictFieldIndex = New Dictionary(Of String, Integer)
			For i As Integer = 0 To mFieldNames.Count - 1
				dictFieldIndex.Add(mFieldNames(i).ToUpper, i)
			Next
			dictPCodeIndex = New Dictionary(Of String, Integer)
			Dim aPCode As String
			For i As Integer = 0 To mFieldNames.Count - 1
				aPCode = PCodeFromField(mFieldNames(i)).ToUpper
				If Not dictPCodeIndex.ContainsKey(aPCode) Then dictPCodeIndex.Add(aPCode, i)
			Next
		End If
		Dim aIndex As Integer = -1
		If dictFieldIndex.TryGetValue(FieldName.ToUpper, aIndex) Then
			Return aIndex
		ElseIf dictPCodeIndex.TryGetValue(FieldName.ToUpper, aIndex) Then
			Return aIndex
		Else
			Return -1
		End If
	End Function

	''' <summary>
	''' An out-of-range index yields an empty string instead of throwing; the by-name overload below
	''' throws ArgumentException for an unknown name.
	''' </summary>
	Default Public ReadOnly Property Items(ByVal Index As Integer) As String
		Get
			If Index < 0 Or Index > mItems.Count - 1 Then
				Return ""
			Else
				Return mItems(Index)
			End If
		End Get
	End Property

	Default Public ReadOnly Property Items(ByVal FieldName As String) As String
		Get
			Dim aIndex As Integer = FieldIndex(FieldName)
			If aIndex = -1 Then Throw New ArgumentException("Field name " & FieldName & " not found in dataset.")
			Return mItems(aIndex)
		End Get
	End Property

	''' <summary>
	''' Changing the table resets the record counter so numbering restarts from the first record of
	''' the new table.
	''' </summary>
	Public Overridable Property ActiveTable() As String
		Get
			Return mActiveTable
		End Get
		Set(ByVal value As String)
			mRecordNum = -1
			mActiveTable = value
		End Set
	End Property

	''' <summary>
	''' Setting a station rewinds the cursor and sets mActiveStationIDSet, which subclasses use to
	''' stop after that station; Rewind does not clear the flag.
	''' </summary>
	Public Overridable Property ActiveStationID() As String
		Get
			Return mActiveStationID
		End Get
		Set(ByVal value As String)
			Rewind()
			mActiveStationIDSet = True
			mActiveStationID = value
		End Set
	End Property

	''' <summary>
	''' With All, every field becomes a String column in field order; the other layouts give
	''' Date_Time and Result real types, so text values are converted when rows are added.
	''' </summary>
	Protected Function SetupDataTable(ByVal DataTableColumns As enumDataTableColumns) As DataTable
		Dim aDataTable As New DataTable
		With aDataTable.Columns
			Select Case DataTableColumns
				Case enumDataTableColumns.All
					For Each aFieldName As String In FieldNames
						.Add(aFieldName, GetType(String))
					Next
				Case enumDataTableColumns.Station_Result
					.Add("Station_ID", GetType(String))
					.Add("Result", GetType(Single))
				Case enumDataTableColumns.Station_Date_Result
					.Add("Station_ID", GetType(String))
					.Add("Date_Time", GetType(Date))
					.Add("Result", GetType(Single))
				Case enumDataTableColumns.Date_Result
					.Add("Date_Time", GetType(Date))
					.Add("Result", GetType(Single))
			End Select
		End With
		Return aDataTable
	End Function

	''' <summary>
	''' Reads onward from the current position without rewinding, copying values by position; a
	''' record with more items than FieldNames would overflow the row.
	''' </summary>
	Public Function GetDataTable() As DataTable
		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.All)
		While Read()
			Dim aRow As DataRow = aDataTable.NewRow
			For i As Integer = 0 To NumItems - 1
				aRow(i) = Items(i)
			Next
			aDataTable.Rows.Add(aRow)
		End While
		Return aDataTable
	End Function

	''' <summary>
	''' Throws when PCode is not a known column. Setting ActiveStationID rewinds, so the table
	''' starts at that station's first record.
	''' </summary>
	Public Overridable Function GetDataTable(ByVal StationID As String, ByVal PCode As String) As DataTable
		Dim aPCodeIndex As Integer = -1
		If mPCodes.Contains(PCode) Then
			aPCodeIndex = mPCodes.IndexOf(PCode)
		Else
			Throw New ApplicationException("File does not contain the column: " & PCode)
		End If
		ActiveStationID = StationID
		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.Date_Result)
		While Read()
			aDataTable.Rows.Add(New Object() {Items("Date_Time"), Items(PCode)})
		End While
		Return aDataTable
	End Function

	Public Function GetDataTable(ByVal StationID As String) As DataTable
		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.All)
		ActiveStationID = StationID
		While Read()
			Dim aRow As DataRow = aDataTable.NewRow
			For i As Integer = 0 To NumItems - 1
				aRow(i) = Items(i)
			Next
			aDataTable.Rows.Add(aRow)
		End While
		Return aDataTable
	End Function

	''' <summary>
	''' Each station is rewound through ActiveStationID, and the date range is inclusive at both
	''' ends; Date_Time text is parsed with CDate.
	''' </summary>
	Public Overridable Function GetDataTable(ByVal StationIDs() As String, ByVal PCode As String, ByVal MinDate As Date, ByVal MaxDate As Date) As DataTable
		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.Station_Result)
		Dim aDate As Date
		For Each aStationID As String In StationIDs
			ActiveStationID = aStationID
			While Read()
				aDate = CDate(Items("Date_Time"))
				If aDate >= MinDate And aDate <= MaxDate Then
					aDataTable.Rows.Add(New Object() {aStationID, Items(PCode)})
				End If
			End While
		Next
		Return aDataTable
	End Function

	''' <summary>
	''' The first call scans all records once through GetMinMaxDates, which also sets mMaxDate, so a
	''' later MaxDate needs no second scan. Without a Date_Time field, MinDate returns Date.MaxValue
	''' and MaxDate returns Date.MinValue.
	''' </summary>
	Public Overridable ReadOnly Property MinDate() As Date
		Get
			If mMinDate = Date.MinValue Then GetMinMaxDates()
			Return mMinDate
		End Get
	End Property

	Public Overridable ReadOnly Property MaxDate() As Date
		Get
			If mMaxDate = Date.MaxValue Then GetMinMaxDates()
			Return mMaxDate
		End Get
	End Property

	''' <summary>
	''' A PCode not in mPCodes gives index -1 and an out-of-range exception.
	''' </summary>
	Public Overridable ReadOnly Property MinValue(ByVal PCode As String) As Single
		Get
			If mMinValue Is Nothing Then GetMinMaxValues()
			Return mMinValue(mPCodes.IndexOf(PCode))
		End Get
	End Property

	Public Overridable ReadOnly Property MaxValue(ByVal PCode As String) As Single
		Get
			If mMaxValue Is Nothing Then GetMinMaxValues()
			Return mMaxValue(mPCodes.IndexOf(PCode))
		End Get
	End Property

	''' <summary>
	''' Starts every PCode at +infinity and -infinity, so a dataset with no records leaves those
	''' values. Non-numeric text in any PCode field makes CDbl throw. The cursor is rewound before
	''' and after the scan.
	''' </summary>
	Protected Overridable Sub GetMinMaxValues()
		ReDim mMinValue(mPCodes.Count - 1)
		ReDim mMaxValue(mPCodes.Count - 1)
		For i As Integer = 0 To mPCodes.Count - 1
			mMinValue(i) = Single.PositiveInfinity
			mMaxValue(i) = Single.NegativeInfinity
		Next
		Rewind()
		Dim aValue As Double
		While Read()
			For i As Integer = 0 To mPCodes.Count - 1
				aValue = CDbl(Items(mPCodes(i)))
				mMinValue(i) = CSng(Math.Min(mMinValue(i), aValue))
				mMaxValue(i) = CSng(Math.Max(mMaxValue(i), aValue))
			Next
		End While
		Rewind()
	End Sub

	''' <summary>
	''' The cursor is moved only when a Date_Time field exists; both passes end rewound.
	''' </summary>
	Protected Overridable Sub GetMinMaxDates()
		mMinDate = Date.MaxValue
		mMaxDate = Date.MinValue
		Dim aIndex As Integer = FieldIndex("Date_Time")
		Dim aDate As Date
		If aIndex <> -1 Then
			Rewind()
			While Read()
				aDate = CDate(mItems(aIndex))
				If aDate < mMinDate Then mMinDate = aDate
				If aDate > mMaxDate Then mMaxDate = aDate
			End While
			Rewind()
		End If
	End Sub

	Public ReadOnly Property DataType() As enumDataType
		Get
			Return mDataType
		End Get
	End Property

	''' <summary>
	''' Strips SQL and sheet decorations, e.g. "[Sheet1$]" becomes "Sheet1".
	''' </summary>
	Protected Function RemoveBrackets(ByVal s As String) As String
		Return s.Replace("[", "").Replace("]", "").Replace("'", "").Replace("$", "")
	End Function

	Public Overridable Sub Close()
		mFieldNames.Clear()
		mItems.Clear()
		mTableNames.Clear()
		mStationIDs.Clear()
		mPCodes.Clear()
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub

	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not disposed Then
			If disposing Then
			End If
		End If
		disposed = True
	End Sub

	''' <summary>
	''' Rounds to the nearest minute and drops fractions: 10:14:45 gives 10:15:00, while 10:14:29
	''' gives 10:14:00.
	''' </summary>
	Public Shared Function RoundDateTime(ByVal Original As Date) As Date
		If Not Original.Second < 30 Then Original = Original.AddMinutes(1)
		Dim aDate As New Date(Original.Year, Original.Month, Original.Day, Original.Hour, Original.Minute, 0)
		Return aDate
	End Function

	''' <summary>
	''' Case-insensitive check against the standard WRDB column names.
	''' </summary>
	Public Function IsWRDBField(ByVal FieldName As String) As Boolean
		Return Array.IndexOf(WRDBFieldsUpper, FieldName.ToUpper) <> -1
	End Function
End Class
