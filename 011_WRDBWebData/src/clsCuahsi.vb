' Connects the web-provider framework to the HIS Central catalog and to WaterOneFlow value
' services. Setting the area of interest loads the networks inside that box. GetStations then
' fetches the series catalog for the selected networks, box and date range into dictSeries and
' derives stations and agencies from it. GetParameters narrows that same catalog to the selected
' stations. GetResultCount and GetResults work on the selected series, and GetResults calls each
' series' own service to read its values into lstData. Order matters: networks come before
' stations, and GetStations must run before GetParameters, because only GetStations refills
' dictSeries.
Imports System.IO
Imports System.Text
Imports System.Drawing

Imports WRDB.Database

Public Class clsCuahsi
    Inherits WRDB.WebData.clsWebProvider

    ''' <summary>
    ''' Client for the per-series value service; GetResults repoints its Url for every series.
    ''' </summary>
    Private WithEvents Cuahsi As New WRDB.WebData.Cuahsi.WaterOneFlow
    ''' <summary>
    ''' Catalog client, used for both the network list and the series catalog.
    ''' </summary>
    Private WithEvents HISCentralService As New WRDB.WebData.HISCentral.hiscentral

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "CUAHSI (Consortium of Universities for the Advancement of Hydrologic Science, Inc.) provides web services to access many types of data including USEPA STORET water quality data, NWS NCDC weather data, USGS NWIS streamflow, water quality, and groundwater levels, and many other national, regional and local data repositories. For information see: http://his.cuahsi.org."

        End Get
    End Property

    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://his.cuahsi.org"
        End Get
    End Property

    Public Overrides Property AreaOfInterest() As System.Drawing.RectangleF
        Get
            Return MyBase.AreaOfInterest
        End Get
        Set(ByVal value As System.Drawing.RectangleF)
            MyBase.AreaOfInterest = value
            ' Cancelled is cleared at the start of this setter and of every query method.
            Me.Cancelled = False

            ' An empty area leaves the current network list unchanged.
            If value.IsEmpty Then
            Else
                ' The catalog box is passed as Left, Top, Right, Bottom. A non-empty area
                ' replaces every network. Each network is keyed by its NetworkName.
                Dim objServices As WRDB.WebData.HISCentral.ServiceInfo() = HISCentralService.GetServicesInBox2( _
                   AreaOfInterest.Left, AreaOfInterest.Top, AreaOfInterest.Right, AreaOfInterest.Bottom)

                Me.dictNetworks.Clear()
                For intCnt As Integer = 0 To objServices.Length - 1

                    Me.dictNetworks.Add(objServices(intCnt).NetworkName, objServices(intCnt))
                Next
            End If
        End Set
    End Property

    Public Overrides Function GetStations(Optional ByVal NameFilter As String = ""
                                          ) As Boolean

        Me.Cancelled = False

        ' Stations, agencies and parameters are all cleared, so parameters built from the previous
        ' catalog do not outlive a new station query.
        Me.dictStations.Clear()
        Me.dictAgencies.Clear()
        Me.dictParameters.Clear()

        Dim objSeries As WRDB.WebData.HISCentral.SeriesRecord

        ' GetSeries refills dictSeries. False here means no network is selected or the catalog
        ' returned no series, and the three lists stay empty. Catalog exceptions propagate to the
        ' caller.
        If Not Me.GetSeries Then Return False

        For Each objSeries In dictSeries.Values

            With objSeries
                Dim strStationKey As String = .location
                ' Stations are keyed by location, so the first series seen for a location defines
                ' the station and later series at that site are skipped.
                If Not Me.dictStations.ContainsKey(strStationKey) Then
                    Dim strNetwork As String = .ServCode
                    Dim strAgency As String = .ServCode
                    Dim strDescription As String = ""
                    Dim strHUC8 As String = ""
                    Dim strCountyFIPS As String = ""

                    ' The agency name is the network's catalog title when the last area query
                    ' returned that network; otherwise it is the raw service code.
                    If Me.dictNetworks.ContainsKey(strNetwork) Then
                        strAgency = Me.dictNetworks.Item(strNetwork).Title
                    End If

                    ' Case-insensitive substring match on the site name; e.g. filter "river" keeps
                    ' "LITTLE RIVER AT X". An empty filter keeps every site.
                    If NameFilter = "" OrElse .Sitename.ToUpper.Contains(NameFilter.ToUpper) Then
                        Me.dictStations.Add(strStationKey, New WRDB.WebData.clsWebProvider.clsStation(.location, .location, .Sitename, "", strNetwork, strAgency, .latitude, .longitude, _
                                                strCountyFIPS, "", "", ""))

                        ' Agencies are keyed by network code and are added only for stations that
                        ' passed the filter.
                        If Not Me.dictAgencies.ContainsKey(strNetwork) Then
                            Me.dictAgencies.Add(strNetwork, New clsAgency(strNetwork, strAgency))
                        End If
                    End If
                End If
            End With
        Next

        Return True

    End Function

    Public Overrides Function GetParameters(Optional ByVal NameFilter As String = ""
                                            ) As Boolean

        Me.Cancelled = False

        ' Uses dictSeries from the last GetStations call; the catalog is not fetched again here.
        Me.dictParameters.Clear()

        For Each objSeries As WRDB.WebData.HISCentral.SeriesRecord In dictSeries.Values

            With objSeries
                Dim strKey As String = .VarCode
                Dim strStationKey As String = .location

                ' Only series located at a selected station are considered.
                If Me.SelectedStations.Contains(strStationKey) Then
                    If NameFilter = "" OrElse .VarName.ToUpper.Contains(NameFilter.ToUpper) Then
                        ' Keyed by VarCode alone, so when several selected stations carry the same
                        ' variable, the first series reached supplies the value count and the
                        ' begin and end dates.
                        If Not Me.dictParameters.ContainsKey(strKey) Then
                            Me.dictParameters.Add(strKey, New WRDB.WebData.clsWebProvider.clsParameter( _
                                .location, .VarCode, _
                                strKey, .VarName, _
                                "", .ValueCount, CDate(.beginDate), CDate(.endDate), _
                                "", "", ""))
                        End If
                    End If
                End If

            End With
        Next

        Return True

    End Function

    Public Overrides Function GetResultCount(ByVal QuickCount As Boolean) As Boolean

        Me.Cancelled = False

        ' The quick count is the sum of the catalog ValueCount of each selected series; otherwise
        ' the count stays unknown (-1) as the base sets it.
        MyBase.GetResultCount(QuickCount)
        If QuickCount Then
            ' Reset before summing; e.g. two selected series with ValueCount 120 and 30 give
            ' DataCount 150.
            DataCount = 0

            ' retrieve value count from series catalog of datasets
            For Each objSeries As WRDB.WebData.HISCentral.SeriesRecord In SelectedSeries

                With objSeries
                    DataCount += .ValueCount
                End With

            Next

        End If

        Return True
    End Function

    Public Overrides Function GetResults() As Boolean

        Me.Cancelled = False

        ' Running total of values read across all series, shown in the progress text.
        Dim lngPrvProgress As Integer = 0
        Me.lstData.Clear()
        Dim intCnt As Integer = 0

        For Each objSeries As WRDB.WebData.HISCentral.SeriesRecord In SelectedSeries

            With objSeries
                ' The label uses the first 25 characters of the site name plus the concept
                ' keyword, or the variable name when the keyword is empty. A False from
                ' SetProgress ends the run with False and keeps the records already added.
                If Not SetProgress(intCnt, SelectedSeries.Count - 1, String.Format("Getting results for {0} ({1}); {2} values so far...", Strings.Left(.Sitename, 25), IIf(.conceptKeyword = "", .VarName.Trim, .conceptKeyword.Trim), lngPrvProgress)) Then Return False

                intCnt += 1

                ' Each series can come from a different server, so the client's Url is set to that
                ' series' service address before every call.
                Me.Cuahsi.Url = .ServURL

                Dim aDataSet As New DataSet

                ' Start and end are sent as midnight timestamps formatted in invariant culture.
                Dim strSeriesResponse As String = Me.Cuahsi.GetValues( _
                   .location, .VarCode, _
                       StartDate.ToString("yyyy-MM-ddT00:00:00", System.Globalization.CultureInfo.InvariantCulture), EndDate.ToString("yyyy-MM-ddT00:00:00", System.Globalization.CultureInfo.InvariantCulture), "")

                ' The XML reply is loaded into a DataSet whose tables are inferred from element
                ' names; element text lands in columns with a _Text suffix.
                aDataSet.ReadXml(New System.IO.MemoryStream( _
                                 New System.Text.UTF8Encoding().GetBytes(strSeriesResponse)))

                ' If the site code or variable code is missing, the method returns False at once
                ' and skips any remaining series.
                If Not ColumnExists(aDataSet, "sitecode", "sitecode_Text") OrElse _
                   Not ColumnExists(aDataSet, "variablecode", "variablecode_Text") _
                   Then Return False

                With aDataSet
                    Dim strLocationID As String = ""

                    With .Tables("sitecode").Rows(0)
                        ' The location ID joins network and site code with a colon; e.g. network A
                        ' and code 123 give A:123.
                        strLocationID = .Item("Network") & ":" & .Item("sitecode_Text")
                    End With

                    Dim strLocationName As String = aDataSet.Tables("sourceInfo").Rows(0).Item("siteName")

                    'site.variable.variableCode.#text
                    Dim strKey As String = ""

                    With .Tables("variablecode").Rows(0)
                        ' The parameter key is vocabulary:code. When the variable reports a data
                        ' type, /DataType= and that type are appended; e.g. V:10 becomes
                        ' V:10/DataType=X.
                        strKey = .Item("vocabulary") & ":" & .Item("variablecode_Text")
                    End With

                    With .Tables("variable").Rows(0)
                        Dim strVariableDataType As String = ""
                        If ColumnExists(aDataSet, "variable", "dataType") Then strVariableDataType = CStr(clsWebProvider.TestNull(.Item("dataType"), ""))
                        If Not String.IsNullOrEmpty(strVariableDataType) Then
                            strKey &= "/DataType=" & .Item("dataType")
                        Else
                            Debug.Print("not")
                        End If
                    End With

                    Dim strName As String = aDataSet.Tables("variable").Rows(0).Item("variableName")

                    Dim strUnitID As String = ""

                    ' Units stay empty when the reply has no unit abbreviation.
                    If ColumnExists(aDataSet, "units", "unitsAbbreviation") Then _
                        strUnitID = aDataSet.Tables("units").Rows(0).Item("unitsAbbreviation")

                    ' No method ID is read from the reply, so every record carries an empty one.
                    Dim strMethodID As String = ""

                    ' Rows are read only when both IDs were built and the value table has both
                    ' timestamp and text columns; otherwise this series adds no records.
                    If strLocationID <> "" AndAlso strKey <> "" AndAlso _
                       ColumnExists(aDataSet, "value", "DateTime") AndAlso _
                       ColumnExists(aDataSet, "value", "Value_Text") Then
                        With .Tables("value")
                            For intRow As Integer = 0 To .Rows.Count - 1
                                Dim datSampleDate As Date = CDate(.Rows(intRow).Item("DateTime"))
                                Dim strValue As String = .Rows(intRow).Item("Value_Text")

                                Dim strFlag As String = ""
                                If ColumnExists(aDataSet, "value", "censorCode") Then strFlag = CStr(clsWebProvider.TestNull(.Rows(intRow).Item("censorCode"), ""))
                                ' Censor codes become flags by substring replacement: lt and nd
                                ' turn into <, gt into >, nc is dropped, and pnq turns into P.
                                If strFlag <> "" Then strFlag = strFlag.Replace("lt", "<").Replace("gt", ">").Replace("nc", "").Replace("nd", "<").Replace("pnq", "P")

                                Me.lstData.Add(New WRDB.Project.clsDataRecord(strLocationID, datSampleDate, strKey, _
                                                                      strValue, Nothing, strFlag, Nothing, strMethodID, Nothing, Nothing, Nothing, _
                                                                      Nothing, Nothing, Nothing))

                                lngPrvProgress += 1

                            Next

                            'Add units from results
                            If Me.dictParameters.ContainsKey(strKey) Then
                                ' Units reach a parameter only when its catalog key, the VarCode,
                                ' equals the composed result key above.
                                Me.dictParameters(strKey).Units = strUnitID
                            End If
                        End With
                    End If

                End With
            End With
        Next

        Return True
    End Function

    Private Function GetSeries() As Boolean

        Dim objSeries() As WRDB.WebData.HISCentral.SeriesRecord

        Try
            ' Cleared first, so any False return leaves an empty series list.
            Me.dictSeries.Clear()

            If Me.SelectedNetworkIDs.Count = 0 Then Return False

            ' Box axes run from Left to Right for x and from Top to Bottom for y of the area
            ' rectangle.
            Dim objBox As New WRDB.WebData.HISCentral.Box
            With objBox
                .xmin = AreaOfInterest.Left
                .xmax = AreaOfInterest.Right

                .ymin = AreaOfInterest.Top
                .ymax = AreaOfInterest.Bottom
            End With

            ' Catalog dates are sent as MM/dd/yyyy in invariant culture, unlike the timestamp
            ' format GetResults uses.
            objSeries = Me.HISCentralService.GetSeriesCatalogForBox(objBox, "", Me.SelectedNetworkIDs.ToArray, _
                                                         Me.StartDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), Me.EndDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture))

            If objSeries.Length = 0 Then Return False

            Dim lstAgencies As New List(Of String)

            For intCnt As Integer = 0 To objSeries.Length - 1

                ' The series key joins service code, variable name, location, sample medium, data
                ' type, value type and time units with slashes. Catalog entries that match on all
                ' seven collapse to the first one.
                Dim strKey As String = objSeries(intCnt).ServCode & "/" & _
                                       objSeries(intCnt).VarName & "/" & _
                                       objSeries(intCnt).location & "/" & _
                                       objSeries(intCnt).samplemedium & "/" & _
                                       objSeries(intCnt).datatype & "/" & _
                                       objSeries(intCnt).valuetype & "/" & _
                                       objSeries(intCnt).timeunits

                If Not Me.dictSeries.ContainsKey(strKey) Then
                    Me.dictSeries.Add(strKey, objSeries(intCnt))
                End If

                If Not lstAgencies.Contains(objSeries(intCnt).ServCode) Then
                    lstAgencies.Add(objSeries(intCnt).ServCode)
                End If

            Next

        Catch ex As Exception
            ' Rethrown unchanged, so callers see catalog failures as exceptions rather than as
            ' False.
            Throw
        End Try

        Return True
    End Function

End Class
