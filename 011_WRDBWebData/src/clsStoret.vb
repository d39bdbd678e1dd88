' Fetches water-quality stations, parameter groups, result counts and results from three web
' services, and stores them in the dictionaries and list inherited from clsWebProvider.
' GetStations searches the AreaOfInterest rectangle and fills dictStations and dictAgencies.
' GetParameters fills dictParameters with fixed groups. GetResultCount and GetResults then use
' SelectedStations, SelectedParameters, StartDate and EndDate, so stations and parameters must be
' loaded first. Each public method resets LastException and Cancelled, and on error it stores the
' exception and returns False instead of throwing.
Imports System.Data
Imports System.Xml
Imports WRDB.Project
Imports WRDB.DataSource
Imports System.Drawing

Public Class clsStoret
    Inherits clsWebProvider

    ''' <summary>
    ''' Each proxy is created with the instance and reused by every call to its service.
    ''' </summary>
    Private WithEvents StoretRes As New WRDB.WebData.StoretResult.StoretResultService
    Private WithEvents StoretSta As New WRDB.WebData.StoretStation.StationService
    Private WithEvents StoretPrj As New WRDB.WebData.StoretProject.ProjectCatalogService
#Region "Properties"
    Public Overrides ReadOnly Property Description() As String
        Get
            Return "The USEPA STORET/WQX (U.S. Environmental Protection Agency, Storage & Retrieval/Water Quality Exchange) web service provides native access to water quality data collected by the EPA and numerous other agencies. For more information see http://www.epa.gov/storet."
        End Get
    End Property
    Public Overrides ReadOnly Property URL() As String
        Get
            Return "http://www.epa.gov/storet"
        End Get
    End Property
#End Region
#Region "Methods"
    ''' <summary>
    ''' NameFilter is a case-insensitive substring test on the station name, so "creek" matches "Big
    ''' Creek". dictParameters is cleared here too, so GetParameters has to run again afterwards.
    ''' </summary>
    Public Overrides Function GetStations(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            dictStations.Clear()
            dictAgencies.Clear()
            dictParameters.Clear()
            ' An exception from the project query goes to the Catch below and leaves all three
            ' dictionaries empty.
            If Not GetSeries() Then Return False

            Dim ds As New DataSet
            Dim area As RectangleF = AreaOfInterest
            Dim xmlstr As String = ""
            ' Only the first node returned is parsed. ReadXml infers tables from the nested
            ' elements and names each relation Parent_Child, and the GetChildRows calls below
            ' depend on those names.
            xmlstr = StoretSta.getStationsForMap(area.Top, area.Bottom, area.Left, area.Right)(0).OuterXml
            ds.ReadXml(New System.IO.StringReader(xmlstr))
            If ds.Tables.Count > 0 Then
                Dim row As DataRow
                Dim childrow As DataRow
                Dim agencycode As String
                Dim agencyname As String
                For Each row In ds.Tables("Organization").Rows
                    ' Only the first description row of each organization is read; an organization
                    ' without one throws here and fails the whole call.
                    childrow = row.GetChildRows("Organization_OrganizationDescription")(0)
                    agencycode = TestNull(childrow("OrganizationIdentifier"), "")
                    agencyname = TestNull(childrow("OrganizationFormalName"), "")
                    For Each locationrow As DataRow In row.GetChildRows("Organization_MonitoringLocation")
                        Dim stationcode As String = ""
                        Dim stationname As String = ""
                        Dim stationtype As String = ""
                        Dim stationindex As String = ""
                        Dim lat As String = ""
                        Dim lng As String = ""
                        Dim locdesc As String = ""
                        ' If a location has several identity rows, the last one sets the values.
                        ' locdesc is never filled, so it is passed on empty.
                        For Each idrow As DataRow In locationrow.GetChildRows("MonitoringLocation_MonitoringLocationIdentity")
                            stationcode = TestNull(idrow("MonitoringLocationIdentifier"), "")
                            stationname = TestNull(idrow("MonitoringLocationName"), "")
                            stationtype = TestNull(idrow("MonitoringLocationTypeName"), "")
                            stationindex = TestNull(idrow("MonitoringLocation_ID"), "")
                        Next
                        For Each geoloc As DataRow In locationrow.GetChildRows("MonitoringLocation_MonitoringLocationGeospatial")
                            lat = TestNull(geoloc("LatitudeMeasure"), "")
                            lng = TestNull(geoloc("LongitudeMeasure"), "")
                        Next

                        ' The key joins agency and station code, so agency "A1" with station "S9"
                        ' gives "A1:S9", and the same station code under two agencies stays
                        ' distinct. For repeated keys, the first station is kept.
                        Dim stationkey As String = agencycode & ":" & stationcode
                        If (NameFilter = "" OrElse stationname.ToUpper.Contains(NameFilter.ToUpper)) Then
                            If Not dictStations.ContainsKey(stationkey) Then
                                dictStations.Add(stationkey, New clsStation(stationcode, stationkey, stationname, stationtype, agencycode, agencyname, lat, lng, "", locdesc, "", ""))
                            End If
                            ' An agency is added only when at least one of its stations passes the
                            ' name filter.
                            If Not dictAgencies.ContainsKey(agencycode) Then dictAgencies.Add(agencycode, New clsAgency(agencycode, agencyname))
                        End If
                    Next
                Next
            End If

            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Queries project info for the same rectangle into a local DataSet. It returns True whenever
    ''' no exception is thrown.
    ''' </summary>
    Private Function GetSeries() As Boolean
        Cancelled = False


        Dim ds As New DataSet
        Dim area As RectangleF = AreaOfInterest
        Dim xmlstr As String = ""
        xmlstr = StoretPrj.getProjectInfoByLatLong(area.Top, area.Bottom, area.Left, area.Right)(0).OuterXml
        ds.ReadXml(New System.IO.StringReader(xmlstr))

        Return True


    End Function

    ''' <summary>
    ''' NameFilter is ignored, and each group name serves as key, code and name.
    ''' </summary>
    Public Overrides Function GetParameters(Optional ByVal NameFilter As String = "") As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            dictParameters.Clear()
            'WARNING: StoreT does not have a list of parameters, less list all
            For pc As Integer = 1 To 5
                ' Choose is 1-based, so pc = 1 gives "Physical" and pc = 5 gives "Other".
                Dim ParameterGroup As String = Choose(pc, "Physical", "Microbiological", "Nutrient", "Metal", "Other")
                dictParameters.Add(ParameterGroup, New clsParameter("", ParameterGroup, ParameterGroup, ParameterGroup, "", 0, Now, Now, "", "", ""))
            Next

            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Makes one service request per station and parameter pair and appends the rows to lstData.
    ''' DataCount is not reset here, so the count in the progress text continues from its value
    ''' before the call.
    ''' </summary>
    Public Overrides Function GetResults() As Boolean
        Try
            LastException = Nothing
            Cancelled = False

            lstData.Clear()
            Dim profile As String = "regular"

            ' When every known parameter is selected, each station gets a single request with an
            ' empty parameter name. For example, 5 of 5 selected gives parameterLimit 0 and one
            ' request, while 2 of 5 gives two requests.
            Dim AllParameters As Boolean = (dictParameters.Count = SelectedParameters.Count)

            For sta As Integer = 0 To SelectedStations.Count - 1
                ' SelectedStations holds the agency:code keys. A key missing from dictStations
                ' throws, and the call returns False.
                Dim site As clsStation = dictStations(SelectedStations(sta))

                Dim parameterLimit As Integer = IIf(AllParameters, 0, SelectedParameters.Count - 1)
                For pcount As Integer = 0 To parameterLimit
                    Dim ParameterName As String = If(AllParameters, "", SelectedParameters(pcount))

                    ' Example: with 3 stations and 2 parameters, station index 1 reports steps
                    ' 2 and 3 of 6. A False return from SetProgress means cancel, and the results
                    ' gathered so far stay in lstData.
                    If SetProgress((sta * (parameterLimit + 1)) + pcount, (SelectedStations.Count * (parameterLimit + 1)), "Getting results for " & SelectedStations(sta) & IIf(ParameterName <> "", " (" & ParameterName & ")", "") & "; " & DataCount & " values so far...") = False Then Return False
                    Dim xmlFileName As String
                    With site
                        ' Dates are formatted with the invariant culture, so 5 March 2010 is
                        ' always sent as 03/05/2010 whatever the machine's locale. The empty
                        ' arguments leave the other filters unset.
                        Dim myXml As XmlNode() = StoretRes.getResults(.AgencyCode, .SiteID, "", StartDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), EndDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), "", "", "", "", ParameterName, "", profile)
                        ' Every request writes to the same temporary file, which is deleted once
                        ' it has been read.
                        xmlFileName = System.String.Format("{0}\Storet.xml", clsProject.TempPath)
                        SaveXML(myXml(0), xmlFileName)

                        Dim GS1 As New DataSource.clsDataStoretXML
                        GS1.Initialize(xmlFileName)
                        Do While GS1.Read
                            Dim PCode As String = GS1.Items("PCode")
                            Dim ParameterCode As String = PCode                               'WARNING: Returned code is the same as returned name
                            ' Parameter codes found in the results are added to dictParameters,
                            ' with the code upper-cased as the name, so later all-parameter checks
                            ' compare against this larger set.
                            If dictParameters.ContainsKey(ParameterCode) = False Then dictParameters.Add(ParameterCode, New clsParameter("", ParameterCode, ParameterCode.ToUpper, ParameterCode, "", 0, Now, Now, "", "", ""))
                            Dim StationCode As String = GS1.Items("Station_ID")
                            Dim Qualifier As String = ""
                            Dim Result As String = GS1.Items("Result")
                            ' A non-numeric result is taken to start with a one-character
                            ' qualifier: "<0.5" gives Qualifier "<" and Result "0.5". If what
                            ' remains is still not numeric, it is stored as it is.
                            If Result.Length > 0 AndAlso Not IsNumeric(Result) Then
                                Qualifier = Result.Substring(0, 1)
                                Result = Result.Remove(0, 1)
                            End If
                            lstData.Add(New clsDataRecord(StationCode, GS1.Items("Date_Time"), ParameterCode, Result, Nothing, Qualifier, Nothing, GS1.Items("Depth_M"), Nothing, Nothing, Nothing, Nothing, Nothing, Nothing))
                            DataCount += 1
                        Loop
                        GS1.Close()
                        GS1.Dispose()
                        My.Computer.FileSystem.DeleteFile(xmlFileName)
                    End With
                Next
            Next



            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Groups the selected stations by agency and sends one comma-separated site list per agency
    ''' and parameter, adding each returned count to DataCount. For example, selected stations S1
    ''' and S2 of agency A1 are sent together as "S1,S2".
    ''' </summary>
    Public Overrides Function GetResultCount(ByVal QuickCount As Boolean) As Boolean
        Try
            LastException = Nothing
            Cancelled = False
            DataCount = 0
            Dim profile As String = "regular"

            For Each agency As clsAgency In dictAgencies.Values
                Dim agencycode As String = agency.AgencyCode
                Dim sites As String = ""
                For Each site As clsStation In dictStations.Values
                    If SelectedStations.Contains(site.StationID) Then
                        With site
                            If .AgencyCode = agencycode Then
                                sites &= IIf(sites = "", "", ",") & .SiteID
                            End If
                        End With
                    End If
                Next
                ' Agencies with no selected station are skipped, so no request is made for them.
                If sites <> "" Then
                    Dim AllParameters As Boolean = (dictParameters.Count = SelectedParameters.Count)
                    Dim parameterLimit As Integer = IIf(AllParameters, 0, SelectedParameters.Count - 1)
                    For pcount As Integer = 0 To parameterLimit
                        Dim ParameterName As String = If(AllParameters, "", SelectedParameters(pcount))
                        ' Progress starts again from 0 for each agency and counts only the
                        ' parameter loop.
                        If SetProgress(pcount, parameterLimit, "Getting result count...") = False Then Return False
                        DataCount += StoretRes.getResultCount(agencycode, sites, "", StartDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), EndDate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture), "", "", "", "", ParameterName, "", profile)
                    Next
                End If
            Next

            Return True
        Catch ex As Exception
            LastException = ex
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Creates the target directory if it is missing, then overwrites the file with the node's
    ''' outer XML.
    ''' </summary>
    Private Sub SaveXML(ByVal Xml As XmlNode, ByVal FileName As String)
        Dim RawXmlPath As String = System.IO.Path.GetDirectoryName(FileName)
        If My.Computer.FileSystem.DirectoryExists(RawXmlPath) = False Then My.Computer.FileSystem.CreateDirectory(RawXmlPath)

        Dim writer As New IO.StreamWriter(FileName, False)
        writer.Write(Xml.OuterXml)
        writer.Close()

    End Sub
#End Region
End Class
