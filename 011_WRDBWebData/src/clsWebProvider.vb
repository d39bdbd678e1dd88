Imports WRDB.Project
Imports System.Data
Imports System.Drawing
Imports WRDB.WebData.HISCentral


Public MustInherit Class clsWebProvider

    '//REQUIRED override properties and methods for MustInherit classes

    '--A description of the webprovider
    Public MustOverride ReadOnly Property Description() As String

    '--The address for the web provider
    Public MustOverride ReadOnly Property URL() As String

    '--Gets a list of stations as shorthand Station records
    Public MustOverride Function GetStations(Optional ByVal NameFilter As String = "") As Boolean

    '--Gets a list of parameters as Parameter object records
    Public MustOverride Function GetParameters(Optional ByVal NameFilter As String = "") As Boolean

    '--Begins the recordset of data that will return data as string(0 to 11) arrays
    '--"AreaOfInterest" must be set before calling this
    Public MustOverride Function GetResults() As Boolean

    '--Any common 'NEW' code goes here that all classes that instantiate this object will automatically run
    Protected Sub New()

    End Sub

    '--The following properties and methods are universal to all web providers.  Generally you're setting the spatial,
    Public Property SelectedCountryAbbrev As String

    Public Property SelectedStateAbbrev As String

    '--Must use upper left longitude(X1), upper left latitude(Y1), lower right longitude(X2), lower right latitude(Y2)
    '--Keep in mind that Longitude is negative from the Prime Meridian in North America
    Public Overridable Property AreaOfInterest As RectangleF

    '--A little syntactic sugar, not really necessary for properly setting the AreaOfInterest parameter
    Public Sub SetAreaOfInterest(ByVal AOI As RectangleF)
        ' Clears the error and cancel state left by a previous query before a new one starts.
        Me.LastException = Nothing
        Me.Cancelled = False
        Me.AreaOfInterest = AOI
    End Sub

    Public Sub Initialize(ByVal _StartDate As Date, ByVal _EndDate As Date, ByVal _NCDCDataType As enumNCDCDataType, ByVal _SelectedCountry As String, ByVal _SelectedState As String, ByVal _SelectedNetworkIDs As List(Of Integer), ByVal _SelectedStations As List(Of String), ByVal _SelectedParameters As List(Of String), ByVal _SelectedSeries As List(Of HISCentral.SeriesRecord))
        Me.StartDate = _StartDate
        Me.EndDate = _EndDate
        Me.NCDCDataType = _NCDCDataType

        ' Codes are looked up only for NCDC and only when both names are given. Item throws
        ' KeyNotFoundException if a name is not a key in the parsed list. The country is
        ' uppercased first; the state is used as given.
        If Me.ProviderType = enumProviderType.Ncdc AndAlso _SelectedCountry <> "" And _SelectedState <> "" Then
            Me.SelectedCountryAbbrev = WebData.clsWebProvider.GetCountryCodes.Item(_SelectedCountry.ToUpper)
            Me.SelectedStateAbbrev = WebData.clsWebProvider.GetStateCodes.Item(_SelectedState)
        End If

        ' The caller's lists are stored by reference, so later changes to them are seen here.
        Me.SelectedNetworkIDs = _SelectedNetworkIDs
        Me.SelectedStations = _SelectedStations
        Me.SelectedParameters = _SelectedParameters
        Me.SelectedSeries = _SelectedSeries
        Me.LastException = Nothing
        Me.Cancelled = False
    End Sub

    Public Property StartDate As Date
    Public Property EndDate As Date

    '--Allows filtering by stations/parameters or limiting to the top few records
    Public Property SelectedStations As List(Of String) = New List(Of String)
    Public Property SelectedParameters As List(Of String) = New List(Of String)
    Public Property SelectedSeries As List(Of HISCentral.SeriesRecord) = New List(Of HISCentral.SeriesRecord)
    Public Property SelectedNetworkIDs As List(Of Integer) = New List(Of Integer)

    Public Property DataCount As Integer
    Public Property LastException As Exception


    '--Returns a count of records to be downloaded based on the spatial and temporal criteria in the provider
    Public Overridable Function GetResultCount(ByVal QuickCount As Boolean) As Boolean
        ' -1 means the count is unknown; the base class does not query the service.
        DataCount = -1
        Return True
    End Function

    '--Provides the capability to return data on a schedule and on multiple threads
    '--Basically GetResults is called by a scheduler on a separate timer
    '--When the scheduler calls GetResults the class depositing the data must post the data to the lstData object
    Public lstData As New List(Of Project.clsDataRecord)

    '--Contains a list of agencies available in Storet.  This is populated after calling GetStations and usually includes less than what's available
    Public Class clsAgency
        Public Sub New(ByVal _AgencyCode As String, ByVal _AgencyName As String)
            Me.AgencyCode = _AgencyCode
            Me.AgencyName = _AgencyName
        End Sub

        Public AgencyCode As String
        Public AgencyName As String

        Public Color As String
        Public Letter As String
    End Class
    Public dictAgencies As New Dictionary(Of String, clsAgency)

    '--Contains a list of stations. This is populated after calling GetStations and includes all available stations regardless of date
    Public Class clsStation
        Public Sub New(ByVal _SiteID As String, ByVal _StationID As String, ByVal _StationName As String, ByVal _StationType As String, ByVal _AgencyCode As String, ByVal _AgencyName As String, ByVal _Latitude As String, ByVal _Longitude As String, Optional ByVal _FIPSCode As String = "", Optional ByVal _HUC As String = "", Optional ByVal _Elevation As String = "", Optional ByVal _Remarks As String = "")
            ' Every string argument except FIPSCode and HUC must be non-null, since Trim is called
            ' on it directly. Those two pass through TestNull, so null or empty becomes "".
            Me.SiteID = _SiteID.Trim
            Me.StationID = _StationID.Trim
            Me.StationName = _StationName.Trim
            Me.StationType = _StationType.Trim
            Me.AgencyCode = _AgencyCode.Trim
            Me.AgencyName = _AgencyName.Trim
            Me.Latitude = _Latitude.Trim
            Me.Longitude = _Longitude.Trim
            Me.FIPSCode = clsWebProvider.TestNull(_FIPSCode, "").Trim
            Me.HUC = clsWebProvider.TestNull(_HUC, "").Trim
            Me.Elevation = _Elevation.Trim
            Me.Remarks = _Remarks.Trim
        End Sub


        Public SiteID As String
        Public StationID As String
        Public StationName As String
        Public StationType As String
        Public AgencyCode As String
        Public AgencyName As String
        Public Latitude As String
        Public Longitude As String

        Public FIPSCode As String
        Public HUC As String
        Public Elevation As String
        Public Remarks As String

    End Class

    ''' <summary>
    ''' Sorted by key, so stations come out in key order.
    ''' </summary>
    Public dictStations As New SortedDictionary(Of String, clsStation)

    '--Contains a list of parameters. this is populated after calling GetStations and includes all available parameters regardless of date
    Public Class clsParameter
        Public Sub New(ByVal _SiteID As String, ByVal _ParmID As String, ByVal _PCode As String, ByVal _ParmName As String, ByVal _Units As String, ByVal _Count As Integer, ByVal _StartDate As Date, ByVal _EndDate As Date, Optional ByVal _WQX_CharacteristicName As String = "", Optional ByVal _WQX_ResultSampFraction As String = "", Optional ByVal _WQX_ResultMeasureUnit As String = "")
            Me.SiteID = _SiteID
            Me.ParmID = _ParmID
            Me.PCode = _PCode
            Me.ParmName = _ParmName
            Me.Units = _Units
            Me.Count = _Count
            Me.StartDate = _StartDate
            Me.EndDate = _EndDate
            Me.WQX_CharacteristicName = _WQX_CharacteristicName
            Me.WQX_ResultSampFraction = _WQX_ResultSampFraction
            Me.WQX_ResultMeasureUnit = _WQX_ResultMeasureUnit
        End Sub

        Public SiteID As String
        Public ParmID As String
        Public PCode As String
        Public ParmName As String
        Public Units As String
        Public Count As Integer
        Public StartDate As Date
        Public EndDate As Date

        '--NWIS qw- and dv files seem to have these fields, may be useful later
        Public WQX_CharacteristicName As String
        Public WQX_ResultSampFraction As String
        Public WQX_ResultMeasureUnit As String

    End Class

    Public dictParameters As New SortedDictionary(Of String, clsParameter)

    '--Contains valid page field values for use in building query strings throughout the app
    Public Class clsValidate
        Public Sub New(ByVal _FieldName As String, ByVal _ValidValue As String)
            Me.FieldName = _FieldName
            Me.ValidValue = _ValidValue
        End Sub

        Public FieldName As String
        Public ValidValue As String
    End Class
    Public dictValidates As New Dictionary(Of String, clsValidate)


    Public ProviderType As enumProviderType
    Public NCDCDataType As enumNCDCDataType

    Public Enum enumNCDCDataType
        Daily
        ISH
        ISD
    End Enum

    Public Enum enumProviderType
        Storet
        NwisQW
        NwisDV
        NwisIV
        Ncdc
        Cuahsi
        GaIcis
    End Enum


    '--Checks the DataSet before trying to find a ColumnName
    Protected Function ColumnExists(ByRef Dataset As DataSet, ByVal TableName As String, ByVal ColumnName As String) As Boolean
        ' AndAlso stops before indexing Tables or Columns when the DataSet or table is absent.
        ColumnExists = (Not Dataset Is Nothing AndAlso Dataset.Tables.Contains(TableName) AndAlso Dataset.Tables(TableName).Columns.Contains(ColumnName))
    End Function

    '--Avoids throwing exceptions when excluding columns in the data file
    Protected Function GetValue(ByVal dr As DataRow, ByVal ColumnName As String, Optional ByVal DefaultValue As String = "") As String
        ' A missing column, or a column that is present but holds DBNull, yields DefaultValue.
        If dr.Table.Columns.Contains(ColumnName) AndAlso Not IsDBNull(dr.Item(ColumnName)) Then Return CStr(dr.Item(ColumnName)) Else Return DefaultValue
    End Function


    '--Returns the value, or the default value when the value is null, empty or the minimum single value
    Public Shared Function TestNull(ByVal Value As Object, ByVal DefaultValue As Object) As Object
        ' Type tests come before the comparisons, so only strings are compared to "" and only
        ' numeric values to Single.MinValue, which is treated like null.
        Return If(IsDBNull(Value) OrElse IsNothing(Value) OrElse (TypeOf Value Is String AndAlso Value = "") OrElse (IsNumeric(Value) AndAlso Value = Single.MinValue), DefaultValue, Value)
    End Function


    Protected Sub AddValidate(ByVal FieldName As String, ByVal ValidValue As String)
        Dim dictKey As String = FieldName & " ~ " & ValidValue
        ' The key joins field and value, so the same value under two fields is kept twice. Empty
        ' values and repeated pairs are ignored.
        If ValidValue <> "" AndAlso Not dictValidates.ContainsKey(dictKey) Then dictValidates.Add(dictKey, New clsValidate(FieldName, ValidValue))
    End Sub


    '//NCDC Common Methods-----------------------------------------------------------------------------------------------
    Public Shared Function GetCountryCodes() As Dictionary(Of String, String)

        '--Parse each delimited value
        Dim dict As New Dictionary(Of String, String)
        Dim sPair() As String
        Dim sLine As String
        ' Line feeds are removed and the text is split on carriage returns, so CRLF and bare CR
        ' endings both parse. "AL;ALABAMA" gives key "AL" and value "ALABAMA". A line without
        ' exactly one ";" is skipped, and a repeated first field makes Add throw.
        For Each sLine In My.Resources.CountryCodes.Replace(vbLf, "").Split(vbCr)
            sPair = sLine.Split(";"c)
            If sPair.Length = 2 Then dict.Add(sPair(0), sPair(1))
        Next

        Return dict

    End Function

    Public Shared Function GetStateCodes() As Dictionary(Of String, String)

        '--Parse each delimited value
        Dim dict As New Dictionary(Of String, String)
        Dim sPair() As String
        Dim sLine As String
        For Each sLine In My.Resources.StateCodes.Replace(vbLf, "").Split(vbCr)
            sPair = sLine.Split(";"c)
            If sPair.Length = 2 Then dict.Add(sPair(0), sPair(1))
        Next

        Return dict

    End Function

    ''' <summary>
    ''' Creates the concrete provider for the type and records that type on it, which Initialize
    ''' checks.
    ''' </summary>
    Public Shared Function GetWebProvider(ByVal ProviderType As clsWebProvider.enumProviderType) As clsWebProvider
        Dim wp As clsWebProvider = Nothing
        Select Case ProviderType
            Case clsWebProvider.enumProviderType.Cuahsi : wp = New clsCuahsi
            Case clsWebProvider.enumProviderType.GaIcis : wp = New clsIcis
            Case clsWebProvider.enumProviderType.NwisDV : wp = New clsNwisDv
            Case clsWebProvider.enumProviderType.NwisIV : wp = New clsNwisIV
            Case clsWebProvider.enumProviderType.NwisQW : wp = New clsNwisQw
            Case clsWebProvider.enumProviderType.Ncdc : wp = New clsNcdc
            Case clsWebProvider.enumProviderType.Storet : wp = New clsStoret
        End Select
        ' Every enumProviderType member needs a Case above. Otherwise wp stays Nothing and this
        ' line throws NullReferenceException.
        wp.ProviderType = ProviderType
        Return wp
    End Function

    '-------------------------------------------------------------------------------------------------------------------
    '--Allows linking of other tables based on state or county criteria. Just setting the SelectedXCode value to ""
    '--should make all records available in the child table
    '-------------------------------------------------------------------------------------------------------------------
    Public Property dictFIPS As Dictionary(Of String, String)

#Region "Progress Reporting and Cancellation Routines"
    Private ProgressPct As Integer
    Private ProgressText As String
    Private ProgressUpdated As Boolean = False
    Protected Function SetProgress(ByVal Count As Integer, ByVal MaxCount As Integer, ByVal Text As String) As Boolean
        ProgressUpdated = True
        ' MaxCount of 0 is treated as 1, so a zero total cannot divide by zero. CInt rounds half
        ' to even: Count 3 of MaxCount 8 gives 37.5, shown as 38. A False return means Cancel was
        ' called and the caller should stop.
        ProgressPct = CInt(Count * 100.0 / IIf(MaxCount = 0, 1, MaxCount))
        ProgressText = Text
        Return Not Cancelled
    End Function
    Protected Function SetProgress(ByVal Text As String) As Boolean
        ' Text-only updates report 0 percent.
        Return SetProgress(0, 1, Text)
    End Function

    ''' <summary>
    ''' Returns True only once per SetProgress call, because the flag is cleared here. With no new
    ''' update it returns False and leaves Pct and Text unchanged, so a polling caller sees each
    ''' update once.
    ''' </summary>
    Public Function GetProgress(ByRef Pct As Integer, ByRef Text As String) As Boolean
        If ProgressUpdated Then
            Pct = ProgressPct
            Text = ProgressText
            ProgressUpdated = False
            Return True
        End If
    End Function

    ''' <summary>
    ''' Set by Cancel and read by SetProgress. SetAreaOfInterest and Initialize reset it to False.
    ''' </summary>
    Public Property Cancelled As Boolean = False
    Public Sub Cancel()
        Me.Cancelled = True
    End Sub

#End Region

    Protected Function DownloadNwisData(ByVal URL As String, ByRef ds As DataSet) As Boolean
        '--Download the file from the web to a temporary file.
        Dim sFileName As String = My.Computer.FileSystem.GetTempFileName
        Try
            '--Download the contents to a temporary file
            '--Delete the file and return a ds with no tables if no information was available from the Source
            ds = New DataSet
            ' ds is replaced before downloading, so every return gives the caller a DataSet, empty
            ' if nothing was read.
            If Not Me.DownloadWebPage(URL, sFileName) Then Return DownloadNotFound
            ds.ReadXml(sFileName)
            Return True
        Catch ex As Exception
            If ex.Message.Contains("(404)") Then
                Return True
            Else
                Return False
            End If
        Finally
            ' The temporary file is removed on every path, including failures.
            My.Computer.FileSystem.DeleteFile(sFileName)
        End Try
    End Function

    Protected Function DownloadNwisData(ByVal URL As String, ByRef FileContents As String) As Boolean
        '--Download the file from the web to a temporary file.
        Dim sFileName As String = ""
        Try
            '--Download the contents to a temporary file
            sFileName = My.Computer.FileSystem.GetTempFileName
            If Not Me.DownloadWebPage(URL, sFileName) Then Return False
            FileContents = My.Computer.FileSystem.ReadAllText(sFileName)
            Return True
        Catch ex As Exception
            ' On any exception the caller gets an empty string rather than stale contents.
            FileContents = ""
            Return False
        Finally
            If sFileName <> "" Then My.Computer.FileSystem.DeleteFile(sFileName)
        End Try
    End Function

    Private DownloadNotFound As Boolean = False

    '--Downloads a webpage to the filesystem
    Protected Function DownloadWebPage(ByVal URL As String, ByVal FileName As String) As Boolean

        '--Update the URL to include HTTP:// if it's not there already
        If Not UCase(URL) Like "HTTP://*" AndAlso Not UCase(URL) Like "HTTPS://*" Then URL = "http://" & URL

        '--Attempt to connect to the URL.  On exception, return false because a connection could not be established and the data is not available.

        DownloadNotFound = False
        Try
            Dim WebRequest As System.Net.HttpWebRequest = CType(Net.WebRequest.Create(New Uri(URL)), Net.HttpWebRequest)
            With WebRequest
                '--Allow for timeout of server request after one (1) minute of no response.
                .Timeout = 60000

                '--The server returns the website to the Response object, which is stored in the Stream and copied
                '--to a file
                Using Response As Net.WebResponse = .GetResponse
                ' FileMode.Create overwrites the empty file GetTempFileName already made.
                Using localFile As New System.IO.FileStream(FileName, System.IO.FileMode.Create)
                Using responseStream As System.IO.Stream = Response.GetResponseStream

                '--Buffer that reads/writes 1k for each loop.
                Dim buffer(1023) As Byte

                '--Read the response stream into the buffer.  When there are no more characters to read, end the stream.
                Dim bytesRead As Integer = responseStream.Read(buffer, 0, buffer.Length)
                ' Read returns 0 only at the end of the stream, so a short read does not end the
                ' copy early.
                Do While bytesRead > 0
                    localFile.Write(buffer, 0, bytesRead)
                    bytesRead = responseStream.Read(buffer, 0, buffer.Length)
                Loop
                localFile.Close()
                responseStream.Close()
                End Using
                End Using
                End Using
            End With
            Return True
        Catch ex As Net.WebException
            ' Only WebException is caught here; a malformed URL or a file error reaches the
            ' caller.
            DownloadNotFound = TypeOf ex.Response Is Net.HttpWebResponse AndAlso CType(ex.Response, Net.HttpWebResponse).StatusCode = Net.HttpStatusCode.NotFound
            Return False
        End Try

    End Function


    Public dictNetworks As New Dictionary(Of String, HISCentral.ServiceInfo)
    Public dictSeries As New SortedDictionary(Of String, HISCentral.SeriesRecord)


End Class
