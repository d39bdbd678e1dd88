' Shows one of three data sources as a read-only grid: the curves of a graph tab, the records of a
' data source, or a GIS shapefile's attribute table. Callers hand in the source through the Set
' methods, and Refresh rebuilds the grid from nothing, taking the graph tab first, then the data
' source, then the shapefile. Loading restores the saved window position, wraps the grid in a
' DGVEditor and calls Refresh. Closing saves the position and clears TableForm. For graph tabs,
' AddSeries appends one X/Y column pair per curve.
Imports WRDB.Controls
Imports WRDB.DataSource

Public Class frmTable

    Dim dgvTable As DGVEditor
    Private GraphTab As clsGraphTab = Nothing
    Private DataSource As clsData = Nothing
    Private GISShapefile As MapWinGIS.Shapefile

    Private Sub frmTable_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
        ' Clears the TableForm reference so it no longer points at this closed form.
        TableForm = Nothing
    End Sub

    Private Sub frmTable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            GetWindowPos("WRDBGRAPH", Me)

            dgvTable = New DGVEditor(dgTable)

            Me.Refresh()

        Catch ex As Exception
            ErrorMsg(, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The three setters only store a reference, and the grid does not change until Refresh is
    ''' called.
    ''' </summary>
    Friend Sub SetGraphTab(ByRef _GraphTab As clsGraphTab)
        GraphTab = _GraphTab
    End Sub

    Friend Sub SetDataSource(ByRef _DataSource As clsData)
        DataSource = _DataSource
    End Sub

    Friend Sub SetShapeFile(ByRef _GISShapeFile As MapWinGIS.Shapefile)
        GISShapefile = _GISShapeFile
    End Sub

    Friend Overloads Sub Refresh()
        With dgTable
            ' Clearing both columns and rows first means repeated calls rebuild the grid instead
            ' of adding columns to the old ones.
            .Columns.Clear()
            .Rows.Clear()

            .ReadOnly = True 'Otherwise, edits to rows are retained in the table
            .AllowUserToOrderColumns = False
            .ColumnHeadersVisible = True
            .RowHeadersVisible = True

            .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .DefaultCellStyle.Font = New Drawing.Font(.DefaultCellStyle.Font.FontFamily, 8)
            .ColumnHeadersDefaultCellStyle.Font = New Drawing.Font(.DefaultCellStyle.Font, FontStyle.Bold)

            ' Only one source is shown: a set graph tab wins over a data source, which wins over a
            ' shapefile.
            If (GraphTab IsNot Nothing) AndAlso (GraphTab.Series IsNot Nothing) Then
                Dim s As Integer
                Dim Series As clsSeries

                ' Captions are one-based, so the series at index 0 becomes "Series 1". A series
                ' whose table is a calibration table gets a second pair, "Series 1 (Meas)", for
                ' its measured curve.
                For s = 0 To GraphTab.Series.Count - 1
                    Series = GraphTab.Series(s)
                    AddSeries(Series.ZedCurve, "Series " & s + 1)
                    If Series.Table IsNot Nothing AndAlso Series.Table.TableType = clsTable.enumTableType.Calibration Then
                        AddSeries(Series.ZedCurveMeas, "Series " & s + 1 & " (Meas)")
                    End If
                Next

            ElseIf DataSource IsNot Nothing Then
                Dim j As Integer
                Dim Items() As String

                ' Rewinding makes the listing start at the first record even if the source was
                ' already read.
                DataSource.Rewind()

                For Each Name As String In DataSource.FieldNames
                    .Columns.Add(Name, Name)
                Next

                ' The loop ends when Read returns False or NumRead goes past 10000. Because And is
                ' used, Read is called before the count is checked.
                While DataSource.Read() And (DataSource.NumRead <= 10000) 'Omit long lists
                    ' A new array is sized to the field count for each record and passed whole to
                    ' Rows.Add.
                    ReDim Items(DataSource.FieldNames.Count - 1)
                    For j = 0 To DataSource.FieldNames.Count - 1
                        Items(j) = DataSource.Items(j)
                    Next
                    .Rows.Add(Items)
                End While

            ElseIf GISShapefile IsNot Nothing Then
                Dim Field As Integer
                Dim shp As Integer

                For Field = 0 To GISShapefile.NumFields - 1
                    .Columns.Add(GISShapefile.Field(Field).Name, GISShapefile.Field(Field).Name)
                Next

                For shp = 0 To GISShapefile.NumShapes - 1
                    ' The cells of the new last row are filled by field index, which matches
                    ' column index because the columns were added in field order.
                    .Rows.Add()
                    For Field = 0 To GISShapefile.NumFields - 1
                        .Rows(.RowCount - 1).Cells(Field).Value = GISShapefile.CellValue(Field, shp)
                    Next
                Next
            End If

            Dim i As Integer
            ' Every column is set to not sortable, so rows stay in the order they were read or
            ' plotted.
            For i = 0 To dgTable.ColumnCount - 1
                .Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Next

        End With 'dgTable

    End Sub

    ''' <summary>
    ''' Appends an X and a Y column for one curve and raises RowCount to at least its point count.
    ''' With curves of 50 and 80 points there are 80 rows, and rows 50 to 79 of the first pair stay
    ''' empty.
    ''' </summary>
    Private Sub AddSeries(ByVal crv As ZedGraph.LineItem, Caption As String)

        With dgTable
            .ColumnCount += 2
            .RowCount = Math.Max(.RowCount, crv.NPts)

            Dim c As DataGridViewColumn
            c = .Columns(dgTable.ColumnCount - 2)
            With c
                .HeaderText = Caption & vbCr & Choose(GraphTab.GraphType + 1, "Date-Time", IIf(GraphTab.ProfileXPlot = clsGraphTab.enumProfileXPlot.RiverMile, "River Mile", "Segment No."), crv.Label.Text)
                ' The header is reset to the caption alone, and the Select below adds the X label
                ' on a second line after a carriage return.
                .HeaderText = Caption

                ' Time series show X as dates in the program's format. Profiles show N2 for river
                ' miles and N1 for segment numbers. Other types, such as XY plots, take the X axis
                ' title from ActiveGraphTab.
                Select Case GraphTab.GraphType
                    Case enumGraphType.TimeSeries
                        .HeaderText &= vbCr & "Date-Time"
                        .ValueType = GetType(Date)
                        .DefaultCellStyle.Format = MyDateTimeFormat()

                    Case enumGraphType.Profile
                        .HeaderText &= vbCr & IIf(GraphTab.ProfileXPlot = clsGraphTab.enumProfileXPlot.RiverMile, "River Mile", "Segment No.")
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = IIf(GraphTab.ProfileXPlot = clsGraphTab.enumProfileXPlot.RiverMile, "N2", "N1")
                    Case enumGraphType.DepthProfile
                        .HeaderText &= vbCr & crv.Label.Text
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N2"

                    Case Else
                        .HeaderText &= vbCr & ActiveGraphTab.Zed.GraphPane.XAxis.Title.Text
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N4"
                End Select
            End With 'c 

            ' For the Y column, depth profiles are labelled "Depth" with two decimals, and XY
            ' plots use the Y axis title.
            c = .Columns(dgTable.ColumnCount - 1)
            With c
                Select Case GraphTab.GraphType
                    Case enumGraphType.TimeSeries
                        .HeaderText = Caption & vbCr & crv.Label.Text
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N3"

                    Case enumGraphType.Profile
                        .HeaderText = Caption & vbCr & crv.Label.Text
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N3"

                    Case enumGraphType.DepthProfile
                        .HeaderText = Caption & vbCr & "Depth"
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N2"

                    Case enumGraphType.XYPlot
                        .HeaderText = Caption & vbCr & ActiveGraphTab.Zed.GraphPane.YAxis.Title.Text
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N4"

                    Case Else
                        .HeaderText = Caption & vbCr & crv.Label.Text
                        .ValueType = GetType(Double)
                        .DefaultCellStyle.Format = "N4"
                End Select
            End With

            Dim i As Integer
            Dim xp As Double
            Dim yp As Double
            For i = 0 To crv.NPts - 1
                xp = crv.Points(i).X
                yp = crv.Points(i).Y
                ' Time series X values are OLE Automation dates, so FromOADate turns them back
                ' into Date values. The fraction is the time of day, so .5 means noon.
                .Item(.ColumnCount - 2, i).Value = IIf(GraphTab.GraphType = enumGraphType.TimeSeries, Date.FromOADate(xp), xp)
                .Item(.ColumnCount - 1, i).Value = yp
            Next

        End With
    End Sub
End Class
