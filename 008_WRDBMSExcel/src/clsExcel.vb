Imports System.Data
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Windows.Forms

Imports WRDB
Imports Microsoft.Office.Interop.Excel

Imports ZedGraph
Imports System.Runtime.InteropServices


''' <summary>
''' A top-level class to automate Excel spreadsheets
''' </summary>
''' <remarks></remarks>
Public Class clsExcel
  Private Const TempCaption As String = "WRDB EXCEL"
  Public Event ProgressChanged(ByVal sender As Object, ByVal Percent As Integer)       '...used to track IMPORT/EXPORT data progress
  Public Cancel As Boolean                                         '...if TRUE, then cancel IMPORT/EXPORT data

  Friend Const InvalidExcelChars As String = ":\/?[]"
  ' Stock ZedGraph 5.2.1 has no AxisType.Probability; 004's clsAxis stores its enumScaleType.Probability (8) in Axis.Type.
  Friend Const AxisTypeProbability As ZedGraph.AxisType = CType(8, ZedGraph.AxisType)

  Private App As Microsoft.Office.Interop.Excel.Application
  Private Book As Workbook
  Private Sheet As Worksheet
  Private Chart As Microsoft.Office.Interop.Excel.Chart
  Private mFileName As String
  Private mAttached As Boolean                                    '...TRUE when App is the user's running Excel...
  Private mOpened As Boolean                                      '...TRUE when Book is an existing file that was opened...

  ''' <summary>
  ''' Create a default object with no filename attached.
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New()
    Try
      '...try to create the Excel application...
      Try
        ' Attaches to a running Excel if there is one, or else starts a new one. Close quits only an
        ' instance started here.
        App = CType(GetObject(, "Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        mAttached = True
      Catch ExError As Exception
        Try
          App = CType(CreateObject("Excel.Application"), Microsoft.Office.Interop.Excel.Application)
        Catch ExError2 As Exception
          ' App stays Nothing here, so the next statement throws into the outer Catch and no
          ' workbook is created.
          ErrorMsg("Unable to connect to Microsoft Excel application. Please check to make sure it is installed on your computer.", Nothing)
        End Try
      End Try

      '...next build a blank workbook...
      App.Visible = False                                           '...while building don't display stuff
      App.WindowState = XlWindowState.xlMinimized
      ' With this setting, every Workbooks.Add on this instance creates a single sheet.
      App.SheetsInNewWorkbook = 1
      ' Close looks up this caption with FindWindow to end the Excel process.
      App.Caption = TempCaption                                     '...can't delete NEW sheets, but we can hide them...
      Book = App.Workbooks.Add

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  ''' <summary>
  ''' Create a new Excel object and connect it to an open (or new) Workbook
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal FileName As String)
    ' The workbook added by Me.New is replaced in Book below, but it stays open in App.
    Me.New()                                '...do all of the initializations here...

    Try
      '...connect to the Excel spreadsheet...
      mFileName = FileName
      If My.Computer.FileSystem.FileExists(mFileName) Then
        Book = App.Workbooks.Open(mFileName)                        '...open this one...
        mOpened = True
      Else
        Book = App.Workbooks.Add                                    '...add a new book...
        App.SheetsInNewWorkbook = 1
        ' Alerts are off only for the SaveAs, so Excel does not stop on a prompt.
        App.DisplayAlerts = False
        Book.SaveAs(mFileName, 39, , , , , XlSaveAsAccessMode.xlNoChange)  '...save it with the correct file name...
        App.DisplayAlerts = True
      End If

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  ''' <summary>
  ''' Create a fresh Excel object and add an initial worksheet called <paramref name="NewSheetName"/>
  ''' </summary>
  ''' <param name="NewSheetName"></param>
  ''' <remarks></remarks>
  Public Sub New(ByVal NewFileName As String, ByVal NewSheetName As String)
    Me.New()                                '...do all of the initializations here...

    Try
      '...build the file...
      App.Visible = False
      mFileName = NewFileName
      ' Any existing file at this path is deleted now, and the workbook is saved under its name.
      If My.Computer.FileSystem.FileExists(mFileName) Then My.Computer.FileSystem.DeleteFile(mFileName)
      Book = App.Workbooks.Add

      '...create a worksheet with this name...
      AddSheet(NewSheetName)
      Book.SaveAs(mFileName, 39, , , , , XlSaveAsAccessMode.xlNoChange)  '...save it with the correct file name...

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  Public ReadOnly Property FileName() As String
    Get
      Return mFileName
    End Get
  End Property

  ''' <summary>
  ''' Finish any modifications and display the Excel interface
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Show()
    App.Visible = True
  End Sub

  ''' <summary>
  ''' Save the current Workbook along with any new Worksheets
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Save()
    Try
      ' With no file name, the user is asked for one. If the user cancels, nothing is saved and
      ' mFileName stays empty.
      If mFileName = "" Then
        Dim FileDia As New SaveFileDialog
        With FileDia
          .DefaultExt = "XLS"
          .CheckFileExists = False
          .SupportMultiDottedExtensions = False
          .Filter = "Excel File (*.xls*)|*.xls*"
          .AddExtension = True
          .ValidateNames = True
          If .ShowDialog = DialogResult.Cancel Then Exit Sub
          mFileName = .FileName
        End With

        ' The dialog's overwrite prompt has already run. The old file is removed so SaveAs does
        ' not stop on Excel's own prompt.
        If My.Computer.FileSystem.FileExists(mFileName) Then My.Computer.FileSystem.DeleteFile(mFileName)
        Book.SaveAs(mFileName, , , , , , XlSaveAsAccessMode.xlNoChange)  '...save it with the correct file name...
      Else
        App.DisplayAlerts = False
        Book.Save()
        App.DisplayAlerts = True
      End If

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub


  ''' <summary>
  ''' Add a new sheet to the book and make it active (set <see cref="Sheet"/>)
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub AddSheet(ByVal SheetName As String)
    Try
      Sheet = CType(Book.Worksheets.Add, Worksheet)
      ' Each of : \ / ? [ ] becomes "_", so "Site 1/2 [DO]" turns into "Site 1_2 _DO_". Excel caps
      ' sheet names at 31 characters. An empty or duplicate name makes the assignment fail; the
      ' error is reported and the sheet keeps Excel's default name.
      For ctr As Integer = 0 To InvalidExcelChars.Length - 1        '...strip out any invalid chars...
        SheetName = SheetName.Replace(InvalidExcelChars(ctr), "_")
      Next ctr
      Sheet.Name = SheetName.Substring(0, Min(SheetName.Length, 31))        '...options are string length or 31 (LESS!)...

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  ''' <summary>
  ''' Create a new chart and make it active (set <see cref="Chart"/>)
  ''' </summary>
  ''' <param name="ChartName">Default chart name in case the user chicks to SAVE immediately</param>
  ''' <remarks></remarks>
  Public Sub AddChart(ByVal ChartName As String)
    Try
      '...add a GRAPH sheet...
      Chart = CType(Book.Charts.Add, Microsoft.Office.Interop.Excel.Chart)
      '...create a graph sheet...
      Chart.Name = ChartName.Substring(0, Min(ChartName.Length, 31))        '...options are string length or 31 (LESS!)...
      Chart.SizeWithWindow = True

      '...this code deletes all series from the blank chart...
      For Each s In Chart.SeriesCollection
        ' Excel may fill a new chart with series from the current selection. They are removed so
        ' that only the series added by ExportZedChart appear.
        s.Delete
      Next

      '...this code activates the column of data related to the upcoming chart...
      Chart.Activate

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  ''' <summary>
  ''' Convert the graph to an Excel format
  ''' </summary>
  ''' <remarks></remarks>
  Public Function ExportZedChart(ByVal Zed As ZedGraph.ZedGraphControl, Optional ByVal SheetNamePrefix As String = "") As Boolean
    Try
      Cancel = False
      ' ScreenUpdating is restored in Finally on every exit, including a cancel or an error.
      App.ScreenUpdating = False
      App.DisplayAlerts = False
      Dim Pane As ZedGraph.GraphPane = Zed.GraphPane

      '...add a DATA sheet...
      AddSheet(SheetNamePrefix & IIf(SheetNamePrefix = "", "", " ") & "Data")

      '...check for the presence of primary and secondary axes...
      Dim PlotOnMain As Boolean = False                             '...TRUE for at least one series on the main axis...
      Dim PlotOnSnd As Boolean = False                              '...TRUE for at least one series on the secondary axis...
      ' Every curve is cast to LineItem. A curve of any other type throws here, and the export
      ' ends through the outer Catch.
      For qt As Integer = 0 To Pane.CurveList.Count - 1
        With CType(Pane.CurveList(qt), ZedGraph.LineItem)
          If (.Line.IsVisible) Or (.Symbol.IsVisible) Then
            ' PlotOnMain means a visible curve is not on Y2. PlotOnSnd means a visible curve sits
            ' on an extra axis past the first one in its list.
            If Not .IsY2Axis Then PlotOnMain = True                     '...if this is visible and on the main do something...
            If .YAxisIndex > 0 Then PlotOnSnd = True                    '...if visible and on an extra AXIS...
          End If
        End With
      Next

      ' These are warnings only, and the export goes on with the axes merged.
      If Not PlotOnMain Then WarningMsg("Excel does not allow plots with data only on the right y axis; all data have been moved to the left y axis.", "", Nothing, False, "WRDB Warning")
      If PlotOnSnd Then WarningMsg("Excel cannot plot multiple left or right axes; all will be combined on a single axis.", "", Nothing, False, "WRDB Warning")

      '...loop through the CURVES and send the data to a single worksheet...
      For qt As Integer = 0 To Pane.CurveList.Count - 1
        Dim XLine As ZedGraph.LineItem = CType(Pane.CurveList(qt), ZedGraph.LineItem)
        If (XLine.Line.IsVisible) Or (XLine.Symbol.IsVisible) Then
          ' The header row reads "<label> X", a tab, then "<label> Y", and rows end with vbCr for
          ' the paste to split on.
          Dim cf As String = XLine.Label.Text & " X" & vbTab & XLine.Label.Text & " Y" & IIf(Zed.GraphPane.XAxis.Type = AxisTypeProbability, " (SND)", "") & vbCr
          For qp As Integer = 0 To XLine.Points.Count - 1
            Dim pt As PointPair = XLine.Points(qp)
            Dim Xfld
            If Zed.GraphPane.XAxis.Type = AxisTypeProbability Then
              ' On a probability axis, X is turned into a standard normal deviate, and " (SND)"
              ' marks the header. This matches the fixed -3 to 3 scale set for probability axes
              ' below.
              Xfld = modProbability.NormalInv(pt.X)
            ElseIf Zed.GraphPane.XAxis.Type = ZedGraph.AxisType.Date Then
              ' Date axes hold OLE Automation dates in X. They are converted here so that Excel
              ' receives a date rather than a bare number.
              Xfld = Date.FromOADate(pt.X)
            Else
              Xfld = pt.X
            End If
            Dim Yfld As Double = pt.Y
            ' A point whose Y is Double.MaxValue is written as an empty Y cell, so it carries no
            ' value into the chart.
            cf &= Xfld & vbTab & IIf(pt.Y = Double.MaxValue, "", Yfld) & vbCr
          Next
          ' This replaces whatever was on the user's clipboard.
          Clipboard.SetDataObject(cf)
          ' Each curve takes two columns with a blank third column between curves: curve 0 goes to
          ' A:B, curve 1 to D:E, curve 2 to G:H. Row 1 holds the header and rows 2 to Count+1 hold
          ' the points. The series ranges below depend on this layout.
          Sheet.Paste(Sheet.Range(RangeRef(1, qt * 3 + 1, XLine.Points.Count + 1, qt * 3 + 2)))
        End If
        ' DoEvents lets a Cancel set from the UI take effect. Cancel is checked once per curve.
        System.Windows.Forms.Application.DoEvents()
        If Cancel Then Return False
      Next

      '...create a GRAPH sheet...
      AddChart(SheetNamePrefix & IIf(SheetNamePrefix = "", "", " ") & "Chart")

      '...add all of the DATA onto the graph - if the line is EXACTLY vertical get rid of it...
      For qt As Integer = 0 To Pane.CurveList.Count - 1
        Dim XLine As ZedGraph.LineItem = CType(Pane.CurveList(qt), ZedGraph.LineItem)
        If (XLine.Line.IsVisible) Or (XLine.Symbol.IsVisible) Then
          Dim Verticle As Boolean = False
          For tst As Integer = 0 To XLine.Points.Count - 1
            ' Verticle becomes True when at least one point has a real Y value. A curve whose
            ' every Y is Double.MaxValue gets no chart series, though its columns are still on the
            ' data sheet.
            If XLine.Points(tst).Y <> Double.MaxValue Then Verticle = True
          Next
          If Verticle Then
            ' This check runs after the data sheet is filled. On failure the pasted data stays in
            ' the workbook and no chart series is added for this curve.
            If XLine.Points.Count > 65530 Then                      '...Excel cant handle data series larger than this...
              ErrorMsg("There are more points in your data series than Excel can handle (~65000); select a subset of your data before sending it to Excel.", Nothing)
              Return False
            End If

            ' X and Y ranges start at row 2 so the header row is not taken as data.
            Dim sr = Chart.SeriesCollection.NewSeries
            sr.Name = XLine.Label.Text
            sr.XValues = Sheet.Range(RangeRef(2, qt * 3 + 1, XLine.Points.Count + 1, qt * 3 + 1))
            sr.Values = Sheet.Range(RangeRef(2, qt * 3 + 2, XLine.Points.Count + 1, qt * 3 + 2))

            If XLine.Symbol.Type = ZedGraph.SymbolType.None Then                    '..no symbol type, so just do lines...
              sr.ChartType = XlChartType.xlXYScatterLinesNoMarkers
              sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleNone
              sr.Border.LineStyle = 1
            ElseIf Not XLine.Line.IsVisible Then                                    '...only the symbol...
              sr.ChartType = XlChartType.xlXYScatter
              sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleAutomatic
            Else                                                                    '...both the line and symbol...
              sr.ChartType = XlChartType.xlXYScatterLines
              sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleNone
              sr.Border.LineStyle = 1
            End If
            ' The secondary group is used only when the curve is on Y2 and some visible curve is
            ' on the main axis. Otherwise everything goes to the primary group, as the warning
            ' above announces.
            sr.AxisGroup = IIf(XLine.IsY2Axis And PlotOnMain, 2, 1) '...here is where we add the SECONDARY or MAIN axis...

            '...put a symbol marker...
            If XLine.Symbol.IsVisible Then
              Select Case XLine.Symbol.Type
                Case ZedGraph.SymbolType.Square : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleSquare
                Case ZedGraph.SymbolType.Diamond : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleDiamond
                Case ZedGraph.SymbolType.Triangle : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleTriangle
                Case ZedGraph.SymbolType.Circle : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleCircle
                Case ZedGraph.SymbolType.XCross : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleX
                Case ZedGraph.SymbolType.Plus : sr.MarkerStyle = XlMarkerStyle.xlMarkerStylePlus
                Case ZedGraph.SymbolType.Star : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleStar
                Case ZedGraph.SymbolType.TriangleDown : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleTriangle
                Case ZedGraph.SymbolType.HDash : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleDash
                Case ZedGraph.SymbolType.VDash : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleDash
                Case ZedGraph.SymbolType.UserDefined : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleNone
                Case ZedGraph.SymbolType.Default : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleAutomatic
                Case ZedGraph.SymbolType.None : sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleNone
              End Select
            Else                                                                  '...no marker requested...
              sr.MarkerStyle = XlMarkerStyle.xlMarkerStyleNone
            End If

            ' Reads back the style just set, so colors and size are only applied when a marker
            ' will actually show.
            If sr.MarkerStyle <> XlMarkerStyle.xlMarkerStyleNone Then             '...these do not apply to NoneMarker...
              sr.MarkerForegroundColor = ColorTranslator.ToWin32(XLine.Symbol.Border.Color)
              sr.MarkerBackgroundColor = ColorTranslator.ToWin32(XLine.Symbol.Border.Color)
              sr.MarkerSize = XLine.Symbol.Size
            End If

            '...relitively complex coding for the LINE (note 'Border' is just a color, Style and Width holder)...
            If XLine.Line.Style <> System.Drawing.Drawing2D.DashStyle.Solid Then
              sr.Border.Color = ColorTranslator.ToWin32(XLine.Line.Color)
              sr.Border.LineStyle = IIf(XLine.Line.Style = System.Drawing.Drawing2D.DashStyle.Dot, XlLineStyle.xlDot, XlLineStyle.xlDash)
              sr.Border.Weight = XLine.Line.Width
            End If
          End If
        End If
        System.Windows.Forms.Application.DoEvents()
        If Cancel Then Return False
      Next

      '...include any LINES or TEXT that is visible on the graph...
      If Pane.GraphObjList.Count > 0 Then
        For Each obj As ZedGraph.GraphObj In Pane.GraphObjList
          If (TypeOf obj Is ZedGraph.TextObj) Then
            Dim nText As ZedGraph.TextObj = CType(obj, ZedGraph.TextObj)
          End If
          If Cancel Then Return False
        Next
      End If

      '...at this point the chart is designed, now all of the support items...
      For AxisID As Integer = 1 To 2                                         '...loop through the X and Y axes...
        For Loc As Integer = 1 To 2                                          '...loop through 2 of each...
          '...look for a valid ZedGraph 'Axis' item with "XAxis And Loc" 1 = XAxis, 2 = X2Axis, 3 = YAxis, 4 = Y2Axis...
          If Choose(AxisID, Choose(Loc, Pane.XAxis.IsVisible, Pane.X2Axis.IsVisible), Choose(Loc, Pane.YAxis.IsVisible, Pane.Y2Axis.IsVisible)) Then
            Dim axis As Object
            Try
              ' The first argument picks Excel's category axis (1) or value axis (2); the second
              ' picks the primary (1) or secondary (2) group. Loc 2 asks for the secondary group
              ' only when PlotOnMain. If that axis does not exist, the Catch falls back to the
              ' primary group.
              axis = Chart.Axes(Choose(AxisID, 1, 2), CInt(Choose(Loc, 1, IIf(PlotOnMain, 2, 1))))
            Catch ExError As Exception                                          '...this error might be caused by the X and Y2 (which are INVALID)...
              axis = Chart.Axes(Choose(AxisID, 1, 2), XlAxisGroup.xlPrimary)
            End Try

            '....one time only stuff is AFTER the X and Y axes IDs...
            axis.HasTitle = True
            If AxisID = 1 Then
              Dim ExAxis As ZedGraph.Axis = CType(Choose(Loc, Pane.XAxis, Pane.X2Axis), ZedGraph.Axis)
              axis.AxisTitle.Text = ExAxis.Title.Text & IIf(Zed.GraphPane.XAxis.Type = AxisTypeProbability, " (SND)", "")
              If ExAxis.Type = AxisType.Date Then axis.TickLabels.NumberFormat = MyDateFormat().ToLower
            Else
              Dim aLabels As String = ""
              ' All titles on that side are joined, one per line, and empty titles are skipped.
              ' For example, "DO" and "Temp" give "DO", a line break, then "Temp".
              For Each ExAxis As ZedGraph.Axis In CType(Choose(Loc, Pane.YAxisList, Pane.Y2AxisList), System.Collections.IEnumerable)
                If ExAxis.Title.Text <> "" Then aLabels &= IIf(aLabels = "", "", vbCr) & ExAxis.Title.Text
              Next
              axis.AxisTitle.Text = aLabels
            End If

            '...now the stuff that repeats for every axis set...
            Dim cA As ZedGraph.Axis = CType(Choose(AxisID,                                                    '...X series...
                                      (Choose(Loc, Pane.XAxis, Pane.X2Axis)),
                                      (Choose(Loc, Pane.YAxis, Pane.Y2Axis))), ZedGraph.Axis)
            ' cA is always the first axis of each side (YAxis or Y2Axis), so fonts, grids, ticks
            ' and scale come from it and not from any extra Y axes.
            axis.AxisTitle.Font.Size = cA.Title.FontSpec.Size
            axis.AxisTitle.Font.Bold = cA.Title.FontSpec.IsBold

            axis.TickLabels.Font.Size = cA.Scale.FontSpec.Size
            axis.TickLabels.Font.Bold = cA.Scale.FontSpec.IsBold

            axis.HasMajorGridlines = cA.MajorGrid.IsVisible
            axis.HasMinorGridlines = cA.MinorGrid.IsVisible

            If cA.MajorGrid.IsVisible Then
              ' A zero gap length means a solid line. A dash longer than its gap maps to dots, and
              ' anything else maps to dashes.
              If cA.MajorGrid.DashOff = 0 Then
                axis.MajorGridlines.Border.LineStyle = 1         '...continious...
              ElseIf cA.MajorGrid.DashOn > cA.MajorGrid.DashOff Then
                axis.MajorGridlines.Border.LineStyle = XlLineStyle.xlDot
              Else
                axis.MajorGridlines.Border.LineStyle = XlLineStyle.xlDash
              End If
              axis.MajorGridlines.Border.Color = ColorTranslator.ToWin32(cA.MajorGrid.Color)
            End If
            If cA.MinorGrid.IsVisible Then
              If cA.MinorGrid.DashOff = 0 Then
                axis.MinorGridlines.Border.LineStyle = 1         '...continious...
              ElseIf cA.MinorGrid.DashOn > cA.MinorGrid.DashOff Then
                axis.MinorGridlines.Border.LineStyle = XlLineStyle.xlDot
              Else
                axis.MinorGridlines.Border.LineStyle = XlLineStyle.xlDash
              End If
              axis.MinorGridlines.Border.Color = ColorTranslator.ToWin32(cA.MinorGrid.Color)
            End If

            ' Only non-date scales are set to linear or log. Date axes keep the scale type Excel
            ' gave them.
            If Not cA.Scale.IsDate Then                                  '...dates MUST be LINEAR...
              axis.ScaleType = IIf(cA.Scale.IsLog, XlScaleType.xlScaleLogarithmic, XlScaleType.xlScaleLinear)
            End If

            axis.MinimumScaleIsAuto = False
            axis.MaximumScaleIsAuto = False
            If cA.Scale.Type = AxisTypeProbability Then
              axis.MinimumScale = -3
              axis.MaximumScale = 3
            Else
              axis.MinimumScale = cA.Scale.Min
              axis.MaximumScale = cA.Scale.Max
            End If
            '...extra stuff necessary for 2 Y axes...
            If PlotOnSnd And AxisID = 2 Then
              ' The fixed range above comes only from the first Y axis. When curves from extra
              ' axes share this axis, Excel picks the Y range itself.
              axis.MinimumScaleIsAuto = True
              axis.MaximumScaleIsAuto = True
            End If

            If cA.MajorTic.IsOutside And cA.MajorTic.IsInside Then
              axis.MajorTickMark = XlTickMark.xlTickMarkCross
            ElseIf cA.MajorTic.IsInside Then
              axis.MajorTickMark = XlTickMark.xlTickMarkInside
            ElseIf cA.MajorTic.IsOutside Then
              axis.MajorTickMark = XlTickMark.xlTickMarkOutside
            Else
              axis.MajorTickMark = XlTickMark.xlTickMarkNone
            End If

            If cA.MinorTic.IsOutside And cA.MinorTic.IsInside Then
              axis.MinorTickMark = XlTickMark.xlTickMarkCross
            ElseIf cA.MinorTic.IsInside Then
              axis.MinorTickMark = XlTickMark.xlTickMarkInside
            ElseIf cA.MinorTic.IsOutside Then
              axis.MinorTickMark = XlTickMark.xlTickMarkOutside
            Else
              axis.MinorTickMark = XlTickMark.xlTickMarkNone
            End If

            axis.ReversePlotOrder = cA.Scale.IsReverse

          End If
          System.Windows.Forms.Application.DoEvents()
          If Cancel Then Return False
        Next
      Next

      '...this solves an issue with the X axis when reversed (about 0.5 cells line up with the end of the axis)...
      If Pane.XAxis.Scale.IsReverse Then Chart.Axes(1, 1).Crosses = 2

      '...usual Title, Bounding Rectangle and Legend information...
      Chart.HasTitle = Pane.Title.IsVisible
      If Chart.HasTitle And (Pane.Title.Text <> "") Then
        Chart.ChartTitle.Text = Pane.Title.Text
        Chart.ChartTitle.Font.Bold = Pane.Title.FontSpec.IsBold
        Chart.ChartTitle.Font.Size = Pane.Title.FontSpec.Size
      End If
      If Pane.Border.IsVisible Then Chart.PlotArea.Border.LineStyle = 1
      Chart.PlotArea.Interior.Color = ColorTranslator.ToWin32(Pane.Chart.Fill.Color)

      Chart.HasLegend = Pane.Legend.IsVisible
      If Chart.HasLegend Then
        Select Case Pane.Legend.Position
          Case LegendPos.Top
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionTop
          Case LegendPos.Left
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionLeft
          Case LegendPos.Right
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionRight
          Case LegendPos.Bottom
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionBottom
          Case LegendPos.InsideTopLeft, LegendPos.InsideTopRight, LegendPos.InsideBotLeft, LegendPos.InsideBotRight
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionCorner
          Case LegendPos.Float
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionBottom
          Case LegendPos.TopCenter
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionTop
          Case LegendPos.BottomCenter
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionBottom
          Case LegendPos.TopFlushLeft, LegendPos.BottomFlushLeft
            Chart.Legend.Position = XlLegendPosition.xlLegendPositionLeft
        End Select
        Chart.Legend.Font.Size = Pane.Legend.FontSpec.Size
        Chart.Legend.Border.LineStyle = 1
      End If

      System.Windows.Forms.Application.DoEvents()
      Pane = Nothing

      '...delete the "NEW" sheets...
      App.DisplayAlerts = False
      ' Deleting runs from the last worksheet down so the remaining indexes stay valid. Only
      ' worksheet 1 survives, so the Data sheet must be first. Chart sheets are not in Worksheets
      ' and are kept, and so are the sheets of a workbook that was opened from its file.
      If Not mOpened Then
        For x As Integer = Book.Worksheets.Count To 2 Step -1
          Book.Worksheets(x).delete
        Next
      End If
      App.DisplayAlerts = True

      App.WindowState = XlWindowState.xlNormal
      App.Visible = True

      Return True

    Catch Ex As Exception
      ErrorMsg("", Ex)
      Return False
    Finally
      App.ScreenUpdating = True
    End Try

  End Function

  Private Function CellRef(ByVal row As Integer, ByVal col As Integer)
    ' Builds a one- or two-letter column name, which is valid for columns 1 to 702. For example,
    ' col 28 gives Int(27/26)=1 for "A" and 27 Mod 26=1 for "B", so "AB". Col 26 gives "Z" and col
    ' 702 gives "ZZ".
    Dim part1 = IIf(Int((col - 1) / 26) = 0, "", Chr(CInt(65 + Int((col - 1) / 26) - 1)))
    Dim part2 = Chr(65 + (col - 1) Mod 26)
    Return part1 & part2 & CStr(row)
  End Function

  Private Function RangeRef(ByVal row1 As Integer, ByVal col1 As Integer, Optional ByVal row2 As Integer = 0, Optional ByVal col2 As Integer = 0) As String
    ' When both row2 and col2 are zero the result is a single cell such as "A1"; otherwise it is a
    ' range such as "A2:B11".
    Return CellRef(row1, col1) & IIf(row2 = 0 And col2 = 0, "", ":" & CellRef(row2, col2))
  End Function

  ''' <summary>
  ''' Convert the DataGridView to an Excel format (cell by cell)
  ''' </summary>
  ''' <param name="dgv"></param>
  ''' <returns></returns>
  ''' <remarks>HTML strings are broken by TABBED characters in the HTML coding.</remarks>
  Public Function ExportDataGridView(ByVal dgv As System.Windows.Forms.DataGridView) As Boolean
    Try
      Cancel = False
      App.ScreenUpdating = False
      ' This always writes to the first worksheet, whichever sheet AddSheet last made current.
      Sheet = CType(Book.Worksheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet)

      '...loop through the COLUMN headers and the ROWS of data...
      For col As Integer = 0 To dgv.ColumnCount - 1
        '...put the column HEADER in cell <1, col>...
        SetCell(dgv, dgv.Columns(col).HeaderText, Sheet.Cells(1, col + 1), dgv.Columns(col).HeaderCell.InheritedStyle)
        ' Grid rows go to sheet rows 2 and below, under the header in row 1.
        For row As Integer = 0 To dgv.RowCount - 1
          '...put the first column at cell <1, 1>...
          SetCell(dgv, dgv.Item(col, row).FormattedValue, Sheet.Cells(row + 2, col + 1), dgv.Item(col, row).InheritedStyle)
          ' Percent done across all cells. For example, with 2 columns of 10 rows, column 1 row 5
          ' gives (10+5)*100/20 = 75. With no rows the inner loop never runs, so there is no
          ' division by zero.
          RaiseEvent ProgressChanged(Me, CInt((col * dgv.RowCount + row) * 100 / (dgv.RowCount * dgv.ColumnCount)))
        Next row
        Sheet.Columns(col + 1).AutoFit()
        If Cancel Then Return False
      Next col

      '...at the END...
      App.WindowState = XlWindowState.xlNormal
      App.Visible = True
      Return True

    Catch Ex As Exception
      ErrorMsg("", Ex)
      Return False
    Finally
      App.ScreenUpdating = True
    End Try
  End Function

  ''' <summary>
  ''' Convert a DataTable to an Excel format
  ''' </summary>
  ''' <param name="dt">DataTable</param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function ExportDataTable(ByVal dt As System.Data.DataTable) As Boolean
    Dim dr As DataRow
    Dim txt As New StringBuilder                                        '...this holds the data...
    Try
      Cancel = False
      App.ScreenUpdating = False
      Sheet = CType(Book.Worksheets.Item(1), Microsoft.Office.Interop.Excel.Worksheet)

      '...first columns...
      For cCtr As Integer = 0 To dt.Columns.Count - 1
        If cCtr > 0 Then txt.Append(ControlChars.Tab)
        txt.Append(dt.Columns(cCtr).ColumnName)
      Next cCtr
      txt.Append(ControlChars.CrLf)

      '...now data..
      For Each dr In dt.Rows
        For cCtr As Integer = 0 To dt.Columns.Count - 1
          If cCtr > 0 Then txt.Append(ControlChars.Tab)
          txt.Append(dr.Item(cCtr))
        Next cCtr
        txt.Append(ControlChars.CrLf)
      Next dr

      '...now save this on the clipboard and paste it to Excel...
      Clipboard.Clear()
      Clipboard.SetText(txt.ToString)
      ' Pastes at A1 of the first worksheet, which was set above.
      PasteToSheet(True)

      '...at the END...
      App.WindowState = XlWindowState.xlNormal
      App.Visible = True
      Return True

    Catch Ex As Exception
      ErrorMsg("", Ex)
      Return False
    Finally
      App.ScreenUpdating = True
    End Try

  End Function

  ''' <summary>
  ''' Copy over a single cell
  ''' </summary>
  ''' <param name="dgv">gridview</param>
  ''' <param name="Value">Value to put in the cell</param>
  ''' <param name="xlRng">Cell address to put the value</param>
  ''' <param name="dgvStyle">The Style to copy from the DataGridview cell to the Excel cell</param>
  ''' <remarks></remarks>
  Private Sub SetCell(ByVal dgv As System.Windows.Forms.DataGridView, ByVal Value As String, ByVal xlRng As Object, ByVal dgvStyle As System.Windows.Forms.DataGridViewCellStyle)
    With xlRng
      .Value = Value
      ' Styling is copied only where it differs from the grid default, so ordinary cells keep
      ' Excel's own formatting.
      If dgvStyle.BackColor <> dgv.DefaultCellStyle.BackColor Then .Interior.Color = ColorTranslator.ToWin32(dgvStyle.BackColor)
      If dgvStyle.Alignment <> dgv.DefaultCellStyle.Alignment Then
        Select Case dgvStyle.Alignment
          Case DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.BottomRight
            .VerticalAlignment = XlVAlign.xlVAlignBottom
          Case DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleRight
            .VerticalAlignment = XlVAlign.xlVAlignCenter
          Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopRight
            .VerticalAlignment = XlVAlign.xlVAlignTop
        End Select
        Select Case dgvStyle.Alignment
          Case DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.TopLeft
            .HorizontalAlignment = XlHAlign.xlHAlignLeft
          Case DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.TopCenter
            .HorizontalAlignment = XlHAlign.xlHAlignCenter
          Case DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.TopRight
            .HorizontalAlignment = XlHAlign.xlHAlignRight
        End Select
      End If
      '...FONTS...
      If dgvStyle.Font.ToString <> dgv.DefaultCellStyle.Font.ToString Then
        With .Font
          .Bold = dgvStyle.Font.Bold
          .Color = ColorTranslator.ToWin32(dgvStyle.ForeColor)
          .Italic = dgvStyle.Font.Italic
          .Name = dgvStyle.Font.Name
          .Size = dgvStyle.Font.SizeInPoints
          .Underline = dgvStyle.Font.Underline
        End With
      End If

    End With
  End Sub

  ''' <summary>
  ''' Close the activities
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Close()
    Try
      If Not Book Is Nothing Then
        ' Going from last to first leaves A1 selected on each sheet and the first sheet active
        ' when the file is saved.
        For ctr As Integer = Book.Worksheets.Count To 1 Step -1
          Book.Worksheets(ctr).activate
          Book.Worksheets(ctr).Range("A1").Activate
        Next
        App.DisplayAlerts = False
        Book.Save()                  '...this might ask the user for a file save command - /DLL might cause the BUGS...
        For Each WorkBk As Object In App.Workbooks
          For Each WorkSht As Object In CType(WorkBk.worksheets, System.Collections.IEnumerable)
            ' Worksheet wrappers are released and the collectors run so that no COM reference
            ' keeps Excel alive after Quit.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(WorkSht)
            WorkSht = Nothing
          Next
        Next
        Book.Close(False)
        System.Runtime.InteropServices.Marshal.ReleaseComObject(Book)
        Book = Nothing
        If Not mAttached Then App.Workbooks.Close()
      End If

      If Not App Is Nothing AndAlso Not mAttached Then
        App.DisplayAlerts = False
        App.Quit()
      End If
      Chart = Nothing
      Sheet = Nothing
      Book = Nothing
      App = Nothing

      GC.Collect()
      GC.WaitForPendingFinalizers()

      ' Any Excel window still carrying TempCaption is closed or killed, unless it is the user's
      ' own Excel. An exception thrown in there is reported by the Catch below.
      If Not mAttached Then EnsureProcessKilled(IntPtr.Zero, TempCaption)

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try

  End Sub

  ''' <summary>
  ''' Paste the contents of the clipboard onto the sheet with a specified name
  ''' </summary>
  ''' <param name="IsText">TRUE for text, false for image</param>
  ''' <remarks></remarks>
  Public Sub PasteToSheet(ByVal IsText As Boolean)
    Try
      ' With no current sheet nothing is pasted and no error is raised.
      If Sheet Is Nothing Then Exit Sub

      Dim Typ As String = CType(IIf(IsText, "System.String", "System.Bitmap"), String)
      Dim do1 As String = CType(Clipboard.GetDataObject.GetData(Typ, True), String)
      Sheet.Paste(Sheet.Range("A1"))

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try

  End Sub

  ''' <summary>
  ''' Add a DataGrid Contents to a new or existing sheet
  ''' </summary>
  ''' <param name="dgSource">Datagridview to add</param>
  ''' <param name="SectionHeading">As a header for the grid stream</param>
  ''' <param name="ColShift">Columns to offset the starting point (left side)</param>
  ''' <remarks></remarks>
  Friend Sub AddGridContents(ByVal SectionHeading As String, ByVal dgSource As System.Windows.Forms.DataGridView, Optional ByVal ColShift As Integer = 0)
    Try
      With dgSource
        ' The whole grid is copied without headers, and its row and column counts size the paste
        ' range.
        .SelectAll()
        .ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Clipboard.SetDataObject(.GetClipboardContent)
        .ClearSelection()
        AddGridContents(SectionHeading, Clipboard.GetText, .RowCount, .ColumnCount, ColShift)
        Clipboard.Clear()
      End With

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  ''' <summary>
  ''' Add or update a Datagrid to the Spreadsheet
  ''' </summary>
  ''' <param name="Text">Grid contents to add</param>
  ''' <param name="SectionHeading">As a header for the grid stream</param>
  ''' <param name="ColShift">Columns to offset the starting point (left side)</param>
  ''' <remarks></remarks>
  Public Sub AddGridContents(ByVal SectionHeading As String, ByVal Text As String, ByVal NumRows As Integer, ByVal NumCols As Integer, Optional ByVal ColShift As Integer = 0)
    Try
      With Sheet
        ' Writing starts at the active cell's row. With CurRow 1 and 5 rows, the heading goes in
        ' row 1, the grid in rows 3 to 7, and the active cell moves to row 10, so the next call
        ' appends below.
        Dim CurRow As Integer = App.ActiveCell.Row

        Clipboard.SetDataObject(SectionHeading)
        Sheet.Paste(Sheet.Range(RangeRef(CurRow, 1)))
        CurRow += 2
        Clipboard.SetDataObject(Text)
        Sheet.Range(CellRef(CurRow, ColShift + 1)).Activate()
        Sheet.Paste(Sheet.Range(RangeRef(CurRow, 1, CurRow + NumRows - 1, NumCols)))
        Sheet.Range(CellRef(CurRow + NumRows + 2, ColShift + 1)).Activate()
      End With

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub

  ''' <summary>
  ''' Select a sheet by name
  ''' </summary>
  ''' <returns>Sheet name</returns>
  ''' <remarks></remarks>
  Friend Function SelectSheet() As String
    Try
      Cancel = False
      Dim Form As New frmSelect(False)      '...false for single selection
      Form.lstItems.Items.Clear()
      ' Book.Sheets lists chart sheets as well as worksheets. An empty string is returned unless
      ' OK is pressed with exactly one item selected.
      For Each ws In Book.Sheets
        Form.lstItems.Items.Add(ws.Name)
        If Cancel Then Return CStr(False)
      Next
      Form.lstItems.SelectedIndex = 0
      If Form.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso Form.lstItems.SelectedItems.Count = 1 Then
        Dim sSN As String = CStr(Form.lstItems.SelectedItem)
        SelectSheet = sSN
        Book.Worksheets(sSN).Select()
      Else
        SelectSheet = ""
      End If
      Form.Dispose()
      Form = Nothing

    Catch Ex As Exception
      ErrorMsg("", Ex)
      Return ""
    End Try
  End Function

  ''' <summary>
  ''' Retrieve the names of the sheets
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function SheetNames() As List(Of String)
    Dim mList As New List(Of String)
    ' Worksheets only, one-based; chart sheets are not listed.
    For id As Integer = 1 To Book.Worksheets.Count
      mList.Add(Book.Worksheets(id).name)
    Next
    Return mList
  End Function

  ''' <summary>
  ''' Save the contents of a sheet as a textfile
  ''' </summary>
  ''' <param name="SheetName">Sheet Name to save</param>
  ''' <param name="TextFileName">Output TEXT file name</param>
  ''' <remarks></remarks>
  Public Sub SaveAsText(ByVal SheetName As String, ByVal TextFileName As String)
    Try
      ' The whole sheet is copied, and the text Excel puts on the clipboard, tab-separated, is
      ' written over any existing file.
      Dim Sheet As Object = Book.Sheets(SheetName)
      '...copy the entire sheet to the clipboard...
      Sheet.Range(Sheet.Cells(1, 1), Sheet.Cells(Sheet.Rows.Count, Sheet.Columns.Count)).Copy()

      '...write the clipboard to the text file...
      Dim StreamWriter As New System.IO.StreamWriter(TextFileName, False)
      StreamWriter.Write(System.Windows.Forms.Clipboard.GetText)
      StreamWriter.Close()
      StreamWriter.Dispose()

      '...clean up...
      System.Windows.Forms.Clipboard.Clear()

    Catch Ex As Exception
      ErrorMsg("", Ex)
    End Try
  End Sub


#Region "CLASS WRAPPERS"
  ''' <summary>
  ''' An argument that is not a ZedGraphControl throws InvalidCastException here, before
  ''' ExportZedChart's own Try.
  ''' </summary>
  Function iExportZedChart(ByVal Zed As Object, Optional ByVal SheetNamePrefix As String = "") As Boolean
    Return ExportZedChart(CType(Zed, ZedGraph.ZedGraphControl), SheetNamePrefix)
  End Function
#End Region

#Region "PROCESS KILLER"

  '''<summary>Find a process main window given its main window name</summary>
  '''<returns>Process handle</returns>
  '''<remarks></remarks>
  Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr

  '''<summary>Get a process ID from a handle</summary>
  '''<returns>Process ID</returns>
  '''<remarks></remarks>
  Public Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer

  '''<summary>Reset function returned error code</summary>
  '''<remarks>
  '''In your code, before the call, call SetLastError(0),
  '''then check for changes to the return error code.
  '''</remarks>
  Public Declare Function SetLastError Lib "kernel32.dll" (ByVal dwErrCode As Integer) As IntPtr

  '''<summary>Kill a process by its main window handle.</summary>
  Public Declare Function EndTask Lib "user32.dll" (ByVal hWnd As IntPtr) As Integer

  '''<summary>kill a process by its name (if already open), 
  '''then launch Excel and get its handle by caption</summary>
  '''<remarks></remarks>
  Public Sub EnsureProcessKilled(ByVal MainWindowHandle As IntPtr, ByVal Caption As String)
    SetLastError(0)
    ' Step 1, if the process is already running, kill it.
    If Object.Equals(MainWindowHandle, IntPtr.Zero) Then
      ' With no handle given, the window is found by caption alone. If no window matches, nothing
      ' happens.
      MainWindowHandle = FindWindow(CType(Nothing, String), Caption)
      ' Note: "Nothing" works for string.
    End If

    If Object.Equals(MainWindowHandle, IntPtr.Zero) Then
      Return
    End If

    Dim ProcessId As Integer

    Dim nRet As Integer
    nRet = GetWindowThreadProcessId(MainWindowHandle, ProcessId)
    ' A zero process id falls back to EndTask. When EndTask fails, an exception is thrown to the
    ' caller.
    If ProcessId = 0 Then
      ' Most likely, either we have another window that is not attached
      ' to a process. Or more likely, we have lost process "ownership"
      ' to another user (a different domain account). 
      ' 
      ' Use our "special" user32 EndTask function
      If EndTask(MainWindowHandle) <> 0 Then
        Return
      Else
        Throw New ApplicationException("Failed to close.")
      End If
    End If

    Dim p As Process = Process.GetProcessById(ProcessId)
    ' The process first gets a request to close its main window, and it is killed only if it has
    ' not exited by the check below.
    p.CloseMainWindow()

    ' Refresh your Process object to reflect the state of the operating system process.
    p.Refresh()

    ' has it closed yet?
    If p.HasExited Then Return


    ' no, not yet, so nuke it.
    p.Kill()
  End Sub

#End Region

End Class
