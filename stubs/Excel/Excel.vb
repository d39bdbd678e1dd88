' Stand-in for Microsoft.Office.Interop.Excel: Excel is a host program that can't be had here.
' CreateObject("Excel.Application") finds Application by its ProgId. Only the members 008 clsExcel calls.
' It keeps what is sent (sheets, cells with values and formats, charts with their series), shows the
' workbook in a plain window when made Visible, and writes it out as tab-separated text on SaveAs/Save.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlWindowState
        xlMaximized
        xlMinimized
        xlNormal
    End Enum
    Public Enum XlSaveAsAccessMode
        xlNoChange
        xlExclusive
        xlShared
    End Enum
    Public Enum XlChartType
        xlXYScatter
        xlXYScatterLines
        xlXYScatterLinesNoMarkers
    End Enum
    Public Enum XlMarkerStyle
        xlMarkerStyleNone
        xlMarkerStyleAutomatic
        xlMarkerStyleSquare
        xlMarkerStyleDiamond
        xlMarkerStyleTriangle
        xlMarkerStyleCircle
        xlMarkerStyleX
        xlMarkerStylePlus
        xlMarkerStyleStar
        xlMarkerStyleDash
    End Enum
    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum
    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash
        xlDot
    End Enum
    Public Enum XlScaleType
        xlScaleLinear
        xlScaleLogarithmic
    End Enum
    Public Enum XlTickMark
        xlTickMarkNone
        xlTickMarkInside
        xlTickMarkOutside
        xlTickMarkCross
    End Enum
    Public Enum XlLegendPosition
        xlLegendPositionBottom
        xlLegendPositionCorner
        xlLegendPositionLeft
        xlLegendPositionRight
        xlLegendPositionTop
    End Enum
    Public Enum XlVAlign
        xlVAlignBottom
        xlVAlignCenter
        xlVAlignTop
    End Enum
    Public Enum XlHAlign
        xlHAlignLeft
        xlHAlignCenter
        xlHAlignRight
    End Enum

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property SheetsInNewWorkbook As Integer = 3
        Public Property Caption As String = "Excel"
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Private mVisible As Boolean
        Private Window As Form

        Public ReadOnly Property ActiveCell As Range
            Get
                Dim ws As Worksheet = Workbooks.ActiveSheet
                If ws Is Nothing Then Return Nothing
                Return ws.Cells(ws.ActiveRow, ws.ActiveColumn)
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(value As Boolean)
                mVisible = value
                ' The window is built as a snapshot each time Visible is set to True. Later
                ' changes to cells or charts show only when Visible is set again, whereas Excel's
                ' window shows them as they happen.
                If value Then ShowWindow()
            End Set
        End Property

        Public Sub Quit()
            Workbooks.Close()
            ' Workbooks are dropped without saving and without any prompt, whatever DisplayAlerts
            ' says. Excel asks about unsaved workbooks when alerts are on.
            If Window IsNot Nothing Then RunOnUI(Sub() Window.Close())
        End Sub

        ' The window is made on the program's UI thread (clsExcel may run on a worker thread).
        Private Sub RunOnUI(ByVal a As Action)
            Dim owner As Form = If(System.Windows.Forms.Application.OpenForms.Count > 0, System.Windows.Forms.Application.OpenForms(0), Nothing)
            If owner IsNot Nothing AndAlso owner IsNot Window AndAlso owner.InvokeRequired Then owner.BeginInvoke(a) Else a()
        End Sub

        Private Sub ShowWindow()
            RunOnUI(Sub()
                        If Window IsNot Nothing Then Window.Close()
                        Window = New Form With {.Text = Caption, .Width = 640, .Height = 420}
                        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
                        For Each wb As Workbook In Workbooks
                            For Each sh As Object In wb.Sheets
                                Dim pg As New TabPage(sh.Name)
                                If TypeOf sh Is Worksheet Then
                                    pg.Controls.Add(CType(sh, Worksheet).ToGrid)
                                Else
                                    pg.Controls.Add(New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both, .Text = CType(sh, Chart).Describe.Replace(vbLf, vbCrLf)})
                                End If
                                tabs.TabPages.Add(pg)
                            Next
                        Next
                        Window.Controls.Add(tabs)
                        Window.Show()
                    End Sub)
        End Sub
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly App As Application
        Private ReadOnly Books As New List(Of Workbook)
        Friend Sub New(ByVal _App As Application)
            App = _App
        End Sub
        Public Function Add() As Workbook
            Dim wb As New Workbook(App)
            ' Each sheet goes in through Sheets.Add, which inserts in front of the active one.
            ' With three sheets the book holds Sheet3, Sheet2, Sheet1 in that order, with Sheet3
            ' active, whereas Excel makes Sheet1, Sheet2, Sheet3 with Sheet1 active.
            For i As Integer = 1 To App.SheetsInNewWorkbook
                wb.Worksheets.Add()
            Next
            Books.Add(wb)
            Return wb
        End Function
        ' Reads back a file this stand-in wrote (tab-separated sheets).
        Public Function Open(ByVal Filename As String) As Workbook
            Dim wb As New Workbook(App)
            wb.FullName = Filename
            Dim ws As Worksheet = Nothing
            Dim r As Integer
            For Each line As String In IO.File.ReadAllLines(Filename)
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    ws = wb.Worksheets.Add()
                    ws.Name = line.Substring(1, line.Length - 2)
                    r = 0
                ElseIf ws IsNot Nothing Then
                    r += 1
                    Dim f() As String = line.Split(ControlChars.Tab)
                    For c As Integer = 0 To f.Length - 1
                        ' Every value comes back as a string, so a saved 2.5 is read as the text
                        ' "2.5". Excel restores numbers as numbers.
                        If f(c) <> "" Then ws.Cells(r, c + 1).Value = f(c)
                    Next
                End If
            Next
            Books.Add(wb)
            Return wb
        End Function
        Public Sub Close()
            Books.Clear()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Books.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Workbook
            Get
                Return Books(Index - 1)
            End Get
        End Property
        Friend ReadOnly Property ActiveSheet As Worksheet
            Get
                If Books.Count = 0 Then Return Nothing
                Return Books(Books.Count - 1).Worksheets.Active
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Books.ToArray.GetEnumerator
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly App As Application
        Public Property FullName As String = ""
        Public ReadOnly Property Worksheets As Sheets
        Public ReadOnly Property Charts As Sheets
        ' Every sheet, worksheets and chart sheets, in workbook order.
        Public ReadOnly Property Sheets As Sheets
        Friend Sub New(ByVal _App As Application)
            App = _App
            Sheets = New Sheets(Me, Nothing)
            Worksheets = New Sheets(Me, GetType(Worksheet))
            Charts = New Sheets(Me, GetType(Chart))
        End Sub
        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            FullName = CStr(Filename)
            Save()
        End Sub
        Public Sub Save()
            If FullName = "" Then Throw New InvalidOperationException("The workbook has no file name.")
            Using w As New IO.StreamWriter(FullName, False)
                For Each sh As Object In Sheets
                    w.WriteLine("[" & sh.Name & "]")
                    If TypeOf sh Is Worksheet Then w.Write(CType(sh, Worksheet).ToText) Else w.Write(CType(sh, Chart).Describe)
                Next
            End Using
        End Sub
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            ' The workbook stays in the application's Workbooks list after Close, unlike Excel,
            ' which removes it. Leaving SaveChanges out saves nothing and asks nothing.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
        End Sub
    End Class

    ''' <summary>Worksheets, Charts or Sheets of a workbook: one list of sheets seen through a type filter.</summary>
    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly Book As Workbook
        Private ReadOnly Kind As Type
        Friend Sub New(ByVal _Book As Workbook, ByVal _Kind As Type)
            Book = _Book
            Kind = _Kind
        End Sub
        Private ReadOnly Property List As List(Of Object)
            Get
                Dim all As List(Of Object) = Book.Sheets.AllSheets
                If Kind Is Nothing Then Return all
                Return all.Where(Function(s) Kind.IsInstanceOfType(s)).ToList
            End Get
        End Property
        Friend AllSheets As New List(Of Object)
        Friend Active As Worksheet

        ' A new sheet goes in front of the active one, as Excel does, and becomes active.
        Public Function Add() As Object
            Dim all As List(Of Object) = Book.Sheets.AllSheets
            Dim sh As Object
            If Kind Is GetType(Chart) Then
                sh = New Chart(Book, "Chart" & (Book.Charts.Count + 1))
            Else
                Dim n As Integer = Book.Worksheets.Count + 1
                Do While all.Any(Function(s) s.Name = "Sheet" & n)
                    n += 1
                Loop
                sh = New Worksheet(Book, "Sheet" & n)
            End If
            Dim at As Integer = If(Book.Worksheets.Active Is Nothing, all.Count, all.IndexOf(Book.Worksheets.Active))
            all.Insert(at, sh)
            ' A new chart sheet leaves the active worksheet as it was. In Excel the added chart
            ' sheet becomes the active sheet.
            If TypeOf sh Is Worksheet Then Book.Worksheets.Active = sh
            Return sh
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        ' By 1-based position or by name.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                ' An unknown name makes First throw InvalidOperationException here, where Excel
                ' raises a COM error.
                If TypeOf Index Is String Then Return List.First(Function(s) String.Equals(s.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return List(CInt(Index) - 1)
            End Get
        End Property
        Friend Sub Remove(ByVal sh As Object)
            Book.Sheets.AllSheets.Remove(sh)
            ' Deleting the only worksheet succeeds here and leaves no active sheet, while Excel
            ' refuses to delete the last visible sheet. No confirmation is asked either way.
            If Book.Worksheets.Active Is sh Then Book.Worksheets.Active = Book.Worksheets.List.OfType(Of Worksheet).FirstOrDefault
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToArray.GetEnumerator
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly Book As Workbook
        Private mName As String
        Friend ReadOnly Data As New Dictionary(Of Long, Range)
        Friend ActiveRow As Integer = 1
        Friend ActiveColumn As Integer = 1
        Friend Sub New(ByVal _Book As Workbook, ByVal _Name As String)
            Book = _Book
            mName = _Name
        End Sub
        Public Property Name As String
            Get
                Return mName
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny(":\/?[]*".ToCharArray) >= 0 Then Throw New ArgumentException("The sheet name is not valid: " & value)
                For Each s As Object In Book.Sheets
                    If s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("A sheet named " & value & " already exists.")
                Next
                mName = value
            End Set
        End Property
        Public ReadOnly Property Cells As New CellGrid(Me, 0)
        Public ReadOnly Property Rows As New CellGrid(Me, 1)
        Public ReadOnly Property Columns As New CellGrid(Me, 2)

        ''' <summary>Range("A1"), Range("A2:B11") or Range(cell1, cell2).</summary>
        Public Function Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            If TypeOf Cell1 Is Range Then
                Dim a As Range = Cell1, b As Range = If(Cell2, Cell1)
                Return New Range(Me, a.Row1, a.Col1, b.Row2, b.Col2)
            End If
            Dim p() As String = CStr(Cell1).Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            ParseRef(p(0), r1, c1)
            If p.Length > 1 Then ParseRef(p(1), r2, c2) Else r2 = r1 : c2 = c1
            Return New Range(Me, r1, c1, r2, c2)
        End Function
        Private Shared Sub ParseRef(ByVal ref As String, ByRef row As Integer, ByRef col As Integer)
            col = 0
            Dim i As Integer = 0
            Do While i < ref.Length AndAlso Char.IsLetter(ref(i))
                ' Only plain references such as "B12" are read; Excel also accepts forms such as
                ' "$B$12".
                col = col * 26 + (Asc(Char.ToUpper(ref(i))) - 64)
                i += 1
            Loop
            row = CInt(ref.Substring(i))
        End Sub

        ''' <summary>Puts the clipboard's text (tab between fields, CR or CRLF between rows) from the destination's top-left cell.</summary>
        Public Sub Paste(Optional ByVal Destination As Object = Nothing)
            Dim d As Range = If(CType(Destination, Range), Cells(ActiveRow, ActiveColumn))
            Dim txt As String = Clipboard.GetText
            If String.IsNullOrEmpty(txt) Then Exit Sub
            Dim lines() As String = txt.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).TrimEnd(ControlChars.Cr).Split(ControlChars.Cr)
            For r As Integer = 0 To lines.Length - 1
                Dim f() As String = lines(r).Split(ControlChars.Tab)
                For c As Integer = 0 To f.Length - 1
                    ' Pasted fields are stored as text, and an empty field clears the cell. Excel
                    ' turns pasted numeric text such as "3.5" into numbers.
                    Cells(d.Row1 + r, d.Col1 + c).Value = If(f(c) = "", Nothing, CObj(f(c)))
                Next
            Next
        End Sub

        Public Sub Activate()
            Book.Worksheets.Active = Me
        End Sub
        Public Sub [Select]()
            Activate()
        End Sub
        Public Sub Delete()
            Book.Worksheets.Remove(Me)
        End Sub

        Friend ReadOnly Property UsedRows As Integer
            Get
                Return If(Data.Count = 0, 0, Data.Values.Max(Function(c) c.Row1))
            End Get
        End Property
        Friend ReadOnly Property UsedColumns As Integer
            Get
                Return If(Data.Count = 0, 0, Data.Values.Max(Function(c) c.Col1))
            End Get
        End Property
        Friend Function ToText() As String
            Dim sb As New Text.StringBuilder
            For r As Integer = 1 To UsedRows
                For c As Integer = 1 To UsedColumns
                    If c > 1 Then sb.Append(ControlChars.Tab)
                    Dim cell As Range = Nothing
                    If Data.TryGetValue(Key(r, c), cell) Then sb.Append(cell.Value)
                Next
                sb.AppendLine()
            Next
            Return sb.ToString
        End Function
        Friend Function ToGrid() As DataGridView
            Dim g As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
            For c As Integer = 1 To UsedColumns
                g.Columns.Add("C" & c, CStr(c))
            Next
            If UsedColumns > 0 Then g.RowCount = UsedRows
            For Each cell As Range In Data.Values
                With g.Item(cell.Col1 - 1, cell.Row1 - 1)
                    .Value = cell.Value
                    If cell.Interior.Color IsNot Nothing Then .Style.BackColor = Drawing.ColorTranslator.FromWin32(CInt(cell.Interior.Color))
                    If cell.Font.Color IsNot Nothing Then .Style.ForeColor = Drawing.ColorTranslator.FromWin32(CInt(cell.Font.Color))
                End With
            Next
            Return g
        End Function
        Friend Shared Function Key(ByVal r As Integer, ByVal c As Integer) As Long
            Return CLng(r) * 100000 + c
        End Function
    End Class

    ''' <summary>Cells(r, c), Rows / Columns(i) and their Count.</summary>
    Public Class CellGrid
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Kind As Integer
        Friend Sub New(ByVal _Sheet As Worksheet, ByVal _Kind As Integer)
            Sheet = _Sheet
            Kind = _Kind
        End Sub
        Default Public ReadOnly Property Item(ByVal Index1 As Integer, Optional ByVal Index2 As Integer = 0) As Range
            Get
                Select Case Kind
                    Case 1 : Return New Range(Sheet, Index1, 1, Index1, Count)
                    Case 2 : Return New Range(Sheet, 1, Index1, Sheet.Rows.Count, Index1)
                End Select
                Dim cell As Range = Nothing
                ' Merely reading Cells(r, c) stores an empty cell here. That raises UsedRows and
                ' UsedColumns, so Save, Copy and the window then include that row and column. In
                ' Excel, reading a cell does not extend the used range.
                If Not Sheet.Data.TryGetValue(Worksheet.Key(Index1, Index2), cell) Then
                    cell = New Range(Sheet, Index1, Index2, Index1, Index2)
                    Sheet.Data(Worksheet.Key(Index1, Index2)) = cell
                End If
                Return cell
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                ' Columns.Count is 256 and Rows.Count is 65536, the limits of older Excel sheets.
                ' Current Excel sheets have 16384 columns and 1048576 rows.
                Return If(Kind = 2, 256, 65536)
            End Get
        End Property
    End Class

    Public Class Font
        Public Property Bold As Object
        Public Property Italic As Object
        Public Property Underline As Object
        Public Property Color As Object
        Public Property Name As Object
        Public Property Size As Object
    End Class
    Public Class Interior
        Public Property Color As Object
    End Class
    Public Class Border
        Public Property LineStyle As Object
        Public Property Color As Object
        Public Property Weight As Object
    End Class

    ''' <summary>A cell (the stored one, with its value and format) or a block of cells.</summary>
    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Row1, Col1, Row2, Col2 As Integer
        Private mValue As Object
        ''' <summary>
        ''' Interior, Font, the alignments and ColumnWidth belong to this Range object only. Formats
        ''' set through a block such as Range("A1:B2"), Rows(i) or Columns(i) never reach the stored
        ''' cells the window reads, whereas Excel applies them to every cell in the block.
        ''' </summary>
        Public ReadOnly Property Interior As New Interior
        Public ReadOnly Property Font As New Font
        Public Property VerticalAlignment As Object
        Public Property HorizontalAlignment As Object
        Public Property ColumnWidth As Double = 8.43

        Friend Sub New(ByVal _Sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            Sheet = _Sheet
            Row1 = r1 : Col1 = c1 : Row2 = r2 : Col2 = c2
        End Sub
        Public ReadOnly Property Row As Integer
            Get
                Return Row1
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return Col1
            End Get
        End Property
        Public Property Value As Object
            Get
                ' A block of more than one cell reads as Nothing, where Excel returns a
                ' two-dimensional array of the cell values.
                If Row1 = Row2 AndAlso Col1 = Col2 Then Return Sheet.Cells(Row1, Col1).mValue
                Return Nothing
            End Get
            Set(value As Object)
                ' The one value given is stored whole in every cell of the block. An array
                ' assigned to Range("A1:B2") is not spread over the cells as Excel spreads it.
                For r As Integer = Row1 To Row2
                    For c As Integer = Col1 To Col2
                        Sheet.Cells(r, c).mValue = value
                    Next
                Next
            End Set
        End Property
        Public Sub Activate()
            Sheet.Activate()
            Sheet.ActiveRow = Row1
            Sheet.ActiveColumn = Col1
        End Sub
        ' The column is made as wide as its longest stored text.
        Public Sub AutoFit()
            Dim w As Integer = 0
            For Each cell As Range In Sheet.Data.Values
                ' Width is counted in characters of each stored value's text, where Excel measures
                ' the rendered text in the column's font.
                If cell.Col1 >= Col1 AndAlso cell.Col1 <= Col2 AndAlso cell.mValue IsNot Nothing Then w = Math.Max(w, CStr(cell.mValue).Length)
            Next
            ColumnWidth = Math.Max(w, 1)
        End Sub
        ' Copies the used part of the block to the clipboard as tab-separated text.
        Public Sub Copy()
            Dim sb As New Text.StringBuilder
            For r As Integer = Row1 To Math.Min(Row2, Sheet.UsedRows)
                For c As Integer = Col1 To Math.Min(Col2, Sheet.UsedColumns)
                    If c > Col1 Then sb.Append(ControlChars.Tab)
                    Dim cell As Range = Nothing
                    If Sheet.Data.TryGetValue(Worksheet.Key(r, c), cell) Then sb.Append(cell.mValue)
                Next
                sb.Append(vbCrLf)
            Next
            ' Only the text of cells up to the used row and column is copied, not formats. An
            ' empty result still puts a lone line break on the clipboard.
            Clipboard.SetText(If(sb.Length = 0, vbCrLf, sb.ToString))
        End Sub
        Public Overrides Function ToString() As String
            Return Sheet.Name & "!R" & Row1 & "C" & Col1 & ":R" & Row2 & "C" & Col2
        End Function
    End Class

    Public Class Chart
        Private ReadOnly Book As Workbook
        Public Property Name As String
        Public Property SizeWithWindow As Boolean
        Public Property HasTitle As Boolean
        Public Property HasLegend As Boolean = True
        Public ReadOnly Property ChartTitle As New TextElement
        Public ReadOnly Property PlotArea As New PlotArea
        Public ReadOnly Property Legend As New Legend
        Public ReadOnly Property SeriesCollection As New SeriesCollection
        Private ReadOnly AxisList As New Dictionary(Of Integer, Axis)
        Friend Sub New(ByVal _Book As Workbook, ByVal _Name As String)
            Book = _Book
            Name = _Name
        End Sub
        ''' <summary>
        ''' Activating a chart sheet does nothing here; in Excel it makes the chart the active
        ''' sheet.
        ''' </summary>
        Public Sub Activate()
        End Sub
        ''' <summary>Type 1 category (X), 2 value (Y); group 1 primary, 2 secondary, which exists only when a series is on it.</summary>
        Public Function Axes(ByVal Type As Object, Optional ByVal AxisGroup As Object = XlAxisGroup.xlPrimary) As Object
            Dim g As Integer = CInt(AxisGroup)
            If g = 2 AndAlso Not SeriesCollection.Items.Any(Function(s) CInt(s.AxisGroup) = 2) Then Throw New InvalidOperationException("The chart has no secondary axis.")
            Dim k As Integer = CInt(Type) * 10 + g
            If Not AxisList.ContainsKey(k) Then AxisList(k) = New Axis
            Return AxisList(k)
        End Function
        Friend Function Describe() As String
            Dim sb As New Text.StringBuilder
            sb.Append("Title" & vbTab & If(HasTitle, ChartTitle.Text, "") & vbLf)
            For Each s As Series In SeriesCollection.Items
                sb.Append(String.Format("Series{0}{1}{0}X={2}{0}Y={3}{0}Type={4}{0}Marker={5}{6}", vbTab, s.Name, s.XValues, s.Values, s.ChartType, s.MarkerStyle, vbLf))
            Next
            For Each k As Integer In AxisList.Keys
                With AxisList(k)
                    sb.Append(String.Format("Axis{0}{1}{0}{2}{0}{3} to {4}{5}", vbTab, k, .AxisTitle.Text, .MinimumScale, .MaximumScale, vbLf))
                End With
            Next
            Return sb.ToString
        End Function
    End Class

    Public Class TextElement
        Public Property Text As String = ""
        Public ReadOnly Property Font As New Font
    End Class
    Public Class PlotArea
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Interior As New Interior
    End Class
    Public Class Legend
        Public Property Position As XlLegendPosition
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Border As New Border
    End Class
    Public Class Gridlines
        Public ReadOnly Property Border As New Border
    End Class
    Public Class TickLabels
        Public Property NumberFormat As String = "General"
        Public ReadOnly Property Font As New Font
    End Class

    Public Class Axis
        Public Property HasTitle As Boolean
        Public ReadOnly Property AxisTitle As New TextElement
        Public ReadOnly Property TickLabels As New TickLabels
        Public Property HasMajorGridlines As Boolean
        Public Property HasMinorGridlines As Boolean
        Public ReadOnly Property MajorGridlines As New Gridlines
        Public ReadOnly Property MinorGridlines As New Gridlines
        Public Property ScaleType As Object
        Public Property MinimumScaleIsAuto As Boolean = True
        Public Property MaximumScaleIsAuto As Boolean = True
        Public Property MinimumScale As Double
        Public Property MaximumScale As Double
        Public Property MajorTickMark As Object
        Public Property MinorTickMark As Object
        Public Property ReversePlotOrder As Boolean
        Public Property Crosses As Object
    End Class

    Public Class SeriesCollection
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Series)
        Public Function NewSeries() As Series
            Dim s As New Series(Me)
            Items.Add(s)
            Return s
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Series
            Get
                Return Items(Index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToArray.GetEnumerator
        End Function
    End Class

    Public Class Series
        Private ReadOnly Owner As SeriesCollection
        Public Property Name As String
        Public Property XValues As Object
        Public Property Values As Object
        Public Property ChartType As XlChartType
        Public Property MarkerStyle As XlMarkerStyle = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property AxisGroup As Object = XlAxisGroup.xlPrimary
        Public Property MarkerForegroundColor As Object
        Public Property MarkerBackgroundColor As Object
        Public Property MarkerSize As Object
        Public ReadOnly Property Border As New Border
        Friend Sub New(ByVal _Owner As SeriesCollection)
            Owner = _Owner
        End Sub
        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub
    End Class

End Namespace
