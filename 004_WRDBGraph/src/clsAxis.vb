' Wraps one ZedGraph axis (the X or X2 axis, or a numbered Y or Y2 axis) as an object whose public
' properties a property grid can edit, with the numbered DisplayName attributes fixing their order
' within each category. Settings the ZedGraph Axis has no member for are kept in a structAxisExtra
' boxed into the axis's Tag. Every setter reads that record through AxisExtra, changes the copy
' and assigns it back to Tag, because the structure is a value type and an edit to the copy alone
' is lost. Manual scale edits end with ResetLimitMinMax, which records them as the zoom limits.
' Several setters call ActiveGraphTab to reset the Y axes or redraw.
Imports System.ComponentModel
Imports ZedGraph
<DefaultPropertyAttribute("Title")> Friend Class clsAxis
    Private _Axis As ZedGraph.Axis
    ''' <summary>
    ''' Index into the pane's Y or Y2 axis list. For the X and X2 axes it is stored but not used for
    ''' selection.
    ''' </summary>
    Private _AxisNum As Integer
    Private _AxisType As enumAxis
    Private _Zed As ZedGraph.ZedGraphControl
    ''' <summary>
    ''' Passed to GetFont whenever a title or label font is applied, so that fonts are scaled by the
    ''' caller's factor.
    ''' </summary>
    Private _FontScaleFactor As Double
    ''' <summary>
    ''' Extra per-axis state stored in ZedGraph's Axis.Tag. A fresh copy must go through Initialize,
    ''' because a default structure has Nothing fonts, empty limits and AutoTitle False.
    ''' </summary>
    Friend Structure structAxisExtra
        Public AutoTitle As Boolean
        Public MinLimit As String
        Public MaxLimit As String
        Public AutoMaxLog As Boolean
        Public AutoMinLog As Boolean
        Public TitleFont As Font
        Public LabelFont As Font
        Public ScaleType As enumScaleType
        Public Sub Initialize()
            AutoTitle = True
            ' "Not Set" is neither numeric nor a date, so the MinLimit and MaxLimit getters report
            ' it back as "Not Set" rather than as a value.
            MinLimit = "Not Set"
            MaxLimit = "Not Set"
            ' AutoMinLog and AutoMaxLog remember whether each end was automatic while the axis was
            ' logarithmic, so the AxisType setter can restore them.
            AutoMinLog = True
            AutoMaxLog = True
            TitleFont = New Font("Tahoma", 8)
            LabelFont = New Font("Tahoma", 8)
            ScaleType = enumScaleType.Linear
        End Sub
    End Structure
    Friend Enum enumAxis
        XAxis = 0
        X2Axis = 1
        YAxis = 2
        Y2Axis = 3
    End Enum
    ''' <summary>
    ''' Values Linear through Exponent (0 to 7) are assigned to and read from the ZedGraph axis type
    ''' as plain numbers, so their order must stay aligned with it. Probability and the two extra
    ''' date kinds exist only here and are kept in the Tag.
    ''' </summary>
    Friend Enum enumScaleType
        Linear = 0
        Log = 1
        [Date] = 2
        Text = 3
        Ordinal = 4
        DateAsOrdinal = 5
        LinearAsOrdinal = 6
        Exponent = 7
        Probability = 8
        Date_Adaptive = 9
        Date_Julian = 10
    End Enum

    Friend Sub New(ByRef Zed As ZedGraph.ZedGraphControl, ByVal AxisType As enumAxis, ByVal AxisNum As Integer, ByVal FontScaleFactor As Double)
        _Zed = Zed
        _AxisType = AxisType
        _AxisNum = AxisNum
        _FontScaleFactor = FontScaleFactor
        Select Case AxisType
            Case enumAxis.XAxis
                _Axis = Zed.GraphPane.XAxis
            Case enumAxis.X2Axis
                _Axis = Zed.GraphPane.X2Axis
            Case enumAxis.YAxis
                ' A missing Y axis is added only when AxisNum is exactly one past the last index.
                ' For example, a pane with one Y axis (Count 1) gets a second for AxisNum 1, which
                ' is then wrapped.
                If AxisNum > Zed.GraphPane.YAxisList.Count - 1 Then
                    Zed.GraphPane.YAxisList.Add("")
                End If
                _Axis = Zed.GraphPane.YAxisList(AxisNum)
            Case enumAxis.Y2Axis
                If AxisNum > Zed.GraphPane.Y2AxisList.Count - 1 Then
                    Zed.GraphPane.Y2AxisList.Add("")
                End If
                _Axis = Zed.GraphPane.Y2AxisList(AxisNum)
        End Select
        ' Every wrapped axis starts with a fixed magnitude multiplier of 1 until the
        ' Auto-Magnitude property is turned on.
        _Axis.Scale.MagAuto = False
    End Sub
    Friend ReadOnly Property ZedAxis() As Axis
        Get
            Return _Axis
        End Get
    End Property

    ''' <summary>
    ''' Returns the record stored in the Tag, or a newly initialized one when the Tag is Nothing or
    ''' holds another type. Callers therefore never see an uninitialized structure.
    ''' </summary>
    Friend Shared Function AxisExtra(ByVal AxisTag As Object) As structAxisExtra
        Dim TempExtra As New structAxisExtra
        If Not AxisTag Is Nothing AndAlso TypeOf AxisTag Is structAxisExtra Then
            Return DirectCast(AxisTag, structAxisExtra)
        Else
            TempExtra.Initialize()
            Return TempExtra
        End If
    End Function

    <Description("If true will automatically set the axis title depending on what data are displayed"), DisplayName("1. Auto Axis Title"), Category("General")> _
    Public Property AutoTitle() As Boolean
        Get
            Return AxisExtra(_Axis.Tag).AutoTitle
        End Get
        Set(ByVal value As Boolean)
            ' Read, modify and write back; skipping the Tag assignment would silently discard the
            ' change.
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            ldstAxis.AutoTitle = value
            _Axis.Tag = ldstAxis
            ' Only switching auto-titling on for a visible axis triggers a Y-axis reset, so that
            ' the title can be regenerated; switching it off leaves the current text.
            If value And _Axis.IsVisible Then
                ActiveGraphTab.ResetYAxes()
            End If
        End Set
    End Property
    <Category("General"), Description("Sets the title for the axis"), DisplayName("2. Axis Title")> _
    Public Property Title() As String
        Get
            Return _Axis.Title.Text
        End Get
        Set(ByVal value As String)
            _Axis.Title.Text = value
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            ' Typing a title by hand turns auto-titling off, so a later automatic reset does not
            ' overwrite it.
            ldstAxis.AutoTitle = False
            _Axis.Tag = ldstAxis
        End Set
    End Property
    <Category("General"), Description("Sets the axis title font"), DisplayName("3. Title Font")> _
    Public Property TitleFont() As Font
        Get
            Return AxisExtra(_Axis.Tag).TitleFont
        End Get
        Set(ByVal value As Font)
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            ldstAxis.TitleFont = value
            ' The unscaled font is kept in the Tag for the grid to show, while the axis gets a
            ' scaled FontSpec built from it.
            _Axis.Title.FontSpec = GetFont(value, _Axis.Title.FontSpec, _FontScaleFactor)
            _Axis.Tag = ldstAxis
        End Set
    End Property
    <Category("General"), Description("Sets the axis label font"), DisplayName("4. Label Font")> _
    Public Property LabelFont() As Font
        Get
            Return AxisExtra(_Axis.Tag).LabelFont
        End Get
        Set(ByVal value As Font)
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            ldstAxis.LabelFont = value
            _Axis.Scale.FontSpec = GetFont(value, _Axis.Scale.FontSpec, _FontScaleFactor)
            _Axis.Tag = ldstAxis
        End Set
    End Property
    <Description("Sets the scale type of the axis (e.g., date, logarithmic, etc.)"), Category("General"), DisplayName("5. Axis Type"), TypeConverterAttribute(GetType(ConvAxisType))> _
    Public Property AxisType() As enumScaleType
        Get
            ' Types ZedGraph draws itself are read from the axis (clsGraphTab.Reset sets them there
            ' only); the Tag holds the ones it draws another way.
            If AxisExtra(_Axis.Tag).ScaleType < enumScaleType.Probability Then Return _Axis.Type
            ' Reached for Probability, Date_Adaptive and Date_Julian. For example, Date_Julian
            ' (10) is stored in the Tag even though the axis itself was set to Date.
            Return AxisExtra(_Axis.Tag).ScaleType
        End Get
        Set(ByVal value As enumScaleType)
            With _Axis
                Dim ldstAxis As structAxisExtra = AxisExtra(.Tag)
                ' Leaving a log scale restores the automatic Min/Max flags that were saved while
                ' it was logarithmic. The check runs before the type changes, so it tests the old
                ' scale.
                If .Scale.IsLog Then
                    .Scale.MinAuto = ldstAxis.AutoMinLog
                    .Scale.MaxAuto = ldstAxis.AutoMaxLog
                End If
                ' Called for every choice, with True only for Probability, so that choosing
                ' another type also turns probability drawing off.
                SetProbabilityAxis(_Axis, value = enumScaleType.Probability)
                Select Case value
                    Case enumScaleType.Date, enumScaleType.Date_Julian
                        .Scale.Format = MyDateFormat()
                        .Type = AxisType.Date
                    Case enumScaleType.Date_Adaptive
                        .Type = AxisType.DateAsOrdinal
                        .Scale.Format = MyMonthDayFormat()
                    ' Probability leaves the ZedGraph type and format untouched;
                    ' SetProbabilityAxis above has already configured the axis for it.
                    Case enumScaleType.Probability
                    ' Types ZedGraph draws natively get automatic formatting, replacing any date
                    ' format left from an earlier choice.
                    Case Else
                        .Scale.Format = ""
                        .Scale.FormatAuto = True
                        .Type = value
                End Select
                ' Stored for every choice, including native ones, so the getter can tell the extra
                ' kinds apart.
                ldstAxis.ScaleType = value
                _Axis.Tag = ldstAxis
                ' Changing the type resets the scale label size to 10 regardless of the Label Font
                ' chosen earlier.
                .Scale.FontSpec.Size = 10
                ActiveGraphTab.Refresh()
            End With
            FixLogScale()
        End Set
    End Property
    <Description("If true, will automatically determine magnitude multiplier for large and small numbers (e.g., 10^3). Otherwise will use magnitude of 1.0"), Category("General"), _
    DisplayName("6. Auto-Magnitude?")> _
    Public Property MagAuto() As Boolean
        Get
            Return _Axis.Scale.MagAuto
        End Get
        Set(ByVal value As Boolean)
            _Axis.Scale.MagAuto = value
        End Set
    End Property
    <Description("Sets the visibility of the selected axis"), Category("General"), DisplayName("7. Axis Is Visible?")> _
    Public Property Visible() As Boolean
        Get
            Return _Axis.IsVisible
        End Get
        Set(ByVal value As Boolean)
            _Axis.IsVisible = value
        End Set
    End Property
    <Category("General"), Description("Are major (and optionally minor) grid lines visible?"), DisplayName("8. Show Gridlines?")> _
    Public Property GridLines() As Boolean
        Get
            Return _Axis.MajorGrid.IsVisible
        End Get
        Set(ByVal value As Boolean)
            With _Axis.MajorGrid
                .IsVisible = value
                .Color = Color.DarkGray
                .DashOn = 5
                .DashOff = 2
                .PenWidth = 1
            End With
            _Axis.MinorGrid.IsVisible = value
        End Set
    End Property
    <Category("General"), DisplayName("9. Show Minor Gridlines?"), Description("Are minor grid lines visible? Show Gridlines must also be True for minor gridlines to appear.")> _
    Public Property GridLinesMinor() As Boolean
        Get
            Return _Axis.MinorGrid.IsVisible
        End Get
        Set(ByVal value As Boolean)
            With _Axis.MinorGrid
                .IsVisible = value And _Axis.MajorGrid.IsVisible
                .Color = Color.LightGray
                .DashOn = 3
                .DashOff = 3
                .PenWidth = 1
            End With
        End Set
    End Property
    <DisplayName("1. Auto Scale Min?"), Category("Scale"), Description("Is the minimum value automatically determined?")> _
    Public Property AutoScaleMin() As Boolean
        Get
            With _Axis.Scale
                ' On a flow-duration graph the X axis is a percentage axis, so "auto" here means
                ' the minimum is pinned at 0 rather than the MinAuto flag.
                If ActiveGraphTab.GraphType = enumGraphType.FlowDuration And _AxisType = enumAxis.XAxis Then
                    Return .Min = 0
                Else
                    Return .MinAuto
                End If
            End With
        End Get
        Set(ByVal value As Boolean)
            With _Axis.Scale
                If ActiveGraphTab Is Nothing Then
                    Exit Property
                End If
                ' For that axis, setting True pins Min to 0, and setting False leaves the scale as
                ' it is until a Minimum Value is entered.
                If ActiveGraphTab.GraphType = enumGraphType.FlowDuration And _AxisType = enumAxis.XAxis Then
                    If value Then
                        .Min = 0
                    End If
                Else
                    .MinAuto = value
                End If
                ' On a log axis the choice is also saved, so it survives a later change of scale
                ' type.
                If .IsLog Then
                    Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
                    ldstAxis.AutoMinLog = value
                    _Axis.Tag = ldstAxis
                End If
            End With
            FixLogScale()
            ResetLimitMinMax()
        End Set
    End Property
    <Description("Set the minimum value for the axis if Auto Scale is false"), Category("Scale"), DisplayName("2. Minimum Value")> _
    Public Property Min() As String
        Get
            ' Date axes hold OLE Automation dates in Scale.Min, shown with the application's
            ' date-time format.
            If _Axis.Type = AxisType.Date Or _Axis.Type = AxisType.Date_Adaptive Then
                Dim ldtmDate As Date
                ldtmDate = Date.FromOADate(_Axis.Scale.Min)
                Return ldtmDate.ToString(MyDateTimeFormat)
            ElseIf _Axis.Type = AxisType.DateAsOrdinal Then
                Dim ldtmDate As Date
                ldtmDate = Date.FromOADate(_Axis.Scale.Min)
                Return ldtmDate.DayOfYear
            Else
                ' Other axes round to three decimals, for example 12.34567 becomes 12.346, and the
                ' number is returned as a string.
                Return Math.Round(_Axis.Scale.Min, 3)
            End If
        End Get
        Set(ByVal value As String)
            With _Axis
                ' Parsing of the text for the current axis type is left to SetAxisLimit;
                ' ResetLimitMinMax then records the new manual minimum as the limit.
                SetAxisLimit(value, .Type, .Scale.MinAuto, .Scale.Min)
            End With
            ResetLimitMinMax()
        End Set
    End Property
    <DisplayName("3. Minimum Limit"), Description("Set the minimum limit value for the axis; used by Zoom Limits (read-only; automatically set each time you manually set the axis min/max)"), Category("Scale"), [ReadOnly](True)> _
    Public Property MinLimit() As String
        Get
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            If _Axis.Type = AxisType.Date Or _Axis.Type = AxisType.Date_Adaptive Then
                ' Any stored text that IsDate accepts is re-formatted, so a limit saved in another
                ' date form still displays consistently.
                If IsDate(ldstAxis.MinLimit) Then
                    Dim ldatDate As Date
                    ldatDate = CDate(ldstAxis.MinLimit)
                    Return ldatDate.ToString(MyDateTimeFormat)
                Else
                    Return "Not Set"
                End If
            ElseIf _Axis.Type = AxisType.DateAsOrdinal Then
                ' Values of magnitude 1e300 or more are shown as "Not Set". In this branch the
                ' stored limit only decides whether a value is shown, and the day of year comes
                ' from the current scale minimum.
                If IsNumeric(ldstAxis.MinLimit) AndAlso Math.Abs(Val(ldstAxis.MinLimit)) < 10 ^ 300 Then
                    Dim ldatDate As Date
                    ldatDate = Date.FromOADate(_Axis.Scale.Min)
                    Return ldatDate.DayOfYear
                Else
                    Return "Not Set"
                End If
            Else
                If IsNumeric(ldstAxis.MinLimit) AndAlso Math.Abs(Val(ldstAxis.MinLimit)) < 10 ^ 300 Then
                    Return Math.Round(Val(ldstAxis.MinLimit), 3)
                Else
                    Return "Not Set"
                End If
            End If
        End Get
        Set(ByVal value As String)
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            ' The text is stored unparsed; the getter above decides how it is displayed.
            ldstAxis.MinLimit = value
            _Axis.Tag = ldstAxis
            If _Axis.IsVisible Then
                ActiveGraphTab.ResetYAxes()
            End If
        End Set
    End Property
    <DisplayName("4. Auto Scale Max?"), Category("Scale"), Description("Is the maximum value automatically determined?")> _
    Public Property AutoScaleMax() As Boolean
        Get
            With _Axis.Scale
                ' Same percentage rule as AutoScaleMin, with the X maximum pinned at 100.
                If ActiveGraphTab.GraphType = enumGraphType.FlowDuration And _AxisType = enumAxis.XAxis Then
                    Return .Max = 100
                Else
                    Return .MaxAuto
                End If
            End With
        End Get
        Set(ByVal value As Boolean)
            With _Axis.Scale
                If ActiveGraphTab.GraphType = enumGraphType.FlowDuration And _AxisType = enumAxis.XAxis Then
                    If value Then
                        .Max = 100
                    End If
                Else
                    .MaxAuto = value
                End If
                If .IsLog Then
                    Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
                    ldstAxis.AutoMaxLog = value
                    _Axis.Tag = ldstAxis
                End If
            End With
            FixLogScale()
            ResetLimitMinMax()
        End Set
    End Property
    Friend Sub FixLogScale()
        Try
            '20090820 Can't figure out any good way to set auto log scale. I tried setting it to log and then reverting back to Linear but this only created
            'minimum and maximum scale limits of 1 instead of setting proper limits.
            Return
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub
    <Description("Set the maximum value for the axis if Auto Scale is false"), Category("Scale"), DisplayName("5. Maximum Value")> _
    Public Property Max() As String
        Get
            If _Axis.Type = AxisType.Date Or _Axis.Type = AxisType.Date_Adaptive Then
                Dim ldtmDate As Date
                ldtmDate = Date.FromOADate(_Axis.Scale.Max)
                Return ldtmDate.ToString(MyDateTimeFormat)
            ElseIf _Axis.Type = AxisType.DateAsOrdinal Then
                Dim ldtmDate As Date
                ldtmDate = Date.FromOADate(_Axis.Scale.Max)
                Return ldtmDate.DayOfYear
            Else
                Return Math.Round(_Axis.Scale.Max, 3)
            End If
        End Get
        Set(ByVal value As String)
            With _Axis
                ' Mirrors the Min setter: SetAxisLimit applies the text, then the new manual
                ' maximum becomes the limit.
                SetAxisLimit(value, .Type, .Scale.MaxAuto, .Scale.Max)
            End With
            ResetLimitMinMax()
        End Set
    End Property
    <Category("Scale"), Description("Set the maximum limit value for the axis; used by Zoom Limits (read-only; automatically set each time you manually set the axis min/max)"), DisplayName("6. Maximum Limit"), [ReadOnly](True)> _
    Public Property MaxLimit() As String
        Get
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            If _Axis.Type = AxisType.Date Or _Axis.Type = AxisType.Date_Adaptive Then
                If IsDate(ldstAxis.MaxLimit) Then
                    Dim ldatDate As Date
                    ldatDate = CDate(ldstAxis.MaxLimit)
                    Return ldatDate.ToString(MyDateTimeFormat)
                Else
                    Return "Not Set"
                End If
            ElseIf _Axis.Type = AxisType.DateAsOrdinal Then
                ' Mirrors MinLimit: the stored text only enables the output, and the shown day of
                ' year comes from the current scale maximum.
                If IsNumeric(ldstAxis.MaxLimit) AndAlso Math.Abs(Val(ldstAxis.MaxLimit)) < 10 ^ 300 Then
                    Dim ldatDate As Date
                    ldatDate = Date.FromOADate(_Axis.Scale.Max)
                    Return ldatDate.DayOfYear
                Else
                    Return "Not Set"
                End If
            Else
                If IsNumeric(ldstAxis.MaxLimit) AndAlso Math.Abs(Val(ldstAxis.MaxLimit)) < 10 ^ 300 Then
                    Return Math.Round(Val(ldstAxis.MaxLimit), 3)
                Else
                    Return "Not Set"
                End If
            End If
        End Get
        Set(ByVal value As String)
            ' The raw string is stored. A visible axis then resets the Y axes so the new limit is
            ' picked up.
            Dim ldstAxis As structAxisExtra = AxisExtra(_Axis.Tag)
            ldstAxis.MaxLimit = value
            _Axis.Tag = ldstAxis
            If _Axis.IsVisible Then
                ActiveGraphTab.ResetYAxes()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copies each manually set end of the scale into the Tag limits, leaving automatic ends
    ''' untouched. For example, a fixed Max of 250.5 with an automatic Min stores MaxLimit "250.5"
    ''' and keeps the old MinLimit.
    ''' </summary>
    Private Sub ResetLimitMinMax()
        Try
            With _Axis
                Dim ldstAxis As structAxisExtra = AxisExtra(.Tag)
                ' Date axes store the limit as formatted date text, which the limit getters read
                ' back through IsDate and CDate.
                If .Type = AxisType.Date Or .Type = AxisType.Date_Adaptive Then
                    Dim ldatDate As Date
                    If Not .Scale.MinAuto Then
                        ldatDate = Date.FromOADate(.Scale.Min)
                        ldstAxis.MinLimit = ldatDate.ToString(MyDateTimeFormat)
                    End If
                    If Not .Scale.MaxAuto Then
                        ldatDate = Date.FromOADate(.Scale.Max)
                        ldstAxis.MaxLimit = ldatDate.ToString(MyDateTimeFormat)
                    End If
                Else
                    If Not .Scale.MinAuto Then
                        ' The Double is converted implicitly to a String in the Tag, which the
                        ' getters accept through IsNumeric and Val.
                        ldstAxis.MinLimit = .Scale.Min
                    End If
                    If Not .Scale.MaxAuto Then
                        ldstAxis.MaxLimit = .Scale.Max
                    End If
                End If
                .Tag = ldstAxis
            End With
        Catch ex As Exception
            ' Failures are reported through ErrorMsg and not rethrown, so the calling setter still
            ' completes.
            ErrorMsg("", ex)
        End Try
    End Sub
    <Category("Scale"), DisplayName("7. Reverse Scale?"), Description("Should scale be reversed (e.g., high values to low values)?")> _
    Public Property Reverse() As Boolean
        Get
            Return _Axis.Scale.IsReverse
        End Get
        Set(ByVal value As Boolean)
            ' Reversing only changes the direction in which the scale is drawn; Min, Max and the
            ' stored limits keep their values.
            _Axis.Scale.IsReverse = value
        End Set
    End Property

End Class
