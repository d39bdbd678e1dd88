' Loads a station XML file into a flat table of seven text columns, one row per monitoring
' location, and serves those rows through Read. Initialize lets DataSet.ReadXml infer the tables
' and relations, then walks each Organization to its first description row. From there it visits
' each monitoring location with its identity and geospatial rows. The file counts as a single
' table named after the file.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data
Imports System.Data.Common

Public Class clsDataStoretStaXML
    Inherits clsData

#Region " Variables "
    ''' <summary>
    ''' Holds the tables that ReadXml infers; the relation names used below are the Parent_Child
    ''' names it generates.
    ''' </summary>
    Private mDataSet As New DataSet()
    ''' <summary>
    ''' The flat result, with columns in the order of mFieldNames.
    ''' </summary>
    Private mDataTable As New DataTable()
    Private mNumRecords As Integer

#End Region

#Region " Public Methods "
    Private disposed As Boolean = False

    Public Overrides Sub Initialize(ByVal _Filename As String)
        MyBase.Initialize(_Filename)
        Me.mDataType = clsData.enumDataType.StoretXML

        mFieldNames.Add("Station_ID")
        mFieldNames.Add("Station_Name")
        mFieldNames.Add("Station_Type")
        mFieldNames.Add("Agency")
        mFieldNames.Add("Agency_Name")
        mFieldNames.Add("Latitude")
        mFieldNames.Add("Longitude")

        'Set up table
        For Each s As String In mFieldNames
            mDataTable.Columns.Add(s, GetType(String))
        Next

        ' ReadWrite sharing lets the file open even while another program has it open for writing.
        ' Because fs is typed as Object under Option Strict Off, the ReadXml overload is chosen at
        ' run time.
        Using fs As Object = New FileStream(mFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim lReadMode As XmlReadMode = mDataSet.ReadXml(fs)

            If mDataSet.Tables.Count > 0 Then

                For Each dtrOrg As DataRow In mDataSet.Tables("Organization").Rows
                    ' Index 0 expects every Organization to have a description row; its identifier
                    ' and formal name apply to all of that organization's stations.
                    Dim dtrOD As DataRow = dtrOrg.GetChildRows("Organization_OrganizationDescription")(0)
                    Dim lAgency As String = CStr(TestNull(dtrOD("OrganizationIdentifier"), ""))
                    Dim lAgencyName As String = CStr(TestNull(dtrOD("OrganizationFormalName"), ""))

                    For Each dtrML As DataRow In dtrOrg.GetChildRows("Organization_MonitoringLocation")
                        Dim lStationID As String = ""
                        Dim lStationName As String = ""
                        Dim lStationType As String = ""
                        Dim lLocationID As String = ""
                        Dim lLatitude As String = ""
                        Dim lLongitude As String = ""

                        'Get Station Data
                        For Each dtrMLI As DataRow In dtrML.GetChildRows("MonitoringLocation_MonitoringLocationIdentity")
                            ' When several identity or geospatial rows exist, the values from the
                            ' last one are kept.
                            lStationID = CStr(TestNull(dtrMLI("MonitoringLocationIdentifier"), ""))
                            lStationName = CStr(TestNull(dtrMLI("MonitoringLocationName"), ""))
                            lStationType = CStr(TestNull(dtrMLI("MonitoringLocationTypeName"), ""))
                            lLocationID = CStr(TestNull(dtrMLI("MonitoringLocation_ID"), ""))
                        Next

                        For Each dtrMLG As DataRow In dtrML.GetChildRows("MonitoringLocation_MonitoringLocationGeospatial")
                            lLatitude = CStr(TestNull(dtrMLG("LatitudeMeasure"), ""))
                            lLongitude = CStr(TestNull(dtrMLG("LongitudeMeasure"), ""))
                        Next

                        ' The key joins station and agency, for example ST01 and AG give ST01+AG,
                        ' so one station ID used by two agencies stays as two rows.
                        Dim lKey As String = String.Format("{0}+{1}", lStationID.Trim, lAgency.Trim)

                        ' Station type and agency are uppercased, and every value is trimmed.
                        mDataTable.Rows.Add(New Object() {lKey, lStationName.Trim, lStationType.ToUpper.Trim, lAgency.ToUpper.Trim, lAgencyName.Trim, lLatitude.Trim, lLongitude.Trim})
                    Next
                Next
            End If
        End Using
        mNumRecords = mDataTable.Rows.Count

        mActiveTable = IO.Path.GetFileNameWithoutExtension(mFilename)
        mTableNames.Add(mActiveTable)

        ActiveTable = mActiveTable
    End Sub

    Public Overrides Function Read() As Boolean
        Try
            'do this first to read the first line
            If Not MyBase.Read Or mRecordNum > mDataTable.Rows.Count - 1 Then Return False 'NO MORE DATA

            mItems.Clear()

            For I As Integer = 0 To mDataTable.Columns.Count - 1
                mItems.Add(CStr(mDataTable.Rows(Me.mRecordNum).Item(I)))
            Next

            ' The row just filled is a record, the last one too.
            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    Public Overrides Function PercentComplete() As Double
        ' Divides by the last row index, so with 5 rows, record 4 gives 100.
        Return mRecordNum * 100.0 / (mNumRecords - 1)
    End Function

    'Use close() to close all open files.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                ' Only a Dispose call releases the tables; disposed is set either way.
                mDataTable.Dispose()
                mDataSet.Dispose()
            End If
        End If
        disposed = True
    End Sub

#End Region
End Class
