' Defines the abstract base for one plotted data series on a ZedGraph control. The series owns two
' LineItem curves and copies each axis, line and symbol setting to both, exposing them as
' attributed properties for a property grid. The measured curve joins the pane only when the
' source table is a calibration table. Setting the station, PCode, date or time window marks the
' series for reload. ReplaceTable swaps the source table, checks the station and PCode against it,
' rebuilds the cached lists and calls the overridable GetData. Statistics text is a single tagged
' TextObj on the pane, rebuilt by SetStats whenever a stats property changes.
Imports System.ComponentModel
Imports ZedGraph

''' <summary>
''' Label is the property a property grid selects first; the numbered DisplayName prefixes below fix
''' the order of entries within each category.
''' </summary>
<DefaultProperty("Label")> _
Friend MustInherit Class clsSeries

#Region "Members"

    ''' <summary>
    ''' Set once by the constructor; ReplaceTable uses it to decide whether a date list is fetched.
    ''' </summary>
    Protected _SeriesType As enumGraphType

    'ZedGraph control
    Protected _Zed As ZedGraphControl

    ''' <summary>
    ''' Kept here rather than read back from the curve, because Bars and Box_Whisker have no
    ''' ZedGraph equivalent and the getters must still report them.
    ''' </summary>
    Protected _LineType As enumLineType
    Protected _SymbolType As enumSymbolType

    'Each series has two curves - one for the smoothed line & symbols; 
    '  one for the line only
    Protected _ZedCurve As LineItem
    ''' <summary>
    ''' Format setters mirror their values onto this curve too, but the LineType setter always hides
    ''' its line, so it shows symbols only.
    ''' </summary>
    Protected _ZedCurveMeas As LineItem

    ''' <summary>
    ''' When true, GetPCodeList and GetDateList return the cached lists without touching _Table, so
    ''' a calculated series may have no table.
    ''' </summary>
    Protected _IsCalc As Boolean
    ''' <summary>
    ''' TextObjs placed on the pane for this series; the base GetData removes each one from the pane
    ''' and then empties the list.
    ''' </summary>
    Protected _ZedText As New List(Of ZedGraph.TextObj)

    ''' <summary>
    ''' Set by the station, PCode, date and time-window setters to mark that the plotted points no
    ''' longer match the selection.
    ''' </summary>
    Protected _NeedsReload As Boolean

    Protected _StatsText As String = ""
    Protected _StatsVisible As Boolean = False
    Protected _StatsPosition As enumNotePosition = enumNotePosition.TopRight
    Protected _StatsFont As Font
    Protected _StatsAlignment As enumNoteAlignment = enumNoteAlignment.Center
    Protected _StatsBorder As Boolean = True

    ''' <summary>
    ''' Holds the source table and its NumNonCalc, NumNonDetect and NumExceed counters; series that
    ''' share one clsTable object therefore report the same counts.
    ''' </summary>
    Protected _Table As clsTable

    Protected _StationID As String
    Protected _PCode As String

    Protected _StationList As String
    Protected _PCodeList As String
    Protected _DateList As String

    Protected _DateTime As DateTime
    Protected _TimeWindow As enumTimeWindow
    Protected _TimeWindowMin() As Double = New Double() {0.001, 1, 5, 15, 30, 60, 120, 360, 720, 1440, 4320, 10080, 20160, 43200, 129600, 259200, 525600, 52000000}

#End Region 'Members

#Region "Subs"

    ''' <summary>
    ''' The control reference is stored, so every later curve and text change goes straight to that
    ''' control's GraphPane.
    ''' </summary>
    Friend Sub New(ByRef Zed As ZedGraphControl, ByVal SeriesType As enumGraphType)
        _Zed = Zed
        _SeriesType = SeriesType

        _ZedCurve = New LineItem("")
        _ZedCurveMeas = New LineItem("")
        ' Only the main curve goes into the pane here, at the front of CurveList; the measured
        ' curve stays out until AddZedCurve finds a calibration table.
        _Zed.GraphPane.CurveList.Insert(0, _ZedCurve)

        ' The time window is copied from the active graph tab once, at creation; later changes to
        ' the tab do not reach this series.
        _TimeWindow = ActiveGraphTab.AnimationInfo.TimeWindow

        ' Reset at the end of the constructor sets SymbolType to None, so this Circle value does
        ' not survive construction unless an override of Reset changes that.
        _SymbolType = enumSymbolType.Circle
        _LineType = enumLineType.Solid
        _StatsFont = New Font("Tahoma", 8)

        ' Must run after both curves exist, because Reset works through property setters that
        ' write to _ZedCurve and _ZedCurveMeas.
        Reset()

    End Sub

    ''' <summary>
    ''' MemberwiseClone is shallow: the copy shares both LineItems, the _ZedText list, the table,
    ''' MoreCriteria and the font, so formatting the clone also changes the original's curves.
    ''' </summary>
    Friend Function Clone() As clsSeries
        Clone = MemberwiseClone()

    End Function

    Friend Property ZedCurve() As LineItem
        Get
            Return _ZedCurve
        End Get
        Set(ByVal value As LineItem)
            _ZedCurve = value
        End Set
    End Property

    Friend Property ZedCurveMeas() As LineItem
        Get
            Return _ZedCurveMeas
        End Get
        Set(ByVal value As LineItem)
            _ZedCurveMeas = value
        End Set
    End Property

    ''' <summary>
    ''' Add appends without checking for an existing entry, so the caller must make sure the curves
    ''' are not already in CurveList.
    ''' </summary>
    Friend Sub AddZedCurve()
        _Zed.GraphPane.CurveList.Add(_ZedCurve)
        If Not (_Table Is Nothing) AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
            _Zed.GraphPane.CurveList.Add(_ZedCurveMeas)
        End If

    End Sub

    ''' <summary>
    ''' Whether the measured curve is removed depends on the table at the time of the call, so call
    ''' this before Table is replaced with one of a different type.
    ''' </summary>
    Friend Sub RemoveZedCurve()
        _Zed.GraphPane.CurveList.Remove(_ZedCurve)
        If Not (_Table Is Nothing) AndAlso _Table.TableType = clsTable.enumTableType.Calibration Then
            _Zed.GraphPane.CurveList.Remove(_ZedCurveMeas)
        End If

    End Sub

    ''' <summary>
    ''' Only the main curve carries the label; the measured curve keeps its empty label from the
    ''' constructor.
    ''' </summary>
    <Category("(Data)")> _
    <Description("Sets the label associated with this series")> _
    <DisplayName("1. Series Label")> _
    Overridable Property Label() As String
        Get
            Return _ZedCurve.Label.Text
        End Get
        Set(ByVal value As String)
            _ZedCurve.Label.Text = value

        End Set
    End Property

    <Category("(Data)")> _
    <Description("Is Series visible?")> _
    <DisplayName("2. Is Visible?")> _
    Property Visible() As Boolean
        Get
            Return _ZedCurve.IsVisible

        End Get
        Set(ByVal value As Boolean)
            ' The getter reads the main curve only, but the setter hides or shows both curves and
            ' their legend entries together.
            _ZedCurve.IsVisible = value
            _ZedCurve.Label.IsVisible = value

            _ZedCurveMeas.IsVisible = value
            _ZedCurveMeas.Label.IsVisible = value

        End Set
    End Property

    ''' <summary>
    ''' Shown read-only in the grid, but code can still set it.
    ''' </summary>
    <Category("(Data)")> _
    <Description("Indicates if this is a calculated series (read-only)")> _
    <DisplayName("3. Is Calculated?")> _
    <[ReadOnly](True)> _
    Property IsCalc() As Boolean
        Get
            Return _IsCalc

        End Get
        Set(ByVal value As Boolean)
            _IsCalc = value

        End Set
    End Property

    ''' <summary>
    ''' Setting Table alone loads nothing and checks nothing; ReplaceTable is the path that also
    ''' checks the station and PCode and reloads data.
    ''' </summary>
    <Category("(Data)")> _
    <Description("Table name associated with series (read-only)")> _
    <DisplayName("4. Table Name")> _
    <[ReadOnly](True)> _
    Overridable Property Table() As clsTable
        Get
            Return _Table
        End Get
        Set(ByVal value As clsTable)
            _Table = value
        End Set
    End Property

    <Category("(Data)")> _
    <Description("Station ID associated with series (read-only)")> _
    <DisplayName("5. Station ID")> _
    <[ReadOnly](True)> _
    Property StationID() As String
        Get
            Return _StationID
        End Get
        Set(ByVal value As String)
            ' Stats are hidden before the ID changes because SetStats finds the old text by a tag
            ' built from _StationID and _PCode; after the change the tag would no longer match and
            ' the old text would stay on the pane.
            StatsVisible = False
            _StationID = value
            _NeedsReload = True

        End Set
    End Property

    <Category("(Data)")> _
    <Description("PCode associated with series (read-only)")> _
    <DisplayName("6. PCode")> _
    <[ReadOnly](True)> _
    Property PCode() As String
        Get
            Return _PCode
        End Get
        Set(ByVal value As String)
            ' Same order as StationID: the stats text must be removed while its tag still matches
            ' the old PCode.
            StatsVisible = False
            _PCode = value
            _NeedsReload = True

        End Set
    End Property

    <Category("(Data)")> _
    <Description("Additional selection criteria for series (read-only)")> _
    <DisplayName("7. Other Criteria")> _
    <[ReadOnly](True)> _
    ReadOnly Property MoreCriteriaText() As String
        Get
            ' MoreCriteria starts as a new object, so "None" appears only when it has been set to
            ' Nothing.
            If MoreCriteria Is Nothing Then
                Return "None"
            Else
                Return MoreCriteria.ToString
            End If

        End Get
    End Property

    ''' <summary>
    ''' Auto-property whose initializer runs for every instance, so each series gets its own
    ''' criteria object.
    ''' </summary>
    Friend Property MoreCriteria() As New clsMoreCriteria

    <Category("(Data)")> _
    <Description("Date-time value associated with profile series (read-only)")> _
    <DisplayName("8. Date-Time")> _
    <[ReadOnly](True)> _
    Property DateTime() As String
        Get
            Return _DateTime.ToString(MyDateTimeFormat)
        End Get
        Set(ByVal value As String)
            ' Text that IsDate rejects, such as "not a date", is ignored: the stored date and the
            ' reload flag stay unchanged.
            If IsDate(value) Then
                _DateTime = CDate(value)
                _NeedsReload = True
            End If

        End Set
    End Property

    <Category("(Data)")> _
    <Description("Time window associated with profile series (read-only)")> _
    <DisplayName("9. Time Window")> _
    <[ReadOnly](True)> _
    Property TimeWindow() As enumTimeWindow
        Get
            TimeWindow = _TimeWindow
        End Get
        Set(ByVal value As enumTimeWindow)
            ' Changing the window sets the reload flag even when the same value is assigned again.
            _TimeWindow = value
            _NeedsReload = True

        End Set
    End Property

    ''' <summary>
    ''' StationList, PCodeList and DateList hold list text cached for table-based series;
    ''' GetPCodeList and GetDateList return it instead of querying.
    ''' </summary>
    Friend Property StationList() As String
        Get
            StationList = _StationList
        End Get
        Set(ByVal value As String)
            _StationList = value
        End Set
    End Property

    Friend Property PCodeList() As String
        Get
            PCodeList = _PCodeList
        End Get
        Set(ByVal value As String)
            _PCodeList = value
        End Set
    End Property

    Friend Function GetPCodeList(ByVal StationID As String) As String
        Dim Rdr As System.Data.Common.DbDataReader = Nothing

        Dim PCodes As String

        ' _IsCalc is tested first with OrElse, so _Table is not read for calculated series; for
        ' any other series _Table must be set, or the exception is reported and "" returned.
        Try
            'If table-based then return the current list
            If _IsCalc OrElse _Table.TableType = clsTable.enumTableType.BMD _
            OrElse _Table.TableType = clsTable.enumTableType.WRDBData _
            OrElse _Table.TableType = clsTable.enumTableType.Calibration Then Return PCodeList

            ' DoEvents lets the wait cursor show before the query blocks the UI thread.
            Application.UseWaitCursor = True
            Application.DoEvents()

            PCodes = ""
            ' Single quotes in the station ID are doubled to keep the SQL literal intact, so
            ' O'Neil is sent as O''Neil; a Nothing ID becomes an empty string.
            Rdr = _Table.WRDBProject.DB.ExecuteReader("SELECT DISTINCT PCode FROM {0} WHERE Station_ID='{1}'", _Table.TableName, If(StationID, "").Replace("'", "''"))

            ' NULL codes are skipped and the rest are joined with semicolons, with no leading
            ' separator: rows A, NULL, B give "A;B".
            Do While Not Rdr Is Nothing AndAlso Rdr.Read
                If Not Rdr.IsDBNull(0) Then
                    PCodes += IIf(PCodes = "", "", ";") & Rdr.GetString(0)
                End If
            Loop

            ' The reader is closed here on success; the Finally block closes it only if it is
            ' still open, which covers the error path.
            Rdr.Close()

            Return PCodes

        Catch ex As Exception
            ' On failure the error is reported and the caller gets "", the same value as a station
            ' with no PCodes.
            ErrorMsg("", ex)
            Return ""

        Finally
            If Rdr IsNot Nothing AndAlso Not Rdr.IsClosed Then Rdr.Close()
            ' Runs on every path, including the early return for table-based series.
            Application.UseWaitCursor = False

        End Try

    End Function

    Friend Property DateList() As String
        Get
            DateList = _DateList
        End Get
        Set(ByVal value As String)
            _DateList = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as GetPCodeList, filtering on both station and PCode and returning DateList
    ''' unchanged for calculated or table-based series.
    ''' </summary>
    Friend Function GetDateList(ByVal StationID As String, ByVal PCode As String) As String
        Dim Dates As String
        Dim Rdr As System.Data.Common.DbDataReader = Nothing

        Try
            'If table-based then return the current list
            If _IsCalc OrElse _Table.TableType = clsTable.enumTableType.BMD _
            OrElse _Table.TableType = clsTable.enumTableType.WRDBData _
            OrElse _Table.TableType = clsTable.enumTableType.Calibration Then Return DateList

            Application.UseWaitCursor = True
            Application.DoEvents()

            Dates = ""
            ' Both the station and the PCode have their single quotes doubled; Nothing values
            ' become empty strings.
            Rdr = _Table.WRDBProject.DB.ExecuteReader("SELECT DISTINCT Date_Time FROM {0} WHERE Station_ID='{1}' AND PCode='{2}'", _Table.TableName, If(StationID, "").Replace("'", "''"), If(PCode, "").Replace("'", "''"))

            Do While Not Rdr Is Nothing AndAlso Rdr.Read
                If Not Rdr.IsDBNull(0) Then
                    ' Each value is converted with CDate and formatted with MyDateTimeFormat, so
                    ' the list uses the same format that the DateTime property returns.
                    Dates += IIf(Dates = "", "", ";") & CDate(Rdr.GetValue(0)).ToString(MyDateTimeFormat)
                End If
            Loop

            Rdr.Close()

            Return Dates

        Catch ex As Exception
            ErrorMsg("", ex)
            Return ""

        Finally
            If Rdr IsNot Nothing AndAlso Not Rdr.IsClosed Then Rdr.Close()
            Application.UseWaitCursor = False

        End Try

    End Function

    Friend Overridable Sub GetDefaultLabel()
        ' With PCode "DO" and station "ST1" the label becomes "DO at ST1"; it is written through
        ' Label, so it lands on the main curve.
        Label = String.Format("{0} at {1}", _PCode, _StationID)

    End Sub

    ''' <summary>
    ''' The base part loads no points: it clears the table counters and removes this series' tracked
    ''' text. Table must be set, or the failure is reported and the text is left in place.
    ''' </summary>
    Friend Overridable Sub GetData()
        Dim Txt As ZedGraph.TextObj

        Try
            'Reset counts
            Table.NumNonCalc = 0
            Table.NumNonDetect = 0
            Table.NumExceed = 0

            'Remove any zed text
            For Each Txt In _ZedText
                _Zed.GraphPane.GraphObjList.Remove(Txt)
                Txt = Nothing
            Next

            ' Clearing afterwards drops the references, so a later GetData will not try to remove
            ' the same objects again.
            _ZedText.Clear()

        Catch ex As Exception
            ErrorMsg("", ex)

        End Try

    End Sub

    ''' <summary>
    ''' Value type that groups the flags and detection multiplier for one RCode; it has no behaviour
    ''' of its own and is visible only to derived classes.
    ''' </summary>
    Protected Structure structRCode
        Public RCode As String
        Public Calc_Stats As Boolean
        Public NonDetect_PCode As Boolean
        Public NonDetect_Result As Boolean
        Public Detect_Mult As Double

    End Structure

    ''' <summary>
    ''' The locals StationList and PCodeList hide the properties of the same name, which is why the
    ''' PCodeList and DateList properties are written through Me.
    ''' </summary>
    Friend Sub ReplaceTable(ByVal NewTable As clsTable)
        Dim StationList As List(Of String)
        Dim PCodeList As List(Of String)

        Dim StationString As String
        Dim NewStation As String
        Dim US As clsSeriesScatter

        Table = NewTable

        ' Time series draw their stations from all branches, while other series use the branch
        ' list.
        If TypeOf Me Is clsSeriesTimeSeries Then
            StationList = Table.GetStationList("All Branches")
        Else
            StationList = Table.GetBranchList

        End If

        StationString = ""
        For Each NewStation In StationList
            ' Each entry is cut at the first " - ", so "ST1 - Upper reach" contributes "ST1"; the
            ' codes are joined with semicolons and then split back into the same list object.
            StationString += IIf(StationString = "", "", ";") & StringSplit(NewStation, " - ", False)(0)
        Next

        StationList.Clear()
        StationList.AddRange(StationString.Split(CChar(";")))

        ' If the old station is absent, the first code is taken. An empty station list splits into
        ' one empty string, so StationID becomes "". The setter also hides stats and sets the
        ' reload flag.
        If Not StationList.Contains(StationID) Then StationID = StringSplit(StationList(0), " - ", False)(0)

        StationString = StationString

        PCodeList = Table.GetPCodeList(StationID)
        Me.PCodeList = ListToString(PCodeList)
        ' The current PCode is kept only if the new table has it; otherwise the first one is used,
        ' and an empty list leaves PCode unchanged.
        If Not PCodeList.Contains(PCode) AndAlso PCodeList.Count > 0 Then PCode = PCodeList(0)

        ' Scatter series have a second PCode for the X values; it is checked against the same
        ' station in the same way.
        If (TypeOf Me Is clsSeriesScatter) Then
            US = CType(Me, clsSeriesScatter)
            PCodeList = US.Table.GetPCodeList(US.StationID)
            US.PCodeListX = ListToString(PCodeList)
            If Not PCodeList.Contains(US.PCodeX) AndAlso PCodeList.Count > 0 Then US.PCodeX = PCodeList(0)
            US = Nothing
        End If

        ' Only these graph types use a date list. For table-based or calculated series,
        ' GetDateList returns the current DateList, so the value does not change.
        Select Case _SeriesType
            Case enumGraphType.TimeSeries, _
            enumGraphType.Flow_Duration, _
            enumGraphType.Period_Statistics, _
            enumGraphType.Profile

                Me.DateList = GetDateList(StationID, PCode)

            Case Else
                Me.DateList = ""
        End Select

        ' Called last so that the data load sees the new table, station, PCode and date list.
        GetData()

    End Sub

#End Region 'Subs

#Region "Properties"

    ''' <summary>
    ''' None is -1 so that the remaining members keep the values 0 and up.
    ''' </summary>
    Friend Enum enumSymbolType
        None = -1
        Circle
        Square
        Diamond
        Triangle
        Tri_Down
        Star
        XCross
        Plus
        HDash
        VDash
        Box_Whisker

    End Enum

    Friend Enum enumXAxis
        Bottom
        Top

    End Enum

    Friend Enum enumYAxis
        Left
        Right

    End Enum

    ''' <summary>
    ''' Axis_1 through Axis_5 are the values 0 to 4, which YAxisIndex passes straight through as
    ''' ZedGraph's axis index.
    ''' </summary>
    Friend Enum enumYAxisIndex
        Axis_1
        Axis_2
        Axis_3
        Axis_4
        Axis_5

    End Enum

    Friend Enum enumLineType
        None = -1
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
        ''' <summary>
        ''' Values 0 to 4 match System.Drawing.Drawing2D.DashStyle Solid to DashDotDot, so the
        ''' LineType setter can cast them directly; 5 would be DashStyle.Custom, which is why Bars
        ''' is handled before the cast.
        ''' </summary>
        Bars = 5

    End Enum

    ''' <summary>
    ''' The order matters: YAxis resets the axis index to 0, so it must come before YAxisIndex.
    ''' SmoothCurve is set while the symbol type is still the constructor's Circle, and SymbolType
    ''' runs last.
    ''' </summary>
    Friend Overridable Sub Reset()
        XAxis = enumXAxis.Bottom
        YAxis = enumYAxis.Left
        YAxisIndex = enumYAxisIndex.Axis_1
        SmoothCurve = False
        LineType = enumLineType.Solid
        LineWidth = 1
        SymbolType = enumSymbolType.None
        SymbolSize = 4
        SymbolFill = False

    End Sub

    <DisplayName("1. Number of Points")> _
    <[ReadOnly](True)> _
    <Category("Statistics")> _
    <Description("Number of data points in series (read-only)")> _
    Public ReadOnly Property NumberOfPoints() As Integer
        Get
            ' Counts the main curve's points only; points on the measured curve are not included.
            Return _ZedCurve.Points.Count

        End Get
    End Property

    <Category("Statistics")> _
    <Description("Number of data points in series with RCode indicating that it shouldn't be used in calculations (read-only)")> _
    <DisplayName("2. No. Non-Calc")> _
    <[ReadOnly](True)> _
    Public ReadOnly Property NumberOfNonCalc() As Integer
        Get
            ' With no table every counter reads 0 rather than throwing.
            If Table Is Nothing Then Return 0

            Return Table.NumNonCalc

        End Get
    End Property

    <DisplayName("3. No. Non-Detect")> _
    <[ReadOnly](True)> _
    <Category("Statistics")> _
    <Description("Number of non-detect data points in series (read-only)")> _
    Public ReadOnly Property NumberOfNonDetect() As Integer
        Get
            If Table Is Nothing Then Return 0

            Return Table.NumNonDetect

        End Get
    End Property

    <DisplayName("4. No. Exceedances")> _
    <[ReadOnly](True)> _
    <Category("Statistics")> _
    <Description("Number of data points in series exceeding criteria limits for PCode (read-only)")> _
    Public ReadOnly Property NumberOfExceedances() As Integer
        Get
            If Table Is Nothing Then Return 0

            Return Table.NumExceed

        End Get
    End Property

#Region "Statistics Text"

    <DisplayName("1. Statistics Text")> _
    <Category("Statistics Text")> _
    <Description("Text containing statistics associated with series (automatically updated)")> _
    <EditorAttribute("System.ComponentModel.Design.MultilineStringEditor", "System.Drawing.Design.UITypeEditor")> _
    Public Property StatsText() As String
        Get
            Return _StatsText
        End Get
        Set(ByVal value As String)
            _StatsText = value
            ' The If only acts when stats are already shown. A non-empty text then keeps the
            ' chosen StatsPosition.
            If (_StatsText <> "") And _StatsVisible Then
                _StatsVisible = True
            End If
            ' SetStats runs on every assignment, so even setting the same text rebuilds the pane
            ' object.
            SetStats()

        End Set
    End Property

    <Description("Sets the font for the statistics")> _
    <Category("Statistics Text")> _
    <DisplayName("2. Stats font")> _
    Public Property StatsFont() As Font
        Get
            Return _StatsFont
        End Get
        Set(ByVal value As Font)
            _StatsFont = value
            SetStats()
        End Set
    End Property

    <Category("Statistics Text")> _
    <Description("Sets the visibility of statistics text")> _
    <DisplayName("3. Stats are visible?")> _
    Public Property StatsVisible() As Boolean
        Get
            Return _StatsVisible

        End Get
        Set(ByVal value As Boolean)
            _StatsVisible = value
            SetStats()
        End Set
    End Property

    <Category("Statistics Text")> _
    <DisplayName("4. Stats position")> _
    <Description("Sets the position of the statistics text if used")> _
    Public Property StatsPosition() As enumNotePosition
        Get
            Return _StatsPosition
        End Get
        Set(ByVal value As enumNotePosition)
            _StatsPosition = value
            SetStats()
        End Set
    End Property

    <DisplayName("5. Statistics text alignment")> _
    <Description("Sets the alignment of the text contained in the statistics text if used")> _
    <Category("Statistics Text")> _
    Public Property StatsAlignment() As enumNoteAlignment
        Get
            Return _StatsAlignment
        End Get
        Set(ByVal value As enumNoteAlignment)
            _StatsAlignment = value
            SetStats()
        End Set
    End Property

    <DisplayName("6. Stats border is visible?")> _
    <Description("If true, a solid border will be drawn around the statistics text (and the background will be filled).")> _
    <Category("Statistics Text")> _
    Property StatsBorder() As Boolean
        Get
            Return _StatsBorder

        End Get
        Set(ByVal value As Boolean)
            _StatsBorder = value
            SetStats()

        End Set
    End Property

    ''' <summary>
    ''' Keeps at most one stats TextObj per tag on the pane. It removes the existing one, then adds
    ''' a fresh one only when stats are visible and the text is not empty.
    ''' </summary>
    Private Sub SetStats()
        Dim G As ZedGraph.GraphObj
        Dim T As ZedGraph.TextObj

        'Remove any current stats text
        For Each G In _Zed.GraphPane.GraphObjList
            ' The tag joins the station ID and PCode, so it identifies this series' stats text
            ' among the other objects on the pane.
            If TypeOf G Is ZedGraph.TextObj AndAlso G.Tag = "Stats:" & _StationID & _PCode Then
                _Zed.GraphPane.GraphObjList.Remove(G)
                ' Exit For stops the loop right after the removal, because a For Each may not
                ' continue over a list that has just changed; only the first match is removed.
                Exit For
            End If
        Next

        ' When stats are hidden the text is only removed; Refresh is not called on this path.
        If Not _StatsVisible Then Exit Sub

        If (_StatsText <> "") And _StatsVisible Then
            'Create the stats text

            T = New ZedGraph.TextObj()
            With T
                ' A literal backslash-n typed in the grid becomes a line break: "Mean=5\nMax=9"
                ' displays as two lines.
                .Text = _StatsText.Replace("\n", vbCrLf)
                .Tag = "Stats:" & _StationID & _PCode
                .FontSpec = GetFont(_StatsFont, .FontSpec, ActiveGraphTab.GraphOptions.FontScaleFactor)
                ' Choose is one-based, so the alignment value plus one picks Near, Center or Far
                ' for the values 0, 1 and 2.
                .FontSpec.StringAlignment = CType(Choose(CInt(_StatsAlignment) + 1, StringAlignment.Near, StringAlignment.Center, StringAlignment.Far), StringAlignment)

                If _StatsBorder Then
                    .FontSpec.Fill = New ZedGraph.Fill(Color.White)
                    .FontSpec.Border.IsVisible = True
                Else
                    .FontSpec.Fill = New ZedGraph.Fill(Color.Transparent)
                    .FontSpec.Border.IsVisible = False
                End If

                ' ChartFraction coordinates run from 0 to 1 across the chart rectangle, starting
                ' at the top left; 0.02 and 0.98 keep a small margin, and the AlignH/AlignV values
                ' anchor the matching corner or edge of the text box at that point.
                Select Case _StatsPosition
                    Case modGraph.enumNotePosition.TopLeft
                        .Location = New Location(0.02, 0.02, ZedGraph.CoordType.ChartFraction, ZedGraph.AlignH.Left, ZedGraph.AlignV.Top)

                    Case modGraph.enumNotePosition.TopCenter
                        .Location = New Location(0.5, 0.02, ZedGraph.CoordType.ChartFraction, ZedGraph.AlignH.Center, ZedGraph.AlignV.Top)

                    Case modGraph.enumNotePosition.TopRight
                        .Location = New Location(0.98, 0.02, ZedGraph.CoordType.ChartFraction, ZedGraph.AlignH.Right, ZedGraph.AlignV.Top)

                    Case modGraph.enumNotePosition.BottomLeft
                        .Location = New Location(0.02, 0.98, ZedGraph.CoordType.ChartFraction, ZedGraph.AlignH.Left, ZedGraph.AlignV.Bottom)

                    Case modGraph.enumNotePosition.BottomCenter
                        .Location = New Location(0.5, 0.98, ZedGraph.CoordType.ChartFraction, ZedGraph.AlignH.Center, ZedGraph.AlignV.Bottom)

                    Case modGraph.enumNotePosition.BottomRight
                        .Location = New Location(0.98, 0.98, ZedGraph.CoordType.ChartFraction, ZedGraph.AlignH.Right, ZedGraph.AlignV.Bottom)

                End Select

            End With

            _Zed.GraphPane.GraphObjList.Add(T)
            _Zed.Refresh()

        End If

    End Sub

#End Region 'Statistics Text

#Region "Axes"

    <DisplayName("1. X Axis")> _
    <Category("Axes")> _
    <Description("Sets X-Axis to which this series is assigned")> _
    Public Property XAxis() As enumXAxis
        Get
            ' Both axis getters read the main curve only; the setters keep the measured curve in
            ' step.
            Return CType(IIf(_ZedCurve.IsX2Axis, enumXAxis.Top, enumXAxis.Bottom), enumXAxis)

        End Get
        Set(ByVal value As enumXAxis)
            _ZedCurve.IsX2Axis = (value = enumXAxis.Top)
            _ZedCurveMeas.IsX2Axis = _ZedCurve.IsX2Axis

        End Set
    End Property

    <Description("Sets Y-Axis to which this series is assigned")> _
    <Category("Axes")> _
    <DisplayName("2. Y Axis")> _
    Public Property YAxis() As enumYAxis
        Get
            Return CType(IIf(_ZedCurve.IsY2Axis, enumYAxis.Right, enumYAxis.Left), enumYAxis)

        End Get
        Set(ByVal value As enumYAxis)
            ' Choosing a side also resets the axis index on both curves to the first axis of that
            ' side, so YAxisIndex must be set after YAxis.
            _ZedCurve.IsY2Axis = (value = enumYAxis.Right)
            _ZedCurve.YAxisIndex = 0

            _ZedCurveMeas.IsY2Axis = CInt(value)
            _ZedCurveMeas.YAxisIndex = 0

        End Set
    End Property

    <Category("Axes")> _
    <Description("Sets Y-Axis number to which this series is assigned (from 1 to 5); you can have multiple axes on the left and/or right Y axis")> _
    <DisplayName("3. Y Axis No.")> _
      Public Property YAxisIndex() As enumYAxisIndex
        Get
            ' The ZedGraph index 0 to 4 is reported as Axis_1 to Axis_5.
            Return CType(_ZedCurve.YAxisIndex, enumYAxisIndex)

        End Get
        Set(ByVal value As enumYAxisIndex)
            _ZedCurve.YAxisIndex = CInt(value)
            _ZedCurveMeas.YAxisIndex = CInt(value)

        End Set
    End Property

#End Region 'Axes

#Region "Line & Symbol format"

    <DisplayName("1. Line Color")> _
    <Category("Line & Symbol Format")> _
    <Description("Sets the color of lines")> _
    Public Property LineColor() As Color
        Get
            LineColor = _ZedCurve.Line.Color

        End Get
        Set(ByVal value As Color)
            ' If the symbol border and fill still match the line color, LineItem.Color recolors
            ' the line, the border and the fill together. For example, with all three red,
            ' choosing blue makes all three blue; if the fill has been set to green, only the line
            ' turns blue.
            If SymbolFillColor = LineColor And SymbolBorderColor = LineColor Then
                _ZedCurve.Color = value
                _ZedCurveMeas.Color = value
            Else
                _ZedCurve.Line.Color = value
                _ZedCurveMeas.Line.Color = value
            End If

        End Set
    End Property

    <Description("Sets the line type")> _
    <Category("Line & Symbol Format")> _
    <DisplayName("2. Line Type")> _
    Public Overridable Property LineType() As enumLineType
        Get
            Return _LineType
        End Get
        Set(ByVal value As enumLineType)
            ' The old type is captured before the update so that leaving Bars can also trigger a
            ' reload.
            Dim PrevLineBars As Boolean = (_LineType = enumLineType.Bars)
            _LineType = value

            With _ZedCurve
                If value = enumLineType.None Then
                    .Line.IsVisible = False
                ElseIf value = enumLineType.Bars Then
                    ' Bars has no DashStyle of its own, so the line is drawn solid.
                    .Line.Style = Drawing2D.DashStyle.Solid
                    .Line.IsVisible = True
                Else
                    .Line.Style = CType(value, System.Drawing.Drawing2D.DashStyle)
                    .Line.IsVisible = True
                End If
            End With

            ' The measured curve never shows a line, whatever type is chosen.
            _ZedCurveMeas.Line.IsVisible = False

            ' Data is reloaded when entering or leaving Bars, or whenever the symbols are
            ' box-whisker, since these modes depend on GetData.
            If (_SymbolType = enumSymbolType.Box_Whisker) OrElse (_LineType = enumLineType.Bars) OrElse PrevLineBars Then GetData()

        End Set
    End Property

    <Description("Sets the line width (in points)")> _
    <DisplayName("3. Line Thickness")> _
    <Category("Line & Symbol Format")> _
     Public Property LineWidth() As Single
        Get
            Return _ZedCurve.Line.Width

        End Get
        Set(ByVal value As Single)
            ' Only the main curve gets the width; the measured curve's line is always hidden
            ' anyway.
            _ZedCurve.Line.Width = value

        End Set
    End Property

    <Description("Is a curve fit through the data points?")> _
    <Category("Line & Symbol Format")> _
    <DisplayName("4. Smooth Curve?")> _
    Public Property SmoothCurve() As Boolean
        Get
            Return _ZedCurve.Line.IsSmooth

        End Get
        Set(ByVal value As Boolean)
            With _ZedCurve.Line
                ' Box-whisker series are never smoothed, whatever value is assigned.
                If _SymbolType = enumSymbolType.Box_Whisker Then
                    .IsSmooth = False
                Else
                    .IsSmooth = value
                End If
            End With

        End Set
    End Property

    <Description("Sets the symbol style")> _
    <Category("Line & Symbol Format")> _
    <DisplayName("5. Symbol Type")> _
    Public Overridable Property SymbolType() As enumSymbolType
        Get
            Return _SymbolType
        End Get
        Set(ByVal value As enumSymbolType)
            Dim PrevBoxWhisker As Boolean = (_SymbolType = enumSymbolType.Box_Whisker)

            _SymbolType = value

            ' Box_Whisker is allowed only when the active tab is a profile graph; anywhere else it
            ' becomes Square before the curve is updated.
            If (ActiveGraphTab.GraphType <> enumGraphType.Profile) And (_SymbolType = enumSymbolType.Box_Whisker) Then
                _SymbolType = enumSymbolType.Square
            End If

            With _ZedCurve
                Select Case _SymbolType
                    Case enumSymbolType.None
                        .Symbol.Type = ZedGraph.SymbolType.None

                    Case enumSymbolType.Circle
                        .Symbol.Type = ZedGraph.SymbolType.Circle

                    Case enumSymbolType.Square
                        .Symbol.Type = ZedGraph.SymbolType.Square

                    Case enumSymbolType.Diamond
                        .Symbol.Type = ZedGraph.SymbolType.Diamond

                    Case enumSymbolType.Triangle
                        .Symbol.Type = ZedGraph.SymbolType.Triangle

                    Case enumSymbolType.Tri_Down
                        .Symbol.Type = ZedGraph.SymbolType.TriangleDown

                    Case enumSymbolType.Star
                        .Symbol.Type = ZedGraph.SymbolType.Star

                    Case enumSymbolType.XCross
                        .Symbol.Type = ZedGraph.SymbolType.XCross

                    Case enumSymbolType.Plus
                        .Symbol.Type = ZedGraph.SymbolType.Plus

                    Case enumSymbolType.HDash
                        .Symbol.Type = ZedGraph.SymbolType.HDash

                    Case enumSymbolType.VDash
                        .Symbol.Type = ZedGraph.SymbolType.VDash

                    Case enumSymbolType.Box_Whisker
                        ' Box-whisker draws no ZedGraph symbol on the curve itself.
                        .Symbol.Type = ZedGraph.SymbolType.None

                End Select
            End With
            _ZedCurveMeas.Symbol.Type = _ZedCurve.Symbol.Type

            ' Reloads on entering or leaving box-whisker; PrevBoxWhisker holds the type from
            ' before this assignment.
            If (_SymbolType = enumSymbolType.Box_Whisker) Or PrevBoxWhisker Then GetData()

        End Set
    End Property

    <Description("Sets the border color of symbols (same as line color until overridden)")> _
    <Category("Line & Symbol Format")> _
     <DisplayName("6. Symbol Border Color")> _
     Public Property SymbolBorderColor() As Color
        Get
            Return _ZedCurve.Symbol.Border.Color

        End Get
        Set(ByVal value As Color)
            _ZedCurve.Symbol.Border.Color = value
            _ZedCurveMeas.Symbol.Border.Color = value

        End Set
    End Property

    <DisplayName("7. Symbol Fill Color")> _
    <Category("Line & Symbol Format")> _
    <Description("Sets the fill color of symbols (same as line color until overridden)")> _
    Public Property SymbolFillColor() As Color
        Get
            Return _ZedCurve.Symbol.Fill.Color

        End Get
        Set(ByVal value As Color)
            _ZedCurve.Symbol.Fill.Color = value
            _ZedCurveMeas.Symbol.Fill.Color = value

        End Set
    End Property

    <DisplayName("8. Symbol Size")> _
    <Category("Line & Symbol Format")> _
    <Description("Sets the symbol size (in points)")> _
    Public Overridable Property SymbolSize() As Single
        Get
            Return _ZedCurve.Symbol.Size

        End Get
        Set(ByVal value As Single)
            _ZedCurve.Symbol.Size = value
            _ZedCurveMeas.Symbol.Size = value
            ' A box-whisker series is reloaded after a size change, because GetData builds its
            ' display.
            If (_SymbolType = enumSymbolType.Box_Whisker) Then GetData()

        End Set
    End Property

    <DisplayName("9. Solid Fill?")> _
    <Description("Is the symbol filled?")> _
    <Category("Line & Symbol Format")> _
    Public Property SymbolFill() As Boolean
        Get
            Return _ZedCurve.Symbol.Fill.Type = FillType.Solid

        End Get
        Set(ByVal value As Boolean)
            ' True maps to a solid fill and False to no fill on both curves; the getter treats any
            ' fill type other than Solid as unfilled.
            _ZedCurve.Symbol.Fill.Type = CType(IIf(value, FillType.Solid, FillType.None), FillType)
            _ZedCurveMeas.Symbol.Fill.Type = CType(IIf(value, FillType.Solid, FillType.None), FillType)

        End Set

    End Property

#End Region 'Line & symbol format()

#End Region 'Properties

End Class 'clsSeries
