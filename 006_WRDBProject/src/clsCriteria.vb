' Evaluates measured values against water-quality criteria by loading everything once into memory
' when the object is built. The constructor reads result-code flags and per-PCode detection limits
' into two dictionaries, then calls CompiledCriteria to merge default PCode limits with
' station-matched Criteria rows into one keyed DataTable. TryGetCriteria then uses only these
' in-memory structures: it adjusts the Result for detection limits and returns the
' highest-priority limits for a station, PCode and month. Dispose releases the compiled table.
Imports WRDB.DBProviders
Imports System.Data.Common

Public Class clsCriteria : Implements IDisposable
	''' <summary>
	''' Result-code flags keyed by RCode, read once from the RCodes table.
	''' </summary>
	Private dictRCodes As Dictionary(Of String, structRCode)
	''' <summary>
	''' Detection limit per PCode. Membership also decides whether TryGetCriteria knows a PCode at
	''' all.
	''' </summary>
	Private dictPCodes As Dictionary(Of String, Double)
	Private dtCriteria As DataTable = Nothing
	''' <summary>
	''' TableName is the data table whose stations and PCodes decide which criteria rows get
	''' compiled. Missing RCodes or PCodes tables leave the matching dictionary empty.
	''' </summary>
	Public Sub New(ByVal Project As clsProject, ByVal TableName As String)
		Dim dbr As System.Data.Common.DbDataReader = Nothing
		Dim rcd As structRCode
		Dim detectLimit As Double
		Dim PCode As String

		dictRCodes = New Dictionary(Of String, structRCode)
		If Project.DB.TableExists("RCodes") Then
			dbr = Project.DB.ExecuteReader("SELECT RCodes.RCode, RCodes.Calc_Stats, RCodes.NonDetect_PCode, RCodes.NonDetect_Result, RCodes.Detect_Mult FROM RCodes", CommandBehavior.Default)
			Do While Not (dbr Is Nothing) AndAlso dbr.Read
				rcd.RCode = TestNull(dbr.GetValue(0), "")
				rcd.Calc_Stats = TestNull(dbr.GetValue(1), False)
				rcd.NonDetect_PCode = TestNull(dbr.GetValue(2), False)
				rcd.NonDetect_Result = TestNull(dbr.GetValue(3), False)
				rcd.Detect_Mult = TestNull(dbr.GetValue(4), 0.5)
				' Dictionary.Add throws on a duplicate RCode, so RCodes must be unique.
				dictRCodes.Add(rcd.RCode, rcd)
			Loop
			dbr.Close()
		End If

		dictPCodes = New Dictionary(Of String, Double)
		If Project.DB.TableExists("PCodes") Then
			dbr = Project.DB.ExecuteReader("SELECT PCodes.PCode, PCodes.Det_Limit FROM PCodes", CommandBehavior.Default)
			Do While Not (dbr Is Nothing) AndAlso dbr.Read
				PCode = TestNull(dbr.GetValue(0), "")
				detectLimit = TestNull(dbr.GetValue(1), Double.MinValue)
				' Rows with a null PCode are skipped. A duplicate PCode makes Add throw. A null
				' Det_Limit is stored as 0, which later turns off the NonDetect_PCode
				' substitution.
				If Not IsDBNull(dbr.GetValue(0)) Then dictPCodes.Add(dbr.GetString(0), TestNull(dbr.GetValue(1), 0.0))
			Loop
			dbr.Close()
		End If

		dtCriteria = CompiledCriteria(Project, TableName)
	End Sub
	''' <summary>
	''' Builds the table in three layers: blank-station defaults from PCodes, per-station defaults
	''' for PCodes present in TableName, then Criteria rows. All three share the key layout Station,
	''' tab, PCode, tab, month list.
	''' </summary>
	Private Function CompiledCriteria(ByVal Project As clsProject, ByVal TableName As String) As DataTable
		Dim dbr As DbDataReader
		Dim key As String
		Dim Station_ID As String
		Dim Agency As String
		Dim PCode As String
		Dim Month_List As String
		Dim CritGroup As String
		Dim field As String
		Dim fields() As String
		Dim dblPriority As Double
		Dim dtCompiled As New DataTable
		Dim drCriteria As DataRow
		Dim CritStation_ID As String

		With dtCompiled
			.Columns.Add("Key", GetType(String))
			.Columns.Add("CritGroup", GetType(String))
			.Columns.Add("Station_ID", GetType(String))
			.Columns.Add("PCode", GetType(String))
			.Columns.Add("Monthlist", GetType(String))
			.Columns.Add("Priority", GetType(Double))
			.Columns.Add("MinCrit", GetType(Double))
			.Columns.Add("MaxCrit", GetType(Double))
			' Making Key the primary key lets Rows.Find detect a row that already exists for a
			' station, PCode and month list.
			.PrimaryKey = New DataColumn() {.Columns.Item("Key")}
		End With

		If Not Project.DB.TableExists("PCodes") Then Return dtCompiled

		dbr = Project.DB.ExecuteReader("SELECT PCodes.PCode, PCodes.Min_Criteria, PCodes.Max_Criteria FROM PCodes", CommandBehavior.Default)
		Do While Not (dbr Is Nothing) AndAlso dbr.Read
			CritGroup = ""
			PCode = TestNull(dbr.GetValue(0), "")
			Station_ID = ""
			key = CritGroup & vbTab & PCode & vbTab & Station_ID
			If dtCompiled.Rows.Find(key) Is Nothing Then
				' Default rows get CritGroup "PCode", a blank station and month list, and priority
				' -1. A null Min or Max becomes the open bound Double.MinValue or Double.MaxValue.
				dtCompiled.Rows.Add(key, "PCode", CritGroup, PCode, Station_ID, -1, TestNull(dbr.GetValue(1), Double.MinValue), TestNull(dbr.GetValue(2), Double.MaxValue))
			End If
		Loop
		dbr.Close()

		' With Access, only the blank-station defaults are compiled.
		If Project.DB.DatabaseType = clsDB.enumDBType.Access Then Return dtCompiled

		' Per-station rows use the same key as a Criteria row with a blank month list. For
		' example, "S1", tab, "DO", tab, "" can later be replaced by a Criteria row of higher
		' priority.
		dbr = Project.DB.ExecuteReader("SELECT DISTINCT Dta.Station_ID, Dta.PCode, PCodes.Min_Criteria, PCodes.Max_Criteria FROM {0} Dta,PCodes WHERE Dta.PCode=PCodes.PCode", TableName)
		Do While Not (dbr Is Nothing) AndAlso dbr.Read
			Station_ID = TestNull(dbr.GetValue(0), "")
			PCode = TestNull(dbr.GetValue(1), "")
			CritGroup = ""
			key = Station_ID & vbTab & PCode & vbTab & CritGroup
			If dtCompiled.Rows.Find(key) Is Nothing Then
				dtCompiled.Rows.Add(key, "PCode", Station_ID, PCode, CritGroup, -1, TestNull(dbr.GetValue(2), Double.MinValue), TestNull(dbr.GetValue(3), Double.MaxValue))
			End If
		Loop
		dbr.Close()

		' Without a nonempty Criteria table, only the defaults are returned.
		If Not (Project.DB.TableExists("Criteria") AndAlso Project.DB.GetRecordCount("Criteria", 10) <> 0) Then Return dtCompiled

		' Each attribute is tried in turn as the join column. A Criteria row applies to a station
		' when the Stations value in that column equals the Criteria value.
		fields = "Station_ID,Station_Type,HUC,Branch_ID,Reach_ID,Agency,Remarks,Other,WaterBodyType,Basin_Name,County_Name,EcoRegion,PlanRegion".Split(",")

		For Each field In fields
			dbr = Project.DB.ExecuteReader("SELECT DISTINCT Dta.Station_ID, Crit.PCode, Crit.Month_list, Crit.CritGroup, Crit.Priority, Crit.Min_Criteria, Crit.Max_Criteria" & _
				" FROM {0} Dta, Criteria Crit, Stations" & _
				" WHERE Dta.PCode=Crit.PCode AND Stations.{1}=Crit.{1} AND Dta.Station_ID=Stations.Station_ID", TableName, field)
			Do While Not (dbr Is Nothing) AndAlso dbr.Read
				Station_ID = TestNull(dbr.GetValue(0), "")
				PCode = TestNull(dbr.GetValue(1), "")
				Month_List = TestNull(dbr.GetValue(2), "")
				CritGroup = TestNull(dbr.GetValue(3), "")
				' A null Priority counts as 0, which still outranks the -1 of the defaults.
				dblPriority = TestNull(dbr.GetValue(4), 0)
				key = Station_ID & vbTab & PCode & vbTab & Month_List
				drCriteria = dtCompiled.Rows.Find(key)
				If drCriteria Is Nothing Then
					dtCompiled.Rows.Add(key, CritGroup, Station_ID, PCode, Month_List, dblPriority, TestNull(dbr.GetValue(5), Double.MinValue), TestNull(dbr.GetValue(6), Double.MaxValue))
				ElseIf dblPriority > drCriteria.Item("Priority") Then
					dtCompiled.Rows.Remove(drCriteria)
					dtCompiled.Rows.Add(key, CritGroup, Station_ID, PCode, Month_List, dblPriority, TestNull(dbr.GetValue(5), Double.MinValue), TestNull(dbr.GetValue(6), Double.MaxValue))
				End If
			Loop
			dbr.Close()
			' Sleep(0) gives up the rest of the time slice between the per-field queries.
			System.Threading.Thread.Sleep(0)
		Next field

		Return dtCompiled
	End Function
	''' <summary>
	''' Result is ByRef. Double.MinValue means no measured value, and the method may overwrite
	''' Result. A True return means MinCriteria, MaxCriteria and CriteriaGroup came from a matching
	''' row. Otherwise the bounds stay at the Double extremes.
	''' </summary>
	Public Function TryGetCriteria(ByVal StationID As String, ByVal PCode As String, ByVal DateTime As Date, ByVal RCode As String, ByRef Result As Double, ByRef MinCriteria As Double, ByRef MaxCriteria As Double, Optional ByRef CriteriaGroup As String = "", Optional ByRef IsNonDetect As Boolean = False, Optional ByRef IsCalcStats As Boolean = True) As Boolean
		Dim rcd As structRCode
		Dim critRows() As DataRow
		Dim critRow As DataRow
		Dim month() As String
		Dim aryMonth As String
		Dim crits() As DataRow
		Dim crit As DataRow
		Dim detectLimit As Double

		MinCriteria = Double.MinValue
		MaxCriteria = Double.MaxValue

		If Not dictPCodes.TryGetValue(PCode, detectLimit) Then
			CriteriaGroup = "PCode Missing"
			' An unknown PCode with no value is reported as a zero non-detect and kept out of
			' statistics.
			If Result = Double.MinValue Then
				Result = 0
				IsNonDetect = True
				IsCalcStats = False
			End If
			Return False
		End If

		rcd = New structRCode
		' On a failed lookup TryGetValue resets rcd, so Initialize applies the defaults:
		' statistics on and a multiplier of 0.5.
		If Not dictRCodes.TryGetValue(RCode, rcd) Then rcd.Initialize()
		CriteriaGroup = ""
		If rcd.Calc_Stats Then
			IsCalcStats = True
			If Result = Double.MinValue Then
				' A missing value becomes the detection limit times the multiplier. For example, a
				' limit of 10 with a multiplier of 0.5 gives 5.
				Result = detectLimit * rcd.Detect_Mult
			ElseIf rcd.NonDetect_PCode AndAlso detectLimit > 0 Then
				Result = detectLimit * rcd.Detect_Mult
			ElseIf rcd.NonDetect_Result Then
				' The reported value is scaled instead. For example, 8 with a multiplier of 0.5
				' gives 4.
				Result = Result * rcd.Detect_Mult
			ElseIf RCode = ">" And Result = Double.MinValue Then
				Result = Double.MaxValue
			End If
			IsNonDetect = (rcd.NonDetect_PCode Or rcd.NonDetect_Result)
			' Quotes are doubled so IDs containing an apostrophe still form a valid filter.
			' Station rows are tried first, then blank-station rows. If no row's months match, the
			' function ends with its default False.
			critRows = dtCriteria.Select("Station_ID='" & StationID.Replace("'", "''") & "' AND PCode='" & PCode.Replace("'", "''") & "'", "Priority DESC, MonthList DESC")
			If critRows.Length = 0 Then critRows = dtCriteria.Select("Station_ID='' AND PCode='" & PCode.Replace("'", "''") & "'", "Priority DESC, MonthList DESC")
			If critRows Is Nothing Then Return False
			' Rows are checked from highest priority down, month lists before blank ones at equal
			' priority. A blank month list applies all year. A list like "5,6,7"
			' is matched against DateTime.Month, and non-numeric entries are ignored.
			For Each critRow In critRows
				' A blank month list matches every date, so the loop stops at the first such row.
				If TestNull(critRow.Item("MonthList"), "") = "" Then
					MinCriteria = critRow.Item("MinCrit")
					MaxCriteria = critRow.Item("MaxCrit")
					CriteriaGroup = critRow.Item("CritGroup")
					Return True
				End If
				month = CStr(critRow.Item("MonthList")).Split(",")
				For Each aryMonth In month
					If IsNumeric(aryMonth) Then
						If DateTime.Month = Val(aryMonth) Then
							MinCriteria = critRow.Item("MinCrit")
							MaxCriteria = critRow.Item("MaxCrit")
							CriteriaGroup = critRow.Item("CritGroup")
							Return True
						End If
					End If
				Next aryMonth
			Next
		Else
			' Codes that exclude statistics skip the criteria lookup entirely.
			IsCalcStats = False
			Return False
		End If
	End Function
	''' <summary>
	''' Copy of one RCodes row. Initialize gives the defaults used for codes not found in the table.
	''' </summary>
	Private Structure structRCode
		Public RCode As String
		Public Calc_Stats As Boolean
		Public NonDetect_PCode As Boolean
		Public NonDetect_Result As Boolean
		Public Detect_Mult As Double
		Public Sub Initialize()
			RCode = ""
			Calc_Stats = True
			NonDetect_PCode = False
			NonDetect_Result = False
			Detect_Mult = 0.5
		End Sub
	End Structure

#Region " IDisposable Support "
	Private disposedValue As Boolean ' To detect redundant calls

	' IDisposable
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		' The compiled DataTable is released only on an explicit Dispose. Later calls do nothing
		' because disposedValue is then set.
		If Not Me.disposedValue Then
			If disposing Then
				If Not dtCriteria Is Nothing Then dtCriteria.Dispose()
			End If
		End If
		Me.disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
		Dispose(True)
		' SuppressFinalize skips finalization once Dispose has already run.
		GC.SuppressFinalize(Me)
	End Sub
#End Region

End Class
