' Two series types fill ZedGraph curves with sorted result values from the series' table, then
' build `_StatsText`. The probability series plots each value against `modProbability.NormalInv`
' of its plotting position. The load-duration series plots each value against a percent position.
' Each `GetData` first calls the base `GetData`, then fills the curve and clears `_NeedsReload`.
' For calibration tables, the probability series also fills `_ZedCurveMeas`, which the `Table`
' setter inserts into the pane. Its label setter splits one label across both curves by appending
' the simulated and measured suffixes.
Imports WRDB.Data
Imports WRDB.Graph.modGraph
Imports ZedGraph
Imports System.ComponentModel

Friend Class clsSeriesProbability
    Inherits clsSeries

    Private _ProbOptions As enumProbOption

    ''' <summary>
    ''' The `ProbOption` setter also writes the pane's X axis title and direction, so the default
    ''' set here takes effect on the axis at construction.
    ''' </summary>
    Friend Sub New(ByRef Zed As ZedGraphControl)
        MyBase.New(Zed, enumGraphType.Probability)
        Me.LineType = enumLineType.None
        Me.SymbolType = enumSymbolType.Circle
        Me.ProbOption = modGraph.enumProbOption.LessThan_Incr
    End Sub

    Friend Overrides Sub GetDefaultLabel()
        If _Table.TableType <> clsTable.enumTableType.Calibration OrElse _
            _Table.Calibration.AutoSeriesPrefix = True Then
            Me.Label = String.Format("{0} at {1} Plotting Probs", _PCode, _StationID)
        Else
            Me.Label = _Table.Calibration.SeriesPrefix
        End If
    End Sub

    ''' <summary>
    ''' For calibration tables the getter strips the simulated suffix that the setter appends.
    ''' Example: setting "TSS" stores "TSS " plus that suffix, and the getter returns "TSS" again,
    ''' so rereading and resetting the label does not stack suffixes.
    ''' </summary>
    Public Overrides Property Label() As String
        Get
            If _Table Is Nothing OrElse _Table.TableType <> clsTable.enumTableType.Calibration Then
                Return MyBase.Label
            Else
                Return MyBase.Label.Replace(_Table.Calibration.LegendSuffixSimulated, "").Trim
            End If
        End Get
        Set(ByVal Value As String)
            If _Table Is Nothing OrElse _Table.TableType <> clsTable.enumTableType.Calibration Then
                MyBase.Label = Value
            Else
                ' An empty value leaves only the suffix as the legend text, without a leading
                ' space.
                _ZedCurve.Label.Text = IIf(Value = "", "", Value & " ") & _Table.Calibration.LegendSuffixSimulated
                _ZedCurveMeas.Label.Text = IIf(Value = "", "", Value & " ") & _Table.Calibration.LegendSuffixMeasured
            End If
        End Set
    End Property

    Public Overrides Property SymbolType() As enumSymbolType
        Get
            Return MyBase.SymbolType
        End Get
        Set(ByVal value As enumSymbolType)
            MyBase.SymbolType = value
            If _Table Is Nothing OrElse _Table.TableType <> clsTable.enumTableType.Calibration Then
            Else
                ' For calibration tables, symbols on the simulated curve are hidden whatever
                ' symbol type was chosen.
                _ZedCurve.Symbol.IsVisible = False
            End If
        End Set
    End Property

    Public Overrides Property Table() As clsTable
        Get
            Return MyBase.Table
        End Get
        Set(ByVal value As clsTable)
            MyBase.Table = value
            If _Table Is Nothing OrElse _Table.TableType <> clsTable.enumTableType.Calibration Then
            Else
                ' The measured curve goes in at index 1 of the pane's curve list, directly after
                ' the first curve.
                _Zed.GraphPane.CurveList.Insert(1, _ZedCurveMeas)
            End If
        End Set
    End Property

    <DisplayName("2a. Probability Option"), _
    Description("Controls how probabilities are plotted on the X Axis"), _
    Category("(Data)")> _
    Public Property ProbOption() As enumProbOption
        Get
            Return _ProbOptions
        End Get
        Set(ByVal value As enumProbOption)
            _ProbOptions = value
            Dim s As String = "Greater"
            ' Both LessThan options give "Less"; any other option gives "Greater".
            If _ProbOptions = enumProbOption.LessThan_Decr Or _ProbOptions = enumProbOption.LessThan_Incr Then s = "Less"

            _Zed.GraphPane.XAxis.Title.Text = String.Format("Probability Percent {0} Than", s)
            _Zed.GraphPane.XAxis.Scale.IsReverse = False
            ' Only the two Decr options reverse the X axis; the Incr options differ from them only
            ' in direction.
            If _ProbOptions = enumProbOption.LessThan_Decr Or _ProbOptions = enumProbOption.GreaterThan_Decr Then
                _Zed.GraphPane.XAxis.Scale.IsReverse = True
            End If

            ' A reload is needed because `AddPoints` reads the option when computing each point's
            ' probability.
            _NeedsReload = True
        End Set
    End Property

    Friend Overrides Sub GetData()
        MyBase.GetData()
        Dim max As Double
        Dim min As Double
        Dim avg As Double

        ' Both Station ID and PCode are required; otherwise the curves are left as they are, but
        ' `_NeedsReload` is still cleared below.
        If _StationID <> "" And _PCode <> "" Then
            If _Table.TableType = clsTable.enumTableType.Calibration Then
                _StatsText = String.Format("Station: {0}\nPCode: {1}", _StationID, _PCode)
                AddPoints(_Table.Calibration.GetData(_StationID, _PCode, clsCalibration.enumDataType.Simulated), _ZedCurve, min, max, avg)
                With _Table.Calibration.tblSimulated
                    ' `min`, `max` and `avg` are formatted here, before the measured call
                    ' overwrites them. The percent divides by at least 1, so an empty curve gives
                    ' 0%. Example: 3 exceedances in 12 points gives 25.0%.
                    _StatsText &= String.Format("\n*{0} Values*\nCount: {1}\nNon-Calc: {2}\nNon-Det: {3}\nExceed: {4} ({8:N1}%)\nMin Value: {5:N3}\nMax Value: {6:N3}\nMean Value: {7:N3}", _Table.Calibration.LegendSuffixSimulated, _ZedCurve.NPts, .NumNonCalc, .NumNonDetect, .NumExceed, min, max, avg, .NumExceed * 100 / Math.Max(_ZedCurve.NPts, 1))
                End With

                AddPoints(_Table.Calibration.GetData(_StationID, _PCode, clsCalibration.enumDataType.Measured), _ZedCurveMeas, min, max, avg)
                With _Table.Calibration.tblMeasured
                    _StatsText &= String.Format("\n*{0} Values*\nCount: {1}\nNon-Calc: {2}\nNon-Det: {3}\nExceed: {4} ({8:N1}%)\nMin Value: {5:N3}\nMax Value: {6:N3}\nMean Value: {7:N3}", _Table.Calibration.LegendSuffixMeasured, _ZedCurveMeas.NPts, .NumNonCalc, .NumNonDetect, .NumExceed, min, max, avg, .NumExceed * 100 / Math.Max(_ZedCurveMeas.NPts, 1))
                End With
            Else
                ' The numeric bounds passed are the full `Double` range, so no value is excluded
                ' by them.
                AddPoints(_Table.GetResults(_StationID, _PCode, #1/1/1000#, #1/1/1000#, Double.MinValue, Double.MaxValue, Double.MinValue, Double.MaxValue, Nothing, Nothing, Nothing, Nothing), _ZedCurve, min, max, avg)
                _StatsText = String.Format("Station: {0}\nPCode: {1}\nCount: {2}\nNon-Calc: {3}\nNon-Det: {4}\nExceed: {5} ({9:N1}%)\nMin Value: {6:N3}\nMax Value: {7:N3}\nMean Value: {8:N3}", _StationID, _PCode, _ZedCurve.NPts, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, min, max, avg, Table.NumExceed * 100 / Math.Max(_ZedCurve.NPts, 1))
            End If
        End If
        _NeedsReload = False
    End Sub

    ''' <summary>
    ''' Sorts the table's default view by Result and reads column 1 of each sorted row. This gives
    ''' ascending values with plotting position (i+1)/(n+1). Example with n=3: 0.25, 0.5, 0.75; for
    ''' GreaterThan options these become 0.75, 0.5, 0.25. Min, max and mean are returned through the
    ''' ByRef arguments.
    ''' </summary>
    Private Sub AddPoints(ByVal dt As DataTable, ByVal zc As LineItem, ByRef min As Double, ByRef max As Double, ByRef avg As Double)
        zc.Clear()
        dt.DefaultView.Sort = "Result"
        Dim sum As Double = 0
        Dim prob As Double
        ' The seeds are the `Single` extremes, so the first value read replaces both.
        min = Single.MaxValue
        max = Single.MinValue
        For i As Integer = 0 To dt.Rows.Count - 1
            Dim d As Double = dt.DefaultView(i).Item(1)
            sum += d
            min = Math.Min(min, d)
            max = Math.Max(max, d)
            prob = (i + 1) / (dt.Rows.Count + 1)
            If _ProbOptions = enumProbOption.GreaterThan_Decr Or _ProbOptions = enumProbOption.GreaterThan_Incr Then prob = 1 - prob
            zc.AddPoint(modProbability.NormalInv(prob), d)
            ' `DoEvents` lets the UI process messages during long loops.
            Application.DoEvents()
        Next
        ' With no points, all three statistics are reported as zero rather than the seed values.
        If zc.NPts = 0 Then
            min = 0.0F
            max = 0.0F
            avg = 0.0F
        Else
            avg = sum / zc.NPts
        End If
    End Sub

End Class

Friend Class clsSeriesFlowDuration
    Inherits clsSeries

    Friend Sub New(ByRef Zed As ZedGraphControl)
        MyBase.New(Zed, enumGraphType.FlowDuration)
        Me.LineType = enumLineType.Solid
        Me.SymbolType = enumSymbolType.None
    End Sub

    Friend Overrides Sub GetData()
        ' Calibration tables are not plotted here. The method returns before the base call,
        ' leaving the curve and `_NeedsReload` unchanged.
        If _Table.TableType = clsTable.enumTableType.Calibration Then
            Return
        End If
        MyBase.GetData()
        If _StationID <> "" And _PCode <> "" Then
            With ZedCurve
                .Clear()
                Dim sum As Double = 0
                Dim vmin As Single = Single.MaxValue
                Dim vmax As Single = Single.MinValue
                Dim vals As New List(Of Double)
                ' If the name matches neither a table nor a view, the method returns before the
                ' curve is cleared or the stats are set.
                If Not _Table.WRDBProject.DB.TableExists(_Table.TableName) And Not _Table.WRDBProject.DB.ViewExists(_Table.TableName) Then
                    Return
                End If
                ' Single quotes are doubled so IDs containing apostrophes stay inside the SQL
                ' string literals.
                Dim n As System.Data.Common.DbDataReader = _Table.WRDBProject.DB.ExecuteReader("SELECT RCode,Result FROM {0} WHERE Station_ID='{1}' AND PCode='{2}'", _Table.TableName, _StationID.Replace("'", "''"), _PCode.Replace("'", "''"))
                If n Is Nothing Then Exit Sub

                Dim val As Double
                While n.Read
                    ' Each raw RCode/Result pair goes through `GetResult`. Only rows for which it
                    ' returns True are plotted and counted in the sum, min and max.
                    If Table.GetResult(_StationID, _PCode, Date.MinValue, n.GetValue(0), n.GetValue(1), val) Then
                        vals.Add(val)
                        sum += val
                        vmin = Math.Min(vmin, val)
                        vmax = Math.Max(vmax, val)
                    End If
                    Application.DoEvents()
                End While
                n.Close()
                n = Nothing

                vals.Sort()

                Dim pct As Double
                For i As Integer = 0 To vals.Count - 1
                    ' Percent runs from 100 at the smallest value down to 0 at the largest.
                    ' Example with 5 values: i=0 gives 100, i=2 gives 50, i=4 gives 0. A single
                    ' value gives 100, because the divisor is raised to 1.
                    pct = Math.Round(100 - CType(i, Double) / Math.Max(vals.Count - 1, 1) * 100, 3)
                    .AddPoint(pct, vals(i))
                    Application.DoEvents()
                Next
                If .NPts = 0 Then
                    vmin = 0
                    vmax = 0
                End If
                _StatsText = String.Format("Station: {0}\nPCode: {1}\nCount: {2}\nNon-Calc: {3}\nNon-Det: {4}\nExceed: {5} ({9:N1}%)\nMin Value: {6:N3}\nMax Value: {7:N3}\nMean Value: {8:N3}", _StationID, _PCode, .NPts, Table.NumNonCalc, Table.NumNonDetect, Table.NumExceed, vmin, vmax, sum / Math.Max(.NPts, 1), Table.NumExceed * 100 / Math.Max(.NPts, 1))
            End With
            ' The label is written through `MyBase` and rebuilt on every successful load,
            ' replacing any label set earlier.
            MyBase.Label = String.Format("{0} at {1} Load-Duration", _PCode, _StationID)
        End If
        _NeedsReload = False
    End Sub
End Class
