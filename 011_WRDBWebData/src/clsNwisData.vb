' Two providers that fetch station lists, parameter lists and time-series values from the USGS
' NWIS web services and load them into the shared provider dictionaries and record list.
' GetStations queries sites inside the AreaOfInterest box and fills dictStations and dictAgencies.
' GetParameters downloads a tab-delimited code table once and fills dictParameters. GetResults
' loops over SelectedStations and SelectedParameters, downloads one response per request, walks
' its nested timeseries tables and appends clsDataRecord entries to lstData. clsNwisIV reuses the
' station and parameter lookups, switches the site filter to "rtm" in its constructor and replaces
' GetResults with an instantaneous-value query.
Imports System.Data
Imports WRDB.Data
Imports WRDB.Project
Imports WRDB.Utilities
Imports WRDB.WebData.NwisDv
Imports WRDB.WebData.nwisiv
Imports WRDB.WebData.nwisDvSite
Imports WRDB.WebData.nwisIvSite

Partial Public Class clsNwisDv
    Inherits clsWebProvider

    Private WithEvents NwisDVRes As New NwisDv.GetWSService
#Region "Web Service/Provider Properties"
    ''' <summary>
    ''' Provider description
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            Return "The USGS NWIS (U.S. Geological Survey National Water Information System) provides native access to USGS daily value data. For more information about NWIS, see the NWIS home page at http://waterdata.usgs.gov/nwis."
        End Get
    End Property
    ''' <summary>
    ''' Provider URL
    ''' </summary>
    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://waterdata.usgs.gov/nwis"
        End Get
    End Property
    ''' <summary>
    ''' SiteCode to retrieve (if specific site is specified)
    ''' </summary>
    Protected Overridable Property SiteCode As String = "all"
#End Region
#Region "Web Service Retrieval Methods"
    ''' <summary>
    '''     Gets a list of stations available from a data service 
    ''' </summary>
    ''' <param name="NameFilter">Station Name search string</param>  
    ''' <remarks>Should write results directly to the <see cref="dictStations">Station Dictionary</see></remarks>
    ''' <returns>False if error occurred</returns>
    Public Overrides Function GetStations(Optional ByVal NameFilter As String = "") As Boolean
        '   Returns a list of stations available from the service 
        Me.Cancelled = False
        ' Filled by DownloadNwisData. It is only read after that call reports success.
        Dim ds As DataSet = Nothing

        ' AreaOfInterest supplies the bounding box in Left, Top, Right, Bottom order. SiteCode is
        ' read through the overridable property, so clsNwisIV sends "rtm" here and this class
        ' sends "all".
        With Me.AreaOfInterest
            Dim Url As String = _
                String.Format( _
                    My.Settings.WRDBWebData_gov_usgs_waterservices_interim & "/SiteFile/getSites?bbox={0},{1},{2},{3}&SiteType=sw,gw,sp,at,ot&SiteCode={4}&Format=WaterML", _
                    .Left, _
                    .Top, _
                    .Right, _
                    .Bottom, _
                    SiteCode _
                )
            ' On a failed download the method returns before dictStations is cleared, so the
            ' previous station list stays in place.
            If Not DownloadNwisData(Url, ds) Then Return False
        End With
        ' Cleared only after a successful download. If the response has no "site" table, the list
        ' ends up empty but the method still returns True.
        dictStations.Clear()
        Dim lastSiteNo As String = ""
        Dim StationName As String = ""
        ' Double.MaxValue marks "no coordinates found". A site without a geolocation element keeps
        ' this value, not 0.
        Dim lastlat As Double = Double.MaxValue
        Dim lastlon As Double = Double.MaxValue
        Dim lastNetwork As String = ""
        ' The DataSet is built from the WaterML XML, and each nested element becomes a related
        ' table. GetChildRows follows the relations named parent_child to move from a site down to
        ' its name, code and coordinates.
        If ds.Tables("site") IsNot Nothing Then
        For Each site_row As DataRow In ds.Tables("site").Rows
            ' Coordinates are reset for every site so one site's position cannot carry over to a
            ' later site that has none. Name, network and number are not reset here.
            lastlat = Double.MaxValue
            lastlon = Double.MaxValue
            ' When a site has several siteInfo or siteCode children, the last one read wins,
            ' because each loop overwrites the same variables.
            For Each siteinfo_row As DataRow In site_row.GetChildRows("site_siteInfo")
                StationName = GetValue(siteinfo_row, "siteName", "")
                For Each sitecode_row As DataRow In siteinfo_row.GetChildRows("siteInfo_siteCode")
                    lastNetwork = GetValue(sitecode_row, "network", "")
                    lastSiteNo = GetValue(sitecode_row, "sitecode_text", "")
                Next
                For Each geolocation_row As DataRow In siteinfo_row.GetChildRows("siteInfo_geolocation")
                    For Each geoglocation_row As DataRow In geolocation_row.GetChildRows("geolocation_geoglocation")
                        ' A geolocation row without latitude or longitude yields 0 through the "0"
                        ' default, not Double.MaxValue.
                        lastlat = CDbl(GetValue(geoglocation_row, "latitude", "0"))
                        lastlon = CDbl(GetValue(geoglocation_row, "longitude", "0"))
                    Next
                Next
            Next
            ' The dictionary key joins network and number with a colon. For example, network
            ' "NWIS" and number "12345678" give "NWIS:12345678". GetResults later strips the
            ' "NWIS:" part before building its URL.
            lastSiteNo = lastNetwork & ":" & lastSiteNo
            ' The same key is used as both station ID and station code. A second site with the
            ' same key is skipped silently rather than raising a duplicate-key error.
            If Not dictStations.ContainsKey(lastSiteNo) Then dictStations.Add(lastSiteNo, _
                                                                              New clsWebProvider.clsStation(lastSiteNo, _
                                                                                                 lastSiteNo, _
                                                                                                 StationName, _
                                                                                                 "", _
                                                                                                 "USGS", _
                                                                                                 "USGS", _
                                                                                                 lastlat, _
                                                                                                 lastlon, _
                                                                                                 "", _
                                                                                                 "", _
                                                                                                 "", _
                                                                                                 ""))
        Next
        End If
        ' The agency list is always rebuilt with the single USGS entry, whatever agencies the
        ' response named.
        dictAgencies.Clear()
        dictAgencies.Add("USGS", New clsWebProvider.clsAgency("USGS", "U.S. Geological Survey"))
        Return True
    End Function
    ''' <summary>
    '''     Gets a list of parameters available from a data service 
    ''' </summary>
    ''' <param name="NameFilter">Parameter Name search string</param>  
    ''' <remarks>Should write results directly to the <see cref="dictParameters">Parameter Dictionary</see>
    '''         Should fill ParameterCode and ParmName at minimum
    ''' </remarks>
    ''' <returns>False if error occurred</returns>
    Public Overrides Function GetParameters(Optional ByVal NameFilter As String = "") As Boolean
        ' Returns a list Parameters from the service 
        Me.Cancelled = False

        ' A Static local keeps its value between calls on this provider instance, so the parameter
        ' table is downloaded only on the first call and later calls just re-filter it.
        Static sParameterText As String = ""
        ' If the download fails, Exit Function leaves the Boolean result at its default, False,
        ' and dictParameters is left as it was.
        If String.IsNullOrEmpty(sParameterText) Then '   We need to get the current parameter list if we don't already have it.
            If Not DownloadNwisData(My.Settings.WRDBWebData_gov_usgs_waterdata_nwis & "/nwis/pmcodes/pmcodes?radio_pm_search=param_group&pm_group=Physical&format=rdb&show=parameter_nm&show=parameter_units", sParameterText) _
                Then Exit Function
        End If
        '#
        '# U.S. Geological Survey
        '# WARNING:  The National Water Information System contains unpublished,
        '# provisional data that may be revised.
        '#
        '# retrieved: Wed Nov 13 21:21:13 EST 2002
        '# Parameter codes
        '# parm_nm_cd   parm_nm_group_cd    parameter_name  #   parameter_nm        parameter_units
        '# N5s  N7s           An50                N4s  An50                           An70
        '3	000	FLOW DISCHARGE	100	    STREAMFLOW, FT^3/S	FT^3/S
        '3	001	SOLIDS, SEDIMENT DISCHARGE, INSTANTANEOUS	201	SEDIMENT, SIEVE DIAMETER CATEGORY, 2 TO <250	MM
        '3	002	SOLIDS, SEDIMENT, TRANSPORT, SUSPENDED, INSTANTANEOUS	171	SEDIMENT, SUSPENDED, FRACTION OF SAMPLE FINER THAN .001 MM	PERCENT
        '3	003	TEMPERATURE, WATER	18	PUMPING WATER TEMPERATURE	DEG C
        dictParameters.Clear()
        ' The response is split on line feeds only. Blank lines and "#" comment lines are skipped
        ' before any column is read.
        For Each sLine As String In sParameterText.Split(Chr(10))
            If Not String.IsNullOrEmpty(sLine) Then
                If Not sLine.StartsWith("#") Then
                    ' Only lines whose first five characters parse as a number are treated as
                    ' data. Rows such as a column-name row fail this test and are skipped.
                    If IsNumeric(sLine.Substring(0, 5)) Then
                        ' From each tab-split row, column 0 becomes the code and the "NWIS:" key,
                        ' column 1 is the name, and column 2 is passed as the following
                        ' constructor argument.
                        Dim splStations() As String = sLine.Split(vbTab)
                        Dim sParmName As String = splStations(1)
                        ' The filter is a trimmed, case-insensitive substring match on column 1.
                        ' For example, NameFilter " temp" matches "TEMPERATURE, WATER". An empty
                        ' filter keeps every row.
                        If NameFilter = "" OrElse sParmName.ToUpper.Contains(NameFilter.Trim.ToUpper) Then dictParameters.Add( _
                            "NWIS:" & splStations(0), _
                            New clsWebProvider.clsParameter("", _
                                "NWIS:" & splStations(0), _
                                splStations(0), _
                                splStations(1), _
                                splStations(2), _
                                0, _
                                Now, _
                                Now, _
                                "", _
                                "", _
                                "" _
                            ) _
                        )
                    End If
                End If
            End If
        Next
        ' Reaching this line returns True even when the filter matched nothing.
        Return True
    End Function
    ''' <summary>
    ''' Prepares and calls the service 
    ''' </summary>
    ''' <returns>True if Success</returns>
    ''' <remarks>
    ''' Should build a query using 
    ''' <see cref="SelectedStations">SelectedStations</see>, 
    ''' <see cref="SelectedParameters">SelectedParameters</see>, 
    ''' <see cref="StartDate">StartDate</see>, 
    ''' and <see cref="EndDate">EndDate</see>, 
    ''' and then call the web service
    ''' </remarks>
    Public Overrides Function GetResults() As Boolean
        ' Any exception inside the loops, such as a missing table or a failed date conversion, is
        ' caught below and stored in LastException, and the method returns False.
        Try
            LastException = Nothing
            Me.Cancelled = False
            LastException = Nothing

            Me.DataCount = 0
            ' Results from any earlier call are discarded, so lstData holds only the records from
            ' this run.
            Me.lstData.Clear()

            Dim ds As DataSet

            ds = Nothing
            Dim trigger As Integer = 0
            ' This is the number of station and parameter requests in one statistic pass. It is
            ' the total handed to SetProgress.
            Dim ProgTotal As Integer = (Me.SelectedStations.Count * Me.SelectedParameters.Count)
            ' Each station and parameter pair is requested twice, once per statistic code, and
            ' every record is tagged with the matching label.
            For type = 1 To 2
                Dim DvCode As String = Choose(type, "00003", "00006") '00003 is for average, 00006 is for Sum
                Dim DvCodeName As String = Choose(type, "Avg", "Sum") '00003 is for average, 00006 is for Sum

                For Each iStation As String In Me.SelectedStations
                    Dim stationParameters As List(Of String) = Me.SelectedParameters

                    For Each par As String In stationParameters
                        Dim AltParmName As String = ""
                        If dictParameters.ContainsKey(par) Then AltParmName = dictParameters(par).ParmName

                        ' When SetProgress returns False, the whole retrieval stops with False.
                        ' Records already added stay in lstData. The station text is proper-cased
                        ' and cut to 25 characters for the message.
                        If (Not Me.SetProgress(trigger, ProgTotal, _
                                      String.Format("Getting results for {0} ({1}-{2}); {3} values so far...", _
                                      Left(StrConv(iStation, vbProperCase), 25), _
                                      par, DvCodeName, Me.DataCount))) Then Return False

                        trigger += 1

                        ' The "NWIS:" prefix is removed from the station and parameter keys before
                        ' they go into the query. For example, parameter "NWIS:00060" is sent as
                        ' "00060". Dates are sent as yyyy-MM-dd with no time part.
                        Dim sUrl As String = _
                                String.Format( _
                                    My.Settings.WRDBWebData_gov_usgs_waterservices & "/NWISQuery/GetDV1?SiteNum={0}&StartDate={1}&EndDate={2}&ParameterCode={3}&StatisticCode={4}", _
                                    iStation.Replace("NWIS:", ""), _
                                    Me.StartDate.ToString("yyyy-MM-dd"), _
                                    Me.EndDate.ToString("yyyy-MM-dd"), _
                                    par.Replace("NWIS:", ""), _
                                    DvCode _
                                )

                        ' A failed download, or a response with no tables, skips only the current
                        ' request. Missing site-code or variable-code columns end the whole run
                        ' with False instead.
                        If Not DownloadNwisData(sUrl, ds) Then Continue For

                        If ds.Tables.Count = 0 Then Continue For

                        If Not ColumnExists(ds, "sitecode", "sitecode_Text") OrElse _
                            Not ColumnExists(ds, "variablecode", "variablecode_Text") Then Return False

                        Dim SiteName As String = ""
                        Dim AgencyCode As String = ""
                        ' This local hides the SiteCode property for the rest of the loop body.
                        ' Here it holds the key of the station in the response.
                        Dim SiteCode As String = ""
                        Dim ParamCode As String = ""
                        Dim LastDate As DateTime = Now
                        Dim lastvalue As Double = Double.MaxValue
                        Dim lastQual As String = ""
                        Dim lastUnits As String = ""
                        Dim lastnetwork As String = ""
                        Dim CensoringCode As String = ""
                        ' State such as SiteCode and ParamCode is declared once per response. A
                        ' timeseries without its own site or variable rows reuses the values from
                        ' the previous timeseries in the same response.
                        For Each timeseries_row As DataRow In ds.Tables("timeseries").Rows
                            For Each sourceinfo_row As DataRow In timeseries_row.GetChildRows("timeseries_sourceInfo")
                                SiteName = GetValue(sourceinfo_row, "sitename", "")
                                For Each sitecode_row As DataRow In sourceinfo_row.GetChildRows("sourceinfo_sitecode")
                                    AgencyCode = GetValue(sitecode_row, "agencycode", "")
                                    lastnetwork = GetValue(sitecode_row, "network", "")
                                    ' The network read on the line above is replaced with "NWIS".
                                    ' This makes the record keys use the same "NWIS:" prefix as
                                    ' the dictParameters keys, so the units lookup further down
                                    ' can match.
                                    lastnetwork = "NWIS"
                                    SiteCode = lastnetwork & ":" & GetValue(sitecode_row, "sitecode_text", "")
                                Next
                            Next
                            For Each variable_row As DataRow In timeseries_row.GetChildRows("timeseries_variable")
                                For Each variableid_row As DataRow In variable_row.GetChildRows("variable_variablecode")
                                    ParamCode = lastnetwork & ":" & GetValue(variableid_row, "variablecode_text", "")
                                Next
                                For Each units_row As DataRow In variable_row.GetChildRows("variable_units")
                                    ' The last units abbreviation seen for the variable is kept
                                    ' and copied onto the parameter entry as each record is
                                    ' stored.
                                    lastUnits = GetValue(units_row, "unitsAbbreviation", "")
                                Next
                            Next
                            For Each values_row As DataRow In timeseries_row.GetChildRows("timeseries_values")
                                For Each value_row As DataRow In values_row.GetChildRows("values_value")
                                    lastQual = GetValue(value_row, "qualifiers", "")
                                    ' A value row without a datetime gets Date.MinValue, which the
                                    ' filter below treats as "no date" and skips.
                                    LastDate = GetValue(value_row, "datetime", Date.MinValue)
                                    Dim sValue As String = GetValue(value_row, "value_text", "")
                                    CensoringCode = ""
                                    ' A non-numeric value is read as a one-character qualifier
                                    ' followed by a number. The censorCode is mapped to a symbol:
                                    ' lt and nd become "<", gt becomes ">", pnq becomes "P" and nc
                                    ' becomes empty. For example, "<0.5" with censorCode "lt"
                                    ' gives code "<" and text "0.5".
                                    If sValue.Length > 0 AndAlso Not IsNumeric(sValue) Then
                                        CensoringCode = GetValue(value_row, "censorCode", "")
                                        CensoringCode = CensoringCode.Replace("lt", "<").Replace("gt", ">").Replace("nc", "").Replace("nd", "<").Replace("pnq", "P")
                                        sValue = sValue.Remove(0, 1)
                                    End If
                                    ' Val parses the remaining text. If it still isn't numeric,
                                    ' Double.MaxValue marks the value as missing.
                                    If IsNumeric(sValue) Then
                                        lastvalue = Val(sValue)
                                    Else
                                        lastvalue = Double.MaxValue
                                    End If

                                    ' A record needs a site, a real date and a parameter, plus
                                    ' either a numeric value or a non-empty censoring code. So a
                                    ' censored value with no number is still kept, stored with the
                                    ' MaxValue marker.
                                    If SiteCode <> "" _
                                    AndAlso LastDate <> Date.MinValue _
                                    AndAlso ParamCode <> "" _
                                    AndAlso (lastvalue <> Double.MaxValue OrElse CensoringCode <> "") Then

                                        ' DvCodeName fills the thirteenth constructor slot, so
                                        ' every record carries its Avg or Sum label. AgencyCode
                                        ' fills the ninth.
                                        lstData.Add(New clsDataRecord(SiteCode, _
                                                    LastDate, _
                                                    ParamCode, _
                                                    lastvalue, _
                                                    lastQual, _
                                                    CensoringCode, _
                                                    Nothing, _
                                                    Nothing, _
                                                    AgencyCode, _
                                                    Nothing, _
                                                    Nothing, _
                                                    Nothing, _
                                                    DvCodeName, _
                                                    Nothing _
                                                ) _
                                            )
                                        Me.DataCount += 1
                                        ' Units are updated only for parameters already loaded by
                                        ' GetParameters. Without that call, the lookup finds
                                        ' nothing and units stay unset.
                                        If dictParameters.ContainsKey(ParamCode) Then dictParameters(ParamCode).Units = lastUnits
                                    End If
                                Next
                            Next
                        Next
                    Next
                Next
            Next
            ' Returns True even if every request was skipped, so an empty lstData with True means
            ' no usable values came back.
            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function
#End Region
End Class

Partial Public Class clsNwisIV
    Inherits clsNwisDv
#Region "Web Service/Provider Properties"
    ''' <summary>
    ''' Provider description
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            ' The 120-day limit in this text is the same one GetResults checks before it sends any
            ' request.
            Return "The USGS NWIS (U.S. Geological Survey National Water Information System) provides native access to USGS real-time instantaneous value data within the last 120 days. For more information about NWIS, see the NWIS home page at http://waterdata.usgs.gov/nwis."
        End Get
    End Property
    ''' <summary>
    ''' Provider URL
    ''' </summary>
    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://waterdata.usgs.gov/nwis"
        End Get
    End Property
    ''' <summary>
    ''' SiteCode to retrieve (if specific site is specified)
    ''' </summary>
    Protected Overrides Property SiteCode As String
    ''' <summary>
    ''' The "rtm" value set here is what the inherited GetStations sends as its SiteCode filter.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SiteCode = "rtm"
    End Sub
#End Region
    ''' <summary>
    ''' Prepares and calls the service 
    ''' </summary>
    ''' <returns>True if Success</returns>
    ''' <remarks>
    ''' Should build a query using 
    ''' <see cref="SelectedStations">SelectedStations</see>, 
    ''' <see cref="SelectedParameters">SelectedParameters</see>, 
    ''' <see cref="StartDate">StartDate</see>, 
    ''' and <see cref="EndDate">EndDate</see>, 
    ''' and then call the web service
    ''' </remarks>
    Public Overrides Function GetResults() As Boolean
        Try
            '    Instantaneous Values (Iv)
            Me.Cancelled = False
            LastException = Nothing

            Me.DataCount = 0
            Me.lstData.Clear()

            Dim ds As DataSet = Nothing

            Dim trigger As Integer = 0
            ' When every known parameter is selected, only one request per station is sent, so the
            ' progress total is the station count. Otherwise it is stations times parameters.
            Dim ProgTotal As Integer = (Me.SelectedStations.Count * IIf(Me.SelectedParameters.Count = dictParameters.Count, 1, Me.SelectedParameters.Count))
            ' Only the age of StartDate is checked. For example, a start date 121 days before now
            ' gives Days = 121 and fails before anything is downloaded.
            If Now.Subtract(StartDate).Days > 120 Then
                LastException = New Exception("You can only retrieve data up to 120 days old.")
                Return False
            End If
            For Each iStation As String In Me.SelectedStations

                ' A copy is used so that replacing the list below does not change
                ' SelectedParameters itself.
                Dim stationParameters As List(Of String) = New List(Of String)(Me.SelectedParameters)
                ' Selecting everything is detected by matching counts. The list is then replaced
                ' by one empty entry, which makes the request leave out parameterCd so the service
                ' returns all parameters for the station.
                If stationParameters.Count = dictParameters.Count Then '   If they've selected them all ...
                    stationParameters.Clear()
                    stationParameters.Add("")
                End If
                For Each par As String In stationParameters
                    Dim AltParmName As String = "All parameters"
                    ' The empty entry is not a key in dictParameters, so the progress text keeps
                    ' "All parameters".
                    If dictParameters.ContainsKey(par) Then AltParmName = dictParameters(par).ParmName
                    If (Not Me.SetProgress(trigger, ProgTotal, _
                                           String.Format("Getting results for {0} ({1}); {2} values so far...", _
                                                         iStation, _
                                                         AltParmName, _
                                                         Me.DataCount))) Then Return False

                    ' The query uses startDT and endDT as date-only yyyy-MM-dd values. The
                    ' parameterCd part is appended only when a specific parameter is being
                    ' requested.
                    Dim sUrl As String = _
                        String.Format( _
                            My.Settings.WRDBWebData_gov_usgs_waterservices & "/nwis/iv?sites={0}&startDT={1}&endDT={2}{3}", _
                            iStation.Replace("NWIS:", ""), _
                            StartDate.ToString("yyyy-MM-dd"), _
                            EndDate.ToString("yyyy-MM-dd"), _
                            IIf(par = "", "", "&parameterCd=" & par.Replace("NWIS:", "")) _
                        )

                    ' The Boolean result is not checked here. What happens next depends only on
                    ' the tables left in ds.
                    DownloadNwisData(sUrl, ds)
                    ' The progress counter moves once per request, matching the per-request
                    ' ProgTotal computed above.
                    trigger += 1
                    If ds.Tables.Count = 0 Then
                        Continue For
                    End If
                    If Not ColumnExists(ds, "sitecode", "sitecode_Text") OrElse Not ColumnExists(ds, "variablecode", "variablecode_Text") Then
                        Return False
                    End If

                    ' This local hides the SiteCode property inside the loop.
                    Dim SiteCode As String = ""
                    Dim SiteName As String = ""
                    Dim AgencyCode As String = ""
                    Dim lastNetwork As String = ""
                    Dim ParamCode As String = ""
                    Dim lastUnits As String = ""
                    Dim lastQual As String = ""
                    Dim CensoringCode As String = ""
                    Dim LastDate As DateTime = Now
                    Dim lastvalue As Double = Double.MaxValue
                    For Each timeseries_row As DataRow In ds.Tables("timeseries").Rows
                        For Each sourceinfo_row As DataRow In timeseries_row.GetChildRows("timeseries_sourceInfo")
                            SiteName = GetValue(sourceinfo_row, "sitename", "")
                            For Each sitecode_row As DataRow In sourceinfo_row.GetChildRows("sourceinfo_sitecode")
                                AgencyCode = GetValue(sitecode_row, "agencycode", "")
                                lastNetwork = GetValue(sitecode_row, "network", "")
                                ' Unlike the daily-value path, the network comes from the response
                                ' itself. Keys take the form network:number and may differ from
                                ' the "NWIS:" keys used in dictParameters.
                                SiteCode = lastNetwork & ":" & GetValue(sitecode_row, "sitecode_text", "")
                            Next
                        Next
                        For Each variable_row As DataRow In timeseries_row.GetChildRows("timeseries_variable")
                            For Each variableid_row As DataRow In variable_row.GetChildRows("variable_variablecode")
                                ' The parameter key uses the network of the most recent site code
                                ' read, so site and parameter keys share one prefix.
                                ParamCode = lastNetwork & ":" & GetValue(variableid_row, "variablecode_text", "")
                            Next
                        Next
                        For Each values_row As DataRow In timeseries_row.GetChildRows("timeseries_values")
                            For Each value_row As DataRow In values_row.GetChildRows("values_value")
                                lastQual = GetValue(value_row, "qualifiers", "")
                                LastDate = GetValue(value_row, "datetime", Date.MinValue)
                                Dim sValue As String = GetValue(value_row, "value_text", "")
                                CensoringCode = ""
                                ' The censoring decode and value parsing work the same way as in
                                ' the daily-value method, so the two should be changed together.
                                If sValue.Length > 0 AndAlso Not IsNumeric(sValue) Then
                                    CensoringCode = GetValue(value_row, "censorCode", "")
                                    CensoringCode = CensoringCode.Replace("lt", "<").Replace("gt", ">").Replace("nc", "").Replace("nd", "<").Replace("pnq", "P")
                                    sValue = sValue.Remove(0, 1)
                                End If
                                If IsNumeric(sValue) Then
                                    lastvalue = Val(sValue)
                                Else
                                    lastvalue = Double.MaxValue
                                End If

                                If SiteCode <> "" _
                                AndAlso LastDate <> Date.MinValue _
                                AndAlso ParamCode <> "" _
                                AndAlso (lastvalue <> Double.MaxValue OrElse CensoringCode <> "") Then
                                    ' Instantaneous records carry no agency code and no statistic
                                    ' label, and units are not copied onto dictParameters.
                                    lstData.Add(New clsDataRecord(SiteCode, _
                                                               LastDate, _
                                                               ParamCode, _
                                                               lastvalue, _
                                                               lastQual, _
                                                               CensoringCode, _
                                                               Nothing, _
                                                               Nothing, _
                                                               Nothing, _
                                                               Nothing, _
                                                               Nothing, _
                                                               Nothing, _
                                                               Nothing, _
                                                               Nothing _
                                                           ) _
                                               )
                                    Me.DataCount += 1
                                End If
                            Next
                        Next
                    Next
                Next
            Next
            ' True is returned once every station and parameter request has been attempted,
            ' however many values were kept.
            Return True

        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function
End Class
