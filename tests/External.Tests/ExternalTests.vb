Imports System.IO
Imports WRDB.DBProviders
Imports WRDB.Project
Imports WRDB.External
Imports Xunit

''' <summary>External databases: an outside SQLite table mapped onto the WRDB fields and brought into a project.</summary>
<Collection("External")>
Public Class ExternalTests
    Implements IDisposable

    Private ReadOnly Dir As String = Path.Combine(Path.GetTempPath, "wrdbext_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Ini As clsWRDBIniFile
    Private ReadOnly OutsideFile As String

    Public Sub New()
        Directory.CreateDirectory(Dir)
        ' The settings file lives under the user's configuration folder: point it at this test's own folder
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Dir)
        Ini = New clsWRDBIniFile
        Assert.StartsWith(Dir, Ini.FileName)
        OutsideFile = Path.Combine(Dir, "outside.sdb")
        Dim db As clsDB = clsDB.GetDataProvider(clsDB.enumDBType.SQLite, OutsideFile)
        db.CreateDatabase(OutsideFile)
        db.ExecuteNonQuery("CREATE TABLE Samples (Site TEXT, Param TEXT, SampleDate DATETIME, Value REAL, Qual TEXT, Agcy TEXT, Depth REAL)")
        db.ExecuteNonQuery("INSERT INTO Samples VALUES ('S1', 'DO', '2020-05-01 10:30:00', 7.5, '<', 'EPD', 1.5)")
        db.ExecuteNonQuery("INSERT INTO Samples VALUES ('S1', 'TEMP', '2020-05-01 10:30:00', 21.25, NULL, 'EPD', 1.5)")
        db.ExecuteNonQuery("INSERT INTO Samples VALUES ('S2', 'DO', '2020-06-02 08:00:00', 6.1, NULL, 'USGS', NULL)")
        db.ExecuteNonQuery("INSERT INTO Samples VALUES ('S3', 'DO', '2020-07-03 09:15:00', 5.0, NULL, 'USGS', 0.5)")
        db.ExecuteNonQuery("CREATE TABLE Std (Station_ID TEXT, PCode TEXT, Date_Time DATETIME, Result REAL, RCode TEXT, CCode TEXT, Agency TEXT, LEW_Pct REAL, Depth_M REAL, LCode TEXT, SCode TEXT, QCode TEXT, Validated BIT, Create_Update DATETIME, Track_ID INTEGER)")
        db.ExecuteNonQuery("INSERT INTO Std (Station_ID, PCode, Date_Time, Result, RCode, Agency, Depth_M) VALUES ('B1', 'TP', '2019-01-02 03:04:00', 0.12, 'J', 'Lab', 2.0)")
        db.Dispose()
        Ini.ConnectionInfo("Lab") = New clsConnection("Lab", clsDB.enumDBType.SQLite, OutsideFile, "", "", "")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>Mapping of Samples: Site, Param, SampleDate, Value, Qual (RCode), Agcy, Depth; stations S1 and S2 only</summary>
    Private Sub MapSamples(ByVal TableConnection As String)
        Dim m As New clsTableMapping(TableConnection)
        m.TableName = "Samples"
        m.alFieldNames.AddRange(New String() {"Site", "Param", "SampleDate", "Value", "Qual", "(None)", "Agcy", "(None)", "Depth"})
        m.alSelectedStations.AddRange(New String() {"S1", "S2"})
        Ini.TableMappingInfo("Lab", TableConnection) = m
    End Sub

    Private Function NewProject() As clsProject
        Dim prj As New clsProject("Test", True, "")
        Assert.True(prj.CreateTempProject(clsDB.enumDBType.SQLite, Path.Combine(Dir, "project.sdb")))
        Return prj
    End Function

    Private Shared Function Rows(ByVal DB As clsDB, ByVal Table As String, Optional ByVal Order As String = "Station_ID, PCode") As DataTable
        Dim dt As DataTable = Nothing
        DB.AddTable(dt, String.Format("SELECT * FROM {0} ORDER BY {1}", Table, Order))
        Return dt
    End Function

    <Fact>
    Public Sub ImportMappedTableIntoProject()
        MapSamples("Results")
        Dim prj As clsProject = NewProject()
        Dim ext As New clsExternalData(Ini, prj, "Lab", "Results", False)
        Assert.Equal(clsExternalData.enumSQLType.Import, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Same(prj, newPrj)
        Assert.Equal(clsProject.DataPrefix & "Lab_Results", tbl)
        Dim dt As DataTable = Rows(prj.DB, tbl)
        Assert.Equal(3, dt.Rows.Count)
        With dt.Rows(0)
            Assert.Equal("S1", .Item("Station_ID"))
            Assert.Equal("DO", .Item("PCode"))
            Assert.Equal(New Date(2020, 5, 1, 10, 30, 0), CDate(.Item("Date_Time")))
            Assert.Equal(7.5, CDbl(.Item("Result")))
            Assert.Equal("<", .Item("RCode"))
            Assert.True(IsDBNull(.Item("CCode")))
            Assert.Equal("EPD", .Item("Agency"))
            Assert.True(IsDBNull(.Item("LEW_Pct")))
            Assert.Equal(1.5, CDbl(.Item("Depth_M")))
        End With
        Assert.Equal(21.25, CDbl(dt.Rows(1).Item("Result")))
        Assert.Equal("TEMP", dt.Rows(1).Item("PCode"))
        Assert.Equal("S2", dt.Rows(2).Item("Station_ID"))
        Assert.True(IsDBNull(dt.Rows(2).Item("Depth_M")))
    End Sub

    Private Sub MapStd(ByVal TableConnection As String)
        Dim m As New clsTableMapping(TableConnection)
        m.TableName = "Std"
        m.BypassMapping = True
        Ini.TableMappingInfo("Lab", TableConnection) = m
    End Sub

    Private Shared Sub AssertStdRow(ByVal r As DataRow)
        Assert.Equal("B1", r("Station_ID"))
        Assert.Equal("TP", r("PCode"))
        Assert.Equal(New Date(2019, 1, 2, 3, 4, 0), CDate(r("Date_Time")))
        Assert.Equal(0.12, CDbl(r("Result")))
        Assert.Equal("J", r("RCode"))
        Assert.True(IsDBNull(r("CCode")))
        Assert.Equal("Lab", r("Agency"))
        Assert.True(IsDBNull(r("LEW_Pct")))
        Assert.Equal(2.0, CDbl(r("Depth_M")))
    End Sub

    <Fact>
    Public Sub ImportBypassCopiesStandardTable()
        MapStd("Std")
        Dim prj As clsProject = NewProject()
        Dim ext As New clsExternalData(Ini, prj, "Lab", "Std", True)
        Assert.Equal(clsExternalData.enumSQLType.ImportBypass, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Equal("Lab_Std", tbl)
        Dim dt As DataTable = Rows(prj.DB, tbl)
        Assert.Equal(1, dt.Rows.Count)
        AssertStdRow(dt.Rows(0))
    End Sub

    <Fact>
    Public Sub DirectReadsOutsideTableInPlace()
        MapStd("Std")
        ' As 004's clsTable.CreateExternalTable calls it: no project
        Dim ext As New clsExternalData(Ini, Nothing, "Lab", "Std", False)
        Assert.Equal(clsExternalData.enumSQLType.Direct, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Equal("Std", tbl)
        Assert.Equal(clsDB.enumDBType.SQLite, newPrj.DB.DatabaseType)
        Dim dt As DataTable = Rows(newPrj.DB, tbl)
        Assert.Equal(1, dt.Rows.Count)
        AssertStdRow(dt.Rows(0))
    End Sub

    <Fact>
    Public Sub ImportWithoutProjectMakesTemporaryProject()
        MapSamples("Results")
        Dim ext As New clsExternalData(Ini, Nothing, "Lab", "Results", False)
        Assert.Equal(clsExternalData.enumSQLType.Import, ext.GetSQLType)
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(ext.GetData(newPrj, tbl))
        Assert.Equal(clsDB.enumDBType.SQLite, newPrj.DB.DatabaseType)
        Dim dt As DataTable = Rows(newPrj.DB, tbl)
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal("S2", dt.Rows(2).Item("Station_ID"))
        Assert.Equal(New Date(2020, 6, 2, 8, 0, 0), CDate(dt.Rows(2).Item("Date_Time")))
        Assert.Equal(6.1, CDbl(dt.Rows(2).Item("Result")))
        Assert.Equal("USGS", dt.Rows(2).Item("Agency"))
    End Sub

    <Fact>
    Public Sub ViewOnlyBetweenSqlServerDatabases()
        ' No SQL Server here: GetSQLType and BuildSQL need only the kinds, not a connection
        Ini.ConnectionInfo("Srv") = New clsConnection("Srv", clsDB.enumDBType.SQLServer, "localhost", "Water", "", "")
        Dim m As New clsTableMapping("Results")
        m.TableName = "Samples"
        m.alFieldNames.AddRange(New String() {"Site", "Param", "SampleDate", "Value"})
        Ini.TableMappingInfo("Srv", "Results") = m
        Dim prj As New clsProject("Test", True, "")
        prj.CreateTempProject(clsDB.GetDataProvider(clsDB.enumDBType.SQL_Server, "localhost", "Proj"))
        Dim ext As New clsExternalData(Ini, prj, "Srv", "Results", False)
        Assert.Equal(clsExternalData.enumSQLType.ViewMapped, ext.GetSQLType)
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
        Return CType(frm.Controls.Find(Name, True)(0), T)
    End Function

    <Fact>
    Public Sub ManageConnectionInConnectForm()
        MapSamples("Results")
        Dim frm As New frmConnect(Ini, New clsExternalData(Ini, Nothing))
        frm.Show()
        Dim cboConnection As ComboBox = Ctl(Of ComboBox)(frm, "cboConnectionName")
        Assert.Contains("Lab", cboConnection.Items.Cast(Of String))
        Assert.Contains("SQLite", Ctl(Of ComboBox)(frm, "cboDatabaseType").Items.Cast(Of String))
        cboConnection.Text = "Lab"
        ' The saved connection is read back into the fields
        Assert.Equal("SQLite", Ctl(Of ComboBox)(frm, "cboDatabaseType").Text)
        Assert.Equal(OutsideFile, Ctl(Of TextBox)(frm, "txtDataSource").Text)
        Assert.Equal("Results", Ctl(Of ComboBox)(frm, "cboTables").Text)
        ' Edit: another database file; OK tests the connection and saves it
        Dim other As String = Path.Combine(Dir, "other.sdb")
        File.Copy(OutsideFile, other)
        Ctl(Of TextBox)(frm, "txtDataSource").Text = other
        Ctl(Of Button)(frm, "btnOK").PerformClick()
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        frm.Dispose()
        Ini.Save()
        Dim c As clsConnection = New clsWRDBIniFile().ConnectionInfo("Lab")
        Assert.Equal(clsDB.enumDBType.SQLite, c.DatabaseType)
        Assert.Equal(other, c.ServerAddress)
        ' Delete the table configuration
        frm = New frmConnect(Ini, New clsExternalData(Ini, Nothing))
        frm.Show()
        Ctl(Of ComboBox)(frm, "cboConnectionName").Text = "Lab"
        Ctl(Of Button)(frm, "btnDeleteTable").PerformClick()
        Assert.Empty(Ini.GetMappingTables("Lab"))
        Assert.Equal(0, Ctl(Of ComboBox)(frm, "cboTables").Items.Count)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub MapTableInMappingForm()
        ' A table configuration that names the outside table and maps no field yet
        Dim m As New clsTableMapping("Results")
        m.TableName = "Samples"
        Ini.TableMappingInfo("Lab", "Results") = m
        Dim frm As New frmTableMapping(Ini, "Lab", "Results")
        frm.Show()
        Assert.Equal("Samples", Ctl(Of ComboBox)(frm, "cboTableName").Text)
        Dim dg As DataGridView = Ctl(Of DataGridView)(frm, "dgFields")
        Assert.Equal("Station_ID", dg(0, 0).Value)
        ' The column choices are the provider's column list (upper case)
        Dim cols() As String = {"SITE", "PARAM", "SAMPLEDATE", "VALUE", "QUAL", "(None)", "AGCY", "(None)", "DEPTH"}
        ' As the user picks each column: edit the cell, then leave the grid (Validated fills the station and parameter lists)
        For i As Integer = 0 To cols.Length - 1
            dg.CurrentCell = dg(1, i)
            dg.BeginEdit(False)
            CType(dg.EditingControl, ComboBox).SelectedItem = cols(i)
            dg.NotifyCurrentCellDirty(True)
            dg.EndEdit()
        Next
        GetType(Control).GetMethod("OnValidated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dg, New Object() {EventArgs.Empty})
        Dim lst As CheckedListBox = Ctl(Of CheckedListBox)(frm, "lstStations")
        Assert.Equal(New String() {"S1", "S2", "S3"}, lst.Items.Cast(Of String).ToArray)
        lst.SetItemChecked(2, False)
        Assert.Equal(New String() {"DO", "TEMP"}, Ctl(Of CheckedListBox)(frm, "lstPCodes").Items.Cast(Of String).ToArray)
        Ctl(Of Button)(frm, "btnOK").PerformClick()
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        frm.Dispose()
        ' Saved: reopening shows the mapping
        Dim ini2 As New clsWRDBIniFile
        m = ini2.TableMappingInfo("Lab", "Results")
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
        Dim dt As DataTable = Rows(prj.DB, tbl)
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal("<", dt.Rows(0).Item("RCode"))
        Assert.Equal(New Date(2020, 6, 2, 8, 0, 0), CDate(dt.Rows(2).Item("Date_Time")))
    End Sub

    <Fact>
    Public Sub UnmappedStationTakesTypedStationAndDatesFilter()
        ' Station_ID unmapped: the station typed in the mapping form becomes a constant and filters nothing
        Dim m As New clsTableMapping("Lake")
        m.TableName = "Samples"
        m.alFieldNames.AddRange(New String() {"(None)", "Param", "SampleDate", "Value"})
        m.alSelectedStations.Add("LAKE")
        m.alSelectedParameters.Add("DO")
        m.MinDate = New Date(2020, 5, 15)
        m.MaxDate = New Date(2020, 12, 31)
        Ini.TableMappingInfo("Lab", "Lake") = m
        Dim prj As clsProject = NewProject()
        Dim newPrj As clsProject = Nothing, tbl As String = ""
        Assert.True(New clsExternalData(Ini, prj, "Lab", "Lake", False).GetData(newPrj, tbl))
        Dim dt As DataTable = Rows(prj.DB, tbl, "Date_Time")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(New Object() {"LAKE", "DO", New Date(2020, 6, 2, 8, 0, 0), 6.1}, New Object() {dt.Rows(0)("Station_ID"), dt.Rows(0)("PCode"), CDate(dt.Rows(0)("Date_Time")), CDbl(dt.Rows(0)("Result"))})
        Assert.Equal(New Object() {"LAKE", "DO", New Date(2020, 7, 3, 9, 15, 0), 5.0}, New Object() {dt.Rows(1)("Station_ID"), dt.Rows(1)("PCode"), CDate(dt.Rows(1)("Date_Time")), CDbl(dt.Rows(1)("Result"))})
        Assert.True(IsDBNull(dt.Rows(0)("Agency")))
    End Sub

End Class
