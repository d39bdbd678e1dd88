' Exposes the settings of one ZedGraph control (title, background, legend, notes, font scaling,
' tooltips, pan/zoom and scroll bars) as properties, with attributes that group and label them for
' a property grid. Most setters write straight through to the control's GraphPane, so _Zed must be
' assigned before any property is touched; the constructor does that first and then calls Reset to
' apply defaults. Every font setter passes FontScaleFactor to GetFont, and changing
' FontScaleFactor re-runs those setters plus the axis fonts through clsAxis. The note properties
' only store values and then call SetNote, which removes the tagged note object and builds a new
' one.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ZedGraph
Imports System.Drawing.Drawing2D

<DefaultProperty("GraphTitle")> _
Friend Class clsGraphOptions

    ''' <summary>
    ''' Starts as False and is switched to True by Reset during construction.
    ''' </summary>
    Private _AutoGraphTitle As Boolean
    Private _NoteVisible As Boolean = True
    Private _NotePosition As modGraph.enumNotePosition = modGraph.enumNotePosition.TopRight
    Private _NoteAlignment As modGraph.enumNoteAlignment = modGraph.enumNoteAlignment.Center
    Private _NoteBorder As Boolean = True
    Private _Notes As String = ""
    Private _TitleFont As Font
    Private _LegendFont As Font
    Private _NoteFont As Font
    ''' <summary>
    ''' Read by every property accessor, so it must be set before any setter runs.
    ''' </summary>
    Friend _Zed As ZedGraphControl
    Private _ZoomOption As modGraph.enumZoomOptions
    Private _FontScaleFactor As Double = 1.0
    ''' <summary>
    ''' Palette of 1400 entries that repeats the same 14 colors in order.
    ''' </summary>
    Friend DefaultSeriesColor(1400 - 1) As Color
    Friend DefaultSeriesFormats As New List(Of clsSeries)

    Friend Sub New(ByRef Zed As ZedGraphControl)
        _Zed = Zed
        ' Pane-size scaling is turned off so that font sizes come only from the explicit
        ' FontScaleFactor passed to GetFont.
        _Zed.GraphPane.IsFontsScaled = False
        _Zed.GraphPane.IsPenWidthScaled = False
        For i As Integer = 0 To DefaultSeriesColor.Length - 1
            ' Choose is 1-based, hence the +1; for example index 15 gives 15 Mod 14 + 1 = 2, so
            ' Red, and index 14 wraps back to Black.
            DefaultSeriesColor(i) = Choose(i Mod 14 + 1, Color.Black, Color.Red, Color.Blue, Color.Green, Color.Cyan, Color.Magenta, Color.Yellow, Color.Gray, Color.DarkRed, Color.DarkBlue, Color.DarkGreen, Color.DarkCyan, Color.DarkMagenta, Color.Brown)
        Next
        ' Runs last because its setters need _Zed and, through the note and legend setters, the
        ' graph pane.
        Reset()
    End Sub

    ''' <summary>
    ''' Three options are read from persisted user settings with the VB GetSetting defaults; the
    ''' rest are fixed defaults applied through the property setters. Any exception is passed to
    ''' ErrorMsg instead of being raised.
    ''' </summary>
    Friend Sub Reset()
        Try
            ZoomOption = GetSetting("WRDBGRAPH", "GraphOptions", "ZoomOption", modGraph.enumZoomOptions.Both)
            ShowPoints = GetSetting("WRDBGRAPH", "GraphOptions", "ShowPoints", True)
            ScrollBars = GetSetting("WRDBGRAPH", "GraphOptions", "Scrollbars", False)
            ' The GraphTitle setter ignores empty strings, so this line leaves the pane's current
            ' title text as it is.
            GraphTitle = ""
            ' Setting True asks the active graph tab, if there is one, to set the title again.
            AutoGraphTitle = True
            ' The fonts are applied here with the current factor and applied again when
            ' FontScaleFactor is set below.
            TitleFont = New Font("Tahoma", 10, FontStyle.Bold, GraphicsUnit.Point)
            LegendFont = New Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Point)
            LegendVisible = True
            ' The LegendPos setter also makes the legend visible.
            LegendPos = LegendPos.BottomCenter
            LegendBorder = False
            ' The FillColor setter also forces a solid fill, so this color actually shows.
            FillColor = SystemColors.Info
            NoteAlignment = modGraph.enumNoteAlignment.Center
            NoteBorder = True
            NotePosition = modGraph.enumNotePosition.TopRight
            NoteText = ""
            NoteFont = New Font("Tahoma", 8, FontStyle.Regular, GraphicsUnit.Point)
            NoteVisible = True
            ' Reassigns the title, legend and note fonts and every axis font using 1.4, so
            ' UseFontScaleFactor reports True after a reset.
            FontScaleFactor = 1.4 'matches default for clsAxis new
            ShowPoints = GetSetting("WRDBGRAPH", "GraphOptions", "ShowPoints", True)
            With _Zed
                .PointDateFormat = MyDateTimeFormat()
                .PointValueFormat = "N3"
                .GraphPane.IsBoundedRanges = False
                ' With automatic scroll range off, the scroll limits are the explicit values
                ' below, taken from the current axis scales.
                .IsAutoScrollRange = False
                .ScrollMinX = .GraphPane.XAxis.Scale.Min 'this setting is needed to get scrollbar position to reset to far left of X axis when this is done
                .ScrollMaxX = .GraphPane.XAxis.Scale.Max
                .ScrollMinY = .GraphPane.YAxis.Scale.Min
                .ScrollMaxY = .GraphPane.YAxis.Scale.Max
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

#Region "General properties"

    <Category("General"), Description("If true will automatically set the graph title depending on what data are displayed"), DisplayName("1. Auto graph title")> _
    Public Property AutoGraphTitle() As Boolean
        Get
            Return _AutoGraphTitle
        End Get
        Set(ByVal value As Boolean)
            _AutoGraphTitle = value
            ' Turning the flag off does not change the title text; only turning it on with an
            ' active tab recomputes it.
            If _AutoGraphTitle And ActiveGraphTab IsNot Nothing Then
                ActiveGraphTab.SetGraphTitle()
            End If
        End Set
    End Property

    <Category("General"), Description("Sets the graph title which will appear centered at the top of the graph"), DisplayName("2. Graph title")> _
    Public Property GraphTitle() As String
        Get
            Return _Zed.GraphPane.Title.Text
        End Get
        Set(ByVal value As String)
            ' A non-empty title is shown and turns off the automatic title, so SetGraphTitle will
            ' not overwrite it when the tab next refreshes the title.
            If value <> "" Then
                _Zed.GraphPane.Title.Text = value
                _Zed.GraphPane.Title.IsVisible = True
                AutoGraphTitle = False
            End If
        End Set
    End Property

    <Category("General"), Description("Sets the font for the graph title"), DisplayName("3. Title font")> _
    Public Property TitleFont() As Font
        Get
            Return _TitleFont
        End Get
        Set(ByVal value As Font)
            _TitleFont = value
            ' GetFont is given the existing FontSpec and the scale factor, and its result replaces
            ' the title's FontSpec.
            _Zed.GraphPane.Title.FontSpec = GetFont(_TitleFont, _Zed.GraphPane.Title.FontSpec, FontScaleFactor)
        End Set
    End Property

    <Category("General"), Description("Sets the graph background color"), DisplayName("4. Background color")> _
    Public Property FillColor() As Color
        Get
            Return _Zed.GraphPane.Chart.Fill.Color
        End Get
        Set(ByVal value As Color)
            _Zed.GraphPane.Chart.Fill.Color = value
            ' Forcing FillType.Solid makes the color visible even if the chart fill was previously
            ' another type.
            _Zed.GraphPane.Chart.Fill.Type = FillType.Solid
        End Set
    End Property

    <Category("General"), Description("Set to true to enforce screen font size fidelity to printed output. Use false for legacy graphs."), DisplayName("5. Apply screen font scale factor?")> _
    Public Property UseFontScaleFactor() As Boolean
        Get
            ' True for any factor other than 1.0, including the 1.4 set by Reset, and not only for
            ' 96/72.
            Return FontScaleFactor <> 1.0
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' 96 screen pixels per inch divided by 72 points per inch gives about 1.333.
                FontScaleFactor = 96.0 / 72.0
            Else
                FontScaleFactor = 1.0
            End If
        End Set
    End Property

    ''' <summary>
    ''' Friend, so it stays out of the property grid; UseFontScaleFactor is the public switch.
    ''' </summary>
    Friend Property FontScaleFactor() As Double
        Get
            Return _FontScaleFactor
        End Get
        Set(ByVal value As Double)
            ' Stored first because the font setters below read FontScaleFactor.
            _FontScaleFactor = value
            ' Assigning each stored font to itself re-runs its setter so that the new factor is
            ' applied.
            TitleFont = _TitleFont
            LegendFont = _LegendFont
            NoteFont = _NoteFont
            Dim Axis As clsAxis
            ' Pass 1 handles the X and Y axes, and pass 2 handles X2 and Y2, with Choose picking
            ' the axis kind by xy.
            For xy As Integer = 1 To 2
                ' Axis index 0, because there is a single X axis and a single X2 axis.
                Axis = New clsAxis(_Zed, Choose(xy, clsAxis.enumAxis.XAxis, clsAxis.enumAxis.X2Axis), 0, _FontScaleFactor)
                Axis.TitleFont = Axis.TitleFont 'forces a scale and adjust of the current font size
                Axis.LabelFont = Axis.LabelFont 'forces a scale and adjust of the current font size
                For i As Integer = 0 To 4
                    ' At most five Y axes are rescaled. The index is bounded by YAxisList.Count
                    ' for Y axes and by Y2AxisList.Count for Y2 axes.
                    If i <= If(xy = 1, _Zed.GraphPane.YAxisList.Count, _Zed.GraphPane.Y2AxisList.Count) - 1 Then
                        ' For example, with two Y2 axes, only i = 0 and 1 pass the check above and
                        ' get rescaled.
                        Axis = New clsAxis(_Zed, Choose(xy, clsAxis.enumAxis.YAxis, clsAxis.enumAxis.Y2Axis), i, _FontScaleFactor)
                        Axis.TitleFont = Axis.TitleFont 'forces a scale and adjust of the current font size
                        Axis.LabelFont = Axis.LabelFont 'forces a scale and adjust of the current font size
                    End If
                Next
            Next
        End Set
    End Property

    <Category("General"), Description("When true, point values are shown as a tooltip when you hover over them. HOWEVER, you will not be able to right-click on series to hide them."), DisplayName("6. Show point values?")> _
    Public Property ShowPoints() As Boolean
        Get
            ' Maps directly to the control's tooltip flag, with no stored copy.
            Return _Zed.IsShowPointValues
        End Get
        Set(ByVal value As Boolean)
            _Zed.IsShowPointValues = value
        End Set
    End Property
#End Region

#Region "Legend properties"

    <Category("Legend"), Description("Sets the font for the legend"), DisplayName("1. Legend font")> _
    Public Property LegendFont() As Font
        Get
            Return _LegendFont
        End Get
        Set(ByVal value As Font)
            _LegendFont = value
            _Zed.GraphPane.Legend.FontSpec = GetFont(_LegendFont, _Zed.GraphPane.Legend.FontSpec, FontScaleFactor)
            ' The note is rebuilt as well, even though only the legend font changed.
            SetNote()
        End Set
    End Property

    <Category("Legend"), Description("Sets the visibility of the legend"), DisplayName("2. Legend is visible?")> _
    Public Property LegendVisible() As Boolean
        Get
            Return _Zed.GraphPane.Legend.IsVisible
        End Get
        Set(ByVal value As Boolean)
            _Zed.GraphPane.Legend.IsVisible = value
        End Set
    End Property

    <Category("Legend"), Description("Sets the position of the legend if visible"), DisplayName("3. Legend position")> _
    Public Property LegendPos() As LegendPos
        Get
            Return _Zed.GraphPane.Legend.Position
        End Get
        Set(ByVal value As LegendPos)
            ' Choosing a position also makes the legend visible again, which undoes an earlier
            ' LegendVisible = False.
            _Zed.GraphPane.Legend.Position = value
            _Zed.GraphPane.Legend.IsVisible = True
        End Set
    End Property

    <Category("Legend"), Description("Indicates if border is visible for legend."), DisplayName("4. Legend border is visible?")> _
    Public Property LegendBorder() As Boolean
        Get
            Return _Zed.GraphPane.Legend.Border.IsVisible
        End Get
        Set(ByVal value As Boolean)
            _Zed.GraphPane.Legend.Border.IsVisible = value
        End Set
    End Property

#End Region

#Region "Note properties"

    <Category("Notes"), Description("Arbitrary notes to be superimposed on graph"), DisplayName("1. Graph notes"), Editor("System.ComponentModel.Design.MultilineStringEditor", "System.Drawing.Design.UITypeEditor")> _
    Public Property NoteText() As String
        Get
            Return _Notes
        End Get
        Set(ByVal value As String)
            _Notes = value
            ' Assigning non-empty text while notes are visible moves the note back to TopRight, so
            ' NotePosition must be set after NoteText to take effect.
            If _Notes <> "" And _NoteVisible Then
                _NotePosition = modGraph.enumNotePosition.TopRight
                _NoteVisible = True
            End If
            SetNote()
        End Set
    End Property

    <Category("Notes"), Description("Sets the font for the graph notes"), DisplayName("2. Notes font")> _
    Public Property NoteFont() As Font
        Get
            Return _NoteFont
        End Get
        Set(ByVal value As Font)
            _NoteFont = value
            SetNote()
        End Set
    End Property

    <Category("Notes"), Description("Sets the visibility of graph notes"), DisplayName("3. Notes are visible?")> _
    Public Property NoteVisible() As Boolean
        Get
            Return _NoteVisible
        End Get
        Set(ByVal value As Boolean)
            _NoteVisible = value
            SetNote()
        End Set
    End Property

    <Category("Notes"), Description("Sets the position of the graph note if used"), DisplayName("4. Note position")> _
    Public Property NotePosition() As modGraph.enumNotePosition
        Get
            Return _NotePosition
        End Get
        Set(ByVal value As modGraph.enumNotePosition)
            _NotePosition = value
            SetNote()
        End Set
    End Property

    <Category("Notes"), Description("Sets the alignment of the text contained in the graph note if used"), DisplayName("5. Note text alignment")> _
    Public Property NoteAlignment() As modGraph.enumNoteAlignment
        Get
            Return _NoteAlignment
        End Get
        Set(ByVal value As modGraph.enumNoteAlignment)
            _NoteAlignment = value
            SetNote()
        End Set
    End Property

    <Category("Notes"), Description("If true, a solid border will be drawn around the graph note (and the background will be filled)."), DisplayName("6. Note border is visible?")> _
    Public Property NoteBorder() As Boolean
        Get
            Return _NoteBorder
        End Get
        Set(ByVal value As Boolean)
            _NoteBorder = value
            SetNote()
        End Set
    End Property

    ''' <summary>
    ''' Removes the note TextObj, found by its "Notes" tag, and then adds a new one built from the
    ''' stored fields when notes are visible and the text is not empty. The loop exits right after
    ''' Remove so that the list is not changed while being enumerated. Each call adds at most one
    ''' note, so removing the first match keeps at most one note on the pane.
    ''' </summary>
    Private Sub SetNote()
        For Each GO As GraphObj In _Zed.GraphPane.GraphObjList 'look for an existing note
            If TypeOf GO Is TextObj AndAlso GO.Tag = "Notes" Then
                _Zed.GraphPane.GraphObjList.Remove(GO) 'remove existing notes box
                Exit For
            End If
        Next
        ' Hidden notes are removed and not re-added.
        If Not _NoteVisible Then Exit Sub
        If _Notes <> "" And _NoteVisible Then
            Dim TextObj As New TextObj
            With TextObj
                ' The two-character sequence \n becomes a line break and \t is dropped, so "A\nB"
                ' shows on two lines.
                .Text = _Notes.Replace("\n", vbCrLf).Replace("\t", "")
                .Tag = "Notes"
                .FontSpec = GetFont(_NoteFont, .FontSpec, FontScaleFactor)
                ' The enum's value plus one selects Near, Center or Far through the 1-based
                ' Choose.
                .FontSpec.StringAlignment = Choose(NoteAlignment + 1, StringAlignment.Near, StringAlignment.Center, StringAlignment.Far)
                ' With a border, the note gets a white background; without one, it gets a
                ' transparent background.
                If NoteBorder Then
                    .FontSpec.Fill = New Fill(Color.White)
                    .FontSpec.Border.IsVisible = True
                Else
                    .FontSpec.Fill = New Fill(Color.Transparent)
                    .FontSpec.Border.IsVisible = False
                End If
                ' ChartFraction runs from 0 to 1 across the chart rectangle, with y = 0 at the
                ' top; 0.02 and 0.98 keep a 2% margin, and the alignment anchors the text at that
                ' corner so it grows inward.
                Select Case NotePosition
                    Case enumNotePosition.TopLeft
                        .Location = New Location(0.02, 0.02, CoordType.ChartFraction, AlignH.Left, AlignV.Top)
                    Case enumNotePosition.TopCenter
                        .Location = New Location(0.5, 0.02, CoordType.ChartFraction, AlignH.Center, AlignV.Top)
                    Case enumNotePosition.TopRight
                        .Location = New Location(0.98, 0.02, CoordType.ChartFraction, AlignH.Right, AlignV.Top)
                    Case enumNotePosition.BottomLeft
                        .Location = New Location(0.02, 0.98, CoordType.ChartFraction, AlignH.Left, AlignV.Bottom)
                    Case enumNotePosition.BottomCenter
                        .Location = New Location(0.5, 0.98, CoordType.ChartFraction, AlignH.Center, AlignV.Bottom)
                    Case enumNotePosition.BottomRight
                        .Location = New Location(0.98, 0.98, CoordType.ChartFraction, AlignH.Right, AlignV.Bottom)
                End Select
            End With
            _Zed.GraphPane.GraphObjList.Add(TextObj)
            ' Redraws so the new note appears at once.
            _Zed.Refresh()
        End If
    End Sub
#End Region

#Region "Pan and zoom"

    <Category("Panning and Zooming"), Description("Is panning and zooming allowed? Auto means mode automatically changes depending on where you first click on graph. Note: zoom by rolling mouse wheel; pan by pressing and holding it."), DisplayName("1. Horizontal/vertical zoom and pan")> _
    Public Property ZoomOption() As modGraph.enumZoomOptions
        Get
            Return _ZoomOption
        End Get
        Set(ByVal value As modGraph.enumZoomOptions)
            _ZoomOption = value
            ' Auto leaves the control's current pan and zoom flags as they are.
            If value <> enumZoomOptions.Auto Then
                With _Zed
                    ' Pan and zoom share one flag per direction; for example, Horizontal gives H
                    ' pan and zoom True and V pan and zoom False, while Both enables all four.
                    .IsEnableHPan = value = enumZoomOptions.Horizontal Or value = enumZoomOptions.Both
                    .IsEnableHZoom = .IsEnableHPan
                    .IsEnableVPan = value = enumZoomOptions.Vertical Or value = enumZoomOptions.Both
                    .IsEnableVZoom = .IsEnableVPan
                End With
            End If
        End Set
    End Property

    <Category("Panning and Zooming"), Description("If true, horizontal and vertical scroll bars appear to help you pan in the graph. This is global for all graph tabs."), DisplayName("2. Display scroll bars?")> _
    Public Property ScrollBars() As Boolean
        Get
            Return _Zed.IsShowHScrollBar
        End Get
        Set(ByVal value As Boolean)
            ' One value drives both scroll bars together.
            _Zed.IsShowHScrollBar = value
            _Zed.IsShowVScrollBar = value
        End Set
    End Property

#End Region

End Class
