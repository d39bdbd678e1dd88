' Saves the graph workspace to an INI file and restores axis settings from one. SaveSettings
' writes layouts, open tables, each graph tab with its axes, series and drawn objects into
' numbered sections such as "Layout0", "Graph0-Series2" and "Graph0-GraphObj1". The section counts
' ("NumLayouts", "NumGraphs", "NumSeries", "NumGraphObjects") tell a reader how many numbered
' sections to expect. SaveAxis and LoadAxis are a matched pair working on one clsAxis section. A
' format-only save keeps the styling of the selected graph and leaves out tables and, unless
' asked, series.
Imports MapWinGeoProc
Imports System.Drawing.Drawing2D
Imports WRDB.Graph.modGraph.enumGraphObjType
Imports ZedGraph
Imports System.Text
Imports WRDB.IniFile

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

#Region " Variable Declarations"

#End Region

#Region " Save Load"

    Friend Sub SaveSettings(ByVal FileName As String, Optional ByVal FormatOnly As Boolean = False, Optional ByVal SeriesFormats As Boolean = False)
        Dim iniFile As clsIniFile
        Dim G As Integer, I As Integer, Section As String, S As Integer, Obj As Integer
        Dim FillColor As Color                          'When saving the color of an object after the user tweaks with it and resets it back to default it leaves the fill color as black instead of transparent so this variable stores the color and sets the transparent flag seperately so that when you save the thing the fillcolor won't turn black
        Dim Axis As clsAxis
        Dim Series As clsSeries                         'stores a reference to a series
        Dim X As StringBuilder, Y As StringBuilder      'stores the "Calc Series" coord pairs
        Dim I1 As Integer, I2 As Integer
        Dim Text As String                              'stores the text associated with text objects
        Try
            ' Progress is reported first so the user sees the target path; the Finally block below
            ' makes the closing progress call on every path.
            WriteProgress(Me, "Saving to {0}...", FileName)
            ' The workspace is written to a fresh temporary file so that no section from an
            ' earlier, larger save survives. The old file is only replaced once that file has
            ' been saved, so an exception in the method leaves the old file at this path.
            Dim TempFileName As String = FileName & ".tmp"
            ' A temp file left by an earlier save that failed before the final move is deleted
            ' here, so the new workspace is not built on top of it.
            If My.Computer.FileSystem.FileExists(TempFileName) Then My.Computer.FileSystem.DeleteFile(TempFileName)
            iniFile = New clsIniFile(TempFileName, True)
            ' The active layout is stored by name, not by index, so a reader can pick it out from
            ' the numbered layout sections below.
            iniFile.SetKeyText("Layouts", "ActiveLayoutName", ActiveLayoutName)    'store the name of the active layout
            iniFile.SetKeyText("Layouts", "NumLayouts", Layouts.Count)  'Store the number of graph tabs
            ' For Each over the dictionary values gives no index, so I1 supplies the suffix: the
            ' first layout goes to "Layout0", the next to "Layout1", and so on.
            I1 = 0                                      'keep track of the layout index
            For Each Layout As clsLayout In Layouts.Values           'loop through all the layouts
                Section = "Layout" & I1                 'the section to write to
                With Layout
                    iniFile.SetKeyText(Section, "Name", .Name)
                    iniFile.SetKeyText(Section, "NumRows", .NumRows)
                    iniFile.SetKeyText(Section, "NumCols", .NumCols)
                    iniFile.SetKeyText(Section, "AutoAssign", .AutoAssign)
                    iniFile.SetKeyText(Section, "Landscape", .Landscape)
                    iniFile.SetKeyText(Section, "Margin_Left", .Margins.Left)
                    iniFile.SetKeyText(Section, "Margin_Right", .Margins.Right)
                    iniFile.SetKeyText(Section, "Margin_Top", .Margins.Top)
                    iniFile.SetKeyText(Section, "Margin_Bottom", .Margins.Bottom)
                    iniFile.SetKeyText(Section, "Margin_RowCol", .RowColMargin)
                    iniFile.SetKeyText(Section, "DrawBorders", .DrawBorders)
                    ' Each page holds a grid of pane contents three rows by two columns, giving
                    ' six keys per page.
                    iniFile.SetKeyText(Section, "NumPages", .PageContents.Count)
                    For I = 0 To .PageContents.Count - 1
                        For I2 = 0 To 2
                            For I3 = 0 To 1
                                ' Keys name the column before the row, while the array is indexed
                                ' (column, row); for example PageContents(0)(1, 2) is written as
                                ' "Page0_Pane_C1R2".
                                iniFile.SetKeyText(Section, String.Format("Page{0}_Pane_C{1}R{2}", I, I3, I2), .PageContents(I)(I3, I2))
                            Next
                        Next
                    Next
                End With
                I1 += 1
            Next

            'Save the settings for tables
            If Not FormatOnly Then
                ' Tables are saved only on a full save, since a format-only file is meant to carry
                ' styling and not data.
                iniFile.SetKeyText("Tables", "NumTables", OpenTables.Count, 0)   'save the number of tables open
                For I = 0 To OpenTables.Count - 1           'loop through all tables
                    ' Each table writes its own keys, into a section named by its position, e.g.
                    ' the third open table into "Table2".
                    OpenTables(I).SaveSettings(iniFile, "Table" & I)    'make the tab save itself
                    WriteProgress(Me, I, OpenTables.Count - 1, "Saving tables...")
                Next
            End If

            'Save the settings for graphs
            iniFile.SetKeyText("Graphs", "ApplyToAll", ApplyToAllTabs)
            ' The count excludes the options tab; with FormatOnly only the selected graph is
            ' written, and it is always saved as "Graph0" so it can be applied to any tab.
            iniFile.SetKeyText("Graphs", "NumGraphs", IIf(FormatOnly, 1, TabGraph.TabCount - 1), 0)   'save the number of graph tabs open
            For G = 0 To IIf(FormatOnly, 0, TabGraph.TabCount - 2)    'loop through all tabs (except the "options" tab and possibly the "+" tab)
                ' In format-only mode the loop runs once with G = 0 but reads the selected tab, so
                ' the section number and the tab index differ.
                Dim ActiveGraph As clsGraphTab = ActiveGraphTab(IIf(FormatOnly, TabGraph.SelectedIndex, G))    'get a reference to the active graph
                Section = "Graph" & G
                iniFile.CommentSection(Section)

                'Get the settings
                iniFile.SetKeyText(Section, "Name", ActiveGraph.Name, "Graph " & G + 1)
                iniFile.SetKeyText(Section, "GraphType", ActiveGraph.GraphType, 0)
                With ActiveGraph.GraphOptions
                    iniFile.SetKeyText(Section, "Title", .GraphTitle)
                    iniFile.SetKeyText(Section, "AutoTitle", .AutoGraphTitle, True)
                    SaveFont(.TitleFont, iniFile, Section, "Title")
                    iniFile.SetKeyText(Section, "UseFontScaleFactor", .UseFontScaleFactor)
                    iniFile.SetKeyText(Section, "LegendPosition", .LegendPos, 10)
                    iniFile.SetKeyText(Section, "LegendVisible", .LegendVisible, True)
                    iniFile.SetKeyText(Section, "LegendBorder", .LegendBorder, True)
                    SaveFont(.LegendFont, iniFile, Section, "Legend")
                    iniFile.SetKeyText(Section, "Notes", .NoteText)
                    iniFile.SetKeyText(Section, "NoteVisible", .NoteVisible, True)
                    iniFile.SetKeyText(Section, "NotePosition", .NotePosition, 2)
                    iniFile.SetKeyText(Section, "NoteAlignment", .NoteAlignment, 1)
                    iniFile.SetKeyText(Section, "NoteBorder", .NoteBorder, True)
                    SaveFont(.NoteFont, iniFile, Section, "Note")
                    ' Colors are stored by Color.Name, which is a known name such as "Info" for
                    ' system or named colors and the hex ARGB value for others.
                    iniFile.SetKeyText(Section, "BackgroundColor", .FillColor.Name, SystemColors.Info.Name)
                    iniFile.SetKeyText(Section, "ZoomOption", .ZoomOption, 4)
                    iniFile.SetKeyText(Section, "ScrollBars", .ScrollBars)
                    iniFile.SetKeyText(Section, "ShowPoints", .ShowPoints, True)
                End With
                With ActiveGraph.AnimationInfo
                    iniFile.SetKeyText(Section, "AnimToolbar", .ToolbarVisible, False)
                    iniFile.SetKeyText(Section, "AnimSpeed", .Speed, 3)
                End With
                For I = 1 To 2
                    ' Choose picks the primary axis when I = 1 and the secondary axis when I = 2,
                    ' so each graph writes two X sections and ten Y sections (indices 0 to 4 per
                    ' side), e.g. "Graph0-XAxis2" and "Graph0-YAxis2_4".
                    Axis = New clsAxis(ActiveGraph.Zed, Choose(I, clsAxis.enumAxis.XAxis, clsAxis.enumAxis.X2Axis), 0, ActiveGraph.GraphOptions.FontScaleFactor)
                    SaveAxis(Axis, iniFile, String.Format("Graph{0}-XAxis{1}", G, I))
                    For J = 0 To 4  'loop through all the y-axis indices
                        ' A fresh clsAxis is built for each index so the current font scale factor
                        ' is applied to every axis before it is saved.
                        Axis = New clsAxis(ActiveGraph.Zed, Choose(I, clsAxis.enumAxis.YAxis, clsAxis.enumAxis.Y2Axis), J, ActiveGraph.GraphOptions.FontScaleFactor)
                        SaveAxis(Axis, iniFile, String.Format("Graph{0}-YAxis{1}_{2}", G, I, J))
                    Next
                Next

                Section = "Graph" & G
                ' Graph-level keys are written after the axis sections; the section name is reset
                ' to "Graph" & G so they land in the graph's own section.
                iniFile.SetKeyText(Section, "ProfileXPlot", ActiveGraph.ProfileXPlot, 0)
                iniFile.SetKeyText(Section, "TimeStep", ActiveGraph.AnimationInfo.TimeStep, 60)

                ' A format-only save without series formats writes a series count of zero and
                ' skips both series and drawn objects, so the file carries layout and axis styling
                ' alone.
                If FormatOnly And Not SeriesFormats Then
                    iniFile.SetKeyText(Section, "NumSeries", 0, String.Empty)
                Else
                    Section = "Graph" & G
                    iniFile.SetKeyText(Section, "NumSeries", ActiveGraph.Series.Count, 0)
                    For S = 0 To ActiveGraph.Series.Count - 1
                        Section = "Graph" & G & "-Series" & S      'the section to write to
                        Series = ActiveGraph.Series(S)         'get a reference to the series
                        With Series
                            iniFile.SetKeyText(Section, "StationID", .StationID)
                            iniFile.SetKeyText(Section, "PCode", .PCode)
                            iniFile.SetKeyText(Section, "DateTime", .DateTime)
                            iniFile.SetKeyText(Section, "TimeWindow", .TimeWindow)
                            iniFile.SetKeyText(Section, "StationList", .StationList)
                            iniFile.SetKeyText(Section, "PCodeList", .PCodeList)
                            iniFile.SetKeyText(Section, "DateList", .DateList)
                            iniFile.SetKeyText(Section, "IsCalc", .IsCalc)
                            iniFile.SetKeyText(Section, "Visible", .Visible)
                            ' Calculated series have no source table, so their points are stored
                            ' directly; other series store the project and table they are read
                            ' from.
                            If .IsCalc Then
                                X = New StringBuilder
                                Y = New StringBuilder
                                For I = 0 To .ZedCurve.NPts - 1
                                    ' Values are rounded to three decimals and joined with commas,
                                    ' with no comma before the first; X values 0.5 and 1.23456
                                    ' become "0.5,1.235".
                                    X.Append(IIf(I = 0, "", ",") & Math.Round(.ZedCurve.Points(I).X, 3))
                                    Y.Append(IIf(I = 0, "", ",") & Math.Round(.ZedCurve.Points(I).Y, 3))
                                Next
                                iniFile.SetKeyText(Section, "CalcPointsX", X.ToString)
                                iniFile.SetKeyText(Section, "CalcPointsY", Y.ToString)
                            Else
                                iniFile.SetKeyText(Section, "ProjectName", .Table.ProjectName)
                                iniFile.SetKeyText(Section, "TableName", .Table.TableName)
                            End If
                            iniFile.SetKeyText(Section, "Label", .Label)
                            iniFile.SetKeyText(Section, "XAxis", .XAxis, 0)
                            iniFile.SetKeyText(Section, "YAxis", .YAxis, 0)
                            iniFile.SetKeyText(Section, "YAxisIndex", .YAxisIndex, 0)
                            iniFile.SetKeyText(Section, "SmoothCurve", .SmoothCurve, False)   'presets false
                            iniFile.SetKeyText(Section, "LineColor", .LineColor.Name)
                            iniFile.SetKeyText(Section, "LineType", .LineType, 0)   'presets solid
                            iniFile.SetKeyText(Section, "LineWidth", .LineWidth, 1)   'presets 1
                            iniFile.SetKeyText(Section, "SymbolType", .SymbolType)
                            iniFile.SetKeyText(Section, "SymbolSize", .SymbolSize, 6)
                            iniFile.SetKeyText(Section, "SymbolBorderColor", .SymbolBorderColor.Name)
                            iniFile.SetKeyText(Section, "SymbolFillColor", .SymbolFillColor.Name)
                            iniFile.SetKeyText(Section, "SymbolFill", .SymbolFill, False)   'presets false
                            iniFile.SetKeyText(Section, "StatsText", .StatsText)
                            iniFile.SetKeyText(Section, "StatsPosition", .StatsPosition)
                            iniFile.SetKeyText(Section, "StatsAlignment", .StatsAlignment)
                            iniFile.SetKeyText(Section, "StatsVisible", .StatsVisible)
                            iniFile.SetKeyText(Section, "StatsBorder", .StatsBorder)
                            SaveFont(Series.StatsFont, iniFile, Section, "Stats")
                            ' The casts assume every series in a graph matches that graph's type;
                            ' a series of another class makes CType throw, and the save is
                            ' abandoned in the Catch below.
                            Select Case ActiveGraph.GraphType
                                Case modGraph.enumGraphType.Profile
                                    iniFile.SetKeyText(Section, "ProfXPlot", CType(Series, clsSeriesLongProfile).ProfXPlot)
                                Case modGraph.enumGraphType.Probability
                                    iniFile.SetKeyText(Section, "ProbOption", CType(Series, clsSeriesProbability).ProbOption)
                                Case modGraph.enumGraphType.Scatter
                                    iniFile.SetKeyText(Section, "StationIDX", CType(Series, clsSeriesScatter).StationIDX)
                                    iniFile.SetKeyText(Section, "PCodeX", CType(Series, clsSeriesScatter).PCodeX)
                                    iniFile.SetKeyText(Section, "PCodeListX", CType(Series, clsSeriesScatter).PCodeListX)
                            End Select
                        End With
                        WriteProgress(Me, S, ActiveGraph.Series.Count - 1, "Saving series...")
                    Next

                    'save the graphobjects
                    Section = "Graph" & G                  'set the section
                    Dim ObjIndex As Integer = 0
                    ' ObjIndex is kept apart from Obj because skipped text objects must not leave
                    ' gaps in the "GraphObj" numbering that NumGraphObjects counts.
                    For Obj = 0 To ActiveGraph.Zed.GraphPane.GraphObjList.Count - 1
                        Section = "Graph" & G & "-GraphObj" & ObjIndex
                        With ActiveGraph.Zed.GraphPane.GraphObjList
                            ' Black is the value written for objects whose color is not read
                            ' below, such as text boxes.
                            FillColor = Color.Black
                            ' In ZedGraph ArrowObj derives from LineObj and EllipseObj from
                            ' BoxObj, so the derived type must be tested first or arrows would be
                            ' saved as lines and ellipses as boxes.
                            If TypeOf .Item(Obj) Is ArrowObj Then
                                iniFile.SetKeyText(Section, "Type", "Arrow")
                                FillColor = CType(.Item(Obj), ArrowObj).Line.Color
                            ElseIf TypeOf .Item(Obj) Is LineObj Then
                                iniFile.SetKeyText(Section, "Type", "Line")
                                FillColor = CType(.Item(Obj), LineObj).Line.Color
                            ElseIf TypeOf .Item(Obj) Is EllipseObj Then
                                iniFile.SetKeyText(Section, "Type", "Ellipse")
                                FillColor = CType(.Item(Obj), BoxObj).Border.Color
                            ElseIf TypeOf .Item(Obj) Is BoxObj Then
                                iniFile.SetKeyText(Section, "Type", "Box")
                                FillColor = CType(.Item(Obj), BoxObj).Border.Color
                            ElseIf TypeOf .Item(Obj) Is TextObj Then
                                ' Line breaks are encoded as the two characters "\n" so the text
                                ' stays on a single INI line.
                                Text = CType(.Item(Obj), TextObj).Text.Replace(vbNewLine, "\n")
                                ' Skipping here with Continue For also skips the ObjIndex
                                ' increment, so the next saved object reuses this index.
                                If Not .Item(Obj).Tag Is Nothing Then Continue For  'if a tag was set then skip it (if a tag was set then the object represents the reservoir's name and is set by the program)
                                iniFile.SetKeyText(Section, "Type", "Textbox")
                                iniFile.SetKeyText(Section, "Text", Text)
                            End If
                            With .Item(Obj)
                                ' Positions are saved with two decimals, so a coordinate of 1.2345
                                ' is written as "1.23".
                                iniFile.SetKeyText(Section, "X1", .Location.X1.ToString("0.00"))
                                iniFile.SetKeyText(Section, "Y1", .Location.Y1.ToString("0.00"))
                                iniFile.SetKeyText(Section, "X2", .Location.X2.ToString("0.00"))
                                iniFile.SetKeyText(Section, "Y2", .Location.Y2.ToString("0.00"))
                                iniFile.SetKeyText(Section, "Color", FillColor.Name)
                            End With
                            ObjIndex += 1
                        End With
                    Next
                    Section = "Graph" & G
                    ' The object count is written only after the loop because skipped text objects
                    ' make it smaller than the list count.
                    iniFile.SetKeyText(Section, "NumGraphObjects", ObjIndex)
                End If
            Next
            ' The temp file is written to disk before the move, and the reference is released so
            ' nothing else uses it once the move has replaced the target.
            iniFile.Save()
            iniFile = Nothing
            My.Computer.FileSystem.MoveFile(TempFileName, FileName, True)
            ' Only a full save clears the modified flag, since a format-only file does not hold
            ' the tables and series the user may have changed.
            If Not FormatOnly Then _IsModified = False
        Catch ex As Exception
            ' Errors are reported to the user and not rethrown, so callers cannot tell from the
            ' call whether the save succeeded.
            ErrorMsg("", ex)
        Finally
            WriteProgress(Me)
        End Try
    End Sub

    ''' <summary>
    ''' With FormatOnly the axis keeps its type, title, scale, limits and visibility and takes only
    ''' fonts, magnitude and grid line settings from the file; LegacyFonts is passed through
    ''' unchanged to LoadFont.
    ''' </summary>
    Private Sub LoadAxis(ByRef Axis As clsAxis, ByVal ini As clsIniFile, ByVal Section As String, ByVal FormatOnly As Boolean, Optional ByVal LegacyFonts As Boolean = False)
        With Axis
            If Not FormatOnly Then
                ' The current axis type is the fallback, so a section without this key leaves the
                ' type unchanged.
                .AxisType = ini.GetKeyText(Section, "AxisType", CInt(.AxisType))
                .AutoTitle = ini.GetKeyText(Section, "AutoTitle", True)
                .Title = ini.GetKeyText(Section, "Title", "")
                .Min = ini.GetKeyText(Section, "Min", 0)
                .Max = ini.GetKeyText(Section, "Max", 100)
                .AutoScaleMin = ini.GetKeyText(Section, "AutoScaleMin", True)
                .AutoScaleMax = ini.GetKeyText(Section, "AutoScaleMax", True)
                ' Visibility and MagAuto fall back to the axis's current values rather than fixed
                ' defaults, so a missing key keeps what the axis already has.
                .Visible = ini.GetKeyText(Section, "IsVisible", .Visible)
                .AutoTitle = ini.GetKeyText(Section, "AutoTitle", True)
                ' Missing limits are read as the text "Not Set", the same default in both limits.
                .MinLimit = ini.GetKeyText(Section, "MinLimit", "Not Set")
                .MaxLimit = ini.GetKeyText(Section, "MaxLimit", "Not Set")
            End If
            ' Fonts and grid lines are loaded even in format-only mode, since they are styling
            ' rather than scale.
            LoadFont(.TitleFont, ini, Section, "Title", LegacyFonts)
            LoadFont(.LabelFont, ini, Section, "Label", LegacyFonts)
            .MagAuto = ini.GetKeyText(Section, "MagAuto", .MagAuto)
            .GridLines = ini.GetKeyText(Section, "GridLines", True)
            .GridLinesMinor = ini.GetKeyText(Section, "GridLinesMinor", True)
        End With
    End Sub

    ''' <summary>
    ''' The key names match those LoadAxis reads, and the third arguments match its defaults (True,
    ''' 0, 100).
    ''' </summary>
    Private Sub SaveAxis(ByVal Axis As clsAxis, ByVal ini As clsIniFile, ByVal Section As String)
        With Axis
            ' Keys are written in a different order than LoadAxis reads them; order does not
            ' matter because every read is by section and key name.
            ini.SetKeyText(Section, "Title", .Title)
            ini.SetKeyText(Section, "AutoTitle", .AutoTitle, True)
            ini.SetKeyText(Section, "AxisType", .AxisType)
            ini.SetKeyText(Section, "IsVisible", .Visible)
            SaveFont(.TitleFont, ini, Section, "Title")
            SaveFont(.LabelFont, ini, Section, "Label")
            ini.SetKeyText(Section, "AutoScaleMin", .AutoScaleMin, True)
            ini.SetKeyText(Section, "AutoScaleMax", .AutoScaleMax, True)
            ini.SetKeyText(Section, "Min", .Min, 0)
            ini.SetKeyText(Section, "Max", .Max, 100)
            ini.SetKeyText(Section, "GridLines", .GridLines, True)
            ini.SetKeyText(Section, "GridLinesMinor", .GridLinesMinor, True)
            ' MagAuto, MinLimit and MaxLimit are written without a third argument, matching
            ' LoadAxis, which falls back to the axis's current value for MagAuto and to "Not Set"
            ' for the limits.
            ini.SetKeyText(Section, "MagAuto", .MagAuto)
            ini.SetKeyText(Section, "AutoTitle", .AutoTitle, True)
            ini.SetKeyText(Section, "MinLimit", .MinLimit)
            ini.SetKeyText(Section, "MaxLimit", .MaxLimit)
        End With
    End Sub

#End Region


End Class
