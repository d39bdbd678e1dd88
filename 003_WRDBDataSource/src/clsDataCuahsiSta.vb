' Loads a station list from an XML file into an in-memory table during Initialize, then serves it
' one row at a time through Read. Initialize lets DataSet.ReadXml infer tables and relations from
' the file. It then walks each Organization row down to its description and its monitoring
' locations, adding one all-string row per location to mDataTable. Read copies the row at
' mRecordNum into mItems after the base class moves the position, and PercentComplete and Dispose
' work off the same table and count.
Imports System
Imports System.Data
Imports System.IO

''' <summary>
''' A Cuahsi Sta File
''' </summary>
Public Class clsDataCuahsiSta
    Inherits DataSource.clsData

    ''' <summary>
    ''' Holds the tables that ReadXml infers from the file; the relation names passed to
    ''' GetChildRows below depend on that inference.
    ''' </summary>
    Private mDataSet As DataSet = New DataSet
    ''' <summary>
    ''' Flat output table with one String column per field name, filled once by Initialize and
    ''' indexed by mRecordNum in Read.
    ''' </summary>
    Private mDataTable As DataTable = New DataTable
    ''' <summary>
    ''' Row count captured after loading and used only as the divisor in PercentComplete.
    ''' </summary>
    Private mNumRecords As Integer
    Private disposed As Boolean = False

    Public Overrides Sub Initialize(ByVal _AreaOfInterest As String) 'Opens the tables, counts number of records, reads names of fields
        MyBase.Initialize(_AreaOfInterest) 'Just copies values to local variables, nothing is read in from file
        mDataType = clsData.enumDataType.CuashiSta
        mFieldNames.Add("Station_ID")
        mFieldNames.Add("Station_Name")
        mFieldNames.Add("Station_Type")
        mFieldNames.Add("Agency")
        mFieldNames.Add("Agency_Name")
        mFieldNames.Add("Latitude")
        mFieldNames.Add("Longitude")

        For Each lField As String In mFieldNames
            mDataTable.Columns.Add(lField, GetType(System.String))
        Next

        Using lFs As New FileStream(mFilename, FileMode.Open, FileAccess.Read)
            ' ReadXml infers the schema from nested elements and names each relation Parent_Child,
            ' which is what the GetChildRows strings below rely on. If no tables are inferred, no
            ' rows are added and the record count stays zero.
            Dim Readmode As XmlReadMode = mDataSet.ReadXml(lFs)
            If mDataSet.Tables.Count > 0 Then
                For Each lDataRowAgencies As DataRow In mDataSet.Tables("Organization").Rows
                    ' Only the first description row of each organization supplies the agency code
                    ' and formal name, and every location under it shares them.
                    Dim vOriginationDescription As DataRow = lDataRowAgencies.GetChildRows("Organization_OrganizationDescription")(0)
                    Dim lAgency As String = TestNull(vOriginationDescription("OrganizationIdentifier"), "")
                    Dim lAgencyName As String = TestNull(vOriginationDescription("OrganizationFormalName"), "")

                    For Each vlocation In lDataRowAgencies.GetChildRows("Organization_MonitoringLocation")
                        Dim lStaId As String = ""
                        Dim lStaName As String = ""
                        Dim vStaType As String = ""
                        Dim lStaIDq As String = ""
                        Dim lLatitude As String = ""
                        Dim lLongitude As String = ""

                        ' If a location has several identity or position rows, the last one read
                        ' wins; if it has none, the fields stay empty strings.
                        For Each vlocId In vlocation.GetChildRows("MonitoringLocation_MonitoringLocationIdentity")
                            lStaId = TestNull(vlocId("MonitoringLocationIdentifier"), "")
                            lStaName = TestNull(vlocId("MonitoringLocationName"), "")
                            vStaType = TestNull(vlocId("MonitoringLocationTypeName"), "")
                            lStaIDq = TestNull(vlocId("MonitoringLocation_ID"), "")
                        Next
                        For Each vposition In vlocation.GetChildRows("MonitoringLocation_MonitoringLocationGeospatial")
                            lLatitude = TestNull(vposition("LatitudeMeasure"), "")
                            lLongitude = TestNull(vposition("LongitudeMeasure"), "")
                        Next
                        ' Joins the trimmed station and agency codes, so station ABC-1 of agency
                        ' XYZ becomes ABC-1+XYZ and the same station code under two agencies stays
                        ' distinct.
                        Dim lStationID As String = String.Format("{0}+{1}", lStaId.Trim, lAgency.Trim)
                        ' Values must follow the column order of mFieldNames; station type and
                        ' agency code are uppercased, and the rest are only trimmed.
                        mDataTable.Rows.Add(lStationID, lStaName.Trim, vStaType.ToUpper.Trim, lAgency.ToUpper.Trim, lAgencyName.Trim, lLatitude.Trim, lLongitude.Trim)
                    Next
                Next
            End If

        End Using
        mNumRecords = mDataTable.Rows.Count
        ' The file name without its extension becomes the only table name, and it is set as the
        ' active table.
        mActiveTable = System.IO.Path.GetFileNameWithoutExtension(mFilename)
        mTableNames.Add(mActiveTable)
        ActiveTable = mActiveTable
    End Sub

    Public Overrides Function Read() As Boolean 'Reads in the next record and tests to see if there is a record after that. Return false on error or no more data
        Try
            ' The base Read moves mRecordNum forward; an index past the last row ends reading.
            If Not MyBase.Read Or mRecordNum > mDataTable.Rows.Count - 1 Then
                Return False
            End If
            mItems.Clear()
            For lItemNum As Integer = 0 To mDataTable.Columns.Count - 1
                mItems.Add(mDataTable.Rows.Item(mRecordNum).Item(lItemNum))
            Next
            ' The row just filled is a record, the last one too.
            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
        Return False
    End Function

    Public Overrides Function PercentComplete() As Double
        ' Example: with 8 records and mRecordNum 3, (3+1)*100/8 gives 50. With no records, the
        ' Double division gives NaN or Infinity rather than an exception.
        Return (mRecordNum + 1) * 100.0 / mNumRecords
    End Function

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            If disposing Then
                mDataTable.Dispose()
                mDataSet.Dispose()
            End If
        End If
        disposed = True 'Prevent Dispose from being called twice
    End Sub
End Class
