' Adapts a clsBMD model output file to the clsData cursor. Initialize takes segment names as
' station IDs and builds the fields Station_ID, Date_Time and one field per model variable, named
' with its units; those variable names also serve as PCodes. Read walks every time step of one
' segment before moving to the next, unless ActiveStationID was set, in which case it stops after
' that segment. The GetDataTable overloads bypass the cursor and pull concentrations straight from
' clsBMD by segment, variable and time index, most of them raising Progress as they go.
Option Strict Off
Option Explicit On

Imports atcData
Imports atcUtility
Public Class clsDataBMD
	Inherits clsData

	Private _BMD As clsBMD
	''' <summary>
	''' Cursor position: _TimeNum is the next time step to emit within segment _SegmentNum.
	''' </summary>
	Private _TimeNum As Integer
	Private _SegmentNum As Integer

	Public Property InRam() As Boolean
		Get
			Return _BMD.InRam
		End Get
		Set(ByVal Value As Boolean)
			_BMD.InRam = Value
		End Set
	End Property

	Public Overrides Sub Initialize(ByVal _Filename As String)
		MyBase.Initialize(_Filename)

		mDataType = enumDataType.BMD

		_BMD = New clsBMD(_Filename, False, 1970, False, 0, 0, 0)
		With _BMD
			Dim aStationID As String
			' Duplicate segment names are skipped, so a StationIDs position matches the segment
			' index only when the names are unique.
			For Each aSegmentName As String In .SegmentNames
				aStationID = aSegmentName
				If Not mStationIDs.Contains(aStationID) Then mStationIDs.Add(aStationID)
			Next

			mFieldNames.Clear()
			mFieldNames.Add("Station_ID")
			mFieldNames.Add("Date_Time")

			' Filled below from the file's stored per-variable extremes, at each variable's
			' position in mFieldNames.
			ReDim mMinValue(.NumVars + 1)
			ReDim mMaxValue(.NumVars + 1)

			Dim aVarName As String
			For v As Integer = 0 To .NumVars - 1
				' A variable "DO" with units "mg/L" becomes "DO (mg/L)", and blank units give just
				' "DO"; embedded null characters are removed. VarIndex rebuilds the same text to
				' find the variable again.
				aVarName = .VarName(v).Replace(vbNullChar, "").Trim & _
					IIf(.VarUnits(v).Replace(vbNullChar, "").Trim = "", "", " (" & .VarUnits(v).Replace(vbNullChar, "").Trim & ")")
				If Not mFieldNames.Contains(aVarName) Then
					mFieldNames.Add(aVarName)
					mPCodes.Add(aVarName)
					mMinValue(mFieldNames.Count - 1) = .VarMin(v)
					mMaxValue(mFieldNames.Count - 1) = .VarMax(v)
				End If
			Next

			' The first and last stored times are taken as the date range, without scanning the
			' records.
			mMinDate = _BMD.Time(0)
			mMaxDate = _BMD.Time(_BMD.NumTimes - 1)

			_SegmentNum = 0
		End With
	End Sub

	Public Overrides Property ActiveStationID() As String
		Get
			Return MyBase.ActiveStationID
		End Get
		Set(ByVal Value As String)
			MyBase.ActiveStationID = Value
			' The base setter calls the overridden Rewind, which resets _SegmentNum to 0, so the
			' segment must be assigned after it. An unknown station gives -1.
			_SegmentNum = StationIDs.IndexOf(Value)
		End Set
	End Property

	''' <summary>
	''' With 2 segments and 3 times and no station selected, this yields 6 records and then False.
	''' Any exception is reported through ErrorMsg, and the method returns False.
	''' </summary>
	Public Overrides Function Read() As Boolean
		Try
			If Not MyBase.Read Then Return False

			With _BMD
				If _TimeNum > .NumTimes - 1 Then
					If mActiveStationIDSet Then 'just read one station
						Return False
					Else
						_SegmentNum += 1
						_TimeNum = 0
						If _SegmentNum > .NumSegments - 1 Then Return False
					End If
				End If

				mItems.Clear()
				mItems.Add(.SegmentNames(_SegmentNum))
				mItems.Add(.Time(_TimeNum).ToString(MyDateTimeFormat))

				Dim aArray() As Single = .Conc(_SegmentNum, _TimeNum)
				For v As Integer = 0 To .NumVars - 1
					mItems.Add(CStr(aArray(v)))
				Next v

				_TimeNum += 1
				Return True
			End With
		Catch e As Exception
			ErrorMsg("", e)
		End Try

		Return False
	End Function

	''' <summary>
	''' Also runs inside the base ActiveStationID setter, which is why the override above reassigns
	''' the segment afterwards.
	''' </summary>
	Public Overrides Sub Rewind()
		MyBase.Rewind()
		_TimeNum = 0
		_SegmentNum = 0
	End Sub

	''' <summary>
	''' With 100 times and 3 segments, mRecordNum 150 gives 150*100/300 = 50.
	''' </summary>
	Public Overrides Function PercentComplete() As Double
		Return mRecordNum * 100 / (_BMD.NumTimes * _BMD.NumSegments)
	End Function

	Protected Overrides Sub GetMinMaxDates()
		mMinDate = _BMD.Times(0)
		mMaxDate = _BMD.Times(_BMD.NumTimes - 1)
	End Sub

	''' <summary>
	''' Declared Overloads, not Overrides, so a call through a clsData reference runs the base
	''' cursor version instead. Progress is raised once per segment.
	''' </summary>
	Public Overloads Function GetDataTable() As DataTable
		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.All)

		With _BMD
			For s As Integer = 0 To .NumSegments - 1
				For t As Integer = 0 To .NumTimes - 1
					Dim aRow As DataRow = aDataTable.NewRow
					aRow(0) = .SegmentName(s)
					aRow(1) = .Time(t).ToString(MyDateTimeFormat)
					For v2 As Integer = 0 To .NumVars - 1
						aRow(v2 + 2) = .Conc(v2, s, t)
					Next v2
					aDataTable.Rows.Add(aRow)
				Next t
				RaiseProgress(s, .NumSegments - 1, "Loading data...")
			Next s
		End With

		Return aDataTable
	End Function

	''' <summary>
	''' The station and PCode are both validated before any data is read; VarIndex turns the PCode
	''' into the variable's position in the file.
	''' </summary>
	Public Overrides Function GetDataTable(ByVal StationID As String, ByVal PCode As String) As DataTable
		Dim aStationIndex As Integer = -1
		Dim aPCodeIndex As Integer = -1
		If mStationIDs.Contains(StationID) Then
			aStationIndex = mStationIDs.IndexOf(StationID)
		Else
			Throw New ApplicationException("BMD file does not contain the station: " & StationID)
		End If
		If mPCodes.Contains(PCode) Then
			aPCodeIndex = VarIndex(PCode)
		Else
			Throw New ApplicationException("BMD file does not contain the column: " & PCode)
		End If

		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.Date_Result)

		With _BMD
			Dim aResult As Single
			For t As Integer = 0 To .NumTimes - 1
				aResult = .Conc(aPCodeIndex, aStationIndex, t)
				System.Diagnostics.Debug.Assert(Not Single.IsNaN(aResult))
				aDataTable.Rows.Add(New Object() {.Time(t), aResult})
				RaiseProgress(t, .NumTimes - 1, "Loading data...")
			Next t
		End With

		Return aDataTable
	End Function

	''' <summary>
	''' Each time step returns a segment-by-variable array, so rows come grouped by time, one per
	''' requested station in the given order; e.g. 2 stations over 4 times give 8 rows.
	''' </summary>
	Public Overloads Function GetDataTable(ByVal StationIDs() As String, ByVal PCode As String) As DataTable
		Dim aIndex(StationIDs.Length - 1) As Integer
		For s As Integer = 0 To StationIDs.Length - 1
			Dim aStationIndex As Integer = -1
			If mStationIDs.Contains(StationIDs(s)) Then
				aIndex(s) = mStationIDs.IndexOf(StationIDs(s))
			Else
				Throw New ApplicationException("BMD file does not contain the station: " & StationIDs(s))
			End If
		Next
		Dim aPCodeIndex As Integer = -1
		If mPCodes.Contains(PCode) Then
			aPCodeIndex = VarIndex(PCode)
		Else
			Throw New ApplicationException("BMD file does not contain the column: " & PCode)
		End If

		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.Station_Date_Result)
		With _BMD
			Dim aResults(,) As Single
			Dim aTime As Date
			Dim aResult As Single
			For t As Integer = 0 To .NumTimes - 1
				aResults = .Conc(t, False)
				aTime = .Time(t)
				For s As Integer = 0 To aIndex.Length - 1
					aResult = aResults(aIndex(s), aPCodeIndex)
					aDataTable.Rows.Add(New Object() {StationIDs(s), aTime, aResult})
				Next
				RaiseProgress(t, .NumTimes - 1, "Loading data...")
				aResults = Nothing
			Next t
		End With

		aIndex = Nothing
		Return aDataTable
	End Function

	''' <summary>
	''' TimeIndex converts the dates to time-step indexes. True is passed to Conc only for the first
	''' step of the range, and this overload raises no Progress.
	''' </summary>
	Public Overloads Function GetDataTable(ByVal StationIDs() As String, ByVal PCode As String, ByVal MinDate As Date, ByVal MaxDate As Date) As DataTable
		Dim aIndex(StationIDs.Length - 1) As Integer
		For s As Integer = 0 To StationIDs.Length - 1
			Dim aStationIndex As Integer = -1
			If mStationIDs.Contains(StationIDs(s)) Then
				aIndex(s) = mStationIDs.IndexOf(StationIDs(s))
			Else
				Throw New ApplicationException("BMD file does not contain the station: " & StationIDs(s))
			End If
		Next
		Dim aPCodeIndex As Integer = -1
		If mPCodes.Contains(PCode) Then
			aPCodeIndex = VarIndex(PCode)
		Else
			Throw New ApplicationException("BMD file does not contain the column: " & PCode)
		End If

		Dim aDataTable As DataTable = SetupDataTable(enumDataTableColumns.Station_Date_Result)
		With _BMD
			Dim aResults(,) As Single
			Dim aMinIndex As Integer = .TimeIndex(MinDate)
			Dim aMaxIndex As Integer = .TimeIndex(MaxDate)
			For t As Integer = aMinIndex To aMaxIndex
				aResults = .Conc(t, t = aMinIndex)
				Dim aTime As Date = .Time(t)
				Dim aResult As Single
				For s As Integer = 0 To aIndex.Length - 1
					aResult = aResults(aIndex(s), aPCodeIndex)
					aDataTable.Rows.Add(New Object() {StationIDs(s), aTime, aResult})
				Next
				aResults = Nothing
			Next t
		End With

		aIndex = Nothing
		Return aDataTable
	End Function

	''' <summary>
	''' Rebuilds the display name of each variable and compares it exactly; callers confirm the
	''' PCode exists beforehand.
	''' </summary>
	Private Function VarIndex(ByVal PCode As String) As Integer
		With _BMD
			For v As Integer = 0 To .NumVars - 1
				If (.VarName(v).Replace(vbNullChar, "").Trim & _
					IIf(.VarUnits(v).Replace(vbNullChar, "").Trim = "", "", " (" & .VarUnits(v).Replace(vbNullChar, "").Trim & ")")) = PCode Then Return v
			Next
		End With
		Return -1
	End Function

	''' <summary>
	''' The base lists are cleared before the underlying clsBMD is closed.
	''' </summary>
	Public Overrides Sub Close()
		MyBase.Close()
		_BMD.Close()
	End Sub
End Class
