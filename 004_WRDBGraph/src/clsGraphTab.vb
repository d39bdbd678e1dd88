' Manages one graph tab built on a ZedGraph control: it reacts to mouse and keyboard input on the
' chart, builds the chart's right-click menu, creates and orders the tab's data series, places
' them on axes, titles those axes and runs the zoom commands. Series and the control's CurveList
' hold matching items, and several methods keep them in opposite order by putting a new curve at
' the front of CurveList while appending its series to Series; SetSeriesOrder rebuilds CurveList
' by walking Series backwards. NearestObject and the Selected* fields are filled by the mouse
' handlers and the context-menu builder, and the menu handlers opened from that same menu act on
' them. The constructor must create the options object and the series list before it calls Reset,
' which reads both. AddSeries, ResetYAxes and the zoom methods then keep axis visibility, titles
' and scales in line with the series.
Imports ZedGraph

Partial Friend Class clsGraphTab
    Implements IDisposable

#Region "Declarations"
    ''' <summary>Describes what type of object to draw as an annotation</summary>
    Friend Enum enumDrawType
        Arrow
        Line
        Box
        Ellipse
        Textbox
    End Enum

    ''' <summary>The current drawing mode of the tab.</summary>
    Friend DrawMode As enumDrawMode
    ''' <summary>
    ''' Screen position of the first click while drawing an annotation, held until the second click
    ''' in _Zed_MouseDownEvent turns both points into chart fractions. DrawMode moves from
    ''' FirstPoint to SecondPoint on the first click, and back to None on the second click or on
    ''' Escape.
    ''' </summary>
    Private DrawPt1 As Point
    ''' <summary>Specifies that when an object is drawn first or second point of an object is being selected.</summary>
    Friend Enum enumDrawMode
        None
        FirstPoint
        SecondPoint
    End Enum

    ''' <summary>
    ''' Shared, so one value is held for the whole program rather than one per graph tab.
    ''' </summary>
    Friend Shared CurrentAxisType As enumAxisType

    ''' <summary>
    ''' Picks which annotation the second drawing click builds; the mouse handler reads the colour
    ''' through ActiveGraphTab.DrawColor.
    ''' </summary>
    Friend DrawType As enumDrawType
    Friend DrawColor As Color = Color.Black
    ''' <summary>
    ''' Passed to ArrowObj as the arrow head size when an Arrow is drawn.
    ''' </summary>
    Friend Const DrawArrowSize As Int32 = 12

    ''' <summary>
    ''' Chooses the horizontal measure of long-profile graphs: RiverMile titles the X axis River
    ''' Mile and reverses its scale, SegmentNum titles it Segment Number with a normal scale (see
    ''' Reset and ResetYAxes).
    ''' </summary>
    Friend Enum enumProfileXPlot
        RiverMile
        SegmentNum
    End Enum
#End Region

#Region "Properties"
    ''' <summary>
    ''' SelectedAxis, SelectedAxisIndex and SelectedCurveIndex are set by the context-menu builder
    ''' from the object under the pointer and read later by ZedAxes, ZedScale and ZedHide, so those
    ''' handlers act on whatever was under the pointer when the menu opened.
    ''' </summary>
    Private SelectedAxis As ZedGraph.Axis
    Private SelectedAxisIndex As Integer

    Private SelectedCurveIndex As Integer
    ''' <summary>
    ''' Last hit-test result, set by the double-click, mouse-down and context-menu handlers;
    ''' DrawDelete removes this object from GraphObjList.
    ''' </summary>
    Private NearestObject As Object

    Private _GraphNotes As String

    ''' <summary>
    ''' Created in the constructor; AddSeries reads its NumIntervals for histograms and its
    ''' TimeWindow for depth and width series, and Clone copies its fields.
    ''' </summary>
    Friend Property AnimationInfo As clsAnimationInfo

    Private _GraphOptions As clsGraphOptions
    Friend ReadOnly Property GraphOptions As clsGraphOptions
        Get
            Return _GraphOptions
        End Get
    End Property

    ''' <summary>
    ''' Selects the series class AddSeries creates and the axis titles, types and scales chosen by
    ''' Reset, ResetYAxes and ZoomExtents; Clone sets it before re-adding series so the copies get
    ''' the matching class.
    ''' </summary>
    Friend Property GraphType As enumGraphType

    Private _Name As String
    ''' <summary>
    ''' The setter writes the caption to GraphForm.TabGraph.SelectedTab, whichever tab page is
    ''' selected at that moment, so set Name while this tab is the selected one.
    ''' </summary>
    Friend Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            GraphForm.TabGraph.SelectedTab.Text = _Name
        End Set
    End Property

    ''' <summary>
    ''' Read by Reset and ResetYAxes for the X axis title and direction, and copied into new
    ''' long-profile series by AddSeries.
    ''' </summary>
    Friend Property ProfileXPlot As enumProfileXPlot

    ''' <summary>
    ''' One clsSeries per curve. SetSeriesOrder rebuilds CurveList by walking this list from last to
    ''' first, and lstSeries selection uses CurveList positions, so the order of both lists matters.
    ''' </summary>
    Friend Property Series As List(Of clsSeries)

    Friend ReadOnly Property Zed As ZedGraphControl
        Get
            Return _Zed
        End Get
    End Property
#End Region

#Region "Graph Control Events"
    Private Sub _Zed_CursorChanged(sender As Object, e As EventArgs) Handles _Zed.CursorChanged
    End Sub

    ''' <summary>
    ''' Escape abandons a drawing at either point and gives back the arrow cursor and mouse zooming;
    ''' nothing is added to GraphObjList.
    ''' </summary>
    Private Sub _Zed_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _Zed.KeyPress
        If e.KeyChar = ChrW(Keys.Escape) Then
            DrawMode = enumDrawMode.None
            _Zed.Cursor = Cursors.Arrow
            _Zed.IsEnableZoom = True
            GraphForm.Statusbar.Text = "Draw cancelled"
        End If
    End Sub

    ''' <summary>
    ''' A double-click renames the axis or graph title that was hit, or hides the legend; on a miss
    ''' or a curve it opens series management inside the plotted range and the Options dialog
    ''' outside it.
    ''' </summary>
    Private Sub _Zed_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles _Zed.MouseDoubleClick
        Try
            With _Zed.GraphPane

                Dim Index As Integer
                Dim dblX, dblY As Double

                'Find the object in the graph that was nearest to where the user clicked.
                If FindNearestWithGraphics(New PointF(e.X, e.Y), NearestObject, Index) AndAlso _
                    Not TypeOf NearestObject Is ZedGraph.LineItem Then
                    ' LineItem hits were sent to the Else branch by the condition above, so
                    ' double-clicking a curve opens series management rather than a rename prompt.
                    If TypeOf (NearestObject) Is XAxis Then
                        ' PromptTitle takes the title property ByRef; VB copies the property in
                        ' and writes it back after the call, which is how the entered text reaches
                        ' the axis.
                        PromptTitle("X Axis", .XAxis.Title.Text, .XAxis)
                    ElseIf TypeOf (NearestObject) Is ZedGraph.X2Axis Then
                        PromptTitle("X Axis", .X2Axis.Title.Text, .X2Axis)
                    ElseIf TypeOf (NearestObject) Is ZedGraph.YAxis Then
                        ' Index from the hit test tells which of the stacked vertical axes was
                        ' hit, so the matching entry of YAxisList or Y2AxisList gets the new
                        ' title.
                        PromptTitle("Y Axis", .YAxisList(Index).Title.Text, .YAxisList(Index))
                    ElseIf TypeOf (NearestObject) Is ZedGraph.Y2Axis Then
                        PromptTitle("Y Axis", .Y2AxisList(Index).Title.Text, .Y2AxisList(Index))
                    ElseIf TypeOf (NearestObject) Is ZedGraph.Legend Then
                        ' The legend is hidden rather than retitled.
                        .Legend.IsVisible = False
                    ElseIf TypeOf (NearestObject) Is GraphPane Then
                        ' The graph title lives in GraphOptions.GraphTitle; Nothing is passed as
                        ' the axis so no AutoTitle flag is touched.
                        PromptTitle("Graph", GraphOptions.GraphTitle, Nothing)
                    End If

                    _Zed.Refresh()
                Else    'If inside the chart area manage the series, otherwise show the graph options
                    ' The pixel position is turned into values on the primary X and Y axes; the
                    ' click counts as inside when both lie within the current scale limits, e.g.
                    ' with an X scale of 0 to 100 a click mapping to X=120 opens the Options
                    ' dialog.
                    dblX = .XAxis.Scale.ReverseTransform(CSng(e.X))
                    dblY = .YAxis.Scale.ReverseTransform(CSng(e.Y))
                    If (dblX >= .XAxis.Scale.Min And dblX <= .XAxis.Scale.Max And dblY >= .YAxis.Scale.Min And _
                        dblY <= .YAxis.Scale.Max) Then
                        GraphForm.ManageSeries(False)
                    Else
                        Dim Options As New frmOptions
                        ' Tab index 1 of the Options dialog is preselected; the dialog is modal
                        ' and is disposed as soon as it closes.
                        Options.TabControl1.SelectedIndex = 1
                        Options.ShowDialog(GraphForm)
                        Options.Dispose()
                        Options = Nothing
                    End If
                End If
            End With

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for a new title and, for axes, clears AutoTitle in the axis Tag so that ResetYAxes and
    ''' Reset stop rebuilding that title from the series.
    ''' </summary>
    Private Sub PromptTitle(ByVal TitleType As String, ByRef Text As String, ByRef Axis As ZedGraph.Axis)
        Dim TempString As String
        Dim ExtraData As clsAxis.structAxisExtra
        Try
            TempString = InputBox(String.Format("Enter the new {0} title:", TitleType), "Enter New Title", Text)
            ' InputBox returns an empty string on Cancel, so an empty answer keeps the old title.
            If TempString <> "" Then
                Text = TempString
                If Axis IsNot Nothing Then
                    ' The extra axis data is read from Tag, changed and stored back into Tag.
                    ExtraData = clsAxis.AxisExtra(Axis.Tag)
                    ExtraData.AutoTitle = False
                    Axis.Tag = ExtraData
                End If
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hit-tests the pane at Pt with a temporary Graphics from the control; Using releases it even
    ''' though the result is returned from inside the block. Obj and Index receive the nearest
    ''' object and its index.
    ''' </summary>
    Private Function FindNearestWithGraphics(ByVal Pt As PointF, ByRef Obj As Object, ByRef Index As Integer) As Boolean
        Using g As Graphics = _Zed.CreateGraphics
            Return _Zed.GraphPane.FindNearestObject(Pt, g, Obj, Index)
        End Using
    End Function

    ''' <summary>
    ''' Clears the status bar text when the pointer leaves the chart.
    ''' </summary>
    Private Sub _Zed_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Zed.MouseLeave
        'Moves mouse away from graph control
        If GraphForm IsNot Nothing Then GraphForm.Statusbar.Text = ""
    End Sub

    ''' <summary>Selects the object clicked on, or picks the points of an object being drawn</summary>
    Private Function _Zed_MouseDownEvent(ByVal sender As ZedGraphControl, ByVal e As MouseEventArgs) As Boolean _
        Handles _Zed.MouseDownEvent
        'User selects an axis or line.
        Try
            ' Drawing is a two-click state machine: FirstPoint stores the click, SecondPoint
            ' builds the object and returns to None, and with None the click selects objects. No
            ' Return is reached, so the function returns False and ZedGraph goes on with its own
            ' zoom and pan handling of the click.
            Select Case DrawMode
                Case enumDrawMode.FirstPoint 'Remember the first point of the object
                    DrawPt1 = e.Location
                    DrawMode = enumDrawMode.SecondPoint

                Case enumDrawMode.SecondPoint 'Draw the object and add it
                    Dim Pt2 As Point
                    Dim X1, X2, Y1, Y2 As Double
                    Dim GraphObj As GraphObj = Nothing
                    Dim TempString As String
                    Pt2 = e.Location

                    'Calculate points in zedgraph-coordinate system
                    With _Zed.GraphPane
                        ' Both screen points become values on the primary X and Y axes before
                        ' being turned into chart fractions below.
                        .ReverseTransform(CType(DrawPt1, PointF), X1, Y1)
                        .ReverseTransform(CType(Pt2, PointF), X2, Y2)

                        With .XAxis.Scale
                            ' Chart fractions run from 0 at the left edge to 1 at the right: with
                            ' an X scale of 0 to 200, X=50 gives 0.25.
                            X1 = (X1 - .Min) / (.Max - .Min)
                            X2 = (X2 - .Min) / (.Max - .Min)
                        End With
                        With .YAxis.Scale
                            ' ChartFraction measures Y from the top of the chart, so the fraction
                            ' is taken from Max downward: on a linear scale of 0 to 100, Y=75
                            ' gives 0.25. On a log scale logs are used: with Min 1 and Max 1000,
                            ' Y=10 gives (log 1000 − log 10)/(log 1000 − log 1) = 2/3.
                            If .IsLog Then
                                Y1 = (Math.Log(.Max) - Math.Log(Y1)) / (Math.Log(.Max) - Math.Log(.Min))
                                Y2 = (Math.Log(.Max) - Math.Log(Y2)) / (Math.Log(.Max) - Math.Log(.Min))
                            Else
                                Y1 = (.Max - Y1) / (.Max - .Min)
                                Y2 = (.Max - Y2) / (.Max - .Min)
                            End If
                        End With

                        Select Case DrawType
                            Case enumDrawType.Arrow
                                GraphObj = New ArrowObj(ActiveGraphTab.DrawColor, DrawArrowSize, X1, Y1, X2, Y2)
                            Case enumDrawType.Line
                                GraphObj = New LineObj(ActiveGraphTab.DrawColor, X1, Y1, X2, Y2)
                            Case enumDrawType.Box
                                ' Boxes and ellipses take the smaller fractions as their top-left
                                ' corner and the absolute differences as width and height, so the
                                ' two clicks may be made in any order.
                                GraphObj = New BoxObj(Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X2 - X1), _
                                    Math.Abs(Y2 - Y1), ActiveGraphTab.DrawColor, Color.Transparent)
                            Case enumDrawType.Ellipse
                                GraphObj = New EllipseObj(Math.Min(X1, X2), Math.Min(Y1, Y2), Math.Abs(X2 - X1), _
                                    Math.Abs(Y2 - Y1), ActiveGraphTab.DrawColor, Color.Transparent)
                            Case enumDrawType.Textbox
                                ' A textbox is centred on the midpoint of the two clicks; an empty
                                ' answer leaves GraphObj Nothing, so nothing is added but drawing
                                ' mode still ends below.
                                TempString = InputBox("Enter the text you desire; it will be placed as a single line, centered in the box just drawn:", "Draw Textbox")
                                If TempString <> "" Then GraphObj = New TextObj(TempString, (X1 + X2) / 2, (Y1 + Y2) / 2, CoordType.ChartFraction, AlignH.Center, AlignV.Center)
                        End Select

                        If GraphObj IsNot Nothing Then
                            ' Each new object is placed in ChartFraction coordinates, tying it to
                            ' the chart rectangle rather than to data values.
                            GraphObj.Location.CoordinateFrame = CoordType.ChartFraction
                            .GraphObjList.Add(GraphObj)
                        End If
                        ' Drawing mode ends here whether or not an object was created, restoring
                        ' the arrow cursor and mouse zooming.
                        _Zed.Refresh()
                        DrawMode = enumDrawMode.None
                        _Zed.Cursor = Cursors.Arrow
                        _Zed.IsEnableZoom = True
                        GraphForm.Statusbar.Text = ""
                    End With

                Case Else  'Normal: select an axis or line
                    Dim CurveIndex As Integer

                    With _Zed.GraphPane
                        ' A selecting click opens the matching page of the properties panel: X, Y
                        ' and Y2 axes go to page 2 with cboAxis set to 0, 1 or 2, the legend and
                        ' the pane to page 1, a curve to page 0.
                        If FindNearestWithGraphics(New PointF(e.X, e.Y), NearestObject, CurveIndex) Then
                            If TypeOf (NearestObject) Is XAxis Then
                                GraphForm.tabProperties.SelectedIndex = 2
                                GraphForm.cboAxis.SelectedIndex = 0
                                GraphForm.SetAxisProperties()
                            ElseIf TypeOf (NearestObject) Is YAxis Then
                                GraphForm.tabProperties.SelectedIndex = 2
                                GraphForm.cboAxis.SelectedIndex = 1
                                GraphForm.SetAxisProperties()
                            ElseIf TypeOf (NearestObject) Is Y2Axis Then
                                GraphForm.tabProperties.SelectedIndex = 2
                                GraphForm.cboAxis.SelectedIndex = 2
                                GraphForm.SetAxisProperties()
                            ElseIf TypeOf (NearestObject) Is Legend Then
                                GraphForm.tabProperties.SelectedIndex = 1
                            ElseIf TypeOf (NearestObject) Is GraphPane Then
                                GraphForm.tabProperties.SelectedIndex = 1
                            ElseIf TypeOf (NearestObject) Is LineItem Then
                                'Set the selected series to the one clicked on
                                GraphForm.tabProperties.SelectedIndex = 0
                                ' The curve's position in CurveList is used directly as the list
                                ' box index, so lstSeries must list series in CurveList order.
                                GraphForm.lstSeries.SelectedIndex = .CurveList.IndexOf(NearestObject)
                            End If
                        End If

                        ' In Auto zoom mode the click's place in the chart decides which
                        ' directions mouse zoom and pan act on, before ZedGraph handles the drag.
                        If GraphOptions.ZoomOption = enumZoomOptions.Auto Then
                            Dim UserX, UserY As Double
                            .ReverseTransform(e.Location, UserX, UserY)
                            ' convert user coordinates (UserX and UserY) into relative linear
                            ' coordinates (x and y) for comparison to chart rectangles (MasterPane.PaneList)
                            With .XAxis.Scale
                                ' Unlike the drawing code, both fractions here are measured from
                                ' the bottom-left, 0 at Min and 1 at Max, with log Y scales
                                ' handled through logs.
                                UserX = (UserX - .Min) / (.Max - .Min)
                            End With
                            With .YAxis.Scale
                                If .IsLog Then
                                    UserY = (Math.Log(UserY) - Math.Log(.Min)) / (Math.Log(.Max) - _
                                        Math.Log(.Min))
                                Else
                                    UserY = (UserY - .Min) / (.Max - .Min)
                                End If
                            End With
                            ' The outer tenth of each side is an edge band, and Y bands are tested
                            ' first, so a corner counts as a top or bottom edge. Example: X 0 to
                            ' 200 and Y 0 to 100, a click at (190, 50) gives x=0.95 and y=0.5, a
                            ' side band, so only vertical zoom and pan are allowed. Where no band
                            ' matches and a fraction is 1 or more, the flags keep their previous
                            ' values.
                            If (UserY >= 0 And UserY < 0.1) Or (UserY <= 1 And UserY > 0.9) Then
                                ' if click is on top or bottom edge of large rectangle
                                ' then allow horiz zoom but not vert zoom
                                _Zed.IsEnableHZoom = True
                                _Zed.IsEnableHPan = True
                                _Zed.IsEnableVZoom = False
                                _Zed.IsEnableVPan = False
                            ElseIf (UserX >= 0 And UserX < 0.1) Or (UserX <= 1 And UserX > 0.9) Then
                                ' if click is on left or right edge then allow vert zoom but not horiz zoom
                                _Zed.IsEnableHZoom = False
                                _Zed.IsEnableHPan = False
                                _Zed.IsEnableVZoom = True
                                _Zed.IsEnableVPan = True
                            ElseIf UserX < 1 And UserY < 1 Then
                                ' else if click is inside the reactangle then allow pan
                                _Zed.IsEnableHZoom = True
                                _Zed.IsEnableHPan = True
                                _Zed.IsEnableVZoom = True
                                _Zed.IsEnableVPan = True
                            End If
                        End If
                    End With
            End Select
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the right-click menu: hides some of ZedGraph's own items, gives icons to others,
    ''' appends zoom, export and option commands, then adds one item that depends on what lies under
    ''' the pointer. The NearestObject and Selected* values it sets are what the later menu handlers
    ''' act on.
    ''' </summary>
    Private Sub Zed_ContextMenuBuilder(sender As ZedGraphControl, menuStrip As ContextMenuStrip, mousePt As Point, objState As ZedGraphControl.ContextMenuObjectState) Handles _Zed.ContextMenuBuilder
        Try

            For Each Item As ToolStripItem In menuStrip.Items
                ' Built-in ZedGraph items are identified by their Tag strings, not their captions;
                ' the four listed here are hidden.
                If ItemIn(Item.Tag, New Object() {"save_as", "set_default", "undo_all", "unzoom"}) Then
                    Item.Visible = False
                ElseIf Item.Tag = "copy" Then
                    Item.Image = My.Resources.CopyHS
                ElseIf Item.Tag = "page_setup" Then
                    Item.Image = My.Resources.PrintSetupHS
                ElseIf Item.Tag = "print" Then
                    Item.Image = My.Resources.PrintHS
                ElseIf Item.Tag = "show_val" Then
                    Item.Image = My.Resources.ActualSizeHS
                End If
            Next

            'Add Zoom Options
            Dim ZoomPrev As New ToolStripMenuItem("Zoom Previous")
            ' All these items are created afresh each time the menu opens, so the handlers
            ' attached below belong only to this menu instance.
            Dim mnuZoomLimits As New ToolStripMenuItem("Zoom Limits")
            Dim mnuZoomExtents As New ToolStripMenuItem("Zoom All")
            Dim zoomModes As New ToolStripMenuItem("Zoom/Pan Mode")
            Dim zmHorizontal As New ToolStripMenuItem("Horizontal")
            Dim zmVertical As New ToolStripMenuItem("Vertical")
            Dim zmBoth As New ToolStripMenuItem("Both")
            Dim zmAuto As New ToolStripMenuItem("Auto")
            Dim mnuSendToExcel As New ToolStripMenuItem("Send to Excel...")
            Dim SendToImage As New ToolStripMenuItem("Send Image to...")
            Dim SendToPDF As New ToolStripMenuItem("Send to PDF document")
            Dim mnuGraphOptions As New ToolStripMenuItem("Graph Options...")
            Dim ConfigureAxis As New ToolStripMenuItem("Configure Axis")
            Dim AxisMax0 As New ToolStripMenuItem("Set Range from 0 to...")
            Dim ManageSeries As New ToolStripMenuItem("Manage Series...")
            Dim HideSeries As New ToolStripMenuItem("Hide Series")
            Dim ShowAllSeries As New ToolStripMenuItem("Show All Series")
            Dim EditDrawingObject As New ToolStripMenuItem("Edit Drawing Object")
            Dim mnuDrawDelete As New ToolStripMenuItem("Delete")
            Dim mnuDrawDeleteAll As New ToolStripMenuItem("Delete All")
            Dim mnuDrawHideAll As New ToolStripMenuItem("Hide All")
            Dim mnuDrawShowAll As New ToolStripMenuItem("Show All")

            With ZoomPrev
                .Image = My.Resources.ZoomPrev
                .ImageTransparentColor = Color.Fuchsia
                AddHandler ZoomPrev.Click, AddressOf ZoomPrevious
            End With

            With mnuZoomLimits
                .Image = My.Resources.ZoomWin
                .ImageTransparentColor = Color.Silver
                AddHandler mnuZoomLimits.Click, AddressOf ZoomLimits
            End With

            With mnuZoomExtents
                .Image = My.Resources.ZoomExtents
                .ImageTransparentColor = Color.Fuchsia
                AddHandler mnuZoomExtents.Click, AddressOf ZoomExtents
            End With

            zoomModes.Image = My.Resources.ZoomHS
            ' Add sub options.
            With zoomModes.DropDownItems
                .Add(zmHorizontal)
                .Add(zmVertical)
                .Add(zmBoth)
                .Add(zmAuto)
            End With
            ' Add event handlers for options.
            AddHandler zmBoth.Click, AddressOf ZedZoom
            AddHandler zmHorizontal.Click, AddressOf ZedZoom
            AddHandler zmVertical.Click, AddressOf ZedZoom
            AddHandler zmAuto.Click, AddressOf ZedZoom

            With GraphOptions
                ' The current ZoomOption is shown as a check mark on its mode.
                zmAuto.Checked = .ZoomOption = enumZoomOptions.Auto
                zmBoth.Checked = .ZoomOption = enumZoomOptions.Both
                zmHorizontal.Checked = .ZoomOption = enumZoomOptions.Horizontal
                zmVertical.Checked = .ZoomOption = enumZoomOptions.Vertical
            End With

            'Add new options to the menu
            With mnuSendToExcel
                .Image = My.Resources.Excel
                .ImageTransparentColor = Color.Fuchsia
                AddHandler .Click, AddressOf ZedExcel
            End With

            With SendToImage
                .Image = My.Resources.saveHS
                AddHandler .Click, AddressOf ZedSend
            End With

            With SendToPDF
                .Image = My.Resources.PDF
                AddHandler .Click, AddressOf ZedPDF
            End With

            With mnuGraphOptions
                .Image = My.Resources.PropertiesHS
                AddHandler .Click, AddressOf ZedOptions
            End With

            With ConfigureAxis
                .Image = My.Resources.GraphFormat
                .ImageTransparentColor = Color.Silver
                AddHandler .Click, AddressOf ZedAxes
            End With

            With AxisMax0
                .Image = My.Resources.AlignObjectsTopHS
            End With

            ' This item is only added further down, and only for axis hits other than the primary
            ' X axis.
            AddHandler AxisMax0.Click, AddressOf ZedScale

            With ManageSeries
                .Image = My.Resources.Tools
                .ImageTransparentColor = Color.Fuchsia
                AddHandler .Click, AddressOf ZedManage
            End With

            With HideSeries
                .Image = My.Resources.DeleteHS
                AddHandler .Click, AddressOf ZedHide
            End With

            With ShowAllSeries
                .Image = My.Resources.CheckBoxHS
                AddHandler .Click, AddressOf ZedShow
            End With

            With EditDrawingObject
                .Image = My.Resources.CommentHS
            End With

            With mnuDrawDelete
                .Image = My.Resources.DeleteHS
            End With

            With mnuDrawDeleteAll
                .Image = My.Resources.DeleteFolderHS
            End With

            With mnuDrawHideAll
                .Image = My.Resources.ZoomOut
                .ImageTransparentColor = Color.Silver
                .ImageScaling = ToolStripItemImageScaling.None
            End With

            With mnuDrawShowAll
                .Image = My.Resources.ZoomIn
                .ImageTransparentColor = Color.Silver
                .ImageScaling = ToolStripItemImageScaling.None
            End With

            With EditDrawingObject.DropDownItems
                .Add(mnuDrawDelete)
                .Add(mnuDrawDeleteAll)
                .Add(New ToolStripSeparator)
                .Add(mnuDrawHideAll)
                .Add(mnuDrawShowAll)
            End With

            AddHandler mnuDrawDelete.Click, AddressOf DrawDelete
            AddHandler mnuDrawDeleteAll.Click, AddressOf DrawDeleteAll
            AddHandler mnuDrawHideAll.Click, AddressOf DrawHideAll
            AddHandler mnuDrawShowAll.Click, AddressOf DrawShowAll

            ' Cleared first so that, if the hit test finds nothing, the Else branch below adds
            ' Show All Series rather than acting on an object left from an earlier click.
            NearestObject = Nothing
            Dim CmdID As Integer
            ' mousePt is the point where the menu was opened.
            FindNearestWithGraphics(CType(mousePt, PointF), NearestObject, CmdID)
            With menuStrip.Items
                .Add(ZoomPrev)
                .Add(mnuZoomLimits)
                .Add(mnuZoomExtents)
                .Add(zoomModes)
                .Add(New ToolStripSeparator)
                .Add(SendToImage)
                .Add(mnuSendToExcel)
                .Add(SendToPDF)
                .Add(New ToolStripSeparator)
                .Add(mnuGraphOptions)

                ' Axis hits store the axis for ZedAxes and ZedScale and offer Configure Axis,
                ' captioned with the axis title; a primary X axis hit does not get the set-range
                ' item.
                If TypeOf NearestObject Is Axis Then
                    SelectedAxis = CType(NearestObject, Axis)
                    ConfigureAxis.Text = String.Format("Configure Axis '{0}'...", SelectedAxis.Title.Text)
                    .Add(ConfigureAxis)
                    'Allows you to set the max of axis to 0 quickly
                    If Not TypeOf NearestObject Is XAxis Then menuStrip.Items.Add(AxisMax0)

                    ' SelectedAxisIndex is 1 for YAxis hits, 0 for X2Axis hits and 2 for every
                    ' other axis. ZedAxes checks for the X axis before it uses this value.
                    If TypeOf NearestObject Is YAxis Then
                        SelectedAxisIndex = 1
                    ElseIf TypeOf NearestObject Is X2Axis Then
                        SelectedAxisIndex = 0
                    Else 'Y2Axis
                        SelectedAxisIndex = 2
                    End If
                ElseIf TypeOf NearestObject Is ZedGraph.LineItem Then
                    ' SelectedCurveIndex is the curve's CurveList position, which ZedHide uses to
                    ' hide it and its legend entry.
                    SelectedAxis = Nothing
                    With CType(NearestObject, ZedGraph.LineItem)
                        SelectedCurveIndex = _Zed.GraphPane.CurveList.IndexOf(NearestObject)
                        HideSeries.Text = String.Format("Hide Series '{0}'", .Label.Text)
                    End With
                    menuStrip.Items.Add(HideSeries)
                ElseIf TypeOf NearestObject Is ArrowObj Then
                    EditDrawingObject.Text = "Edit Drawing Object (Arrow)"
                    menuStrip.Items.Add(EditDrawingObject)
                ElseIf TypeOf NearestObject Is LineObj Then
                    EditDrawingObject.Text = "Edit Drawing Object (Line)"
                    menuStrip.Items.Add(EditDrawingObject)
                ElseIf TypeOf NearestObject Is BoxObj Then
                    EditDrawingObject.Text = "Edit Drawing Object (Box)"
                    menuStrip.Items.Add(EditDrawingObject)
                ElseIf TypeOf NearestObject Is EllipseObj Then
                    EditDrawingObject.Text = "Edit Drawing Object (Ellipse)"
                    menuStrip.Items.Add(EditDrawingObject)
                ElseIf TypeOf NearestObject Is TextObj Then
                    EditDrawingObject.Text = "Edit Drawing Object (Textbox)"
                    menuStrip.Items.Add(EditDrawingObject)
                Else 'Nothing
                    ' Reached when nothing was hit and also for any other hit type, such as the
                    ' legend or the pane.
                    menuStrip.Items.Add(ShowAllSeries)
                End If
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

#Region "Menu Options"
    ''' <summary>
    ''' Opens the Options dialog on the axis chosen by the context menu: DefaultAxis 0 for the
    ''' primary X axis, otherwise SelectedAxisIndex, with DefaultIndex set to the slot of
    ''' SelectedAxis in YAxisList or Y2AxisList.
    ''' </summary>
    Private Sub ZedAxes(sender As Object, e As EventArgs)
        Try
            Dim i As Integer
            Dim j As Integer
            Dim NextOptions As New frmOptions

            If SelectedAxis Is _Zed.GraphPane.XAxis Then
                'Show Horz options.
                NextOptions.DefaultAxis = 0
            Else
                'Show Left Vert, Right and 2nd right.
                NextOptions.DefaultAxis = SelectedAxisIndex
                For i = 1 To 2
                    For j = 0 To 4
                        ' Choose evaluates all its arguments, so both lists must hold at least
                        ' five axes, which Reset provides; i=1 checks YAxisList(j) and i=2
                        ' Y2AxisList(j). Exit For leaves only the inner loop.
                        If (SelectedAxis Is Choose(i, _Zed.GraphPane.YAxisList(j), _Zed.GraphPane.Y2AxisList(j))) _
                            Then
                            'Show vert with current index.
                            NextOptions.DefaultIndex = j
                            Exit For
                        End If
                    Next
                Next
            End If
            ' The dialog is modal; the property grid is refreshed after it closes so it shows any
            ' changes made there.
            NextOptions.ShowDialog()

            NextOptions.Dispose()
            NextOptions = Nothing
            GraphForm.pgAxes.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Private Sub ZedExcel(sender As Object, e As EventArgs)
        SendToExcel()
    End Sub

    Private Sub ZedSend(sender As Object, e As EventArgs)
        GraphForm.mnuFileImage.PerformClick()
    End Sub

    ''' <summary>
    ''' Hides the curve picked when the menu opened, together with its legend label, then recomputes
    ''' the axis ranges before redrawing.
    ''' </summary>
    Private Sub ZedHide(sender As Object, e As EventArgs)
        _Zed.GraphPane.CurveList(SelectedCurveIndex).IsVisible = False
        _Zed.GraphPane.CurveList(SelectedCurveIndex).Label.IsVisible = False
        _Zed.AxisChange()
        _Zed.Refresh()
    End Sub

    Private Sub ZedManage(sender As Object, e As EventArgs)
        GraphForm.ManageSeries(False)
    End Sub

    Private Sub ZedOptions(sender As Object, e As EventArgs)
        Dim Options As New frmOptions
        Options.TabControl1.SelectedIndex = 1
        Options.ShowDialog(GraphForm)
        Options.Dispose()
        Options = Nothing
    End Sub

    Private Sub ZedPDF(sender As Object, e As EventArgs)
        WarningMsg("This item is planned for a future enhancement.")
    End Sub

    ''' <summary>
    ''' Sets the axis chosen in the context menu to a fixed range from 0 to a typed maximum.
    ''' </summary>
    Private Sub ZedScale(sender As Object, e As EventArgs)
        'Set the axis to 0 to (rounded to nearest major increment)
        Try
            Dim NewMax As Double
            Dim TempString As String
            Dim ExtraData As clsAxis.structAxisExtra

            ' The suggested maximum is the current Max rounded to a whole number of major steps;
            ' CLng rounds halves to the even number, so Max 47 with step 10 offers 50 while Max 45
            ' offers 40.
            With SelectedAxis.Scale
                'Round to nearest major increment.
                NewMax = CLng(.Max / .MajorStep) * .MajorStep
                TempString = InputBox("Auto-scaling will be turned off and the minimum " & _
                    "value will be set to 0.0. Specify the maximum value for this axis:", _
                    "Set Axis Maximum Scale", CStr(NewMax))
                ' A cancelled or non-numeric answer leaves the axis unchanged.
                If Not IsNumeric(TempString) Then Return

                ' The fixed limits are also stored as MinLimit and MaxLimit in the Tag, which
                ' ZoomLimits applies again later.
                ExtraData = clsAxis.AxisExtra(SelectedAxis.Tag)

                .MinAuto = False
                .Min = 0
                .MaxAuto = False
                .Max = Val(TempString)

                ExtraData.MinLimit = CStr(.Min)
                ExtraData.MaxLimit = CStr(.Max)
                SelectedAxis.Tag = ExtraData

            End With

            ' AxisChange recomputes ticks and labels for the new range before the redraw.
            Zed.AxisChange()
            Zed.Refresh()
            GraphForm.pgAxes.Refresh()

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes each curve in CurveList and its legend label visible again, then rescales and redraws.
    ''' </summary>
    Private Sub ZedShow(sender As Object, e As EventArgs)
        Try
            Dim li As LineItem
            For Each li In Zed.GraphPane.CurveList
                With li
                    .IsVisible = True
                    .Label.IsVisible = True
                End With
            Next
            _Zed.AxisChange()
            _Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Matches on the menu captions set in the context-menu builder, so a caption changed there
    ''' must be changed here too.
    ''' </summary>
    Private Sub ZedZoom(sender As Object, e As EventArgs)
        Select Case CType(sender, ToolStripMenuItem).Text
            Case "Horizontal"
                GraphOptions.ZoomOption = enumZoomOptions.Horizontal
            Case "Vertical"
                GraphOptions.ZoomOption = enumZoomOptions.Vertical
            Case "Both"
                GraphOptions.ZoomOption = enumZoomOptions.Both
            Case "Auto"
                GraphOptions.ZoomOption = enumZoomOptions.Auto
        End Select
    End Sub


    ''' <summary>
    ''' Removes the drawn object that was under the pointer when the menu opened.
    ''' </summary>
    Private Sub DrawDelete(sender As Object, e As EventArgs)
        _Zed.GraphPane.GraphObjList.Remove(CType(NearestObject, GraphObj))
        _Zed.Refresh()
    End Sub

    ''' <summary>
    ''' These pass the command to the main form's draw menu items through PerformClick, so both
    ''' menus run the same code.
    ''' </summary>
    Private Sub DrawDeleteAll(sender As Object, e As EventArgs)
        GraphForm.mnuDrawDeleteAll.PerformClick()
    End Sub

    Private Sub DrawHideAll(sender As Object, e As EventArgs)
        GraphForm.mnuDrawHideAll.PerformClick()
    End Sub

    Private Sub DrawShowAll(sender As Object, e As EventArgs)
        GraphForm.mnuDrawShowAll.PerformClick()
    End Sub
#End Region

#End Region

#Region "Methods"
    ''' <summary>
    ''' WithEvents lets the Handles clauses above receive the control's events; assigned once in the
    ''' constructor.
    ''' </summary>
    Private WithEvents _Zed As ZedGraphControl

    ''' <summary>
    ''' Wraps an existing control. _GraphOptions and _Series are created before Reset runs, because
    ''' Reset reads the font scale factor from the options and checks the series count.
    ''' </summary>
    Public Sub New(ByVal Zed As ZedGraphControl)
        _Zed = Zed

        ' AxisChangeEvent is raised by the pane rather than the control, so it is wired with
        ' AddHandler to the pane the control holds at construction; a pane assigned later would
        ' not carry this handler.
        AddHandler _Zed.GraphPane.AxisChangeEvent, _
            New GraphPane.AxisChangeEventHandler(AddressOf _Zed_AxisChange)
        _GraphOptions = New clsGraphOptions(_Zed)
        _GraphOptions.Reset()
        _Series = New List(Of clsSeries)
        _AnimationInfo = New clsAnimationInfo

        ' Graph title, pane border and master pane border start hidden; SetGraphTitle shows the
        ' title when AutoGraphTitle is set.
        _Zed.GraphPane.Title.IsVisible = False
        _Zed.GraphPane.IsAlignGrids = True
        _Zed.GraphPane.Border.IsVisible = False
        _Zed.MasterPane.Border.IsVisible = False

        Reset()
    End Sub

    ''' <summary>
    ''' disposedValue makes the body run once, so a second call does not reach the series list after
    ''' it has been set to Nothing. After disposal the options and series list are gone, so the tab
    ''' cannot add or refresh series.
    ''' </summary>
    Protected Overridable Shadows Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            _Zed.GraphPane.CurveList.Clear() 'Eliminates a big memory leak
            _GraphOptions = Nothing
            _Series.Clear()
            _Series = Nothing
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>Adds a series to this graph.</summary>
    ''' <remarks>Use this routine to add a dynamic series that will be constructed by the graph control</remarks>
    Friend Shadows Function AddSeries() As Boolean
        Try
            Dim NewSeries As clsSeries = Nothing

            ' Creates an empty series of the class matching the graph type; a graph type with no
            ' case leaves NewSeries Nothing, so the next line throws and the method reports it and
            ' returns False.
            Select Case _GraphType
                Case enumGraphType.TimeSeries
                    NewSeries = New clsSeriesTimeSeries(_Zed)
                Case enumGraphType.LongProfile
                    NewSeries = New clsSeriesLongProfile(_Zed)
                Case enumGraphType.Depth
                    NewSeries = New clsSeriesDepthProfile(_Zed)
                Case enumGraphType.Width
                    NewSeries = New clsSeriesWidthProfile(_Zed)
                Case enumGraphType.Scatter
                    NewSeries = New clsSeriesScatter(_Zed)
                Case enumGraphType.Histogram
                    NewSeries = New clsSeriesHistogram(_Zed)
                Case enumGraphType.Probability
                    NewSeries = New clsSeriesProbability(_Zed)
                Case enumGraphType.FlowDuration
                    NewSeries = New clsSeriesFlowDuration(_Zed)
            End Select

            ' The curve goes to the front of CurveList while the series is appended to Series.
            _Zed.GraphPane.CurveList.Insert(0, NewSeries.ZedCurve)
            _Series.Add(NewSeries)
            Return True

        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    ''' <summary>Adds a dynamic (not data-based) series to the graph</summary>
    ''' <param name="zc">The calc item to add</param>
    ''' <param name="FitStats">Any text to appear in the statistics window</param>
    Friend Shadows Function AddSeries(ByVal zc As LineItem, ByVal FitStats As String) As Boolean
        Try
            Dim NewSeries As clsSeries = Nothing
            Select Case _GraphType
                Case enumGraphType.TimeSeries
                    NewSeries = New clsSeriesTimeSeries(_Zed)
                Case enumGraphType.LongProfile
                    NewSeries = New clsSeriesLongProfile(_Zed)
                Case enumGraphType.Depth
                    NewSeries = New clsSeriesDepthProfile(_Zed)
                Case enumGraphType.Width
                    NewSeries = New clsSeriesWidthProfile(_Zed)
                Case enumGraphType.Scatter
                    NewSeries = New clsSeriesScatter(_Zed)
                Case enumGraphType.Histogram
                    NewSeries = New clsSeriesHistogram(_Zed)
                Case enumGraphType.Probability
                    NewSeries = New clsSeriesProbability(_Zed)
                Case enumGraphType.FlowDuration
                    NewSeries = New clsSeriesFlowDuration(_Zed)
            End Select

            ' Marked as calculated, so Refresh and SetSeriesDateTime do not reload it from a
            ' table; it takes the supplied curve and statistics text.
            NewSeries.IsCalc = True
            NewSeries.ZedCurve = zc
            _Zed.GraphPane.CurveList.Insert(0, zc)
            NewSeries.StatsText = FitStats
            _Series.Add(NewSeries)

            Return True
        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    ''' <summary>Adds a dynamic series that is based off of an existing series; assumes the BaseSeries has already been added to the list of Series.</summary>
    ''' <param name="BaseSeries">An existing clsSeries, used when animating (and perhaps later, for other cases, where it is desirable to add a series on the basis of a pre-exisxting one which may have slightly different data.)  </param>
    ''' <param name="zc"></param>
    Friend Shadows Function AddSeries(ByVal BaseSeries As clsSeries, ByVal zc As LineItem, ByVal FitStats As String) As Boolean
        Dim NewSer As clsSeries = Nothing
        Try
            ' The new series goes right after BaseSeries in Series; if BaseSeries is not in the
            ' list, IndexOf gives −1 and the new series goes first.
            Dim InsertPos As Integer = _Series.IndexOf(BaseSeries) + 1
            Select Case _GraphType
                Case enumGraphType.TimeSeries
                    NewSer = New clsSeriesTimeSeries(_Zed)
                Case enumGraphType.LongProfile
                    NewSer = New clsSeriesLongProfile(_Zed)
                Case enumGraphType.Depth
                    NewSer = New clsSeriesDepthProfile(_Zed)
                Case enumGraphType.Width
                    NewSer = New clsSeriesWidthProfile(_Zed)
                Case enumGraphType.Scatter
                    NewSer = New clsSeriesScatter(_Zed)
                Case enumGraphType.Histogram
                    NewSer = New clsSeriesHistogram(_Zed)
                Case enumGraphType.Probability
                    NewSer = New clsSeriesProbability(_Zed)
                Case enumGraphType.FlowDuration
                    NewSer = New clsSeriesFlowDuration(_Zed)
            End Select

            _Series.Insert(InsertPos, NewSer)

            ' The series' own curve is removed before zc takes its place, so only zc is put into
            ' CurveList.
            NewSer.RemoveZedCurve()
            NewSer.ZedCurve = zc
            ' zc is inserted at BaseSeries' curve position, just before it, which mirrors the
            ' opposite ordering: Series [A, B] with CurveList [B, A] and base A become Series [A,
            ' N, B] and CurveList [B, N, A].
            _Zed.GraphPane.CurveList.Insert(_Zed.GraphPane.CurveList.IndexOf(BaseSeries.ZedCurve), NewSer.ZedCurve)

            With BaseSeries
                NewSer.IsCalc = True
                NewSer.StatsText = FitStats
                NewSer.Table = Nothing
                ' The new series copies the base series' station, parameter and axis placement,
                ' using the single StationID and PCode as its lists, and gets a solid two-pixel
                ' line without symbols.
                NewSer.StationID = .StationID
                NewSer.StationList = .StationID
                NewSer.PCode = .PCode
                NewSer.PCodeList = .PCode
                NewSer.XAxis = .XAxis
                NewSer.YAxis = .YAxis
                NewSer.YAxisIndex = .YAxisIndex
                NewSer.Label = zc.Label.Text
                ' The colour is the default colour one step after the base series' position in
                ' Series.
                NewSer.LineColor = GraphOptions.DefaultSeriesColor(Series.IndexOf(BaseSeries) + 1)
                NewSer.LineType = clsSeries.enumLineType.Solid
                NewSer.LineWidth = 2
                NewSer.SymbolType = clsSeries.enumSymbolType.None

                ' Type-specific settings: long profiles take the tab's X measure, scatter series
                ' copy the base series' X station and parameter, and histograms take the
                ' animation's interval count.
                Select Case _GraphType
                    Case enumGraphType.LongProfile
                        DirectCast(NewSer, clsSeriesLongProfile).ProfXPlot = ActiveGraphTab.ProfileXPlot
                    Case enumGraphType.Scatter
                        With DirectCast(NewSer, clsSeriesScatter)
                            .StationIDX = DirectCast(BaseSeries, clsSeriesScatter).StationIDX
                            .PCodeX = DirectCast(BaseSeries, clsSeriesScatter).PCodeX
                            .PCodeListX = .PCodeX
                        End With
                    Case enumGraphType.Histogram
                        DirectCast(NewSer, clsSeriesHistogram).NumIntervals = ActiveGraphTab.AnimationInfo.NumIntervals
                End Select
            End With

            Return True

        Catch ex As Exception
            ' On failure the partly built series is taken out of both CurveList and Series.
            ErrorMsg("", ex)
            If NewSer IsNot Nothing Then
                NewSer.RemoveZedCurve()
                _Series.Remove(NewSer)
            End If
            Return False
        End Try
    End Function

    Friend Shadows Function AddSeries(ByVal BaseSeries As clsSeries, ByVal Label As String, ByVal X As Double(), ByVal Y As Double()) As Boolean
        Try
            Dim NewSer As clsSeries = BaseSeries
            NewSer = Nothing

            Return True

        Catch ex As Exception
            ErrorMsg("", ex)
            Return False
        End Try
    End Function

    Friend Shadows Function AddSeries(ByVal Table As clsTable, _
                           ByVal StationID As String, ByVal PCode As String, ByVal DateTime As Date, _
                           ByVal TimeWindow As enumTimeWindow, ByVal StationList As String, _
                           ByVal PCodeList As String, ByVal DateList As String, _
                           ByVal YAxis As clsSeries.enumYAxis, ByVal YAxisIndex As clsSeries.enumYAxisIndex, _
                           ByVal AutoYAxisIndex As Boolean, _
                           Optional ByVal MoreCriteria As clsMoreCriteria = Nothing) As Boolean

        ' A Static local in an instance method keeps one value per tab across calls; it records
        ' that the empty-series case has already come up once on this tab.
        Static ActiveXMsgOnce As Boolean = False
        Dim NewSer As clsSeries = Nothing
        Try
            ' The wait cursor is cleared in the Finally block on every exit path, including the
            ' early Returns.
            Application.UseWaitCursor = True
            'Instantiate the series
            Select Case _GraphType
                Case enumGraphType.TimeSeries
                    Series.Add(New clsSeriesTimeSeries(_Zed))
                Case enumGraphType.LongProfile
                    Series.Add(New clsSeriesLongProfile(_Zed))
                Case enumGraphType.Depth
                    Series.Add(New clsSeriesDepthProfile(_Zed))
                Case enumGraphType.Width
                    Series.Add(New clsSeriesWidthProfile(_Zed))
                Case enumGraphType.Scatter
                    Series.Add(New clsSeriesScatter(_Zed))
                Case enumGraphType.Histogram
                    Series.Add(New clsSeriesHistogram(_Zed))
                Case enumGraphType.Probability
                    Series.Add(New clsSeriesProbability(_Zed))
                Case enumGraphType.FlowDuration
                    Series.Add(New clsSeriesFlowDuration(_Zed))
            End Select
            ' The series just added is the last item of Series; the styling code below reads the
            ' previous series at Count − 2.
            NewSer = Series.Item(Series.Count - 1)
            With NewSer
                .IsCalc = False
                .Table = Table
                .StationID = StationID
                .PCode = PCode
                .DateTime = DateTime
                .TimeWindow = TimeWindow
                .StationList = StationList
                .PCodeList = PCodeList
                .DateList = DateList
                .YAxis = YAxis
                .MoreCriteria = MoreCriteria
            End With

            ' Long profiles take the tab's X measure and histograms the animation's interval count
            ' before any data is read.
            Select Case _GraphType
                Case enumGraphType.LongProfile
                    DirectCast(NewSer, clsSeriesLongProfile).ProfXPlot = ActiveGraphTab.ProfileXPlot
                Case enumGraphType.Histogram
                    DirectCast(NewSer, clsSeriesHistogram).NumIntervals = ActiveGraphTab.AnimationInfo.NumIntervals
            End Select

            ' The nth time series uses the nth stored default format as long as there are that
            ' many defaults; beyond that, and for other graph types, the styling below applies.
            If (GraphType = enumGraphType.TimeSeries) And (Series.Count <= GraphOptions.DefaultSeriesFormats. _
                Count) Then
                'If this it is the next in the series of series in the IniFile, import the format defaults from IniFile.
                With DirectCast(GraphOptions.DefaultSeriesFormats.Item(Series.Count - 1), clsSeriesTimeSeries)
                    NewSer.SmoothCurve = .SmoothCurve
                    NewSer.LineColor = .LineColor
                    NewSer.LineType = .LineType
                    NewSer.LineWidth = .LineWidth
                    NewSer.SymbolType = .SymbolType
                    NewSer.SymbolSize = .SymbolSize
                    NewSer.SymbolFill = .SymbolFill
                    NewSer.SymbolBorderColor = .SymbolBorderColor
                    NewSer.SymbolFillColor = .SymbolFillColor
                End With
            Else
                'Determine the appropriate color, markers, and other settings for the default format of this series.
                If Series.Count = 1 Then
                    'The first series in the graph tab gets the defaults.
                    NewSer.LineColor = GraphOptions.DefaultSeriesColor(0)
                    NewSer.SymbolBorderColor = NewSer.LineColor
                    NewSer.SymbolFillColor = NewSer.LineColor
                    NewSer.LineWidth = 1
                    NewSer.SmoothCurve = False
                    NewSer.SymbolFill = True
                    NewSer.SymbolSize = 4
                    ' The first series uses the first default colour for line and symbols; BMD and
                    ' WRDBData tables get a line without symbols, Calibration tables a line with
                    ' circles, and other tables circles only.
                    Select Case Table.TableType
                        Case clsTable.enumTableType.BMD, clsTable.enumTableType.WRDBData
                            NewSer.SymbolType = clsSeries.enumSymbolType.None
                            NewSer.LineType = clsSeries.enumLineType.Solid
                        Case clsTable.enumTableType.Calibration
                            NewSer.SymbolType = clsSeries.enumSymbolType.Circle
                            NewSer.LineType = clsSeries.enumLineType.Solid
                        Case Else
                            NewSer.SymbolType = clsSeries.enumSymbolType.Circle
                            NewSer.LineType = clsSeries.enumLineType.None
                    End Select
                Else
                    'Force a different line color, symbol, etc. for additional series.
                    Dim i As Integer

                    'Use the default color that follows the color of the previous series,
                    'repeating the default colors when the end of the list is reached.
                    For i = 0 To GraphOptions.DefaultSeriesColor.Length - 1
                        ' Looks up the previous series' colour in the default list and takes the
                        ' next one, wrapping round: with 8 defaults and the previous at index 7,
                        ' (7 + 1) Mod 8 gives 0. If the previous colour is not in the list,
                        ' LineColor keeps the value it had when the series was created.
                        If GraphOptions.DefaultSeriesColor(i) = _
                            Series.Item(Series.Count - 2).LineColor Then
                            NewSer.LineColor = GraphOptions.DefaultSeriesColor((i + 1) Mod GraphOptions.DefaultSeriesColor.Length)
                            Exit For
                        End If
                    Next
                    NewSer.SymbolBorderColor = NewSer.LineColor
                    NewSer.SymbolFillColor = NewSer.LineColor
                    ' Width, smoothing, symbol fill and size follow the previous series, so a
                    ' change made to one series carries on to the next one added.
                    With _Series.Item(Series.Count - 2)
                        NewSer.LineWidth = .LineWidth
                        NewSer.SmoothCurve = .SmoothCurve
                        NewSer.SymbolFill = .SymbolFill
                        NewSer.SymbolSize = .SymbolSize
                        Select Case Table.TableType
                            Case clsTable.enumTableType.BMD, clsTable.enumTableType.WRDBData
                                NewSer.SymbolType = clsSeries.enumSymbolType.None
                                NewSer.LineType = clsSeries.enumLineType.Solid
                            Case clsTable.enumTableType.Calibration
                                NewSer.SymbolType = clsSeries.enumSymbolType.Circle
                                NewSer.LineType = clsSeries.enumLineType.Solid
                            Case Else
                                ' For other table types the symbol advances one step from the
                                ' previous series' symbol, modulo 10, and steps past None, so
                                ' these series show a marker and no line.
                                NewSer.SymbolType = CType((CInt(.SymbolType) + 1) Mod 10, _
                                    clsSeries.enumSymbolType)
                                If NewSer.SymbolType = clsSeries.enumSymbolType.None Then NewSer.SymbolType += 1
                                NewSer.LineType = clsSeries.enumLineType.None
                        End Select
                    End With
                End If
            End If

            ' True places the series on a Y axis that already shows its PCode, or on the next free
            ' one (see SetSeriesAxis); False keeps the index passed in.
            If AutoYAxisIndex Then
                'When true, chooses the leftmost axis that already has the same PCode.
                SetSeriesAxis(NewSer, AutoYAxisIndex)

            Else
                'When false, use whatever was passed with this method.
                NewSer.YAxisIndex = YAxisIndex
            End If

            ' Date.MinValue means no date was given, so the first available date is looked up by
            ' table type below; any other value is used as is.
            Dim tempdate As Date = DateTime

            'Determine the desired time to be default displayed for the new series. 
            If tempdate = Date.MinValue Then
                'Set time to first available for the new series

                Select Case NewSer.Table.TableType
                    ' BMD tables use their first stored time.
                    Case clsTable.enumTableType.BMD
                        tempdate = NewSer.Table.dsBMD.Time(0)
                    Case clsTable.enumTableType.WRDBData
                        ' WRDBData tables are looked up only for time series: the reader is
                        ' pointed at the station and the first record's Date_Time is taken. For
                        ' other graph types tempdate stays Date.MinValue.
                        If _GraphType = enumGraphType.TimeSeries Then
                            With NewSer.Table.dsData
                                .ActiveStationID = StationID
                                .Read()
                                tempdate = CDate(.Items("Date_Time"))
                            End With
                        End If
                    Case clsTable.enumTableType.Calibration 'Calibration
                        ' Calibration data start at the earlier of the first simulated and
                        ' first measured dates, taking item 0 of each list as its earliest. If
                        ' the simulated list is empty, the first measured date is used.
                        If NewSer.Table.Calibration.tblSimulated.GetDateList(StationID, PCode).Count > 0 Then
                            tempdate = CDate(NewSer.Table.Calibration.tblSimulated.GetDateList(StationID, PCode).Item(0))
                        End If
                        Dim MeasuredDate As Object
                        With NewSer.Table.Calibration.tblMeasured.GetDateList(StationID, PCode)
                            If .Count > 0 Then
                                MeasuredDate = CDate(.Item(0))
                                If MeasuredDate < tempdate OrElse tempdate = Date.MinValue Then
                                    tempdate = CDate(MeasuredDate)
                                End If
                            End If
                        End With
                    Case Else
                        ' Other tables are queried for their earliest Date_Time; ODBC connections
                        ' wrap MIN in TIMESTAMP, other database types use MIN alone.
                        NewSer.Table.WRDBProject.ResetPDox("")
                        Dim cmd As String
                        If NewSer.Table.WRDBProject.DB.DatabaseType = DBProviders.clsDB.enumDBType.dbSqlObdc Then
                            cmd = "TIMESTAMP(MIN(Date_Time))"
                        Else
                            cmd = "MIN(Date_Time)"
                        End If
                        ' Single quotes in the station and parameter codes are doubled so they
                        ' stay inside the SQL string literals built below.
                        Dim SafeStationID As String = Replace(StationID, "'", "''")
                        Dim SafePCode As String = Replace(PCode, "'", "''")
                        Try
                            Select Case _GraphType
                                Case enumGraphType.LongProfile
                                    ' Long profiles look only at the parameter, over all stations;
                                    ' width and depth also need LEW_Pct or Depth_M to be present.
                                    ' The three queries wrapped in TestNull fall back to a fixed
                                    ' date when no row matches, and graph types with no case here
                                    ' leave tempdate unchanged.
                                    tempdate = CDate(NewSer.Table.WRDBProject.DB.ExecuteScalar("Select {0} FROM {1} WHERE PCode='{2}'", cmd, NewSer.Table.TableName, SafePCode))
                                Case enumGraphType.Width
                                    tempdate = CDate(TestNull(NewSer.Table.WRDBProject.DB.ExecuteScalar( _
                                        "Select {0} FROM {1} WHERE Station_ID='{2}' AND PCode='{3}' AND LEW_Pct IS NOT NULL", cmd, _
                                        NewSer.Table.TableName, SafeStationID, SafePCode), "1/1/2000"))
                                Case enumGraphType.Depth
                                    tempdate = CDate(TestNull(NewSer.Table.WRDBProject.DB.ExecuteScalar( _
                                        "Select {0} FROM {1} WHERE Station_ID='{2}' AND PCode='{3}' AND Depth_M IS NOT NULL", cmd, _
                                        NewSer.Table.TableName, SafeStationID, SafePCode), "1/1/2000"))
                                Case enumGraphType.Scatter
                                    tempdate = CDate(TestNull(NewSer.Table.WRDBProject.DB.ExecuteScalar( _
                                        "Select {0} FROM {1} WHERE Station_ID='{2}' AND PCode='{3}'", cmd, _
                                        NewSer.Table.TableName, SafeStationID, SafePCode), "1/1/2000"))
                            End Select
                        Catch ex As Exception
                            ' A failed query removes the half-built series and returns False; the
                            ' Finally block still clears the wait cursor.
                            ErrorMsg("Unable to add series.", ex)
                            NewSer.RemoveZedCurve()
                            Series.Remove(NewSer)
                            Return False
                        End Try
                End Select
            End If

            'Assign all the variables to the Series object
            Select Case _GraphType
                Case enumGraphType.LongProfile
                    With DirectCast(NewSer, clsSeriesLongProfile)
                        .DateTime = tempdate
                        ' A BMD long profile whose BMDFieldNum(1) is −1 is switched to plotting by
                        ' segment number. BMD profiles draw plain lines, other tables filled
                        ' symbols without a line.
                        If (.Table.TableType = clsTable.enumTableType.BMD) AndAlso (CDbl(.Table.BMDFieldNum(1)) = -1) Then
                            .ProfXPlot = enumProfileXPlot.SegmentNum
                        End If
                        If .Table.TableType = clsTable.enumTableType.BMD Then
                            .LineType = clsSeries.enumLineType.Solid
                            .SymbolType = clsSeries.enumSymbolType.None
                            .SymbolFill = False
                        Else
                            .LineType = clsSeries.enumLineType.None
                            .SymbolFill = True
                        End If
                    End With
                Case enumGraphType.Depth
                    With DirectCast(NewSer, clsSeriesDepthProfile)
                        .DateTime = tempdate
                        ' Depth and width series take the animation's time window, not the
                        ' TimeWindow argument.
                        .TimeWindow = ActiveGraphTab.AnimationInfo.TimeWindow
                    End With
                Case enumGraphType.Width
                    With DirectCast(NewSer, clsSeriesWidthProfile)
                        .DateTime = tempdate
                        .TimeWindow = ActiveGraphTab.AnimationInfo.TimeWindow
                    End With
                Case enumGraphType.Scatter
                    With DirectCast(NewSer, clsSeriesScatter)
                        ' A scatter series starts with the same station and parameter on its X
                        ' side as on its Y side.
                        .StationIDX = StationID
                        .PCodeX = PCode
                        .PCodeListX = PCodeList
                    End With
                Case enumGraphType.FlowDuration
                    NewSer.LineType = clsSeries.enumLineType.Solid
                    NewSer.SymbolType = clsSeries.enumSymbolType.None
            End Select

            ' GetData fills the curve; a curve with no points is then either kept after the user
            ' agrees or removed below.
            NewSer.GetData()
            NewSer.GetDefaultLabel()
            Dim ProcessThis As Boolean
            If NewSer.ZedCurve.NPts = 0 Then
                ProcessThis = False
                ' The question is asked at most once per tab, never in ExpertMode, and only for
                ' long-profile, depth, width and scatter graphs. Once the flag is set, or in
                ' ExpertMode, an empty series is removed without asking.
                If Not (ActiveXMsgOnce Or ExpertMode) Then
                    Select Case _GraphType
                        Case enumGraphType.LongProfile, enumGraphType.Depth, enumGraphType.Width, _
                            enumGraphType.Scatter
                            If ExpertMode OrElse _
                                (WarningMsg("The series you just added ({0}) to this graph has no " & _
                                "data points. This may be due to the time window being set too small such " & _
                                "that (nearly) coincident observations did not occur. Do you want to add " & _
                                "the series anyway so you have the opportunity to change the time window " & _
                                "setting for the series?", NewSer.Label) = DialogResult.OK) Then
                                ProcessThis = True
                            End If
                    End Select
                    ' The flag is set after the first empty series of any graph type, even when no
                    ' question was shown.
                    ActiveXMsgOnce = True
                End If
                If Not ProcessThis Then
                    NewSer.RemoveZedCurve()
                    Series.Remove(NewSer)
                    Return False
                End If
            End If

            ' Axis visibility and titles are rebuilt so they include the new series.
            ResetYAxes()
            Return True
        Catch ex As OutOfMemoryException
            ' After running out of memory the series is removed and execution falls through to the
            ' final Return False.
            ErrorMsg("WRDB Graph has run out of memory trying to load the BMD file. You can unload all BMD files, select Options | Program Settings | Reduce memory usage by BMD files, and reload them; although performance will be reduced, you will no longer get these error messages.", ex)
            If NewSer IsNot Nothing Then
                NewSer.RemoveZedCurve()
                Series.Remove(NewSer)
            End If
        Catch ex As Exception
            ErrorMsg("Unable to add series; data file may be corrupted.", ex)
            If NewSer IsNot Nothing Then
                With NewSer
                    .RemoveZedCurve()
                    Series.Remove(NewSer)
                End With
            End If
            Return False
        Finally
            Application.UseWaitCursor = False
        End Try

        ' Reached only after the OutOfMemoryException handler.
        Return False
    End Function

    ''' <summary>Re-computes series data from the WRDB tables</summary>
    Friend Shadows Sub Refresh()
        Dim NextSeries As clsSeries
        Try
            ' Each data series reloads its data (a calculated one has no table to reload from), and
            ' the chart is rescaled and redrawn after each one rather than once at the end.
            For Each NextSeries In Series
                If Not NextSeries.IsCalc Then NextSeries.GetData()
                _Zed.AxisChange()
                _Zed.Refresh()
            Next

            ' Open statistics and table windows are refreshed so they show the reloaded data.
            If Not StatsForm Is Nothing Then StatsForm.Refresh()
            If Not TableForm Is Nothing Then TableForm.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Clones an existing graph, including its series and axis settings.</summary>
    ''' <param name="SourceGraphTab">The graph tab to be cloned</param>
    ''' <returns>The new graph tab</returns>
    Shared Function Clone(ByVal SourceGraphTab As clsGraphTab) As clsGraphTab
        ' Builds a new tab on a new control whose pane is a clone of the source pane. The
        ' constructor's Reset puts default axes back, so series are re-added first, ZoomExtents
        ' runs, and only then are the source axis settings copied, so fixed limits are not undone
        ' by auto-scaling.
        Dim NewZed As ZedGraphControl, DestGraphTab As clsGraphTab, NewAxis As Axis, SourceAxis As Axis
        Dim SeriesData As clsSeries
        Dim b As Integer, c As Integer, d As Integer
        Dim ExtraData As clsAxis.structAxisExtra

        Try
            NewZed = New ZedGraphControlMono
            NewZed.GraphPane = SourceGraphTab.Zed.GraphPane.Clone
            ' Curves are removed from the cloned pane because each series is re-added below with
            ' its own curve.
            NewZed.GraphPane.CurveList.Clear()
            Clone = New clsGraphTab(NewZed)
            DestGraphTab = Clone
            With DestGraphTab

                With .AnimationInfo
                    .DateTime = SourceGraphTab.AnimationInfo.DateTime
                    .MaxDate = SourceGraphTab.AnimationInfo.MaxDate
                    .MaxNode = SourceGraphTab.AnimationInfo.MaxNode
                    .MinDate = SourceGraphTab.AnimationInfo.MinDate
                    .NodeNum = SourceGraphTab.AnimationInfo.NodeNum
                    .Speed = SourceGraphTab.AnimationInfo.Speed
                    .TimeWindow = SourceGraphTab.AnimationInfo.TimeWindow
                    .ToolbarVisible = SourceGraphTab.AnimationInfo.ToolbarVisible
                End With

                With .GraphOptions
                    .AutoGraphTitle = SourceGraphTab.GraphOptions.AutoGraphTitle
                    .FillColor = SourceGraphTab.GraphOptions.FillColor
                    .GraphTitle = SourceGraphTab.GraphOptions.GraphTitle
                    .LegendBorder = SourceGraphTab.GraphOptions.LegendBorder
                    ._Zed.GraphPane.Legend.FontSpec = SourceGraphTab.Zed.GraphPane.Legend.FontSpec.Clone
                    .LegendPos = SourceGraphTab.GraphOptions.LegendPos
                    .LegendVisible = SourceGraphTab.GraphOptions.LegendVisible
                    .NotePosition = SourceGraphTab.GraphOptions.NotePosition
                    .NoteText = SourceGraphTab.GraphOptions.NoteText
                    .ScrollBars = SourceGraphTab.GraphOptions.ScrollBars
                    .ShowPoints = SourceGraphTab.GraphOptions.ShowPoints
                    ._Zed.GraphPane.Title.FontSpec = SourceGraphTab.Zed.GraphPane.Title.FontSpec.Clone
                    .ZoomOption = SourceGraphTab.GraphOptions.ZoomOption
                End With

                ' GraphType must be set before the series loop, because AddSeries picks the series
                ' class from it.
                .GraphType = SourceGraphTab.GraphType
                .ProfileXPlot = SourceGraphTab.ProfileXPlot

                For Each SeriesData In SourceGraphTab.Series
                    Dim Added As Boolean
                    ' Calculated series are re-added from a clone of their curve; data series are
                    ' rebuilt from their table with AutoYAxisIndex False so they keep their Y axis
                    ' index. Either way the re-added series is the last item of Series, which the
                    ' With block below restyles to match the source.
                    If SeriesData.IsCalc Then
                        Added = .AddSeries(CType(SeriesData.ZedCurve.Clone, LineItem), SeriesData.StatsText)
                    Else
                        Added = .AddSeries(SeriesData.Table, SeriesData.StationID, SeriesData.PCode, SeriesData.DateTime, _
                            SeriesData.TimeWindow, SeriesData.StationList, SeriesData.PCodeList, _
                            SeriesData.DateList, SeriesData.YAxis, SeriesData.YAxisIndex, False)
                    End If
                    ' A series that could not be added is skipped, so its styling is not applied
                    ' to the previously added series.
                    If Not Added Then Continue For
                    With .Series.Item(.Series.Count - 1)
                        .Label = SeriesData.Label
                        .LineColor = SeriesData.LineColor
                        .LineType = SeriesData.LineType
                        .LineWidth = SeriesData.LineWidth
                        .PCode = SeriesData.PCode
                        .PCodeList = SeriesData.PCodeList
                        .SmoothCurve = SeriesData.SmoothCurve
                        .StationID = SeriesData.StationID
                        .StationList = SeriesData.StationList
                        .SymbolFill = SeriesData.SymbolFill
                        .SymbolSize = SeriesData.SymbolSize
                        .SymbolType = SeriesData.SymbolType
                        .Visible = SeriesData.Visible
                    End With
                Next

                .ZoomExtents()

                For b = 1 To 2 'Clone the axis options (horizontal axes, then vertical axes)
                    For c = 1 To 2
                        ' Choose(b, 0, 4) makes d run 0 only for the horizontal pass and 0 to 4
                        ' for the vertical pass; c picks the first or second axis of each kind.
                        For d = 0 To CInt(Choose(b, 0, 4))
                            With SourceGraphTab.Zed.GraphPane
                                SourceAxis = CType(Choose(b, Choose(c, .XAxis, .X2Axis), _
                                    Choose(c, .YAxisList(d), .Y2AxisList(d))), Axis) 'Old axis
                            End With
                            With .Zed.GraphPane
                                NewAxis = CType(Choose(b, Choose(c, .XAxis, .X2Axis), _
                                    Choose(c, .YAxisList(d), .Y2AxisList(d))), Axis) 'New axis
                            End With
                            With NewAxis
                                .IsVisible = SourceAxis.IsVisible
                                .Title = SourceAxis.Title.Clone
                                .Type = SourceAxis.Type
                                With .Scale
                                    .FontSpec = SourceAxis.Scale.FontSpec.Clone
                                    .MagAuto = SourceAxis.Scale.MagAuto
                                    .MaxAuto = SourceAxis.Scale.MaxAuto
                                    ' Fixed limits are copied only where the source axis is not
                                    ' auto-scaled, so auto axes keep the range ZoomExtents
                                    ' computed.
                                    If Not .MaxAuto Then .Max = SourceAxis.Scale.Max
                                    .MinAuto = SourceAxis.Scale.MinAuto
                                    If Not .MinAuto Then .Min = SourceAxis.Scale.Min
                                    .IsReverse = SourceAxis.Scale.IsReverse
                                End With
                                .MajorGrid.IsVisible = SourceAxis.MajorGrid.IsVisible
                                .MinorGrid.IsVisible = SourceAxis.MinorGrid.IsVisible
                                ' A new Tag value is built from the source Tag's auto title, log
                                ' auto flags, limits and fonts.
                                ExtraData = New clsAxis.structAxisExtra
                                ExtraData.AutoTitle = clsAxis.AxisExtra(SourceAxis.Tag).AutoTitle
                                ExtraData.AutoMaxLog = clsAxis.AxisExtra(SourceAxis.Tag).AutoMaxLog
                                ExtraData.AutoMinLog = clsAxis.AxisExtra(SourceAxis.Tag).AutoMinLog
                                ExtraData.MinLimit = clsAxis.AxisExtra(SourceAxis.Tag).MinLimit
                                ExtraData.MaxLimit = clsAxis.AxisExtra(SourceAxis.Tag).MaxLimit
                                ExtraData.LabelFont = clsAxis.AxisExtra(SourceAxis.Tag).LabelFont
                                ExtraData.TitleFont = clsAxis.AxisExtra(SourceAxis.Tag).TitleFont
                                .Tag = ExtraData
                            End With
                        Next d
                    Next c
                Next b
                .Zed.AxisChange()
                .Zed.Refresh()
            End With
        Catch ex As Exception
            ' Clone returns Nothing if any step throws.
            ErrorMsg("", ex)
            Clone = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Binary-searches a sorted list and returns the position of value, or where it would be
    ''' inserted when absent: BinarySearch gives the bitwise complement of that position and Not
    ''' undoes it. For ["a", "c", "e"] and "d", BinarySearch returns −3 and Not gives 2. The list
    ''' must be sorted in the default comparer's order.
    ''' </summary>
    Private Function GetIndex(ByVal List As List(Of String), ByVal value As String) As Integer
        Dim result = Array.BinarySearch(List.ToArray, value)
        If result < 0 Then
            result = Not result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Empties Series and CurveList together so the two stay matched.
    ''' </summary>
    Friend Sub ClearAllSeries()
        _Series.Clear()
        _Zed.GraphPane.CurveList.Clear()
    End Sub

    ''' <summary>Resets the ZedGraph properties for this tab.</summary>
    Friend Sub Reset()
        Try
            Dim j As Integer, k As Integer
            Dim ti As clsAxis

            ' The first pass sets the primary X axis (k=1, visible) and the X2 axis (k=2, hidden)
            ' to the title, type and format of the current graph type.
            For k = 1 To 2
                'Reset Horz axes
                With CType(Choose(k, Zed.GraphPane.XAxis, Zed.GraphPane.X2Axis), Axis)
                    .IsVisible = (k = 1)

                    Select Case _GraphType
                        Case enumGraphType.TimeSeries
                            .Title.Text = "Date"
                            .Type = AxisType.Date
                            .Scale.Format = MyDateFormat()
                            .Scale.IsReverse = False
                        Case enumGraphType.LongProfile
                            ' Long-profile titles are replaced only while the axis still has
                            ' AutoTitle, so a typed title survives; the scale runs reversed when
                            ' plotting by river mile.
                            If clsAxis.AxisExtra(.Tag).AutoTitle Then .Title.Text = CStr(IIf(_ProfileXPlot = enumProfileXPlot.RiverMile, "River Mile", "Segment Number"))
                            .Type = AxisType.Linear
                            .Scale.FormatAuto = True
                            .Scale.IsReverse = (_ProfileXPlot = enumProfileXPlot.RiverMile)
                        Case enumGraphType.Depth, enumGraphType.Histogram, enumGraphType.Scatter
                            .Title.Text = "Concentration"
                            .Type = AxisType.Linear
                            .Scale.FormatAuto = True
                            .Scale.IsReverse = False
                        Case enumGraphType.Width
                            .Title.Text = "Width"
                            .Type = AxisType.Linear
                            .Scale.FormatAuto = True
                            .Scale.IsReverse = False
                        Case enumGraphType.Probability
                            .Title.Text = "Probability"
                            .Scale.Format = ""
                            .Scale.FormatAuto = True
                            .Scale.IsReverse = False
                        Case enumGraphType.FlowDuration
                            .Title.Text = "Flow Duration Interval (%)"
                            .Type = AxisType.Linear
                            .Scale.Format = ""
                            .Scale.FormatAuto = True
                            .Scale.IsReverse = False
                            ' Flow duration X axes are fixed to 0 to 100 percent.
                            .Scale.Min = 0
                            .Scale.Max = 100

                    End Select
                    ' SetProbabilityAxis receives True only for probability graphs.
                    SetProbabilityAxis(CType(Choose(k, Zed.GraphPane.XAxis, Zed.GraphPane.X2Axis), Axis), _GraphType = enumGraphType.Probability)

                    ' Each horizontal axis gets a clsAxis wrapper with Tahoma title and label
                    ' fonts and the options' font scale factor.
                    ti = New clsAxis(_Zed, CType(Choose(k, clsAxis.enumAxis.XAxis, clsAxis.enumAxis.X2Axis), _
                        clsAxis.enumAxis), 0, _GraphOptions.FontScaleFactor)
                    ti.TitleFont = New Font("Tahoma", 10, FontStyle.Bold)
                    ti.LabelFont = New Font("Tahoma", 8)

                End With
            Next k
            GraphOptions.UseFontScaleFactor = True
            ' Major grid lines start on for both X axes and off for the first Y and Y2 axes.
            CType(_Zed.GraphPane.XAxis, Axis).MajorGrid.IsVisible = True
            CType(_Zed.GraphPane.X2Axis, Axis).MajorGrid.IsVisible = True
            CType(_Zed.GraphPane.YAxis, Axis).MajorGrid.IsVisible = False
            CType(_Zed.GraphPane.Y2Axis, Axis).MajorGrid.IsVisible = False

            'Reset vertical axes
            With _Zed.GraphPane.YAxisList
                For j = 0 To 4
                    ' The vertical lists are grown to five axes each, the count that ZedAxes,
                    ' Clone, ResetProfileScales, ResetYAxes and SetSeriesAxis index into; only the
                    ' first Y axis starts visible.
                    If j > .Count - 1 Then .Add("")
                    CType(.Item(j), Axis).IsVisible = (j = 0)
                    CType(.Item(j), Axis).Type = AxisType.Linear
                    Select Case _GraphType
                        Case enumGraphType.TimeSeries, enumGraphType.LongProfile, enumGraphType.Width, _
                            enumGraphType.Scatter, enumGraphType.Probability
                            CType(.Item(j), Axis).Title.Text = "Concentration"
                        Case enumGraphType.Depth
                            CType(.Item(j), Axis).Title.Text = "Depth"
                        Case enumGraphType.Histogram
                            CType(.Item(j), Axis).Title.Text = "Probability"
                        Case enumGraphType.FlowDuration
                            CType(.Item(j), Axis).Title.Text = "Load"
                            ' Flow duration graphs plot load on a log Y scale; the other graph
                            ' types get linear Y axes.
                            CType(.Item(j), Axis).Type = AxisType.Log
                    End Select
                Next
            End With

            'Reset second vertical axes (not visible at first)
            With _Zed.GraphPane.Y2AxisList
                For j = 0 To 4
                    ' All Y2 axes start hidden; ResetYAxes and SetSeriesAxis show the ones series
                    ' use.
                    If j > .Count - 1 Then .Add("")
                    CType(.Item(j), Axis).IsVisible = False
                Next
            End With

            'Create axis settings for all axes (these are used to set properties)
            For k = 1 To 2 'Add Y axis settings
                ' Fonts are set for all ten vertical axes, five on each side.
                For j = 0 To 4
                    ti = New clsAxis(_Zed, CType(Choose(k, clsAxis.enumAxis.YAxis, clsAxis.enumAxis.Y2Axis), _
                        clsAxis.enumAxis), j, _GraphOptions.FontScaleFactor)
                    ti.TitleFont = New Font("Tahoma", 10, FontStyle.Bold)
                    ti.LabelFont = New Font("Tahoma", 8)
                Next
            Next

            ' Options are reset after the axes exist, then grid lines are turned on again for the
            ' primary X and Y axes through clsAxis.
            _GraphOptions.Reset()

            ti = New clsAxis(_Zed, clsAxis.enumAxis.XAxis, 0, _GraphOptions.FontScaleFactor)
            ti.GridLines = True
            ti = New clsAxis(_Zed, clsAxis.enumAxis.YAxis, 0, _GraphOptions.FontScaleFactor)
            ti.GridLines = True

            _Zed.GraphPane.IsAlignGrids = True

            ' Axes are rebuilt from the series only when there are series; on an empty tab the
            ' defaults above stand.
            If _Series.Count > 0 Then
                ResetYAxes()
            End If
            ' Ranges are recomputed before ZoomExtents switches on auto-scaling and sets the
            ' scroll limits.
            Zed.GraphPane.AxisChange()
            ZoomExtents()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts an invisible two-point curve named HIDDEN on each Y axis used by BMD series, spanning
    ''' the overall minimum and maximum of those series' parameters, so auto-scaling covers that
    ''' whole range.
    ''' </summary>
    Friend Sub ResetProfileScales()
        Try
            'Ensure that the scale min and max are set (based on Zed curve) for BMD files for profile charts.
            'This is neccessary since the maximum is not retained for some BMD files (profile charts) even though
            'the range control in the Animation toolbar is at its max.
            Dim ScaleRange(,,) As Double
            Dim DateX As Double = 0
            Dim x As Integer, y As Integer
            Dim objSeries As clsSeries
            Dim lix As LineItem, lixHidden As LineItem
            Dim at As Axis
            ' Works on ActiveGraphTab rather than on Me.
            With ActiveGraphTab

                ' ScaleRange(side, index, 0 or 1) holds min and max per axis, side 0 for Y and 1
                ' for Y2, index 0 to 4; the MaxValue and MinValue starting values mark axes that
                ' no BMD series uses.
                ReDim ScaleRange(1, 4, 1)
                For x = 0 To 1
                    For y = 0 To 4
                        ScaleRange(x, y, 0) = Double.MaxValue 'Min
                        ScaleRange(x, y, 1) = Double.MinValue 'Max
                    Next
                Next

                For Each objSeries In .Series
                    With objSeries
                        ' Calculated series and non-BMD tables are skipped. Example: two BMD
                        ' series on left axis 0 with ranges 2 to 9 and 1 to 5 leave ScaleRange(0,
                        ' 0, 0) at 1 and ScaleRange(0, 0, 1) at 9.
                        If (Not .IsCalc) AndAlso (.Table.TableType = clsTable.enumTableType.BMD) Then
                            'Calculate day of maximums for BMD data files
                            ScaleRange(CInt(.YAxis), CInt(.YAxisIndex), 0) = Math.Min(ScaleRange(CInt(.YAxis), _
                                CInt(.YAxisIndex), 0), CSng(objSeries.Table.dsBMD.VarMin(objSeries.PCode)))
                            ScaleRange(CInt(.YAxis), CInt(.YAxisIndex), 1) = Math.Max(ScaleRange(CInt(.YAxis), _
                                CInt(.YAxisIndex), 1), CSng(objSeries.Table.dsBMD.VarMax(objSeries.PCode)))
                            ' The hidden points use the X of the first point of the last BMD
                            ' series processed.
                            DateX = CType(objSeries.ZedCurve.Points.Item(0), PointPairBase).X
                        End If

                    End With
                Next objSeries

                For x = 0 To 1
                    For y = 0 To 4
                        ' x+1 selects YAxisList or Y2AxisList; Choose evaluates both, so both
                        ' lists must have an entry at y.
                        at = CType(Choose(x + 1, .Zed.GraphPane.YAxisList(y), .Zed.GraphPane.Y2AxisList(y)), Axis)
                        If ScaleRange(x, y, 0) <> Double.MaxValue Then
                            'Delete any "HIDDEN" series
                            For Each lixHidden In .Zed.GraphPane.CurveList
                                ' An earlier HIDDEN curve on the same side and index is removed
                                ' before the new one is added, keeping one per axis across calls.
                                ' Exit For must follow Remove, since changing CurveList while For
                                ' Each is enumerating it makes the enumeration throw.
                                If (lixHidden.Label.Text = "HIDDEN") AndAlso _
                                    CBool(Choose(x + 1, Not lixHidden.IsY2Axis, lixHidden.IsY2Axis)) AndAlso _
                                    (lixHidden.YAxisIndex = y) Then
                                    .Zed.GraphPane.CurveList.Remove(lixHidden)
                                    Exit For
                                End If
                            Next
                            'Add a hidden series to enforce the scale range
                            lix = New LineItem("HIDDEN")
                            ' The curve itself is marked visible but draws no line, symbols or
                            ' legend label.
                            With lix
                                .IsY2Axis = (x = 1)
                                .YAxisIndex = y
                                .IsVisible = True
                                .Line.IsVisible = False
                                .Symbol.IsVisible = False
                                .Label.IsVisible = False
                                .AddPoint(DateX, ScaleRange(x, y, 0))
                                .AddPoint(DateX, ScaleRange(x, y, 1))
                            End With
                            .Zed.GraphPane.CurveList.Add(lix)


                        End If
                    Next
                Next
                .Zed.AxisChange()
                .Zed.Refresh()
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides all axes first, then lets each series turn on its X and Y axis and append its label to
    ''' the title, and finally gives AutoTitle back to axes left hidden.
    ''' </summary>
    Friend Sub ResetYAxes()
        'Resets the visibility and titles of the axes according to the series in the graph
        Try
            With _Zed.GraphPane
                Dim AxisIndex As Integer, k As Integer
                Dim AS2 As String
                Dim AS1 As String
                For AxisIndex = 1 To 2
                    'Reset visibility of all axes & remove existing titles
                    With Choose(AxisIndex, .XAxis, .X2Axis)
                        ' X axis titles are cleared unconditionally, while Y titles are cleared
                        ' only where AutoTitle is set, so a typed Y title is kept.
                        .IsVisible = False
                        .Title.Text = ""
                    End With

                    'Hide the vertical axes & reset axis titles except for "Auto" ones
                    For k = 0 To 4
                        With CType(Choose(AxisIndex, .YAxisList(k), .Y2AxisList(k)), Axis)
                            .IsVisible = False
                            If clsAxis.AxisExtra(.Tag).AutoTitle Then CType(.Title, AxisLabel).Text = ""
                        End With
                    Next
                Next


                Dim Ser As clsSeries
                Dim PC As clsTable.structPCodeSupport, PCN As String, XName As String
                For Each Ser In _Series
                    AS1 = ""
                    AS2 = ""
                    PCN = ""
                    XName = ""
                    ' PCN becomes the Y-axis label and XName the X-axis label: most types label Y
                    ' with the parameter code, depth and histogram graphs label X with it, and
                    ' scatter graphs use the Y and X parameters.
                    Select Case _GraphType
                        Case enumGraphType.TimeSeries, enumGraphType.LongProfile, enumGraphType.Width, _
                             enumGraphType.Probability, enumGraphType.FlowDuration
                            PCN = Ser.PCode
                        Case enumGraphType.Depth, enumGraphType.Histogram
                            XName = Ser.PCode
                        Case enumGraphType.Scatter
                            With DirectCast(Ser, clsSeriesScatter)
                                PCN = .PCodeY
                                XName = .PCodeX
                                ' When the scatter axes come from different stations, each label
                                ' names its station.
                                If .StationIDX <> .StationIDY Then
                                    XName += " at " & .StationIDX
                                    PCN += " at " & .StationIDY
                                End If
                                ' Calibration scatter labels get the measured suffix on Y and the
                                ' simulated suffix on X.
                                If Not Ser.IsCalc AndAlso (Ser.Table.TableType = clsTable.enumTableType.Calibration) Then
                                    'Add text to axis description that identifies Measured vs. Simulated.
                                    PCN = Ser.Table.Calibration.LegendSuffixMeasured & " " & PCN
                                    XName = Ser.Table.Calibration.LegendSuffixSimulated & " " & XName
                                End If
                            End With
                    End Select

                    Select Case _GraphType
                        Case enumGraphType.TimeSeries, enumGraphType.LongProfile, enumGraphType.Width, _
                            enumGraphType.Scatter, enumGraphType.Probability, _
                            enumGraphType.FlowDuration
                            ' With a PCodeSupport entry the label is code, name and units: code
                            ' P1, name Flow and units u give "P1 : Flow (u)", and a blank name or
                            ' unit drops its part. Otherwise the bare code is used.
                            If (Not Ser.IsCalc) AndAlso (Ser.Table IsNot Nothing) AndAlso (PCN IsNot Nothing) AndAlso _
                                (Ser.Table.PCodeSupport IsNot Nothing) AndAlso _
                                (Ser.Table.PCodeSupport.ContainsKey(PCN)) Then
                                PC = Ser.Table.PCodeSupport.Item(PCN)
                                AS2 = String.Format("{0} {1} {2}", PCN, IIf(PC.Name.Trim = "", "", _
                                    ": " & PC.Name.Trim), IIf(PC.Units.Trim = "", "", _
                                    "(" & PC.Units.Trim & ")"))
                            Else
                                AS2 = PCN
                            End If
                        Case enumGraphType.Depth
                            AS2 = "Depth"
                        Case enumGraphType.Histogram
                            AS2 = "Probability"
                    End Select

                    Select Case _GraphType
                        Case enumGraphType.TimeSeries
                            AS1 = "Date"
                        Case enumGraphType.LongProfile
                            AS1 = CStr(IIf(_ProfileXPlot = enumProfileXPlot.RiverMile, "River Mile", "Segment Number"))
                        Case enumGraphType.Depth, enumGraphType.Scatter, enumGraphType.Histogram
                            'Update x axis title
                            If (Not Ser.IsCalc) AndAlso Ser.Table.PCodeSupport.ContainsKey(XName) Then
                                ' X labels read "code: name (units)"; calculated series, which
                                ' have no table, use the bare XName.
                                PC = Ser.Table.PCodeSupport.Item(XName)
                                AS1 = String.Format("{0}: {1} {2}", XName, PC.Name.Trim, IIf(PC.Units.Trim = "", _
                                    "", "(" & PC.Units.Trim & ")"))
                            Else
                                AS1 = XName
                            End If
                        Case enumGraphType.Width
                            AS1 = "Width"
                        Case enumGraphType.Probability
                            AS1 = "Probability"
                        Case enumGraphType.FlowDuration
                            AS1 = "Flow Duration Interval (%)"
                        Case Else
                            AS1 = ""
                    End Select


                    'Update the Associated X Axis
                    With CType(Choose(Ser.XAxis + 1, .XAxis, .X2Axis), Axis)
                        .IsVisible = True
                        ' A label is appended after "; " unless the title already contains it as a
                        ' substring, so series with codes A and B on one axis give "A; B", and
                        ' another series with code A adds nothing.
                        If Not String.IsNullOrEmpty(AS1) AndAlso Not CType(.Title, AxisLabel).Text.Contains(AS1) Then
                            CType(.Title, AxisLabel).Text &= IIf(CType(.Title, AxisLabel).Text = "", "", "; ") & AS1
                        End If
                    End With

                    'Update the Y axis
                    With CType(Choose(Ser.YAxis + 1, .YAxisList(Ser.YAxisIndex), .Y2AxisList(Ser.YAxisIndex)), Axis)
                        ' Y titles are extended only while the axis has AutoTitle, so typed titles
                        ' are left alone.
                        If clsAxis.AxisExtra(.Tag).AutoTitle Then
                            If Not String.IsNullOrEmpty(AS2) AndAlso (Not CType(.Title, AxisLabel).Text.Contains(AS2)) Then
                                CType(.Title, AxisLabel).Text &= IIf(CType(.Title, AxisLabel).Text = "", "", "; ") & AS2
                            End If
                        End If
                    End With

                    ' The series' Y axis is made visible; grid lines stay only on the first left
                    ' axis, Depth graphs reverse the scale, and MinorTic.IsAllTics is on for left
                    ' axes and off for right ones.
                    With New clsAxis(_Zed, CType(Choose(Ser.YAxis + 1, clsAxis.enumAxis.YAxis, clsAxis.enumAxis.Y2Axis), _
                        clsAxis.enumAxis), Ser.YAxisIndex, GraphOptions.FontScaleFactor)
                        .Visible = True
                        If Not (Ser.YAxis = clsSeries.enumYAxis.Left And Ser.YAxisIndex = clsSeries.enumYAxisIndex.Axis_1) Then .GridLines = False
                        .Reverse = (_GraphType = enumGraphType.Depth)
                        .ZedAxis.MinorTic.IsAllTics = (Ser.YAxis = clsSeries.enumYAxis.Left)
                    End With
                Next

                'Restore automatic titles for the axes that are not visible.
                For i As Integer = 1 To 2
                    ' Axes that no series made visible get AutoTitle back, so a title typed for an
                    ' axis that is no longer used is rebuilt the next time the axis is shown.
                    With New clsAxis(Zed, CType(Choose(i, clsAxis.enumAxis.XAxis, clsAxis.enumAxis.X2Axis), _
                        clsAxis.enumAxis), 0, GraphOptions.FontScaleFactor)

                        If Not .Visible Then .AutoTitle = True
                    End With
                    For j As Integer = 0 To 4
                        With New clsAxis(Zed, CType(Choose(i, clsAxis.enumAxis.YAxis, clsAxis.enumAxis.Y2Axis), _
                            clsAxis.enumAxis), j, GraphOptions.FontScaleFactor)
                            If Not .Visible Then .AutoTitle = True
                        End With
                    Next
                Next

            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the chart through MSExcel.clsExcel; DoEvents lets the wait cursor appear before the
    ''' export starts, and any failure is reported as Excel being unavailable.
    ''' </summary>
    Friend Sub SendToExcel()
        Try
            Dim xl As New MSExcel.clsExcel
            Application.UseWaitCursor = True
            Application.DoEvents()
            xl.ExportZedChart(_Zed, "")
            Application.UseWaitCursor = False
        Catch ex As Exception
            ErrorMsg("Unable to connect to Excel libraries on your computer; this feature will only work if you have a compatible version of Excel already installed on your computer.", ex)
        End Try
    End Sub

    ''' <summary>Sets the title of the graph</summary>
    ''' <remarks>Only changes the title when _GraphOptions.AutoGraphTitle is set</remarks>
    Friend Sub SetGraphTitle()
        Try
            With Me
                ' A title is set only with AutoGraphTitle on and comes from the first visible
                ' series: its station for time series, histogram, probability and flow duration
                ' graphs, one or two stations for scatter graphs, its DateTime for the rest. With
                ' no visible series the old title text stays but is still made visible.
                If .Zed.GraphPane Is Nothing Then Exit Sub

                If .GraphOptions.AutoGraphTitle Then
                    Select Case .GraphType
                        Case enumGraphType.TimeSeries, enumGraphType.Histogram, enumGraphType.Probability, enumGraphType.FlowDuration
                            For Each ser As clsSeries In .Series
                                If ser.Visible Then
                                    .Zed.GraphPane.Title.Text = String.Format("Station ID: {0}", ser.StationID)
                                    Exit For
                                End If
                            Next
                        Case enumGraphType.Scatter
                            ' For Each casts each series to clsSeriesScatter, the class AddSeries
                            ' creates for scatter graphs.
                            For Each ser As clsSeriesScatter In .Series
                                If ser.Visible Then
                                    If ser.StationIDX = ser.StationIDY Then
                                        .Zed.GraphPane.Title.Text = String.Format("Station ID: {0}", ser.StationIDX)
                                    Else
                                        .Zed.GraphPane.Title.Text = String.Format("Station IDs: {0} and {1}", ser.StationIDX, ser.StationIDY)
                                    End If
                                    Exit For
                                End If
                            Next
                        Case Else
                            For Each ser As clsSeries In .Series
                                If ser.Visible Then
                                    .Zed.GraphPane.Title.Text = String.Format("Date-Time: {0}", ser.DateTime)
                                    Exit For
                                End If
                            Next
                    End Select

                    .Zed.GraphPane.Title.IsVisible = True
                End If
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Moves a series to a new order within the WRDB Graph series list (not necessarily in the ZedGraph collection)</summary>
    ''' <param name="ser">The series to move</param>
    ''' <param name="Index">The index of the series (0 is first)</param>
    Friend Sub SetSeriesOrder(ByVal ser As clsSeries, ByVal Index As Integer)
        Try
            ' Reorders ActiveGraphTab rather than Me. The index is clamped after removal: with
            ' three series, Index 5 becomes 2 (the end) and −1 becomes 0.
            Dim CurrentTab As clsGraphTab = ActiveGraphTab()
            With CurrentTab
                .Series.Remove(ser)
                Index = Math.Max(Math.Min(Index, .Series.Count), 0)
                .Series.Insert(Index, ser)

                ' CurveList is emptied and rebuilt from Series walked from last to first, so the
                ' ZedGraph order follows the new Series order.
                .Zed.GraphPane.CurveList.Clear()

                'Insert the ZedGraph curves.
                For X As Integer = .Series.Count - 1 To 0 Step -1
                    .Series.Item(X).AddZedCurve()
                Next
                GraphForm._IsModified = True
            End With
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks a Y axis index on the series' side. With CreateAxis it reuses a visible axis whose
    ''' title shows the series' PCode, or else takes the next index after the highest one other
    ''' series use on that side, capped at 4; without it the highest visible axis is used, or axis 0
    ''' is shown.
    ''' </summary>
    Friend Sub SetSeriesAxis(ByVal ser As clsSeries, ByVal CreateAxis As Boolean)
        Try
            Dim Exists As Boolean = False

            If CreateAxis Then
                Dim X, i, k As Integer
                Dim Temp As Axis
                For X = 0 To 4
                    Temp = CType(Choose(CInt(ser.YAxis) + 1, _Zed.GraphPane.YAxisList.Item(X), _
                    _Zed.GraphPane.Y2AxisList.Item(X)), Axis)
                    ' A title matches when it contains the code followed by ":" or a space, or
                    ' equals it, e.g. "P1 : Flow (u)" for PCode P1. There is no Exit For, so when
                    ' several visible axes match, the last one wins.
                    If ((CType(Temp.Title, AxisLabel).Text.Contains(ser.PCode & ":")) Or _
                    (CType(Temp.Title, AxisLabel).Text.Contains(ser.PCode & " ")) Or _
                    (CType(Temp.Title, AxisLabel).Text = ser.PCode)) And _
                    (Temp.IsVisible) Then
                        Exists = True
                        ser.YAxis = ser.YAxis 'Reset 'YAxis' to force a redraw of the graph if it's already at that axis
                        ser.YAxisIndex = CType(X, clsSeries.enumYAxisIndex)
                    End If
                Next
                If Not Exists Then
                    ' The loop stops at Count − 2 to skip the last item of Series, where AddSeries
                    ' has just put this series. Example: others on left axes 0 and 2 give i = 2
                    ' and index 3; with none, i stays −1 and the index is 0; once index 4 is used,
                    ' later series also get 4.
                    i = -1
                    For k = 0 To Series.Count - 2
                        If Series.Item(k).YAxis = ser.YAxis Then i = Math.Max(i, CInt(Series.Item(k).YAxisIndex))
                    Next
                    ser.YAxisIndex = CType(Math.Min(4, i + 1), clsSeries.enumYAxisIndex)
                End If
            Else
                ' Searches from index 4 down for the highest visible axis on the series' side.
                For X As Integer = 4 To 0 Step -1
                    Dim Temp = CType(Choose(CInt(ser.YAxis) + 1, _Zed.GraphPane.YAxisList.Item(X), _
                        _Zed.GraphPane.Y2AxisList.Item(X)), Axis)
                    If Temp.IsVisible Then
                        ser.YAxisIndex = CType(X, clsSeries.enumYAxisIndex)
                        Exists = True
                        Exit For
                    End If
                Next
                If Not Exists Then
                    'Force the first axis to be displayed
                    With CType(Choose(CInt(ser.YAxis) + 1, _Zed.GraphPane.YAxisList.Item(0), _
                        _Zed.GraphPane.Y2AxisList.Item(0)), Axis)
                        .IsVisible = True
                        ser.YAxisIndex = clsSeries.enumYAxisIndex.Axis_1
                    End With
                End If
            End If
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Sets the Datetime of all the series in this graph</summary>
    ''' <param name="DateTime"></param>
    ''' <param name="TimeWindow"></param>
    Friend Sub SetSeriesDateTime(ByVal DateTime As Date, Optional ByVal TimeWindow As enumTimeWindow = enumTimeWindow._NotSet)
        Try
            Dim NextSeries As clsSeries
            ' Each series gets the new date and, when given, time window; only data series reload,
            ' and the graph title then follows the new date.
            For Each NextSeries In _Series
                NextSeries.DateTime = DateTime
                If (TimeWindow <> enumTimeWindow._NotSet) Then NextSeries.TimeWindow = TimeWindow
                If Not NextSeries.IsCalc Then
                    NextSeries.GetData()
                    NextSeries.GetDefaultLabel()
                End If
            Next

            SetGraphTitle()
            _Zed.AxisChange()
            _Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Sets the Node Number of all the series in this graph</summary>
    ''' <param name="NodeNum"></param>
    ''' <remarks>NodeNum is 0-based (0 is the 1st value)</remarks>
    Friend Sub SetSeriesNode(ByVal NodeNum As Integer)
        Try
            Dim tempstr() As String
            For Each NextSeries As clsSeries In _Series
                ' Node changes apply only to BMD data series; calculated and other series are
                ' hidden, and BMD series are treated as time series here.
                If NextSeries.IsCalc OrElse (NextSeries.Table.TableType <> clsTable.enumTableType.BMD) Then
                    NextSeries.Visible = False
                Else
                    With DirectCast(NextSeries, clsSeriesTimeSeries)
                        ' StationList holds the nodes separated by semicolons and NodeNum picks
                        ' one, e.g. "S1;S2;S3" with NodeNum 1 gives S2; an out-of-range NodeNum
                        ' leaves the series unchanged.
                        tempstr = CType(.StationList.Split(CChar(";")), String())
                        If NodeNum < tempstr.Length Then
                            .StationID = tempstr(NodeNum)
                            .GetData()
                            .Label = String.Format("{0} at {1}", .PCode, .StationID)
                        End If
                    End With

                End If
            Next

            ' Only redraws; axis ranges are not recomputed here.
            _Zed.Refresh()

        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Sets the Time Window of all the series in this graph</summary>
    ''' <param name="TimeWindow"></param>
    ''' <remarks>Used to set the animation value.  Does not change the StationList, PCodeList, etc...that's up to the series.</remarks>
    Friend Sub SetSeriesTimeWindow(ByVal TimeWindow As enumTimeWindow)
        Try
            For Each NextSeries As clsSeries In _Series

                If Not NextSeries.IsCalc Then
                    ' The graph type is the same for every series, so for time series and types
                    ' without a case the method leaves at the first data series, before any
                    ' redraw; for the four listed types each data series gets the window and
                    ' reloads.
                    Select Case _GraphType
                        Case enumGraphType.TimeSeries
                            Exit Sub
                        Case enumGraphType.LongProfile
                            DirectCast(NextSeries, clsSeriesLongProfile).TimeWindow = TimeWindow
                        Case enumGraphType.Depth
                            DirectCast(NextSeries, clsSeriesDepthProfile).TimeWindow = TimeWindow
                        Case enumGraphType.Width
                            DirectCast(NextSeries, clsSeriesWidthProfile).TimeWindow = TimeWindow
                        Case enumGraphType.Scatter
                            DirectCast(NextSeries, clsSeriesScatter).TimeWindow = TimeWindow
                        Case Else
                            Exit Sub
                    End Select
                    NextSeries.GetData()
                End If
            Next

            _Zed.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Sets all axes to auto-scale and shows the full extent of the data</summary>
    Friend Sub ZoomExtents(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
        Dim AxisNum As clsAxis.enumAxis
        Dim AxisSettings As clsAxis
        Dim i As Integer
        Try
            With Zed
                ' Exits when no graph tab is active; the font scale factor is read from
                ' ActiveGraphTab.
                If ActiveGraphTab() Is Nothing Then Exit Sub
                With .GraphPane
                    ' Each enumAxis value from XAxis through Y2Axis is visited with indices 0 to
                    ' 4; each axis is set to automatic min and max and then FixLogScale is run on
                    ' it.
                    For AxisNum = clsAxis.enumAxis.XAxis To clsAxis.enumAxis.Y2Axis
                        For i = 0 To 4
                            AxisSettings = New clsAxis(Zed, AxisNum, i, ActiveGraphTab().GraphOptions.FontScaleFactor)
                            With AxisSettings
                                .AutoScaleMin = True
                                .AutoScaleMax = True
                                .FixLogScale()
                                ' Flow duration X axes are pinned to 0 to 100 after auto-scaling
                                ' is switched on.
                                If GraphType = enumGraphType.FlowDuration And AxisNum = clsAxis.enumAxis.XAxis Then
                                    .Min = CStr(0)
                                    .Max = CStr(100)
                                End If
                            End With
                        Next
                    Next
                    ' IsBoundedRanges False makes the Y ranges cover all data rather than only the
                    ' points inside the visible X range.
                    .IsBoundedRanges = False
                End With
                .AxisChange()
                ' Scroll limits are fixed to the new extents of the primary X and Y axes, read
                ' after AxisChange has computed them.
                .IsAutoScrollRange = False
                .ScrollMinX = .GraphPane.XAxis.Scale.Min
                .ScrollMaxX = .GraphPane.XAxis.Scale.Max
                .ScrollMinY = .GraphPane.YAxis.Scale.Min
                .ScrollMaxY = .GraphPane.YAxis.Scale.Max
                .Refresh()
            End With
            GraphForm.pgAxes.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Applies the minimum and maximum limits set for each axis</summary>
    Friend Sub ZoomLimits(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
        Dim i As Integer, j As Integer
        Try
            With Zed
                With .GraphPane
                    For i = 1 To 2
                        With CType(Choose(i, .XAxis, .X2Axis), Axis)
                            ' SetAxisLimit receives each stored limit string with the axis type,
                            ' the auto flag and the scale value, for both X axes and all ten Y
                            ' axes.
                            SetAxisLimit(clsAxis.AxisExtra(.Tag).MinLimit, .Type, .Scale.MinAuto, .Scale.Min)
                            SetAxisLimit(clsAxis.AxisExtra(.Tag).MaxLimit, .Type, .Scale.MaxAuto, .Scale.Max)
                        End With
                        For j = 0 To 4
                            With CType(Choose(i, .YAxisList(j), .Y2AxisList(j)), Axis)
                                SetAxisLimit(clsAxis.AxisExtra(.Tag).MinLimit, .Type, .Scale.MinAuto, .Scale.Min)
                                SetAxisLimit(clsAxis.AxisExtra(.Tag).MaxLimit, .Type, .Scale.MaxAuto, .Scale.Max)
                            End With
                        Next
                    Next
                    ' The range and scroll setup that follows matches ZoomExtents.
                    .IsBoundedRanges = False
                End With
                .AxisChange()
                .IsAutoScrollRange = False
                .ScrollMinX = .GraphPane.XAxis.Scale.Min
                .ScrollMaxX = .GraphPane.XAxis.Scale.Max
                .ScrollMinY = .GraphPane.YAxis.Scale.Min
                .ScrollMaxY = .GraphPane.YAxis.Scale.Max
                .Refresh()
            End With
            GraphForm.pgAxes.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    ''' <summary>Returns to the previous zoom state</summary>
    Friend Sub ZoomPrevious(Optional ByVal sender As Object = Nothing, Optional ByVal e As EventArgs = Nothing)
        With Zed
            ' ZoomOut returns the pane to the previous saved zoom state.
            .ZoomOut(.GraphPane)
        End With
        GraphForm.pgAxes.Refresh()
    End Sub

    Private Sub _Zed_ZoomEvent(ByVal sender As ZedGraphControl, ByVal oldState As ZedGraph.ZoomState, ByVal newState As ZedGraph.ZoomState) Handles _Zed.ZoomEvent
        ' Keeps the axis property grid in step with the scale after a mouse zoom or pan.
        GraphForm.pgAxes.Refresh()
    End Sub

    ''' <summary>
    ''' Handler for the pane's AxisChangeEvent, attached in the constructor.
    ''' </summary>
    Private Sub _Zed_AxisChange(ByVal pane As ZedGraph.GraphPane)
        'Keeps the date format of the horizontal axis in line with the current scale of a time series graph.
        If GraphType = enumGraphType.TimeSeries Then
            With pane.XAxis.Scale

                Dim axe As clsAxis.structAxisExtra = clsAxis.AxisExtra(pane.XAxis.Tag)
                If axe.ScaleType = clsAxis.enumScaleType.Date_Julian Then
                    .Format = MyMonthDayFormat()
                Else
                    .Format = MyDateFormat()
                    ' In ZedGraph's DateUnit the members after Day are the sub-day units, so a
                    ' major step of hours or finer switches to the date-time format; Julian-date
                    ' axes use the month-day format.
                    If .MajorUnit > DateUnit.Day Then .Format = MyDateTimeFormat()
                End If
            End With
        End If
    End Sub

    ''' <summary>Provides keyboard navigation between the graph tabs</summary>
    ''' <param name="sender" ></param>
    ''' <param name="e">keyboard event keys pressed</param>
    Private Sub _Zed_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _Zed.KeyUp
        'Switch tabs with Ctrl-Left/Ctrl-Right or Ctrl-PgUp/Ctrl-PgDn
        With GraphForm.TabGraph
            ' Moving left stops at the first tab. Moving right needs SelectedIndex below TabCount
            ' − 2, so with four tabs it steps 0 to 1 to 2 and goes no further.
            If ((e.KeyCode = Keys.Left) Or (e.KeyCode = Keys.PageUp)) And e.Control And (.SelectedIndex > 0) Then
                .SelectedIndex -= 1
            ElseIf ((e.KeyCode = Keys.Right) Or (e.KeyCode = Keys.PageDown)) And e.Control And _
                (.SelectedIndex < (.TabCount - 2)) Then
                .SelectedIndex += 1
            End If

        End With
    End Sub

    ''' <summary>Opens a WDM file in the default windows shell.</summary>
    <DebuggerStepThrough()> _
    Private Sub InitializeWDM(ByVal tbl As clsTable)
        ' Acts only on WRDBData tables whose data source is a WDM file, starting it with the
        ' program the shell associates with the file; a failure to start is ignored.
        If (tbl.TableType = clsTable.enumTableType.WRDBData) AndAlso _
            (tbl.dsData.DataType = DataSource.clsData.enumDataType.WDM) Then
            Try
                System.Diagnostics.Process.Start(tbl.dsData.FileName)
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

End Class
