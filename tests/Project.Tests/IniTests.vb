Imports System.IO
Imports WRDB.DBProviders
Imports WRDB.IniFile
Imports WRDB.Project
Imports Xunit

Public Class IniTests

    <Fact>
    Public Sub ConnectionAndMappingSaveReopenReadBack()
        ' The settings file lives in the application-data folder; point it at a new folder.
        Dim home As String = Path.Combine(Path.GetTempPath, "wrdbini_" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Dim ini As New clsWRDBIniFile
        ' Checks that the environment variable took effect before anything is saved.
        Assert.StartsWith(home, ini.FileName)
        ini.ConnectionInfo("Lab") = New clsConnection("Lab", clsDB.enumDBType.MySQL, "localhost", "labdb", "me", "secret")
        ' The fourth list (empty) and the fifth ({"TP"}) are what come back as the available and
        ' selected parameters at 215 and 216.
        Dim map As New clsTableMapping("Lab", "Results", False, New ArrayList({"Sta", "Parm", "When", "Val", "(None)"}), New ArrayList({"S1", "S2"}),
                                       New ArrayList({"S1"}), New ArrayList(), New ArrayList({"TP"}), #1/1/2000#, Date.MaxValue)
        ini.TableMappingInfo("Lab", "Results") = map
        ini.Save()
        ' The password is not in the saved text, yet a fresh read returns it at 210.
        Assert.DoesNotContain("secret", File.ReadAllText(ini.FileName))

        ' A new instance reads everything back from the saved file.
        ini = New clsWRDBIniFile
        Assert.Equal({"Lab"}, ini.GetConnectionNames.ToArray)
        Assert.Equal({"Results"}, ini.GetMappingTables("Lab").ToArray)
        With ini.ConnectionInfo("Lab")
            Assert.Equal(clsDB.enumDBType.MySQL, .DatabaseType)
            Assert.Equal("labdb", .DatabaseName)
            Assert.Equal("secret", .Password)
        End With
        With ini.TableMappingInfo("Lab", "Results")
            Assert.Equal("Results", .TableName)
            Assert.Equal({"Sta", "Parm", "When", "Val", "(None)"}, .alFieldNames.ToArray)
            Assert.Equal(0, .alAvailParameters.Count)
            Assert.Equal({"TP"}, .alSelectedParameters.ToArray)
            Assert.Equal(#1/1/2000#, .MinDate)
            ' Only the date part is compared, so the end of the range survives the round trip at
            ' day precision.
            Assert.Equal(Date.MaxValue.Date, .MaxDate.Date)
        End With

        ' Deleting the key "Lab:Results" in the connections section removes the mapping, so
        ' mappings are stored there under connection:table keys.
        ini.DeleteKey(clsWRDBIniFile.enumSection.eConnectionsSection, "Lab:Results")
        Assert.Empty(ini.GetMappingTables("Lab"))
        Assert.Null(ini.TableMappingInfo("Lab", "Results"))
    End Sub

    <Fact>
    Public Sub NamedProjectOpensFromSettings()
        Dim home As String = Path.Combine(Path.GetTempPath, "wrdbini_" & Guid.NewGuid.ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", home)
        Dim dbFile As String = Path.Combine(home, "Main.sqlite")
        Dim ini As New clsWRDBIniFile
        ' A Projects entry is the database type, the file and three empty fields, joined by tabs.
        ini.SetKeyText("Projects", "Main", String.Join(vbTab, "SQLite", dbFile, "", "", ""))
        ini.Save()
        ' The project is found by its name in the saved settings; no path is passed.
        Dim prj As New clsProject("Main", False, "")
        Assert.NotNull(prj.DB)
        prj.CreateTable("Data")
        ' A second project object opened by the same name sees the table, so the table is in the
        ' file, not only in memory.
        Assert.True(New clsProject("Main", False, "").DB.TableExists("Data"))
        ' A name with no Projects entry gives no database rather than an error.
        Assert.Null(New clsProject("Other", False, "").DB)
    End Sub

    <Fact>
    Public Sub IniKeysRoundTrip()
        Dim file As String = Path.Combine(Path.GetTempPath, "wrdbini_" & Guid.NewGuid.ToString("N"), "Test.graph")
        Dim ini As New clsIniFile(file, True)
        ini.SetKeyText("Graphs", "NumGraphs", 2, 0)
        ' The comment is written as a "; Graph0" line directly above the section header, as the
        ' check at 251 shows.
        ini.CommentSection("Graph0")
        ini.SetKeyText("Graph0", "Name", "", "Graph 1")
        ini.SetKeyText("Graph0", "Notes", "line 1" & vbCrLf & "line 2")
        ini.SetKeyText("Graphs", "ApplyToAll", True)
        ini.Save()
        ' ApplyToAll was set after Graph0 existed, yet it is written inside [Graphs], ahead of
        ' Graph0's comment.
        Assert.Contains("ApplyToAll=True" & Environment.NewLine & "; Graph0" & Environment.NewLine & "[Graph0]", IO.File.ReadAllText(file))

        ini = New clsIniFile(file, False)
        Assert.Equal({"Graphs", "Graph0"}, ini.GetSectionNames.ToArray)
        ' Section and key names match regardless of case.
        Dim n As Integer = ini.GetKeyText("graphs", "NUMGRAPHS", 1)
        Assert.Equal(2, n)
        Assert.True(CBool(ini.GetKeyText("Graphs", "ApplyToAll", False)))
        Assert.Equal("Graph 1", ini.GetKeyText("Graph0", "Name", ""))
        ' A value containing a line break comes back whole.
        Assert.Equal("line 1" & vbCrLf & "line 2", ini.GetKeyText("Graph0", "Notes"))
        ' A missing key returns the default, as text.
        Assert.Equal("7", ini.GetKeyText("Graph0", "Missing", 7))
    End Sub

End Class
