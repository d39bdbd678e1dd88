' Reads tables from .DB, .DBF, .MDB, .XLS, .XLSX and .XLSM files through OLE DB and serves them
' one row at a time as text items. Initialize builds the connection string from the extension and
' lists the tables. Setting ActiveTable loads the field names, a row count and the distinct
' station IDs and PCODEs, then opens the reader that Read walks. Setting ActiveStationID reopens
' that reader filtered to one station, so ActiveTable must be set first. One shared connection
' holds one open reader at a time, so the setters and GetDataTable close the current reader before
' running their own commands.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Data
Imports System.Data.Common
Imports System.Data.OleDb


Public Class clsDataOleDB
    Inherits clsData

    ''' <summary>
    ''' Opened for the schema in Initialize and by the setters and GetDataTable; closed by Read at
    ''' the end of the rows.
    ''' </summary>
    Private mConnection As OleDbConnection
    ''' <summary>
    ''' Read walks this reader over the active table or station; it is replaced each time
    ''' ActiveTable or ActiveStationID is set.
    ''' </summary>
    Private mDataReader As OleDbDataReader
    ''' <summary>
    ''' Row count of the active table, or of the active station once one is set; PercentComplete
    ''' divides by it.
    ''' </summary>
    Private mNumRecords As Integer
    ''' <summary>
    ''' True for .XLS, .XLSX and .XLSM; sheet names then lose their trailing $ in the list and
    ''' regain it in the ActiveTable setter.
    ''' </summary>
    Private mIsExcel As Boolean

    Private disposed As Boolean

    Public Sub New()
        MyBase.New()
        mIsExcel = False
        disposed = False
    End Sub

    Public Overrides Sub Initialize(ByVal _Filename As String)
        MyBase.Initialize(_Filename)
        Me.mDataType = clsData.enumDataType.OleDB

        'Open connection
        Dim oleDB As New OleDbConnectionStringBuilder()
        ' Jet is the default provider, and only .XLSX and .XLSM switch to ACE below. A name with
        ' none of these extensions gets no data source and takes the single-table branch further
        ' down.
        oleDB.Provider = "Microsoft.Jet.OLEDB.4.0"

        ' .DB and .DBF point the data source at the folder, and the file name becomes the table.
        ' Example: C:\data\wq.DB is uppercased to C:\DATA\WQ.DB, giving source C:\DATA\ and table
        ' WQ.
        If mFilename.EndsWith(".DB", StringComparison.OrdinalIgnoreCase) Then       'Paradox file
            mFilename = mFilename.ToUpper
            oleDB("Extended Properties") = "Paradox 7.x"
            oleDB.DataSource = Path.GetDirectoryName(mFilename) & "\"
        ElseIf mFilename.EndsWith(".DBF", StringComparison.OrdinalIgnoreCase) Then  'dBase
            oleDB("Extended Properties") = "dBASE IV"
            oleDB.DataSource = Path.GetDirectoryName(mFilename) & "\"
        ElseIf mFilename.EndsWith(".MDB", StringComparison.OrdinalIgnoreCase) Then  'Access mdb file
            oleDB.DataSource = mFilename
        ElseIf mFilename.EndsWith(".XLS", StringComparison.OrdinalIgnoreCase) Then  'Excel file
            ' HDR=YES takes the first sheet row as column names; IMEX=1 reads mixed-type columns
            ' as text.
            oleDB("Extended Properties") = "Excel 8.0;HDR=YES;IMEX=1;MAXSCANROWS=15;READONLY=FALSE"
            oleDB.DataSource = mFilename
            mIsExcel = True
        ElseIf mFilename.EndsWith(".XLSX", StringComparison.OrdinalIgnoreCase) Or _
               mFilename.EndsWith(".XLSM", StringComparison.OrdinalIgnoreCase) Then 'Excel file

            oleDB.Provider = "Microsoft.ACE.OLEDB.12.0"
            oleDB("Extended Properties") = "Excel 12.0;HDR=YES;IMEX=1;MAXSCANROWS=15;READONLY=FALSE"
            oleDB.DataSource = mFilename
            mIsExcel = True
        End If
        mConnection = New OleDbConnection(oleDB.ConnectionString)
        oleDB = Nothing

        'Load table names to list mTableNames
        If mFilename.EndsWith(".MDB", StringComparison.OrdinalIgnoreCase) Or _
           mFilename.EndsWith(".XLS", StringComparison.OrdinalIgnoreCase) Or _
           mFilename.EndsWith(".XLSX", StringComparison.OrdinalIgnoreCase) Or _
           mFilename.EndsWith(".XLSM", StringComparison.OrdinalIgnoreCase) Then

            Dim cTable As DataTable
            ' The connection is open only while the schema is read; the ActiveTable setter reopens
            ' it later.
            mConnection.Open()
            cTable = mConnection.GetSchema("Tables")
            For Each dtrRow As DataRow In cTable.Rows
                Dim tableName As String = RemoveBrackets(CStr(dtrRow("Table_Name")))
                If mIsExcel Then 'MS eliminates the $ when write a sheet.
                    ' Example: the schema entry Data$ is listed as Data, which the ActiveTable
                    ' setter turns back into [Data$].
                    tableName = tableName.Replace("$", "")
                End If

                Dim tableType As String = CStr(dtrRow("Table_Type"))
                ' Only TABLE and BASE TABLE rows are kept, so views and system tables are skipped.
                ' The Contains check keeps a single entry when two schema names become equal once
                ' the $ is removed.
                If (tableType.ToUpper = "TABLE" Or tableType.ToUpper = "BASE TABLE") And Not mTableNames.Contains(tableName) Then
                    mTableNames.Add(RemoveBrackets(tableName))
                End If
            Next
            mConnection.Close()
        Else 'Paradox file, where the table is the filename
            ' Assigning through the property opens the single table at once. mActiveTable then
            ' holds the setter's bracketed form, which is stripped before the name is listed.
            ' Multi-table files have no active table until the caller sets one.
            Me.ActiveTable = IO.Path.GetFileNameWithoutExtension(mFilename)
            mTableNames.Add(RemoveBrackets(mActiveTable))
        End If
    End Sub

    Public Overrides Function Read() As Boolean
        Try
            If Not MyBase.Read Then Return False 'NO MORE DATA

            mItems.Clear()
            With Me.mDataReader
                If .Read Then
                    For I As Integer = 0 To .FieldCount - 1
                        ' Dates are formatted by column name. A column named DATE uses
                        ' MyDateFormat, TIME uses the short time pattern "t", and any other name
                        ' is rounded and shown in MyDateTimeFormat.
                        If .GetFieldType(I) Is GetType(Date) And Not .IsDBNull(I) Then
                            If .GetName(I).ToUpper = "DATE" Then 'no time, just a date
                                mItems.Add(.GetDateTime(I).ToString(modCommon.MyDateFormat))
                            ElseIf .GetName(I).ToUpper = "TIME" Then
                                mItems.Add(.GetDateTime(I).ToString("t"))
                            Else
                                mItems.Add(RoundDateTime(.GetDateTime(I)).ToString(modCommon.MyDateTimeFormat))
                            End If
                        ElseIf .IsDBNull(I) Then
                            mItems.Add("")
                        Else
                            ' CR LF pairs, lone CRs and tabs are removed from all other values, so
                            ' a text value split over two lines by CR LF comes back as one run of
                            ' text.
                            mItems.Add(CStr(.GetValue(I).ToString.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbTab, "")))
                        End If
                    Next
                    Return True
                Else
                    ' After the last row the connection is closed; the setters and GetDataTable
                    ' reopen it when they find it closed.
                    Me.mConnection.Close()
                End If
                Return False
            End With
        Catch ex As Exception
            ' Any error is reported through ErrorMsg and ends reading as if no rows were left.
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    Public Overrides Sub Rewind()
        MyBase.Rewind()
        ' The stored name is bracketed; it is cleared so the setter opens the table's reader again.
        Dim Name As String = RemoveBrackets(MyBase.ActiveTable)
        mActiveTable = ""
        ActiveTable = Name
    End Sub

    Public Overrides Property ActiveTable() As String
        Get
            Return MyBase.ActiveTable
        End Get
        Set(ByVal Name As String)
            If mActiveTable = Name Then Return 'Already active

            If mIsExcel Then 'MS eliminates the $ when write a sheet.
                ' Example: Sheet1 and 'Sheet1$' both become [Sheet1$]. Names from other files are
                ' only bracketed, so WQ becomes [WQ].
                Name = String.Format("[{0}$]", Name.Replace("'", "").Replace("$", ""))
            Else
                Name = String.Format("[{0}]", Name)
            End If
            MyBase.ActiveTable = Name

            ' An open connection still holds the previous reader, and that reader must be closed
            ' before new commands can run.
            If mConnection.State = ConnectionState.Open Then mDataReader.Close()
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()

            'load field names
            mFieldNames.Clear()
            Dim cmd As New OleDbCommand(String.Format("SELECT * FROM {0}", Name), mConnection)
            Dim DataReader As OleDbDataReader
            ' SchemaOnly returns the column names without fetching any rows.
            DataReader = cmd.ExecuteReader(CommandBehavior.SchemaOnly)
            If DataReader Is Nothing Then Return

            For I As Integer = 0 To DataReader.FieldCount - 1
                mFieldNames.Add(DataReader.GetName(I))
            Next
            DataReader.Close()

            'Count number of records
            cmd = New OleDbCommand(String.Format("SELECT COUNT(*) FROM {0}", Name), mConnection)
            ' This whole-table COUNT(*) feeds PercentComplete until a station is chosen.
            mNumRecords = CInt(cmd.ExecuteScalar)

            'populate list of station IDs
            mStationIDs.Clear()
            ' Station IDs are distinct non-null values read as text and sorted as strings, so "10"
            ' comes before "9". The first one goes into the field directly, which skips the
            ' filtered requery that the ActiveStationID setter would run.
            If ContainsFieldName("STATION_ID") Then
                cmd = New OleDbCommand(String.Format("SELECT DISTINCT STATION_ID FROM {0}", Name), mConnection)
                DataReader = cmd.ExecuteReader
                While DataReader IsNot Nothing AndAlso DataReader.Read()
                    If Not DataReader.IsDBNull(0) Then
                        mStationIDs.Add(CStr(DataReader.GetValue(0)))
                    End If
                End While
                DataReader.Close()
                mStationIDs.Sort()
                If mStationIDs.Count > 0 Then mActiveStationID = mStationIDs(0)
            End If

            'populate list of PCodes
            mPCodes.Clear()
            If ContainsFieldName("PCODE") Then
                cmd = New OleDbCommand(String.Format("SELECT DISTINCT PCODE FROM {0}", Name), mConnection)
                DataReader = cmd.ExecuteReader
                While DataReader IsNot Nothing AndAlso DataReader.Read()
                    If Not DataReader.IsDBNull(0) Then
                        ' A numeric PCODE column is read as text, as the station IDs are.
                        mPCodes.Add(CStr(DataReader.GetValue(0)))
                    End If
                End While
                DataReader.Close()
                mPCodes.Sort()
            End If

            'set active table
            cmd = New OleDbCommand(String.Format("SELECT * FROM {0}", Name), mConnection)
            mDataReader = cmd.ExecuteReader
        End Set
    End Property

    Public Overrides Property ActiveStationID() As String
        Get
            Return MyBase.ActiveStationID
        End Get
        Set(ByVal StatID As String)
            MyBase.ActiveStationID = StatID

            ' mDataReader must already exist here, so ActiveTable has to be set before any
            ' station.
            If Not mDataReader.IsClosed Then mDataReader.Close()
            If mConnection.State = ConnectionState.Closed Then mConnection.Open()

            'Count number of records
            Dim cmd As New OleDbCommand(String.Format("SELECT COUNT(*) FROM {0} WHERE Station_ID=?", mActiveTable), mConnection)
            ' A null ID is sent as an empty string.
            cmd.Parameters.AddWithValue("Station_ID", If(StatID, ""))
            mNumRecords = CInt(cmd.ExecuteScalar)

            ' If the station has no rows, GROUP BY returns no row and mMinDate and mMaxDate keep
            ' their earlier values. 1/1/1901 is the value handed to TestNull for a null result.
            cmd = New OleDbCommand(String.Format("SELECT MIN(Date_Time),MAX(Date_Time) FROM {0} WHERE Station_ID=? GROUP BY Station_ID", mActiveTable), mConnection)
            cmd.Parameters.AddWithValue("Station_ID", If(StatID, ""))
            Dim DataReader As DbDataReader
            DataReader = cmd.ExecuteReader
            If Not DataReader Is Nothing And DataReader.Read() Then
                mMinDate = CDate(TestNull(DataReader.GetValue(0), CDate("1/1/1901")))
                mMaxDate = CDate(TestNull(DataReader.GetValue(1), CDate("1/1/1901")))
            End If
            DataReader.Close()

            cmd = New OleDbCommand(String.Format("SELECT DISTINCT PCODE FROM {0} WHERE Station_ID=?", mActiveTable), mConnection)
            cmd.Parameters.AddWithValue("Station_ID", If(StatID, ""))
            DataReader = cmd.ExecuteReader
            mPCodes.Clear()
            While Not DataReader Is Nothing And DataReader.Read()
                If Not DataReader.IsDBNull(0) Then mPCodes.Add(CStr(DataReader.GetValue(0)))
            End While
            DataReader.Close()
            cmd.Dispose()

            ' From here on, Read walks only this station's rows.
            cmd = New OleDbCommand(String.Format("SELECT * FROM {0} WHERE Station_ID=?", mActiveTable), mConnection)
            cmd.Parameters.AddWithValue("Station_ID", If(StatID, ""))
            mDataReader = cmd.ExecuteReader
        End Set
    End Property

    ''' <summary>
    ''' Shadows hides the base GetDataTable instead of overriding it, so a call through a clsData
    ''' reference runs the base version. The StationID must be among the active table's station IDs
    ''' and DATE_TIME must exist, or an ApplicationException is thrown.
    ''' </summary>
    Public Shadows Function GetDataTable(ByVal StationID As String, ByVal PCode As String) As DataTable
        'Example of getting data into a table from http://msdn.microsoft.com/en-us/library/ms971481.aspx

        If Not mStationIDs.Contains(StationID) Then Throw New ApplicationException("OleDB table does not contain the station: " & StationID)
        Dim idxResult As Integer = -1
        If ContainsFieldName(PCode) Then
            idxResult = FieldIndex(PCode)
        Else
            If Not (ContainsFieldName("PCODE") And ContainsFieldName("RESULT")) Then
                Throw New ApplicationException("OleDB table does not contain the column: " & PCode)
            End If
        End If

        Dim idxDate As Integer = -1

        If ContainsFieldName("DATE_TIME") Then
            idxDate = Me.FieldIndex("DATE_TIME")
        Else
            Throw New ApplicationException("OleDB table does not contain the column: DATE_TIME")
        End If

        Dim cTable As DataTable = SetupDataTable(clsData.enumDataTableColumns.Station_Result)

        ' The connection holds one open reader at a time, and Read closes it at the end of the rows.
        If mDataReader IsNot Nothing AndAlso Not mDataReader.IsClosed Then mDataReader.Close()
        If mConnection.State = ConnectionState.Closed Then mConnection.Open()
        Dim lCommand As New OleDbCommand()
        lCommand.Connection = mConnection
        ' The PCODE/RESULT layout is used whenever both columns exist, even if PCode is also a
        ' column name. Example: for PCode DO this filters on PCODE = DO, and the other layout
        ' selects DATE_TIME, DO AS RESULT. Parameters are added in the order of the ? marks.
        If ContainsFieldName("PCODE") And ContainsFieldName("RESULT") Then
            lCommand.CommandText = String.Format("SELECT DATE_TIME,RESULT FROM {0} WHERE STATION_ID=? AND PCODE=? ORDER BY DATE_TIME", ActiveTable)
            lCommand.Parameters.AddWithValue("STATION_ID", If(StationID, ""))
            lCommand.Parameters.AddWithValue("PCODE", If(PCode, ""))
        Else
            lCommand.CommandText = String.Format("SELECT DATE_TIME,{0} AS RESULT FROM {1} WHERE STATION_ID=? ORDER BY DATE_TIME", PCode, ActiveTable)
            lCommand.Parameters.AddWithValue("STATION_ID", If(StationID, ""))
        End If

        Dim DataReader As OleDbDataReader = lCommand.ExecuteReader
        While Not DataReader Is Nothing And DataReader.Read()
            ' Each row holds DATE_TIME and then RESULT as read, in date order.
            cTable.Rows.Add(New Object() {DataReader.GetValue(0), DataReader.GetValue(1)})
        End While
        DataReader.Close()

        Return cTable
    End Function

    Public Overrides Function PercentComplete() As Double
        ' Example: record 50 of 200 gives 25.
        Return mRecordNum * 100.0 / mNumRecords
    End Function

    Public Overrides Sub Close()
        ' The base close runs first, then the reader is closed before its connection.
        MyBase.Close()
        If mDataReader IsNot Nothing Then mDataReader.Close()
        mConnection.Close()
    End Sub

    'Use close() to close all open files.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not disposed Then
            ' Only a Dispose call releases the connection; disposed is set either way, so a second
            ' call does nothing.
            If disposing Then
                mDataReader = Nothing
                mConnection.Dispose()
                mConnection = Nothing
            End If
        End If
        disposed = True
    End Sub

End Class
