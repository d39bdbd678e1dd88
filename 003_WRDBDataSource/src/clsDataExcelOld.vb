' Reads a worksheet of an Excel workbook through OLE DB as a sequence of records for the clsData
' base class. Initialize builds a connection string from the file's extension, lists the
' workbook's sheets, and selects the first sheet through ActiveTable. The ActiveTable setter calls
' Rewind, which rebuilds the connection, counts the rows and opens a data reader. Read then
' advances that reader one row at a time into mItems. Initialize must run before any other member,
' because Rewind and Read depend on the connection and reader it sets up.
Imports System.Data.OleDb
Imports System.Threading
Imports System.IO

Public Class clsDataExcelOld
    Inherits clsData

    ''' <summary>
    ''' Replaced with a new connection on every Rewind, so references to an older instance go stale.
    ''' </summary>
    Private mConnection As OleDbConnection
    Private mCommand As OleDbCommand
    Private mDataReader As OleDbDataReader
    ''' <summary>
    ''' Row count from the last Rewind; PercentComplete divides by it.
    ''' </summary>
    Private mNumRecords As Integer
    ''' <summary>
    ''' Used only for the existence check; Rewind builds its path from mFilename.
    ''' </summary>
    Private mExcelFile As String

    '<summary>
    'Must call this function after instantiating a variable of this class type
    'This function determines all the dataset table names (sheets)
    '</summary>
    Public Sub Initialize(ByVal _Filename As String, ByVal _HasHeaders As Boolean)
        MyBase.Initialize(_Filename)
        mDataType = enumDataType.OleDB
        mExcelFile = _Filename
        mHasHeaders = _HasHeaders

        ' Fails before any provider is loaded, so a missing path surfaces as a
        ' FileNotFoundException rather than an OLE DB error.
        If Not My.Computer.FileSystem.FileExists(mExcelFile) Then
            Throw New IO.FileNotFoundException

        End If

        ' Only a ".XLS" extension, in any letter case, selects the Jet 4.0 provider; every other
        ' extension, such as .xlsx, goes to ACE 12.0.
        Dim oba As New OleDbConnectionStringBuilder
        With oba
            If System.IO.Path.GetExtension(_Filename).ToUpper = ".XLS" Then
                .Provider = "Microsoft.Jet.OLEDB.4.0"
                ' HDR decides whether the first row supplies column names, and IMEX=1 reads
                ' mixed-type columns as text.
                .Item("Extended Properties") = String.Format("Excel 8.0;HDR={0};IMEX=1;MAXSCANROWS=15;READONLY=FALSE", IIf(_HasHeaders = True, "Yes", "No"))
            Else
                .Provider = "Microsoft.ACE.OLEDB.12.0"
                .Item("Extended Properties") = String.Format("Excel 12.0;HDR={0};IMEX=1;MAXSCANROWS=15;READONLY=FALSE", IIf(_HasHeaders = True, "Yes", "No"))
            End If
            .DataSource = _Filename
        End With
        mConnection = New OleDbConnection(oba.ConnectionString)
        oba = Nothing

        ' This implementation of OpenConnection returns True or throws, so the early return is not
        ' reached through it.
        If Not OpenConnection() Then Return

        Dim dt As DataTable = mConnection.GetSchema("Tables")
        mTableNames = New List(Of String)

        For Each row As DataRow In dt.Rows
            Dim name As String = row.Item("Table_Name")
            ' Schema names such as "'Sheet1$'" lose their quotes and dollar sign, so two entries
            ' that reduce to the same name are kept only once.
            name = modCommon.Proper(name).Replace("'", "").Replace("$", "")
            Dim tableType As String = row.Item("Table_Type")
            ' Only rows of type TABLE or BASE TABLE count as sheets; other schema rows are
            ' skipped.
            Dim tableIsTable As Boolean = tableType.Equals("TABLE", StringComparison.OrdinalIgnoreCase) Or tableType.Equals("BASE TABLE", StringComparison.OrdinalIgnoreCase)
            If tableIsTable And Not mTableNames.Contains(name) Then
                mTableNames.Add(name)
            End If
        Next

        mConnection.Close()

        ' If the workbook yields no qualifying sheet, this index throws. Setting ActiveTable also
        ' triggers Rewind, which reopens the file.
        ActiveTable = mTableNames(0)

    End Sub

    Public Overridable Function OpenConnection() As Boolean
        ' Polls every half second for as long as another open is still in progress.
        Do While (mConnection.State = ConnectionState.Connecting)
            Thread.Sleep(500)
        Loop
        If (mConnection.State <> ConnectionState.Open) Then
            Try
                mConnection.Open()
                Return True
            Catch ex As Exception
                ' Any failure to open is wrapped with a message about the file being locked,
                ' keeping the original exception as the inner one.
                Throw New ApplicationException("Unable to open Excel file; this may be due to the file being opened by another user (or yourself).", ex)
            End Try
        Else
            Return True
        End If
    End Function

    Public Overrides Property ActiveTable() As String
        Get
            Return MyBase.ActiveTable
        End Get
        Set(ByVal Value As String)
            Value = "[" & RemoveBrackets(Value) & "]"
            MyBase.ActiveTable = Value
            Rewind()
        End Set
    End Property

    '<Summary>
    'Gets next record
    'Also updates class properties for current record
    'Returns: Boolean indicating whether successful
    '</Summary>
    Public Overrides Function Read() As Boolean
        Try
            ' The base Read runs first, and its False ends reading before the data reader is
            ' touched.
            If Not MyBase.Read() Then Return False 'Try to read next record in file
            If mDataReader.Read Then
                mItems.Clear()
                For n As Integer = 0 To mDataReader.FieldCount - 1
                    ' Each field is passed through TestNull with an empty-string default, so
                    ' mItems holds one entry per column.
                    mItems.Add(modCommon.TestNull(mDataReader.GetValue(n), ""))
                Next
                Return True
            End If
            Return False
        Catch e As Exception
            ' Any exception is reported and then turned into False, so a caller treats it like the
            ' end of the data.
            modCommon.ErrorMsg("", e)
            Return False
        End Try
    End Function

    '<Summary>
    'Rewinds dataset file to the beginning
    '</Summary>
    Public Overrides Sub Rewind()
        MyBase.Rewind()
        If mDataReader IsNot Nothing Then
            mDataReader.Close()
        End If
        ' The old connection is disposed and a new one is built from mFilename and mHasHeaders,
        ' using the same rules as Initialize.
        mConnection.Dispose()

        Dim oba As New OleDbConnectionStringBuilder
        With oba
            If System.IO.Path.GetExtension(mFilename).ToUpper = ".XLS" Then
                .Provider = "Microsoft.Jet.OLEDB.4.0"
                .Item("Extended Properties") = String.Format("Excel 8.0;HDR={0};IMEX=1;MAXSCANROWS=15;READONLY=FALSE", IIf(mHasHeaders = True, "Yes", "No"))
            Else
                .Provider = "Microsoft.ACE.OLEDB.12.0"
                .Item("Extended Properties") = String.Format("Excel 12.0;HDR={0};IMEX=1;MAXSCANROWS=15;READONLY=FALSE", IIf(mHasHeaders = True, "Yes", "No"))
            End If
            .DataSource = mFilename
        End With
        mConnection = New OleDbConnection(oba.ConnectionString)
        oba = Nothing

        If OpenConnection() Then
            ' The count runs before the reader is opened, so mNumRecords is fixed for this pass
            ' through the sheet.
            Dim lCommand As New OleDbCommand(String.Format("SELECT COUNT(*) FROM [{0}$]", MyBase.ActiveTable), mConnection)
            mNumRecords = CInt(lCommand.ExecuteScalar)
            lCommand.Dispose()

            mCommand = New OleDbCommand(String.Format("SELECT * FROM [{0}$]", MyBase.ActiveTable), mConnection)
            mDataReader = mCommand.ExecuteReader

            ' Field names are refreshed from the new reader, so they follow whichever sheet is now
            ' active.
            FieldNames.Clear()
            For n As Integer = 0 To mDataReader.FieldCount - 1
                FieldNames.Add(mDataReader.GetName(n))
            Next
        End If
    End Sub

    '<Summary>
    'Returns percentage of file that has been read
    '</Summary>
    Public Overrides Function PercentComplete() As Double
        ' An empty sheet returns 0 instead of dividing by zero.
        If mNumRecords = 0 Then Return 0
        ' CInt rounds the result; for example, 37 rows read out of 120 gives 30.83, which becomes
        ' 31.
        Return CInt(mRecordNum * 100 / mNumRecords)
    End Function

    Public Overrides Sub Close()
        MyBase.Close()
        mDataReader.Close()
        mConnection.Close()
    End Sub

#Region " IDisposable Support "
    'Allow to be explicitely disposed
    Private disposed As Boolean = False

    ''' <summary>
    ''' The flag is set even when disposing is False, so a later explicit call does nothing.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                MyBase.Dispose(disposing)
                mCommand.Dispose()
                mConnection.Close()
                mConnection.Dispose()
            End If
        End If
        Me.disposed = True
    End Sub
#End Region

End Class
