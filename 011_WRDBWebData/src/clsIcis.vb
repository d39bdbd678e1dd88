Imports WRDB.Project

''' <summary>
''' Georgia EPD ICIS provider: the permitted discharge outfalls in AreaOfInterest, the parameters
''' their permits monitor and the discharge monitoring report values, read over plain HTTP as XML
''' like the NWIS providers. The service's address is the WRDBWebData_gov_ga_icis setting; it
''' answers {address}/stations, /parameters and /results (see the README for their shape).
''' </summary>
Public Class clsIcis
    Inherits clsWebProvider

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "The Georgia EPD ICIS (Integrated Compliance Information System) provides the discharge monitoring reports of facilities permitted under the NPDES program in Georgia. For more information see http://www.gaepd.org."
        End Get
    End Property

    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://www.gaepd.org"
        End Get
    End Property

    ''' <summary>
    ''' Each outfall is a station keyed "permit-outfall"; its permit is the agency, the facility its name.
    ''' </summary>
    Public Overrides Function GetStations(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False
            Dim ds As DataSet = Nothing
            With AreaOfInterest
                ' AreaOfInterest supplies the box as left, top, right, bottom. When the download
                ' fails, the method returns False before the dictionaries are cleared, so the
                ' station and agency lists from the last successful call stay in place.
                If Not DownloadNwisData(String.Format("{0}/stations?bbox={1},{2},{3},{4}", My.Settings.WRDBWebData_gov_ga_icis, .Left, .Top, .Right, .Bottom), ds) Then Return False
            End With
            dictStations.Clear()
            dictAgencies.Clear()
            If ds.Tables.Contains("station") Then
                For Each row As DataRow In ds.Tables("station").Rows
                    Dim StationID As String = GetValue(row, "id")
                    Dim StationName As String = GetValue(row, "name")
                    Dim Permit As String = GetValue(row, "permit")
                    ' The name filter is a case-insensitive substring match against the trimmed
                    ' filter. A filter of only spaces trims to "", and Contains("") is true, so
                    ' every station passes. When two rows share an id, only the first is kept.
                    If (NameFilter = "" OrElse StationName.ToUpper.Contains(NameFilter.Trim.ToUpper)) AndAlso Not dictStations.ContainsKey(StationID) Then
                        ' The outfall id fills both of the first two arguments. The permit fills
                        ' the agency code, so the results built in GetResults take their agency
                        ' from here.
                        dictStations.Add(StationID, New clsStation(StationID, StationID, StationName, GetValue(row, "type"), Permit, GetValue(row, "facility"), GetValue(row, "latitude"), GetValue(row, "longitude")))
                        ' Each permit is added as an agency once, named by the facility of its
                        ' first matching outfall. A permit whose outfalls all fail the name filter
                        ' gets no agency.
                        If Not dictAgencies.ContainsKey(Permit) Then dictAgencies.Add(Permit, New clsAgency(Permit, GetValue(row, "facility")))
                    End If
                Next
            End If
            ' A reply with no "station" table still counts as success and leaves both lists empty.
            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function

    Public Overrides Function GetParameters(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False
            Dim ds As DataSet = Nothing
            ' The parameter list is not limited by AreaOfInterest or by the selected outfalls; the
            ' service answers the same list for any area.
            If Not DownloadNwisData(My.Settings.WRDBWebData_gov_ga_icis & "/parameters", ds) Then Return False
            dictParameters.Clear()
            If ds.Tables.Contains("parameter") Then
                For Each row As DataRow In ds.Tables("parameter").Rows
                    Dim PCode As String = GetValue(row, "code")
                    Dim ParmName As String = GetValue(row, "name")
                    ' The filter works as in GetStations: a case-insensitive substring of the
                    ' trimmed filter, with the first row per code kept.
                    If (NameFilter = "" OrElse ParmName.ToUpper.Contains(NameFilter.Trim.ToUpper)) AndAlso Not dictParameters.ContainsKey(PCode) Then
                        dictParameters.Add(PCode, New clsParameter("", PCode, PCode, ParmName, GetValue(row, "units"), 0, Now, Now))
                    End If
                Next
            End If
            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One request per selected outfall and parameter; each value carries its statistic (e.g. Avg,
    ''' Max) where NwisDv puts its own; a request that finds nothing (404) is skipped.
    ''' </summary>
    Public Overrides Function GetResults() As Boolean
        Try
            LastException = Nothing
            Cancelled = False
            DataCount = 0
            ' The results are cleared before the loop. If the loop stops early, lstData and
            ' DataCount hold only the pairs finished so far.
            lstData.Clear()
            Dim trigger As Integer = 0
            For Each StationID As String In SelectedStations
                For Each PCode As String In SelectedParameters
                    ' The progress total is stations times parameters: 3 outfalls and 4 parameters
                    ' give 12 steps, with trigger running from 0 to 11. When SetProgress returns
                    ' False, GetResults returns False and keeps the values already gathered.
                    If Not SetProgress(trigger, SelectedStations.Count * SelectedParameters.Count, String.Format("Getting results for {0} ({1}); {2} values so far...", StationID, PCode, DataCount)) Then Return False
                    trigger += 1
                    Dim ds As DataSet = Nothing
                    ' The station and parameter are escaped for the query, and the dates are sent
                    ' as year-month-day. A failed download only skips this pair, so one missing
                    ' outfall does not end the run.
                    If Not DownloadNwisData(String.Format("{0}/results?station={1}&parameter={2}&start={3:yyyy-MM-dd}&end={4:yyyy-MM-dd}", My.Settings.WRDBWebData_gov_ga_icis, Uri.EscapeDataString(StationID), Uri.EscapeDataString(PCode), StartDate, EndDate), ds) Then Continue For
                    If Not ds.Tables.Contains("result") Then Continue For
                    For Each row As DataRow In ds.Tables("result").Rows
                        ' dictStations(StationID) throws if a selected station is not in the list
                        ' from the last GetStations call. The same happens when a date cannot be
                        ' parsed by CDate under the current culture. Either way the catch ends the
                        ' whole run with False, so GetStations must run first with a filter that
                        ' keeps the selected stations.
                        lstData.Add(New clsDataRecord(StationID, CDate(GetValue(row, "date")), PCode, GetValue(row, "value"), Nothing, Nothing, Nothing, Nothing, dictStations(StationID).AgencyCode, Nothing, Nothing, Nothing, GetValue(row, "stat"), Nothing))
                        DataCount += 1
                    Next
                Next
            Next
            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function

End Class
