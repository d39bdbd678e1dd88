Imports System.Xml
Imports System.Windows.Forms

''' <summary>
''' Flattens a hierarchical XML dataset into one string table that is then read row by row.
''' </summary>
Public Class clsDataStoretXML

    Inherits clsData
    Private mDataSet As New DataSet
    Private mDataTable As New DataTable
    Private mNumRecords As Integer

    Public Overrides Sub Initialize(ByVal _Filename As String)
        MyBase.Initialize(_Filename)
        mDataType = enumDataType.StoretStaXML

        mFieldNames.Add("Agency")
        mFieldNames.Add("Date_Time")
        mFieldNames.Add("Station_ID")
        mFieldNames.Add("Station_Name")
        mFieldNames.Add("PCode")
        mFieldNames.Add("RCode")
        mFieldNames.Add("Result")
        mFieldNames.Add("Units")
        mFieldNames.Add("Depth_M")
        ' Every column is a string, so the converted depth is stored as text.
        For Each tColumn As String In mFieldNames
            mDataTable.Columns.Add(tColumn, GetType(System.String))
        Next

        Using tFileStream As Object = New System.IO.FileStream(mFilename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim tread As XmlReadMode = mDataSet.ReadXml(tFileStream)

            If mDataSet.Tables.Count > 0 Then

                For Each tOrgRow As DataRow In mDataSet.Tables("Organization").Rows
                    ' Indexing (0) requires every Organization to have a description child. Every
                    ' Activity likewise needs description, location, depth and monitoring-location
                    ' children, or the load throws.
                    Dim tOrg As String = TestNull(tOrgRow.GetChildRows(mDataSet.Relations("Organization_OrganizationDescription"))(0)("OrganizationIdentifier"), "")
                    tOrg = tOrg.Trim
                    For Each tActivityRow As DataRow In tOrgRow.GetChildRows(mDataSet.Relations("Organization_Activity"))
                        Dim tDateTime As String = TestNull(tActivityRow.GetChildRows(mDataSet.Relations("Activity_ActivityDescription"))(0)("ActivityStartDate"), "") & " " & TestNull(tActivityRow.GetChildRows(mDataSet.Relations("Activity_ActivityDescription"))(0)("ActivityStartTime"), "")
                        Dim ActivityLocationRow As DataRow = tActivityRow.GetChildRows(mDataSet.Relations("Activity_ActivityLocation"))(0)
                        Dim DepthAltReferencePointText As String = TestNull(ActivityLocationRow("ActivityDepthAltitudeReferencePointText"), "")
                        Dim ActivityDepthHeightMeasureRow As DataRow = ActivityLocationRow.GetChildRows(mDataSet.Relations("ActivityLocation_ActivityDepthHeightMeasure"))(0)

                        Dim depth As String = TestNull(ActivityDepthHeightMeasureRow("MeasureValue"), "")
                        Dim depthunits As String = TestNull(ActivityDepthHeightMeasureRow("MeasureUnitCode"), "")
                        Dim MonitoringLocationRow As DataRow = tActivityRow.GetChildRows(mDataSet.Relations("Activity_MonitoringLocation"))(0)
                        ' Station IDs are prefixed with the organization, "ORG:STN", so identical
                        ' station IDs from different agencies do not collide.
                        Dim tStation As String = tOrg & ":" & TestNull(MonitoringLocationRow("MonitoringLocationIdentifier"), "")
                        Dim MonitoringLocationName As String = ""
                        ' ReadXml infers columns only from elements present in the file, so
                        ' optional elements must be checked before they are read.
                        If MonitoringLocationRow.Table.Columns.Contains("MonitoringLocationName") Then
                            MonitoringLocationName = TestNull(MonitoringLocationRow("MonitoringLocationName"), "")
                        End If

                        If depth <> "" And depthunits.ToUpper = "FT" Then
                            ' Feet are converted to meters, so 10 ft becomes 3.048. Other units
                            ' pass through unchanged.
                            depth = Val(depth) * 0.3048 'feet to meters
                        End If
                        ' Depth is kept only when it is measured from the surface. Any other
                        ' reference point, or an empty one, blanks it even after conversion.
                        If DepthAltReferencePointText.ToUpper <> "SURFACE" Then
                            depth = ""
                        End If

                        For Each ResultRow As DataRow In tActivityRow.GetChildRows(mDataSet.Relations("Activity_Result"))
                            'attempt to capture less-than data
                            Dim tBracketChar As String = ""
                            ' These relations exist only when ReadXml created both tables, so
                            ' files without detection limits skip the lookup rather than fail on
                            ' it.
                            If mDataSet.Tables.Contains("ResultLabInformation") And mDataSet.Tables.Contains("ResultDetectionQuantitationLimit") Then
                                For Each tResultLabInformationRow As DataRow In ResultRow.GetChildRows("Result_ResultLabInformation")
                                    For Each ResultDetectionQuantitationLimitRow As DataRow In tResultLabInformationRow.GetChildRows("ResultLabInformation_ResultdetectionQuantitationLimit")
                                        ' With several limit rows, the last one read wins.
                                        tBracketChar = TestNull(ResultDetectionQuantitationLimitRow("DetectionQuantitationLimitTypeName"), "")
                                    Next
                                Next
                            End If
                            '"XML descriptions of the four Result child elements, "ResultDepthHeightMeasure", "ResultDetectionQuantitationLimit", "ResultyLabInformation", and "ResultAnalyticalMethod", all have "IntendedForAddition="no". Primary Element "Result" has an element "ResultDetectionConditionText" that is not included with the add-on Schema.  This element may be used to indicate "Not Detected".  Values used for this element should4 coincide with the examples listed on pages 56 and 57 of the WQX Submission Template 2.3.3  Note that "Not Detected, "Present Below Quantification Limit" and "Compound Detected in Blank and Sample" listed as examples of possible values for Result Detection Condition Text are descriptive narrative text values that use underscores in place of blanks.  If values for Result Detection Condition Text do not coincide with a pre-defined controlled vocabulary value, underscores (_) will not be recognized as substitutes for blank spaces."
                            For Each tResultDescriptionRow As DataRow In ResultRow.GetChildRows(mDataSet.Relations("Result_ResultDescription"))
                                Dim CharacteristicName As String = TestNull(tResultDescriptionRow("CharacteristicName"), "")
                                For Each tResultMeasureRow As DataRow In tResultDescriptionRow.GetChildRows(mDataSet.Relations("ResultDescription_ResultMeasure"))
                                    'this is where we look for the non-detects... see "resultdetectionconditiontext"
                                    Dim ResultMeasureValue As String = TestNull(tResultMeasureRow("ResultMeasureValue"), "")
                                    'attempt to capture less-than data
                                    tBracketChar = TestNull(tResultMeasureRow("ResultMeasureQualifierCode"), tBracketChar)   'replace the old tBracketChar value only if ResultMeasureQualifierCode isn't set
                                    'ResultSampleFractionText
                                    Dim ResultSampleFractionText As String = ""
                                    If tResultDescriptionRow.Table.Columns.IndexOf("ResultSampleFractionText") <> -1 Then
                                        ResultSampleFractionText = TestNull(tResultDescriptionRow("ResultSampleFractionText"), "")
                                    End If
                                    Dim MeasureUnitCode As String = TestNull(tResultMeasureRow("MeasureUnitCode"), "")
                                    ' The parameter code joins name, fraction and unit with
                                    ' semicolons, e.g. "Phosphorus;Total;mg/l". Results that
                                    ' differ only in fraction or unit stay distinct.
                                    Dim tPcode As String = CharacteristicName.Trim & ";" & ResultSampleFractionText.Trim & ";" & MeasureUnitCode.Trim
                                    ' Qualifier text becomes one character. Anything starting with
                                    ' "Lower", containing "Detection" or starting with "Not
                                    ' Detected" maps to "<", anything starting with "Upper" maps
                                    ' to ">", and any other text keeps only its first letter. For
                                    ' example, "Lower Reporting Limit" becomes "<".
                                    If tBracketChar.StartsWith("Lower") Or tBracketChar.Contains("Detection") Or tBracketChar.StartsWith("Not Detected") Then
                                        tBracketChar = "<"
                                    ElseIf tBracketChar.StartsWith("Upper") Then
                                        tBracketChar = ">"
                                    ElseIf tBracketChar <> "" Then
                                        tBracketChar = tBracketChar.Substring(0, 1)
                                    End If
                                    ' A row is written only when it has a qualifier or a numeric
                                    ' value. A non-numeric value with no qualifier is dropped.
                                    If (tBracketChar <> "" OrElse (ResultMeasureValue <> "" AndAlso IsNumeric(ResultMeasureValue))) Then
                                        mDataTable.Rows.Add(tOrg.Trim, tDateTime, tStation.Trim, MonitoringLocationName.Trim, tPcode, tBracketChar, ResultMeasureValue, MeasureUnitCode.Trim, depth.Trim)
                                    End If
                                Next
                            Next
                        Next
                    Next
                Next

            End If
        End Using

        mNumRecords = mDataTable.Rows.Count 'this is not accurate, because it includes duplicates
        mActiveTable = System.IO.Path.GetFileNameWithoutExtension(mFilename)
        mTableNames.Add(mActiveTable)
        ActiveTable = mActiveTable
    End Sub

    Public Overrides Function Read() As Boolean
        Try
            If Not MyBase.Read() Or mRecordNum > mDataTable.Rows.Count - 1 Then Return False

            mItems.Clear()
            For iCol As Integer = 0 To mDataTable.Columns.Count - 1
                mItems.Add(CStr(mDataTable.Rows(mRecordNum)(iCol)))
            Next

            ' The row just loaded is a record, the last one too.
            Read = True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    Public Overrides Function PercentComplete() As Double
        ' Dividing by count minus one makes the last zero-based record report 100.
        PercentComplete = mRecordNum * 100 / (mNumRecords - 1)
    End Function

#Region " IDisposable Support"

    ' Track whether Dispose has been called.
    Private disposed As Boolean = False

    ' IDisposable
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                mDataTable.Dispose()
                mDataSet.Dispose()
            End If

            ' Release unmanaged resources. If disposing is false, 
            ' only the following code is executed.

        End If

        ' Setting the flag makes later calls skip disposal.
        Me.disposed = True
    End Sub

#End Region

End Class
