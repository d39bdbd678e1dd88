Imports System.IO
Imports WRDB.DBProviders
Imports WRDB.Project
Imports WRDB.External
Imports Xunit

''' <summary>External databases: an outside MySQL table (on the MariaDB server of tests/DBProviders.Tests/mariadb-server.sh)
''' mapped onto the WRDB fields and brought into a project.</summary>
<Collection("External")>
Public Class ExternalTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder, and the folder's GUID name also names the outside
    ''' MySQL database, so runs never share one.
    ''' </summary>
    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath, "wrdbext_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Ini As clsWRDBIniFile
    Private ReadOnly OutsideDB As String = Path.GetFileName(Dir)

    ''' <summary>
    ''' Returns a new provider for the test server login on each call.
    ''' </summary>
    Private Function Outside() As clsDB
        Return clsDB.GetDataProvider(clsDB.enumDBType.MySQL, "127.0.0.1", OutsideDB, "wrdb", "wrdb-test")
    End Function

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' The settings file lives under the user's configuration folder: point it at this test's own folder
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Dir)
        Ini = New clsWRDBIniFile
        ' This proves the settings file really lands in this folder before anything is saved
        ' there.
        Assert.StartsWith(Dir, Ini.FileName)
        Dim db As clsDB = Outside()
        ' LabData has its own column names and needs a mapping, while Std already uses the WRDB
        ' field names and can be copied as it is.
        db.CreateDatabase(OutsideDB)
        db.ExecuteNonQuery("CREATE TABLE LabData (Site VARCHAR(10), Param VARCHAR(10), SampleTime DATETIME, Value DOUBLE, Note VARCHAR(5), Agcy VARCHAR(10), Depth DOUBLE)")
        ' Of the four rows, S3 is the one the mappings leave out, and S2's NULL Depth shows up as
        ' an empty field.
        db.ExecuteNonQuery("INSERT INTO LabData VALUES ('S1', 'DO', '2020-05-01 10:30:00', 7.5, '<', 'EPD', 1.5), ('S1', 'TEMP', '2020-05-01 10:30:00', 21.25, NULL, 'EPD', 1.5), " &
                           "('S2', 'DO', '2020-06-02 08:00:00', 6.1, NULL, 'USGS', NULL), ('S3', 'DO', '2020-07-03 09:15:00', 5.0, NULL, 'USGS', 0.5)")
        db.ExecuteNonQuery("CREATE TABLE Std (Station_ID VARCHAR(25), PCode VARCHAR(10), Date_Time DATETIME, Result DOUBLE, RCode VARCHAR(1), CCode VARCHAR(2), Agency VARCHAR(10), LEW_Pct DOUBLE, Depth_M DOUBLE, LCode VARCHAR(5), SCode VARCHAR(5), QCode VARCHAR(5), Validated BIT, Create_Update DATETIME, Track_ID INT)")
        db.ExecuteNonQuery("INSERT INTO Std (Station_ID, PCode, Date_Time, Result, RCode, Agency, Depth_M) VALUES ('B1', 'TP', '2019-01-02 03:04:00', 0.12, 'J', 'Lab', 2.0)")
        db.Dispose()
        ' Registers the outside database under the connection name Lab, which every mapping below
        ' refers to.
        Ini.ConnectionInfo("Lab") = New clsConnection("Lab", clsDB.enumDBType.MySQL, "127.0.0.1", OutsideDB, "wrdb", "wrdb-test")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit builds a fresh instance for each test, so each test's database and folder are
        ' dropped after that test.
        Outside().ExecuteNonQuery("DROP DATABASE " & OutsideDB)
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>Mapping of LabData (listed as Labdata): Site, Param, SampleTime, Value, Note (RCode), Agcy, Depth; stations S1 and S2 only</summary>
    Private Sub MapSamples(ByVal TableConnection As String)
        Dim m As New clsTableMapping(TableConnection)
        m.TableName = "Labdata"
        ' The nine entries follow the WRDB field order Station_ID, PCode, Date_Time, Result,
        ' RCode, CCode, Agency, LEW_Pct, Depth_M. (None) leaves CCode and LEW_Pct unmapped, so
        ' they come back empty.
        m.alFieldNames.AddRange(New String() {"Site", "Param", "SampleTime", "Value", "Note", "(None)", "Agcy", "(None)", "Depth"})
        ' Only S1 and S2 are imported, and S3 is filtered out.
        m.alSelectedStations.AddRange(New String() {"S1", "S2"})
        Ini.TableMappingInfo("Lab", TableConnection) = m
    End Sub

    Private Function NewProject() As clsProject
        Dim prj As New clsProject("Test", True, "")
        ' Creates a throwaway SQLite project file inside the test folder.
        Assert.True(prj.CreateTempProject(clsDB.enumDBType.SQLite, Path.Combine(Dir, "project.sdb")))
        Return prj
    End Function

    ''' <summary>The WRDB fields Station_ID to Depth_M of the table's rows, field by field ("" for NULL)</summary>
    Private Shared Function Fields(ByVal DB As clsDB, ByVal Table As String, Optional ByVal Order As String = "Station_ID, PCode") As String
        Dim dt As DataTable = Nothing
        ' AddTable fills dt with the query's result.
        DB.AddTable(dt, String.Format("SELECT Station_ID, PCode, Date_Time, Result, RCode, CCode, Agency, LEW_Pct, Depth_M FROM {0} ORDER BY {1}", Table, Order))
        ' Dates print as yyyy-MM-dd HH:mm and other values in the invariant culture (7.5, not
        ' 7,5). NULL prints as an empty string; fields are joined with | and rows with '; '.
        Return String.Join("; ", dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm"), Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))))
    End Function

    ''' <summary>
    ''' Rows are sorted by station, then parameter: S1 DO, S1 TEMP, S2 DO. S3 is absent, and S2's
    ''' NULL Depth leaves the last row ending empty.
    ''' </summary>
    Private Const SamplesS1S2 As String = "S1|DO|2020-05-01 10:30|7.5|<||EPD||1.5; S1|TEMP|2020-05-01 10:30|21.25|||EPD||1.5; S2|DO|2020-06-02 08:00|6.1|||USGS||"
    ''' <summary>
    ''' The single Std row is copied unchanged, and 2.0 prints as 2.
    ''' </summary>
    Private Const StdB1 As String = "B1|TP|2019-01-02 03:04|0.12|J||Lab||2"

    <Fact>
    Public Sub ImportMappedTableIntoProject()
        MapSamples("Results")
        Dim prj As clsProject = NewProject()
        ' A mapped, non-permanent table with a project is imported into that project.
        Dim ext As New clsExternalData(Ini, prj, "Lab", "Results", False)
        Assert.Equal(clsExternalData.enumSQLType.Import, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Same(prj, newPrj)
        ' The imported table's name is DataPrefix followed by the connection name and the table
        ' connection name.
        Assert.Equal(clsProject.DataPrefix & "Lab_Results", tbl)
        Assert.Equal(SamplesS1S2, Fields(prj.DB, tbl))
    End Sub

    Private Sub MapStd(ByVal TableConnection As String)
        Dim m As New clsTableMapping(TableConnection)
        m.TableName = "Std"
        ' BypassMapping takes the outside columns as they are, since Std already has the WRDB
        ' fields.
        m.BypassMapping = True
        Ini.TableMappingInfo("Lab", TableConnection) = m
    End Sub

    <Fact>
    Public Sub ImportBypassCopiesStandardTable()
        MapStd("Std")
        Dim prj As clsProject = NewProject()
        ' Marked permanent, a bypassed table is imported as a copy named connection_table, with no
        ' prefix.
        Dim ext As New clsExternalData(Ini, prj, "Lab", "Std", True)
        Assert.Equal(clsExternalData.enumSQLType.ImportBypass, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Equal("Lab_Std", tbl)
        Assert.Equal(StdB1, Fields(prj.DB, tbl))
    End Sub

    <Fact>
    Public Sub DirectReadsOutsideTableInPlace()
        MapStd("Std")
        ' As 004's clsTable.CreateExternalTable calls it: no project
        Dim ext As New clsExternalData(Ini, Nothing, "Lab", "Std", False)
        ' When bypassed and with no project, nothing is copied: GetData returns a project on the
        ' outside MySQL database and the table's own name.
        Assert.Equal(clsExternalData.enumSQLType.Direct, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Equal("Std", tbl)
        Assert.Equal(clsDB.enumDBType.MySQL, newPrj.DB.DatabaseType)
        Assert.Equal(StdB1, Fields(newPrj.DB, tbl))
    End Sub

    <Fact>
    Public Sub ImportWithoutProjectMakesTemporaryProject()
        MapSamples("Results")
        ' A mapped table with no project is still imported, into a temporary SQLite project that
        ' GetData makes.
        Dim ext As New clsExternalData(Ini, Nothing, "Lab", "Results", False)
        Assert.Equal(clsExternalData.enumSQLType.Import, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Equal(clsDB.enumDBType.SQLite, newPrj.DB.DatabaseType)
        Assert.Equal(SamplesS1S2, Fields(newPrj.DB, tbl))
    End Sub

    <Fact>
    Public Sub ViewOnlyBetweenSqlServerDatabases()
        ' No SQL Server here: GetSQLType and BuildSQL need only the kinds, not a connection
        Ini.ConnectionInfo("Srv") = New clsConnection("Srv", clsDB.enumDBType.SQLServer, "localhost", "Water", "", "")
        Dim m As New clsTableMapping("Results")
        m.TableName = "Samples"
        m.alFieldNames.AddRange(New String() {"Site", "Param", "SampleTime", "Value"})
        Ini.TableMappingInfo("Srv", "Results") = m
        Dim prj As New clsProject("Test", True, "")
        prj.CreateTempProject(clsDB.GetDataProvider(clsDB.enumDBType.SQL_Server, "localhost", "Proj"))
        Dim ext As New clsExternalData(Ini, prj, "Srv", "Results", False)
        ' With both databases on SQL Server and a non-permanent table, a view maps the columns
        ' instead of copying the rows.
        Assert.Equal(clsExternalData.enumSQLType.ViewMapped, ext.GetSQLType)
        ' BuildSQL aliases each mapped column to its WRDB field and qualifies the outside table by
        ' database and the dbo schema.
        Dim sql As String = ext.BuildSQL(ext.GetDB, "TMP_Srv_Results")
        Assert.StartsWith("CREATE VIEW TMP_Srv_Results AS SELECT Station_ID, PCode, Date_Time, Result,", sql)
        Assert.Contains("Site AS Station_ID", sql)
        Assert.Contains("FROM [Water].dbo.[Samples]) AS Dta", sql)
        ' A permanent table is always imported; an SQLite project takes no view of a SQL Server table
        Assert.Equal(clsExternalData.enumSQLType.Import, New clsExternalData(Ini, prj, "Srv", "Results", True).GetSQLType)
        Assert.Equal(clsExternalData.enumSQLType.Import, New clsExternalData(Ini, NewProject(), "Srv", "Results", False).GetSQLType)
    End Sub

    ''' <summary>A control of a form by its name (the designer's controls are Friend to 009)</summary>
    Private Shared Function Ctl(Of T As Control)(ByVal frm As Form, ByVal Name As String) As T
        ' Find also searches nested containers, and the first match is taken. A missing name fails
        ' with an index error.
        Return CType(frm.Controls.Find(Name, True)(0), T)
    End Function

    <Fact>
    Public Sub ManageConnectionInConnectForm()
        MapSamples("Results")
        ' The form lists the saved connections and the database types it offers, which exclude
        ' SQLite.
        Dim frm As New frmConnect(Ini, New clsExternalData(Ini, Nothing))
        frm.Show()
        Dim cboConnection As ComboBox = Ctl(Of ComboBox)(frm, "cboConnectionName")
        Assert.Contains("Lab", cboConnection.Items.Cast(Of String))
        Dim cboType As ComboBox = Ctl(Of ComboBox)(frm, "cboDatabaseType")
        Assert.DoesNotContain("SQLite", cboType.Items.Cast(Of String))
        ' Choosing Lab by its text loads the saved connection into the fields.
        cboConnection.Text = "Lab"
        ' The saved connection is read back into the fields
        Assert.Equal(clsDB.enumDBType.MySQL, [Enum].Parse(GetType(clsDB.enumDBType), cboType.Text.Replace(" ", "_")))
        Assert.Equal({"127.0.0.1", OutsideDB, "wrdb", "wrdb-test"}, {"txtDataSource", "txtDatabaseName", "txtUserName", "txtPswd"}.Select(Function(n) Ctl(Of TextBox)(frm, n).Text).ToArray)
        ' The Results mapping made above shows as the connection's table.
        Assert.Equal("Results", Ctl(Of ComboBox)(frm, "cboTables").Text)
        ' Test Connection: a wrong password fails, the right one connects
        Ctl(Of TextBox)(frm, "txtPswd").Text = "wrong"
        ' DialogDriver collects the message box texts so that Test Connection doesn't block, and
        ' Last is the message from the latest click.
        Using d As New DialogDriver()
            Ctl(Of Button)(frm, "btnTest").PerformClick()
            Assert.Equal("Unable to connect to database.", d.Messages.Last)
            Ctl(Of TextBox)(frm, "txtPswd").Text = "wrdb-test"
            Ctl(Of Button)(frm, "btnTest").PerformClick()
            Assert.Equal("Successfully connected to database.", d.Messages.Last)
        End Using
        ' Edit: the server by name; OK tests the connection and saves it
        Ctl(Of TextBox)(frm, "txtDataSource").Text = "localhost"
        ' OK tests the edited connection, since localhost reaches the same server, and stores it
        ' in Ini. Save then writes it, so a fresh settings object reads it back.
        Ctl(Of Button)(frm, "btnOK").PerformClick()
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        frm.Dispose()
        Ini.Save()
        Dim c As clsConnection = New clsWRDBIniFile().ConnectionInfo("Lab")
        Assert.Equal(clsDB.enumDBType.MySQL, c.DatabaseType)
        Assert.Equal({"localhost", OutsideDB, "wrdb", "wrdb-test"}, {c.ServerAddress, c.DatabaseName, c.UserName, c.Password})
        ' Delete the table configuration
        frm = New frmConnect(Ini, New clsExternalData(Ini, Nothing))
        frm.Show()
        Ctl(Of ComboBox)(frm, "cboConnectionName").Text = "Lab"
        ' Deleting removes the table mapping from Ini and empties the table list.
        Ctl(Of Button)(frm, "btnDeleteTable").PerformClick()
        Assert.Empty(Ini.GetMappingTables("Lab"))
        Assert.Equal(0, Ctl(Of ComboBox)(frm, "cboTables").Items.Count)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub MapTableInMappingForm()
        ' A new table configuration: the user picks the outside table LabData, listed in proper case as on Windows
        Dim m As New clsTableMapping("Results")
        ' The mapping starts empty, with no table or columns chosen.
        Ini.TableMappingInfo("Lab", "Results") = m
        Dim frm As New frmTableMapping(Ini, "Lab", "Results")
        frm.Show()
        Dim cbo As ComboBox = Ctl(Of ComboBox)(frm, "cboTableName")
        cbo.SelectedItem = "Labdata"
        ' Setting SelectedItem in code doesn't raise SelectionChangeCommitted, so the protected
        ' handler is invoked by reflection, as a user's pick would raise it.
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbo, New Object() {EventArgs.Empty})
        Assert.Equal("Labdata", cbo.Text)
        ' View Table shows the outside table's rows
        Dim viewed As String = ""
        ' The handler catches the viewer form: it records the title and every cell, closes the
        ' form, and returns True to mark it handled.
        Using d As New DialogDriver(Function(f As Form)
                                        If Not TypeOf f Is frmTableViewer Then Return False
                                        Dim g As DataGridView = Ctl(Of DataGridView)(f, "dgTable")
                                        viewed = f.Text & ": " & String.Join(" ", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join(",", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) c.Value))))
                                        f.Close()
                                        Return True
                                    End Function)
            Ctl(Of Button)(frm, "btnViewTable").PerformClick()
        End Using
        ' The viewer shows all four rows, S3 included, since no station filter is set yet. The
        ' dates are formatted by the same culture as the grid's cells.
        Assert.Equal(String.Format("WRDB Table Viewer: Labdata (First 4 of 4 records): S1,DO,{0},7.5,<,EPD,1.5 S1,TEMP,{0},21.25,,EPD,1.5 " &
                     "S2,DO,{1},6.1,,USGS, S3,DO,{2},5,,USGS,0.5", #5/1/2020 10:30:00 AM#, #6/2/2020 8:00:00 AM#, #7/3/2020 9:15:00 AM#), viewed)
        Dim dg As DataGridView = Ctl(Of DataGridView)(frm, "dgFields")
        ' Column 0 lists the WRDB fields, and column 1 holds the outside column chosen for each.
        Assert.Equal("Station_ID", dg(0, 0).Value)
        ' The column choices are the provider's column list (upper case)
        Dim cols() As String = {"SITE", "PARAM", "SAMPLETIME", "VALUE", "NOTE", "(None)", "AGCY", "(None)", "DEPTH"}
        ' As the user picks each column: edit the cell, then leave the grid (Validated fills the station and parameter lists)
        For i As Integer = 0 To cols.Length - 1
            ' For each cell, the loop focuses it, opens its combo editor, picks the column, marks
            ' the cell dirty so the choice commits, and then ends the edit.
            dg.CurrentCell = dg(1, i)
            dg.BeginEdit(False)
            CType(dg.EditingControl, ComboBox).SelectedItem = cols(i)
            dg.NotifyCurrentCellDirty(True)
            dg.EndEdit()
        Next
        ' Leaving the grid needs focus that the test lacks, so OnValidated is invoked directly. It
        ' fills the station and parameter lists from the mapped columns.
        GetType(Control).GetMethod("OnValidated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dg, New Object() {EventArgs.Empty})
        Dim lst As CheckedListBox = Ctl(Of CheckedListBox)(frm, "lstStations")
        Assert.Equal(New String() {"S1", "S2", "S3"}, lst.Items.Cast(Of String).ToArray)
        ' Unchecking S3 leaves S1 and S2 selected.
        lst.SetItemChecked(2, False)
        Assert.Equal(New String() {"DO", "TEMP"}, Ctl(Of CheckedListBox)(frm, "lstPCodes").Items.Cast(Of String).ToArray)
        Ctl(Of Button)(frm, "btnOK").PerformClick()
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        frm.Dispose()
        ' Saved: reopening shows the mapping
        Dim ini2 As New clsWRDBIniFile
        m = ini2.TableMappingInfo("Lab", "Results")
        ' The saved column names keep the provider's upper case.
        Assert.Equal(cols, m.alFieldNames.Cast(Of String).ToArray)
        Assert.Equal(New String() {"S1", "S2"}, m.alSelectedStations.Cast(Of String).ToArray)
        frm = New frmTableMapping(ini2, "Lab", "Results")
        frm.Show()
        dg = Ctl(Of DataGridView)(frm, "dgFields")
        For i As Integer = 0 To cols.Length - 1
            Assert.Equal(cols(i), dg(1, i).Value)
        Next
        lst = Ctl(Of CheckedListBox)(frm, "lstStations")
        Assert.Equal(New String() {"S1", "S2"}, lst.CheckedItems.Cast(Of String).ToArray)
        frm.Dispose()
        ' The mapping made in the form imports the selected stations
        Dim prj As clsProject = NewProject()
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(New clsExternalData(ini2, prj, "Lab", "Results", False).GetData(newPrj, tbl))
        ' The upper-case mapping imports the same rows as MapSamples, with S3 left out by the
        ' unchecked station.
        Assert.Equal(SamplesS1S2, Fields(prj.DB, tbl))
    End Sub

    <Fact>
    Public Sub UnmappedStationTakesTypedStationAndDatesFilter()
        ' Station_ID unmapped: the station typed in the mapping form becomes a constant and filters nothing
        Dim m As New clsTableMapping("Lake")
        m.TableName = "Labdata"
        m.alFieldNames.AddRange(New String() {"(None)", "Param", "SampleTime", "Value"})
        ' With Station_ID unmapped, the selected station LAKE fills that field in every imported
        ' row.
        m.alSelectedStations.Add("LAKE")
        m.alSelectedParameters.Add("DO")
        ' Date limits are checked too: the S1 rows of 1 May fall before 15 May.
        m.MinDate = New Date(2020, 5, 15)
        m.MaxDate = New Date(2020, 12, 31)
        Ini.TableMappingInfo("Lab", "Lake") = m
        Dim prj As clsProject = NewProject()
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(New clsExternalData(Ini, prj, "Lab", "Lake", False).GetData(newPrj, tbl))
        ' The DO and date filters leave the S2 row of 2 June and the S3 row of 3 July, both as
        ' LAKE and sorted by date. Unmapped fields are empty, and 5.0 prints as 5.
        Assert.Equal("LAKE|DO|2020-06-02 08:00|6.1|||||; LAKE|DO|2020-07-03 09:15|5|||||", Fields(prj.DB, tbl, "Date_Time"))
    End Sub

End Class
