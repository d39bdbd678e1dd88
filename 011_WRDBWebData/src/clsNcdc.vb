Imports WRDB.Project

''' <summary>
''' NOAA NCDC provider: the stations of the chosen data set (Daily, ISH or ISD) in AreaOfInterest
''' and the selected country and state, their data types and their values, read over plain HTTP
''' as XML like the NWIS providers. The service's address is the WRDBWebData_gov_noaa_ncdc setting;
''' it answers {address}/stations, /parameters and /results (see the README for their shape).
''' </summary>
Public Class clsNcdc
    Inherits clsWebProvider

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "The NOAA NCDC (National Climatic Data Center) provides daily (GHCN-Daily) and hourly (ISH/ISD) weather observations from stations around the world. For more information see http://www.ncdc.noaa.gov."
        End Get
    End Property

    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://www.ncdc.noaa.gov"
        End Get
    End Property

    ''' <summary>
    ''' The address of one resource of the service with the query terms every request carries: the
    ''' data set and the country and state set by Initialize.
    ''' </summary>
    Private Function ServiceUrl(ByVal Resource As String) As String
        ' Every request carries the data set, country and state, so stations, parameters and
        ' results all come from the same scope. Changing the selection between GetStations and
        ' GetResults would query a different scope. Country and state are escaped here, but the
        ' data set is not.
        Return String.Format("{0}/{1}?dataset={2}&country={3}&state={4}", My.Settings.WRDBWebData_gov_noaa_ncdc, Resource, NCDCDataType, Uri.EscapeDataString(TestNull(SelectedCountryAbbrev, "")), Uri.EscapeDataString(TestNull(SelectedStateAbbrev, "")))
    End Function

    Public Overrides Function GetStations(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False
            Dim ds As DataSet = Nothing
            With AreaOfInterest
                ' The box is appended with "&" because ServiceUrl already opens the query with
                ' "?". It goes in left, top, right, bottom order.
                If Not DownloadNwisData(ServiceUrl("stations") & String.Format("&bbox={0},{1},{2},{3}", .Left, .Top, .Right, .Bottom), ds) Then Return False
            End With
            ' The lists are cleared only after a successful download. A failed request returns
            ' False and keeps the previous lists.
            dictStations.Clear()
            dictAgencies.Clear()
            If ds.Tables.Contains("station") Then
                For Each row As DataRow In ds.Tables("station").Rows
                    Dim StationID As String = GetValue(row, "id")
                    Dim StationName As String = GetValue(row, "name")
                    ' The filter is a case-insensitive substring match on the trimmed filter. A
                    ' filter of only spaces matches everything, and only the first row per id is
                    ' kept.
                    If (NameFilter = "" OrElse StationName.ToUpper.Contains(NameFilter.Trim.ToUpper)) AndAlso Not dictStations.ContainsKey(StationID) Then
                        ' The station type is the data set's name, and every station is filed
                        ' under the single agency NCDC. Elevation comes from the reply, and the
                        ' blank arguments are left empty.
                        dictStations.Add(StationID, New clsStation(StationID, StationID, StationName, NCDCDataType.ToString, "NCDC", "National Climatic Data Center", GetValue(row, "latitude"), GetValue(row, "longitude"), "", "", GetValue(row, "elevation"), ""))
                    End If
                Next
            End If
            ' The agency is added once after the loop, even when no station matched. After
            ' success, dictAgencies therefore holds exactly this one entry, and the Clear above
            ' keeps this Add from failing on a repeated call.
            dictAgencies.Add("NCDC", New clsAgency("NCDC", "National Climatic Data Center"))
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
            ' The parameter list depends on the data set, country and state set by Initialize, but
            ' not on AreaOfInterest.
            If Not DownloadNwisData(ServiceUrl("parameters"), ds) Then Return False
            dictParameters.Clear()
            If ds.Tables.Contains("parameter") Then
                For Each row As DataRow In ds.Tables("parameter").Rows
                    Dim PCode As String = GetValue(row, "code")
                    Dim ParmName As String = GetValue(row, "name")
                    If (NameFilter = "" OrElse ParmName.ToUpper.Contains(NameFilter.Trim.ToUpper)) AndAlso Not dictParameters.ContainsKey(PCode) Then
                        ' The code is both key and identifier, and the units come straight from
                        ' the reply.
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
    ''' One request per selected station and parameter; a request that finds nothing (404) is skipped.
    ''' </summary>
    Public Overrides Function GetResults() As Boolean
        Try
            LastException = Nothing
            Cancelled = False
            DataCount = 0
            ' The results are cleared up front. A cancelled or failed run leaves only the pairs
            ' finished before it stopped.
            lstData.Clear()
            Dim trigger As Integer = 0
            For Each StationID As String In SelectedStations
                For Each PCode As String In SelectedParameters
                    ' There are stations times parameters steps; for example, 2 stations and 5
                    ' data types give 10. A False from SetProgress ends the method with False and
                    ' keeps what was gathered.
                    If Not SetProgress(trigger, SelectedStations.Count * SelectedParameters.Count, String.Format("Getting results for {0} ({1}); {2} values so far...", StationID, PCode, DataCount)) Then Return False
                    trigger += 1
                    Dim ds As DataSet = Nothing
                    ' A pair whose download fails is skipped rather than ending the run.
                    If Not DownloadNwisData(ServiceUrl("results") & String.Format("&station={0}&parameter={1}&start={2:yyyy-MM-dd}&end={3:yyyy-MM-dd}", Uri.EscapeDataString(StationID), Uri.EscapeDataString(PCode), StartDate, EndDate), ds) Then Continue For
                    If Not ds.Tables.Contains("result") Then Continue For
                    For Each row As DataRow In ds.Tables("result").Rows
                        ' The agency is the fixed "NCDC", so no dictStations lookup is needed, and
                        ' selected stations need not be in the last station list. The value's flag
                        ' is carried in the fifth argument. A date CDate cannot parse ends the run
                        ' with False.
                        lstData.Add(New clsDataRecord(StationID, CDate(GetValue(row, "date")), PCode, GetValue(row, "value"), GetValue(row, "flag"), Nothing, Nothing, Nothing, "NCDC", Nothing, Nothing, Nothing, Nothing, Nothing))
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
