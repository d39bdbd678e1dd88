' Fetches water-quality stations, characteristic names and measured results from the NWIS
' water-quality services and loads them into the station, agency, parameter and record collections
' inherited from clsWebProvider. Stations come either from the QWStationService client
' (GetStationsWebService) or from a bounding-box URL query parsed into a DataSet (GetStations),
' and both keep the first entry for a repeated station key. GetResults asks QWResultService for
' one selected station at a time and turns each returned result into a clsDataRecord, registering
' new characteristics as parameters along the way. Apart from GetStations, each public method
' clears LastException and Cancelled first, and a caught exception makes it return False with the
' exception kept in LastException.
Imports WRDB.WebData.NwisQwResult
Imports WRDB.WebData.NwisQwStation
Imports WRDB.Project
Public Class clsNwisQw
    Inherits clsWebProvider

    ''' <summary>
    ''' Client kept for the life of the object; both GetResults and GetResultCount send their
    ''' requests through it.
    ''' </summary>
    Private WithEvents NwisQWRes As New QWResultService
    Private WithEvents NwisQWSta As New QWStationService
    ''' <summary>
    ''' Read from application settings; GetStations and GetParameters build their query URLs by
    ''' appending paths to it.
    ''' </summary>
    Private BaseURL As String = My.Settings.WRDBWebData_gov_usgs_qwwebservices

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "The USGS NWIS (U.S. Geological Survey National Water Information System) provides native access to USGS water quality data. For more information about NWIS, see the NWIS home page at http://waterdata.usgs.gov/nwis."
        End Get
    End Property

    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://waterdata.usgs.gov/nwis"
        End Get
    End Property

    ''' <summary>
    ''' Adds to dictStations without clearing it, so repeated calls accumulate stations. The name
    ''' filter is a case-insensitive substring match, and a blank filter accepts every station.
    ''' </summary>
    Public Function GetStationsWebService(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            Dim StationData As New NwisQwStation.getStations

            ' The four bounds go in as one comma-joined string in the order left, top, right,
            ' bottom.
            StationData.BBox = New String() {String.Format("{0},{1},{2},{3}", _
                                                                                AreaOfInterest.Left, _
                                                                                AreaOfInterest.Top, _
                                                                                AreaOfInterest.Right, _
                                                                                AreaOfInterest.Bottom)}

            Dim Stations As NwisQwStation.OrganizationDataType()
            Try
                ' A service failure returns False with the error in LastException.
                Stations = NwisQWSta.getStations(StationData)
            Catch ex As Exception
                LastException = ex
                Return False
            End Try
            Dim Agency As NwisQwStation.OrganizationDataType
            Dim AgencyCode As String
            Dim AgencyName As String

            For Each Agency In Stations
                AgencyCode = Agency.OrganizationDescription.OrganizationIdentifier
                AgencyName = CStr(TestNull(Agency.OrganizationDescription.OrganizationFormalName, ""))

                Dim Station As NwisQwStation.MonitoringLocationDataType

                For Each Station In Agency.MonitoringLocation
                    Dim StationID As String = Station.MonitoringLocationIdentity.MonitoringLocationIdentifier
                    Dim StationName As String = Station.MonitoringLocationIdentity.MonitoringLocationName
                    Dim StationType As String = Station.MonitoringLocationIdentity.MonitoringLocationTypeName
                    Dim StationLat As String = CStr(Station.MonitoringLocationGeospatial.LatitudeMeasure)
                    Dim StationLong As String = CStr(Station.MonitoringLocationGeospatial.LongitudeMeasure)

                    ' The organization ID passed to clsStation is simply the station ID.
                    Dim StationOrgId As String = StationID
                    Dim StationHuc As String = CStr(TestNull(Station.MonitoringLocationIdentity.HUCTwelveDigitCode, ""))

                    ' A station ID already in the dictionary keeps its earlier entry.
                    If Not dictStations.ContainsKey(StationID) Then
                        If NameFilter.Trim = "" OrElse StationName.ToUpper.Contains(NameFilter.Trim.ToUpper) Then
                            dictStations.Add(StationID.Trim, New clsStation(StationID, StationOrgId, StationName, StationType, AgencyCode, AgencyName, StationLat, StationLong, "", StationHuc, "", ""))
                        End If
                    End If
                    ' Each agency seen is registered even when the name filter excludes all of its
                    ' stations.
                    If Not dictAgencies.ContainsKey(AgencyCode) Then
                        dictAgencies.Add(AgencyCode, New clsAgency(AgencyCode, AgencyName))
                    End If
                Next
            Next

            Return True

        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The dictionary is cleared only after the download succeeds, so a failed request leaves the
    ''' previous station list in place. Unlike the other methods, exceptions here are not caught.
    ''' </summary>
    Public Overrides Function GetStations(Optional ByVal NameFilter As String = "") As Boolean
        Cancelled = False

        ' http://qwwebservices.usgs.gov/Station/search?countrycode=US&Statecode=US:10&zip=20192
        Dim SiteResponseData As DataSet = Nothing

        Dim ResponseURL As String
        ' With Left=-85, Top=35, Right=-84, Bottom=34 this yields BaseURL followed by
        ' "/Station/search?bBox=-85,35,-84,34&mimeType=xml".
        ResponseURL = String.Format("{0}/Station/search?bBox={1},{2},{3},{4}&mimeType=xml", BaseURL, AreaOfInterest.Left, AreaOfInterest.Top, AreaOfInterest.Right, AreaOfInterest.Bottom)

        If Not DownloadNwisData(ResponseURL, SiteResponseData) Then Return False

        dictStations.Clear()

        Dim SiteCode As String = ""
        Dim SiteName As String = ""
        Dim SiteLat As Double = Double.MaxValue
        Dim SiteLong As Double = Double.MaxValue
        Dim SiteAgency As String = ""

        ' If the reply has no site table, no stations are added but the method still returns True
        ' with the single agency entry.
        If SiteResponseData.Tables("site") IsNot Nothing Then
        For Each StationRow As DataRow In SiteResponseData.Tables("site").Rows
            ' Resetting per row keeps values from the previous station from leaking in; a site
            ' with no geolocation rows keeps Double.MaxValue as its coordinates.
            SiteCode = ""
            SiteName = ""
            SiteLat = Double.MaxValue
            SiteLong = Double.MaxValue
            SiteAgency = ""
            Dim SiteInfoRow As DataRow
            For Each SiteInfoRow In StationRow.GetChildRows("site_siteInfo")
                SiteName = GetValue(SiteInfoRow, "siteName", "")
                Dim SiteIDRow As DataRow
                For Each SiteIDRow In SiteInfoRow.GetChildRows("siteInfo_siteCode")
                    SiteAgency = GetValue(SiteIDRow, "network", "")
                    ' When several siteCode rows exist, the last one read wins.
                    SiteCode = GetValue(SiteIDRow, "sitecode_text", "")
                Next

                Dim SiteLocRow As DataRow
                Dim siteLocItemRow As DataRow

                For Each SiteLocRow In SiteInfoRow.GetChildRows("siteInfo_geolocation")
                    For Each siteLocItemRow In SiteLocRow.GetChildRows("geolocation_geoglocation")
                        ' A missing latitude or longitude becomes 0 through the "0" default.
                        SiteLat = CDbl(GetValue(siteLocItemRow, "latitude", "0"))
                        SiteLong = CDbl(GetValue(siteLocItemRow, "longitude", "0"))
                    Next
                Next
            Next
            ' The key joins network and code, so network "USGS" with code "01646500" gives
            ' "USGS:01646500"; a site with no siteCode rows gets the key ":".
            SiteCode = SiteAgency & ":" & SiteCode
            If Not dictStations.ContainsKey(CStr(SiteCode)) Then
                dictStations.Add(CStr(SiteCode), New clsStation(SiteCode, SiteCode, SiteName, "", "USGS", "USGS", CStr(SiteLat), CStr(SiteLong), "", "", "", ""))
            End If
        Next
        End If

        ' Whatever agencies were listed before are replaced by a single USGS entry, since every
        ' station from this query is tagged USGS.
        dictAgencies.Clear()
        dictAgencies.Add("USGS", New clsAgency("USGS", "U.S. Geological Survey"))
        Return True

    End Function

    Public Overrides Function GetParameters(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            ' A Static local lives per instance, so the download and the dictionary fill happen
            ' only on the first call that reaches them; later calls return True without touching
            ' dictParameters, and their NameFilter has no effect.
            Static lstParam As DataSet = Nothing
            If lstParam Is Nothing Then
                If Not DownloadNwisData(BaseURL & "/Codes/CharacteristicName", lstParam) Then Return False

                For Each ParamItem As DataRow In lstParam.Tables(0).Rows
                    ' The first column supplies the code, name and description alike.
                    Dim param As String = CStr(ParamItem(0))

                    If NameFilter = "" OrElse param.ToUpper.Contains(NameFilter.Trim.ToUpper) Then
                        dictParameters.Add(param, New clsParameter("", param, param, param, "", 0, Now, Now, "", "", ""))
                    End If
                Next
            End If

            Return True

        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function

    Public Overrides Function GetResults() As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            ' Data bug?  Cannot specify multiple sites and single characteristic
            lstData.Clear()

            ' Per-station requests mean a failure partway through leaves earlier stations' records
            ' in lstData.
            For StationNumber As Integer = 0 To SelectedStations.Count - 1
                ' A False from SetProgress stops the whole download and returns False, keeping
                ' what was gathered so far.
                If SetProgress(StationNumber, SelectedStations.Count - 1, String.Format("Getting results for {0}; {1} values so far...", SelectedStations.Item(StationNumber), DataCount)) = False Then
                    Return False
                End If
                Dim StationData As New NwisQwResult.getResults
                With StationData
                    .Siteid = New String() {SelectedStations.Item(StationNumber)}
                End With
                Dim Results As NwisQwResult.OrganizationDataType() = NwisQWRes.getResults(StationData)
                ' A Nothing reply skips this station and the loop goes on with the remaining
                ' stations; the records already gathered stay in lstData.
                If Results Is Nothing Then Continue For

                For Each Station As NwisQwResult.OrganizationDataType In Results
                    For Each activity As ActivityDataType In Station.Activity
                        ' Each result inside an activity becomes one data record.
                        For Index As Integer = 0 To activity.Result.Length - 1
                            Dim Result As ResultDescriptionDataType = activity.Result(Index).ResultDescription
                            Dim Param As String = Result.CharacteristicName

                            Dim ParamSF As String = Result.ResultSampleFractionText
                            Dim ParamMU As String = ""
                            If Not (Result.ResultMeasure Is Nothing) Then
                                ParamMU = CStr(TestNull(Result.ResultMeasure.MeasureUnitCode, ""))
                            End If

                            Dim CollectDateTime As Date
                            ' A missing start date falls back to "1/1/1900", and the start time is
                            ' appended only when present; CDate parses the string with the current
                            ' culture.
                            Dim dtString As String = CStr(TestNull(activity.ActivityDescription.ActivityStartDate, "1/1/1900"))
                            If Not (activity.ActivityDescription.ActivityStartTime Is Nothing) Then dtString &= " " & CStr(activity.ActivityDescription.ActivityStartTime.Time)
                            CollectDateTime = CDate(dtString)
                            ' Rebuilding the date without its seconds drops them,
                            ' so 14:35:42 is stored as 14:35.
                            CollectDateTime = New Date(CollectDateTime.Year, CollectDateTime.Month, CollectDateTime.Day, CollectDateTime.Hour, CollectDateTime.Minute, 0)

                            Dim DepthValue As String = ""
                            If Not (activity.ActivityDescription Is Nothing) AndAlso Not (activity.ActivityDescription.ActivityDepthHeightMeasure Is Nothing) Then
                                DepthValue = CStr(TestNull(activity.ActivityDescription.ActivityDepthHeightMeasure.MeasureValue, ""))
                            End If

                            ' The qualifier starts as the first letter of the detection condition
                            ' text, so "Not Detected" gives "N".
                            Dim QualifierCode As String = Left(CStr(TestNull(Result.ResultDetectionConditionText, "")), 1)

                            Dim ValueAsText As String = ""
                            If Not (Result.ResultMeasure Is Nothing) Then
                                ValueAsText = CStr(TestNull(Result.ResultMeasure.ResultMeasureValue, ""))
                            End If
                            ' A non-numeric value gives up its first character as the qualifier,
                            ' replacing the one above: "<0.5" yields qualifier "<" and value
                            ' "0.5".
                            If ValueAsText.Length > 0 AndAlso Not IsNumeric(ValueAsText) Then
                                QualifierCode = ValueAsText.Substring(0, 1)
                                ValueAsText = ValueAsText.Remove(0, 1)
                            End If

                            Dim ParamCode As String = Result.CharacteristicName

                            ' The description joins name, fraction and unit with commas, skipping
                            ' blanks; "Phosphorus" with fraction "Dissolved" and unit "mg/l" gives
                            ' "Phosphorus, Dissolved, mg/l", and the upper-cased name is passed as
                            ' well.
                            If Not dictParameters.ContainsKey(ParamCode) Then
                                dictParameters.Add(ParamCode, New clsParameter("", ParamCode, ParamCode.ToUpper, Param & IIf(ParamSF = "", "", ", " & ParamSF) & IIf(ParamMU = "", "", ", " & ParamMU), ParamMU, 0, Now, Now, Param, ParamSF, ParamMU))
                            End If

                            AddValidate("WQX_CharacteristicName", Param)
                            AddValidate("WQX_ResultSampFraction", ParamSF)
                            AddValidate("WQX_ResultMeasureUnit", ParamMU)

                            ' Records carry the station ID as it was selected, not the identifier
                            ' in the reply.
                            lstData.Add(New clsDataRecord(SelectedStations.Item(StationNumber), CollectDateTime, ParamCode, ValueAsText, Nothing, QualifierCode, Nothing, DepthValue, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                            DataCount += 1
                        Next
                    Next
                Next
            Next
            Return True

        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DataCount is added to rather than reset, so it builds on whatever value it already holds.
    ''' </summary>
    Public Overrides Function GetResultCount(ByVal QuickCount As Boolean) As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            If QuickCount Then
                ' A quick count makes no request and stores -1 in DataCount.
                DataCount = -1
                Return True
            End If

            Dim StationIDs As String = ""
            For Each site As String In SelectedStations
                ' Builds one semicolon-joined string, so stations "A" and "B" become "A;B", sent
                ' as a single Siteid entry.
                StationIDs &= IIf(StationIDs = "", "", ";") & site
            Next

            Dim StationData As New NwisQwResult.getResults
            With StationData
                .Siteid = New String() {StationIDs}
            End With
            Dim Results As NwisQwResult.OrganizationDataType() = NwisQWRes.getResults(StationData)
            If Not Results Is Nothing Then
                For Each Station As NwisQwResult.OrganizationDataType In Results
                    ' Stopping through SetProgress leaves a partial count but still returns True.
                    If Not SetProgress(1) Then Exit For

                    For Each activity As ActivityDataType In Station.Activity
                        DataCount += activity.Result.Length
                    Next
                Next
            End If

            Return True

        Catch ex As Exception
            LastException = ex
            Return False
        End Try

    End Function
End Class
