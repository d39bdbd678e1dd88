' Gives the application a Paradox storage back end: each table is a .db file in the DataSource
' folder, and the Jet OLE DB provider supplies the connection. Table listing, existence checks,
' renaming, column lists and record counts work on those files directly. ImportTable loads a
' tab-separated text file by first creating an empty temporary table with CreateParadoxFile-style
' headers through CreateTable. It then fills that table with ImportFromText and either appends it
' into the target or renames it over the target. ExportToText reverses the path, reading the
' header and then each record to write tab-separated lines.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports WRDB.DBProviders.modParadox

''' <summary>
''' Database provider for Paradox tables. It builds on the OLE DB provider and replaces the
''' file-level operations, which Jet cannot perform on Paradox tables, with direct file handling.
''' </summary>
Public Class clsDBParadox
    Inherits clsDBOleDB

    Public Sub New()
        MyBase.New()
        ' Marks the instance as Paradox so shared code can branch on the database type.
        DatabaseType = enumDBType.Paradox
    End Sub

    Public Overrides Sub CreateConnection()
        ' GetValue returns Nothing when the key is absent and "" when only the value is missing;
        ' in VB both compare equal to "", so either case stops here.
        If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\BORLAND\DATABASE ENGINE", "CONFIGFILE01", "") = "" Then
            ' Clears any earlier connection so callers cannot go on using a stale one after the
            ' failure.
            Connection = Nothing
            Throw New ApplicationException("This project utilizes Paradox tables, however it does not appear that the Borland Database " & _
                "Engine is installed on this computer. Please run SetupBDE.bat in the WRDB program folder. You will need Adminitrator rights to do " & _
                "this; if you wish to run WRDB using limited permissions (non-Administrator), you MUST configure the Borland Database Engine's NET DIR " & _
                "variable to an existing directory other than C:\")
        End If

        ' DataSource is the folder that holds the .db files, not a single file; the extended
        ' property makes Jet read them as Paradox 7.x tables.
        With New OleDbConnectionStringBuilder
            .Provider = "Microsoft.Jet.OLEDB.4.0"
            .Item("Extended Properties") = "Paradox 7.x"
            .DataSource = DataSource
            Connection = New OleDbConnection(.ConnectionString)
        End With
    End Sub

    ''' <summary>
    ''' Tests for DataSource\Name.db on disk, so it works without opening the connection; the
    ''' brackets are stripped so "[Flow]" and "Flow" both map to Flow.db.
    ''' </summary>
    Public Overrides Function TableExists(ByVal TableName As String) As Boolean
        ' Modified to check for file rather than connecting
        Return My.Computer.FileSystem.FileExists(String.Format("{0}\{1}.db", DataSource, RemoveBrackets(TableName)))
    End Function


    ''' <summary>
    ''' Renames every file sharing the table's base name, i.e. the table plus any companion files,
    ''' by moving them on disk. It returns False, without throwing, when the target already exists
    ''' or the source is missing.
    ''' </summary>
    Public Overrides Function RenameTable(ByVal OldName As String, ByVal NewName As String, _
         Optional ByVal dtTemplate As DataTable = Nothing) As Boolean
        Dim FullFileName As String
        Dim ShortFileName As String


        ' Check for existence of OldName AND non-existence
        ' of newname - don't throw exceptions here
        ' because we don't need to know that this
        ' action failed so badly.
        If TableExists(NewName) Or Not TableExists(OldName) Then
            Return False
        End If

        ' CAN'T RENAME paradox tables with JET.

        For Each FullFileName In My.Computer.FileSystem.GetFiles(DataSource, FileIO.SearchOption.SearchTopLevelOnly, RemoveBrackets(OldName) & ".*")
            ' The path is uppercased before the old name is replaced, so only the new name keeps
            ' its case; "Temp_Import.db" renamed to "Results" becomes "Results.DB". GetFileName
            ' then drops the folder part, because RenameFile takes a bare name.
            ShortFileName = System.IO.Path.GetFileName(FullFileName.ToUpper.Replace(RemoveBrackets(OldName.ToUpper), RemoveBrackets(NewName)))
            My.Computer.FileSystem.RenameFile(FullFileName, ShortFileName)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Creating a database is not supported here; a Paradox database is only a folder of table
    ''' files.
    ''' </summary>
    Public Overrides Function CreateDatabase(ByRef DatabaseName As String) As Boolean
        Return False
    End Function

    Public Overrides Sub RepairDatabase(Optional ByVal Interactive As Boolean = False)
        ' Moves the working directory to the assembly's folder so that the bare utility name below
        ' resolves there.
        Environment.CurrentDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)

        Dim RepairExe As String = "Pdxrbld.exe"
        Dim LogFile As String = "Pdxrbld.log"

        If Not My.Computer.FileSystem.FileExists(RepairExe) Then
            Throw New ApplicationException(String.Format("The required utility could not be found: {0}", RepairExe))
        End If

        ' Interactive mode starts the utility minimized and returns at once. Otherwise it runs
        ' against the DataSource folder (passed through GetShortName) and waits for it to finish,
        ' because Shell's third argument is True.
        If Interactive Then
            Shell(RepairExe, vbMinimizedFocus)
        Else
            Shell(String.Format("{0} /F{1} -R1 -L+ -Q+", RepairExe, GetShortName(DataSource)), vbNormalFocus, True)
        End If
    End Sub


    ''' <summary>
    ''' Each top-level .db file is one table; names come back in the form produced by Proper, not as
    ''' stored on disk.
    ''' </summary>
    Public Overrides Function GetTableList() As List(Of String)
        Try
            Dim ReturnList As New List(Of String)

            Dim FullFileName As String

            For Each FullFileName In My.Computer.FileSystem.GetFiles(DataSource, FileIO.SearchOption.SearchTopLevelOnly, "*.db")
                ReturnList.Add(Proper(System.IO.Path.GetFileNameWithoutExtension(FullFileName)))
            Next

            Return ReturnList

        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Imports through a scratch table: an empty Temp_Import table is built from dtTemplate and
    ''' filled straight from the text file. It is then appended into TableName or renamed to it.
    ''' TableName is ByRef and comes back as the cleaned name actually used.
    ''' </summary>
    Public Overrides Function ImportTable(ByRef TableName As String, ByVal ImportFileName As String, ByVal dtTemplate As DataTable, _
  Optional ByVal Append_Update As Boolean = False, Optional ByVal AppendOnly As Boolean = False, _
  Optional ByVal MustBeUpdateable As Boolean = True) As Boolean

        ' Requires:
        ' Connection set to database (not file)
        ' TableName

        ' Ensures:
        ' Table created in database AND
        ' Data imported into table

        Dim TempTableName As String = "Temp_Import"
        Dim ActualNumRec As Integer

        Dim dbfilename As String
        Dim Maxtablename As Integer
        Dim timestart As Integer
        Dim NumRec As Integer

        Try
            Cancelled = False
            If Not My.Computer.FileSystem.FileExists(ImportFileName) Then
                Return False
            End If

            ' An empty result means no usable name could be made, and the import returns False.
            TableName = GetValidTableName(TableName)

            If TableName = "" Then
                Return False
            End If

            timestart = My.Computer.Clock.TickCount

            ' A plain import replaces the target table. An append or update import keeps it,
            ' creating it from the template only when it is missing.
            If Append_Update = False Then
                DropTable(TableName)
            Else
                If Not TableExists((TableName)) Then
                    CreateTable(TableName, dtTemplate, True)
                End If
            End If

            Maxtablename = 1

            ' Set Import variables
            RaiseProgress(0, 100, String.Format("Importing data into {0}...", TableName))
            NumRec = 0

            ' Path of the scratch table's data file, which ImportFromText opens directly rather
            ' than going through the connection.
            dbfilename = String.Format("{0}\{1}.db", DataSource, TempTableName)

            ' DROp the temp table if it exists
            DropTable(TempTableName)

            ' Create temp import table "Temp_Import"
            If Not CreateTable(TempTableName, dtTemplate, False) Then
                Return False
            End If

            ' Import file to working table
            If Not ImportFromText(dbfilename, ImportFileName, ActualNumRec, NumRec) Then
                Return False
            End If

            ' With the default MustBeUpdateable = True this branch is taken. The rename below is
            ' reached only when both Append_Update and MustBeUpdateable are False.
            If Append_Update Or MustBeUpdateable Then
                RaiseProgress(0, 100, String.Format("Appending to table {0}...", TableName))

                ' Append ("Union") primary table with update table
                Try
                    ' Returning inside Try still runs the Finally block, so the scratch table is
                    ' dropped and progress reset on every exit path.
                    Return AppendTable(TableName, TempTableName)
                Catch ex As Exception
                    ' If we can't append the table, then it probably
                    ' has a Foreign key; thus, import the table
                    ' the "hard" way
                    Return MyBase.ImportTable(TableName, ImportFileName, dtTemplate, Append_Update, AppendOnly, MustBeUpdateable)
                End Try

            End If

            If Not RenameTable(TempTableName, TableName) Then
                Return False
            End If

            Return True

        Catch ex As Exception
            ' Wraps any failure in the Paradox-specific exception so the message points to table
            ' corruption.
            Throw New DbSqlExceptionPDox("Error occurred while trying to import to Paradox.", ex)

        Finally
            ' Always dropped, whether the import succeeded, returned early or failed; after a
            ' successful rename no Temp_Import file remains.
            DropTable(TempTableName)

            RaiseProgress(100, 100, "")
        End Try
    End Function

    ''' <summary>
    ''' Writes a new, empty Paradox table file that holds only its header, with one field per
    ''' template column. Strings become alpha fields sized by MaxLength. Floating and decimal types
    ''' become number fields. Integer types become long fields, Boolean becomes logical and Date
    ''' becomes timestamp.
    ''' </summary>
    Public Shared Function CreateParadoxFile(ByVal PDoxFileName As String, ByVal dtTemplate As DataTable) As Boolean
        Dim PDoxHeader As New PDoxHeader
        Dim PDoxHeader2 As New PDoxHeader2
        Dim PDFile As FileStream = Nothing
        Dim PDBinary As BinaryWriter = Nothing

        Dim mFields As New List(Of clsParadoxField)
        Try
            For Each c As DataColumn In dtTemplate.Columns
                Dim f As clsParadoxField = Nothing

                With c
                    If .DataType Is GetType(String) Then
                        f = New clsParadoxField(.ColumnName, enumFieldType.pxfAlpha, .MaxLength)
                    ElseIf .DataType Is GetType(Double) Or .DataType Is GetType(Single) Or _
                            .DataType Is GetType(Decimal) Then
                        f = New clsParadoxField(.ColumnName, enumFieldType.pxfNumber, 0)
                    ElseIf .DataType Is GetType(Integer) Or .DataType Is GetType(Long) Or _
                            .DataType Is GetType(Short) Or .DataType Is GetType(Int32) Then
                        f = New clsParadoxField(.ColumnName, enumFieldType.pxfLong, 0)
                    ElseIf .DataType Is GetType(Boolean) Then
                        f = New clsParadoxField(.ColumnName, enumFieldType.pxfLogical, 0)
                    ElseIf .DataType Is GetType(Date) Then
                        f = New clsParadoxField(.ColumnName, enumFieldType.pxfTimestamp, 0)
                    End If
                End With

                ' A column of a type not matched above is still added, as Nothing, so field
                ' positions stay aligned with the template's column order.
                mFields.Add(f)
            Next

            ' FileMode.CreateNew below throws if the file exists, so an old file is deleted first.
            If My.Computer.FileSystem.FileExists(PDoxFileName) Then
                My.Computer.FileSystem.DeleteFile(PDoxFileName)
            End If

            ' The header is built from the uppercased file name and the field list.
            InitializeHeader(Path.GetFileName(PDoxFileName.ToUpper), mFields, PDoxHeader, PDoxHeader2)

            PDFile = New FileStream(PDoxFileName, FileMode.CreateNew, FileAccess.Write, FileShare.Write, 1024)

            PDBinary = New BinaryWriter(PDFile)

            Return PutHeader(PDBinary, PDoxHeader, PDoxHeader2)

        Catch ex As Exception
            Throw
        Finally
            If PDBinary IsNot Nothing Then
                PDBinary.Close()
            End If
            If PDFile IsNot Nothing Then
                PDFile.Close()
                PDFile.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Appends the rows of a tab-separated text file to an existing Paradox table file. The first
    ''' line must name the columns; they are matched to table fields by name, not by position.
    ''' NumRec is ByRef and reports how many records were written. A nonzero AutoIncStart writes a
    ''' running number into the first field.
    ''' </summary>
    Public Shared Function ImportFromText(ByVal PDoxFileName As String, ByVal ImportFileName As String, ByRef NumRec As Integer, Optional ByVal AutoIncStart As Integer = 0) As Boolean
        Dim PDFile As FileStream = Nothing
        Dim PDBinaryR As BinaryReader = Nothing
        Dim PDBinaryW As BinaryWriter = Nothing
        Dim objWorking As StreamReader = Nothing


        Dim PDoxHeader As New PDoxHeader
        Dim PDoxHeader2 As New PDoxHeader2
        Dim resFieldData() As Integer

        NumRec = 0
        Try
            ' One stream is shared by a reader for the header and a writer for the records and the
            ' final header.
            PDFile = New FileStream(PDoxFileName, FileMode.Open, FileAccess.ReadWrite, FileShare.Write, 1024)
            PDBinaryR = New BinaryReader(PDFile)
            PDBinaryW = New BinaryWriter(PDFile)

            objWorking = New StreamReader(ImportFileName)
            If Not GetHeader(PDBinaryR, PDoxHeader, PDoxHeader2) Then
                Return False
            End If

            ' Indexes the field names so that we can figure out
            ' which column is which
            Dim importflds() As String
            ' The first text line is the column header; later lines are read in the same
            ' tab-separated layout.
            importflds = objWorking.ReadLine.Split(New Char() {Chr(9)})

            ' Convert incoming field names to uppercase
            For i As Integer = 0 To PDoxHeader2.fieldName.Length - 1
                PDoxHeader2.fieldName(i) = PDoxHeader2.fieldName(i).ToUpper
            Next


            ' Handle special case: field names that we're
            ' supposed to import which have > 25 chars
            ' (Pdox has a max of 25 chars for field names
            ' will be truncated to 25 chars
            For i As Integer = 0 To importflds.Length - 1
                If importflds(i).Length > 25 Then
                    importflds(i) = importflds(i).Substring(0, 25)
                End If

                ' Force to uppercase or may not find it
                ' in subsequent Array.IndexOf() call
                importflds(i) = importflds(i).ToUpper
            Next

            ' Indexes the field names in report
            ReDim resFieldData(importflds.Length - 1)

            ' We now have the field names and also know the
            ' column number of the field we're working with
            ' in the Report array
            For fidx As Integer = 0 To resFieldData.Length - 1
                ' The value in resFieldData(fidx) wil be the
                ' position of the field in the Report array

                ' Now figure out which column in  PDox corresponds 
                ' to this column of the 2-D Filter array we'll be
                ' generating when filtering the report object
                resFieldData(fidx) = System.Array.IndexOf(PDoxHeader2.fieldName, importflds(fidx))
            Next

            Dim PDoxData As New PDoxDataBlock
            ' Start with first block
            Dim blockNum As Integer = 0
            ' Setup string to accept all fields
            Dim FieldData(0 To PDoxHeader2.fieldName.Length - 1) As String

            NumRec = 0

            While objWorking.Peek >= 0
                ' Clear field data
                System.Array.Clear(FieldData, 0, FieldData.Length)

                importflds = objWorking.ReadLine.Split(New Char() {Chr(9)})

                For ridx As Integer = 0 To importflds.Length - 1
                    ' A line with more columns than the header skips the extra values, as do
                    ' columns that matched no field.
                    If ridx <= resFieldData.Length - 1 AndAlso resFieldData(ridx) <> -1 Then
                        FieldData(resFieldData(ridx)) = importflds(ridx)
                    End If
                Next

                ' Handle autonumbering, where first PDox field is autonumber
                If AutoIncStart <> 0 Then
                    ' The integer is converted to text implicitly. With AutoIncStart = 5, the
                    ' records receive 5, 6, 7 and so on.
                    FieldData(0) = AutoIncStart
                    AutoIncStart += 1
                End If

                ' For lack of a better term, "put" the record
                ' into the database
                If Not PutNextRecord(PDBinaryW, PDoxHeader, PDoxHeader2, PDoxData, blockNum, FieldData) Then
                    ' A failed put stops the import and the function returns False, with
                    ' NumRec counting only the records written.
                    Return False
                End If

                NumRec += 1
            End While

            ' Flush out last map block
            If PDoxData.fileData IsNot Nothing Then
                WriteBlock(PDBinaryW, PDoxHeader, PDoxData, PDoxHeader.fileBlocks + 1, True)
            End If

            ' The header is rewritten last so that its record and block counts cover everything
            ' just written.
            PutHeader(PDBinaryW, PDoxHeader, PDoxHeader2)
            Return True

        Catch ex As Exception
            Throw New DbSqlExceptionPDox(String.Format("Unable to import to Paradox file ({0}); the file may be corrupted.", ImportFileName), ex)
        Finally
            If objWorking IsNot Nothing Then
                objWorking.Close()
                objWorking.Dispose()
            End If

            If PDBinaryR IsNot Nothing Then
                PDBinaryR.Close()
            End If
            If PDBinaryW IsNot Nothing Then
                PDBinaryW.Close()
            End If
            If PDFile IsNot Nothing Then
                PDFile.Close()
                PDFile.Dispose()
            End If

            ' The local header structures are replaced with fresh ones.
            PDoxHeader = New PDoxHeader
            PDoxHeader2 = New PDoxHeader2
        End Try

    End Function

    ''' <summary>
    ''' Any SQL string goes to the OLE DB base export. Otherwise the whole table is read straight
    ''' from its .db file.
    ''' </summary>
    Public Overrides Function ExportTable(ByVal TableName As String, ByRef ExportFileName As String, Optional ByVal SQLString As String = "") As Boolean
        Dim PDFile As FileStream = Nothing
        Dim PDBinary As BinaryReader = Nothing

        Dim PDoxHeader As New PDoxHeader
        Dim PDoxHeader2 As New PDoxHeader2
        Dim PDoxPath As String
        Dim objWriter As StreamWriter = Nothing

        If SQLString <> "" Then
            Return MyBase.ExportTable(TableName, ExportFileName, SQLString)
        End If

        PDoxPath = Connection.DataSource() & "\" & RemoveBrackets(TableName) & ".db"

        Return ExportToText(PDoxPath, ExportFileName)

    End Function

    ''' <summary>
    ''' Writes a Paradox file as tab-separated text: one header line of field names, then one line
    ''' per record. When ExportFileName is empty, a temporary file is created and its name is
    ''' returned through the ByRef argument.
    ''' </summary>
    Public Shared Function ExportToText(ByVal PDoxFileName As String, ByRef ExportFileName As String) As Boolean
        Dim PDFile As FileStream = Nothing
        Dim PDBinary As BinaryReader = Nothing

        Dim PDoxHeader As New PDoxHeader
        Dim PDoxHeader2 As New PDoxHeader2
        Dim objWriter As StreamWriter = Nothing

        ' get number of records
        ' then build file

        Try
            If Not My.Computer.FileSystem.FileExists(PDoxFileName) Then
                Throw New FileNotFoundException("File not found", PDoxFileName)
            End If

            PDFile = New FileStream(PDoxFileName, FileMode.Open, FileAccess.Read, FileShare.Read, 1024)
            PDBinary = New BinaryReader(PDFile)

            If ExportFileName = "" Then
                ExportFileName = My.Computer.FileSystem.GetTempFileName
            End If

            objWriter = New StreamWriter(ExportFileName, False)


            If Not GetHeader(PDBinary, PDoxHeader, PDoxHeader2) Then
                Return False
            End If

            ' Only the first numFields names are written, so the header line has the same column
            ' count as each data line.
            For fidx As Integer = 0 To PDoxHeader.numFields - 1
                If fidx > 0 Then
                    objWriter.Write(vbTab)
                End If

                objWriter.Write(PDoxHeader2.fieldName(fidx))
            Next
            objWriter.WriteLine()


            ' At this point, pointer is at end of data definitions, e.g.
            ' beginning of data...Good!

            ' Read all the blocks, one record at a time
            Dim PDoxData As New PDoxDataBlock
            Dim blockNum As Integer = 0
            Dim recNumInGroup As Integer = 0

            ' The fileBlocks check skips reading records when the table has no data blocks,
            ' leaving a header-only file. Each successful GetNextRecord is followed by writing the
            ' values held in mItems.
            While PDoxHeader.fileBlocks > 0 AndAlso GetNextRecord(PDBinary, PDoxHeader, PDoxHeader2, PDoxData, blockNum)
                ' Loop through all the values in the row

                For ridx As Integer = 0 To mItems.Count - 1
                    If ridx > 0 Then
                        objWriter.Write(vbTab)
                    End If
                    ' Dates are written as month/day/year with 24-hour hours and minutes, and
                    ' Booleans as 1 or 0, so the text can be imported again. Other values use
                    ' their default string form.
                    If TypeOf mItems(ridx) Is DateTime Then
                        objWriter.Write(String.Format("{0:MM/dd/yyyy HH:mm}", mItems(ridx)))
                    ElseIf TypeOf mItems(ridx) Is Boolean Then
                        objWriter.Write(IIf(mItems(ridx), "1", "0"))
                    Else
                        objWriter.Write(mItems(ridx))
                    End If
                Next
                objWriter.WriteLine()

                recNumInGroup += 1
            End While

            Return True

        Catch ex As Exception
            Throw New ApplicationException(String.Format("Unable to export from Paradox file ({0}); the file may be corrupted.", PDoxFileName), ex)
        Finally
            If objWriter IsNot Nothing Then
                objWriter.Close()
                objWriter.Dispose()
            End If

            If PDBinary IsNot Nothing Then
                PDBinary.Close()
            End If
            If PDFile IsNot Nothing Then
                PDFile.Close()
                PDFile.Dispose()
            End If

            PDoxHeader = New PDoxHeader
            PDoxHeader2 = New PDoxHeader2
        End Try
    End Function

    ''' <summary>
    ''' Counts records from the table file itself. A trailing backslash is added only when missing,
    ''' so "Data" and "Data\" both give "Data\Flow.db" for table Flow.
    ''' </summary>
    Public Overrides Function GetRecordCount(ByVal TableName As String, Optional ByVal CommandTimeout As Integer = 10) As Integer
        Dim fname As String = Me.Connection.DataSource
        If Not fname.EndsWith("\") Then
            fname &= "\"
        End If

        Return modParadox.NumRecords(String.Format("{0}{1}.db", fname, Me.RemoveBrackets(TableName)))
    End Function

    ''' <summary>
    ''' Reads only the file header and returns the field names in uppercase, or Nothing when the
    ''' header cannot be read.
    ''' </summary>
    Public Overrides Function GetColumnList(ByVal TableName As String) As List(Of String)
        Dim PDFile As FileStream = Nothing
        Dim PDBinary As BinaryReader = Nothing

        Dim PDoxHeader As New PDoxHeader
        Dim PDoxHeader2 As New PDoxHeader2
        Dim PDoxPath As String = Connection.DataSource() & "\" & RemoveBrackets(TableName) & ".db"
        Dim ReturnList As New List(Of String)

        Try
            If Not My.Computer.FileSystem.FileExists(PDoxPath) Then
                Throw New FileNotFoundException("File not found", PDoxPath)
            End If

            PDFile = New FileStream(PDoxPath, FileMode.Open, FileAccess.Read, FileShare.Read, 1024)
            PDBinary = New BinaryReader(PDFile)

            If Not GetHeader(PDBinary, PDoxHeader, PDoxHeader2) Then
                Return Nothing
            End If

            ' Get the fieldnames
            For fidx As Integer = 0 To PDoxHeader.numFields - 1
                ReturnList.Add(PDoxHeader2.fieldName(fidx).ToUpper)
            Next

            Return ReturnList

        Catch ex As Exception
            Throw New ApplicationException(String.Format("Unable to open Paradox file ({0}); the file may be in use by another application or is corrupted.", PDoxPath), ex)
        Finally
            ' The file stream is closed inside this check, since a reader exists only after the
            ' stream was opened.
            If PDBinary IsNot Nothing Then
                PDBinary.Close()

                PDFile.Close()
                PDFile.Dispose()
            End If

            PDoxHeader = New PDoxHeader
            PDoxHeader2 = New PDoxHeader2
        End Try
    End Function


    ''' <summary>
    ''' Lowercases the text, then capitalizes the first character and any character after a space,
    ''' pipe, backslash, semicolon, underscore or opening parenthesis. For example, "water_QUALITY
    ''' data" becomes "Water_Quality Data".
    ''' </summary>
    Public Function Proper(ByVal s As String) As String
        Const SeparatorChars As String = " |\;_("
        Dim charray() As Char = s.ToLower.ToCharArray

        For i As Integer = 0 To charray.Length - 1
            ' Uppercase first letter of every separator char
            If i = 0 OrElse SeparatorChars.Contains(charray(i - 1)) Then
                charray(i) = Char.ToUpper(charray(i))
            End If
        Next

        Return New String(charray)
    End Function

End Class

''' <summary>
''' Exception used for Paradox failures; the SQL-string constructors add advice to rebuild the table
''' and quote the SQL text.
''' </summary>
Public Class DbSqlExceptionPDox
    Inherits DbSqlException

    ''' <summary>
    ''' Passes the message and inner exception through unchanged, without the rebuild advice.
    ''' </summary>
    Public Sub New(ByVal ErrorMsg As String, ByRef ex As Exception)
        MyBase.New(ErrorMsg, ex)
    End Sub

    Public Sub New(ByVal ErrorMsg As String, ByVal SQLString As String)
        MyBase.New(String.Format("{0}; this error may be caused by a corrupted table; you should be able to rebuild the table using File | Explore Database | Compact/Repair. The SQL string was: {1}", ErrorMsg, SQLString))
    End Sub

    ''' <summary>
    ''' Same message as the constructor above, with the originating exception kept as the inner
    ''' exception.
    ''' </summary>
    Public Sub New(ByVal ErrorMsg As String, ByVal SQLString As String, ByRef ex As Exception)
        MyBase.New(String.Format("{0}; this error may be caused by a corrupted table; you should be able to rebuild the table using File | Explore Database | Compact/Repair. The SQL string was: {1}", ErrorMsg, SQLString), ex)
    End Sub

End Class
