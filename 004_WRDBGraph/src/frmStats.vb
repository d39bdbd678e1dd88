''' <summary>
''' Shows per-series statistics for the active graph tab in a tree, with commands to expand,
''' collapse, copy, put statistics on the graph note, and format. Refresh turns each series'
''' StatsText lines of the form "Name: value" into child nodes and adds up totals. When more than
''' one series reported a count, it also adds a summary node. The copy and note commands rebuild
''' text from the tree through the recursive AddNodes, using "\n" and "\t" tokens. Top nodes are
''' added in the same order as ActiveGraphTab.Series, and the note command relies on that index
''' match.
''' </summary>
Public Class frmStats

    Private Sub frmStats_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SaveWindowPos("WRDBGRAPH", Me)
        ' Clears the shared reference so it no longer points to a closed form.
        StatsForm = Nothing
    End Sub

    Private Sub frmStats_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            GetWindowPos("WRDBGRAPH", Me)
            ' Builds the tree at once by calling the parameterless Refresh overload declared
            ' below.
            Me.Refresh()
        Catch ex As Exception
            ErrorMsg("", ex)
        End Try
    End Sub

    Friend Overloads Sub Refresh()
        Dim NumSeries, Count, LastSeriesCount As Integer
        Dim NonCalc, NonDet, Exceed As Integer
        Dim MinDate, MaxDate As DateTime
        Dim MinValue, MaxValue, MeanSum As Double

        NumSeries = 0
        Count = 0
        LastSeriesCount = 0
        NonCalc = 0
        NonDet = 0
        Exceed = 0
        ' Each limit starts at the opposite extreme so the first reported value replaces it;
        ' Double.MinValue is the most negative double.
        MinDate = DateTime.MaxValue
        MaxDate = DateTime.MinValue
        MinValue = Double.MaxValue
        MaxValue = Double.MinValue
        MeanSum = 0.0

        With Me.tvStats
            .Nodes.Clear()

            For Each s As clsSeries In ActiveGraphTab.Series
                Dim Label As String = s.Label
                If Not s.Table Is Nothing AndAlso s.Table.TableType = clsTable.enumTableType.Calibration Then Label = s.Table.Calibration.Name
                Dim ss, tmp() As String
                Dim tn As TreeNode = .Nodes.Add(Label)
                ' StatsText separates its lines with the two-character token \n, not a real
                ' newline.
                For Each ss In StringSplit(s.StatsText, "\n", False)
                    tn.Nodes.Add(ss)
                    ' Splitting on every colon also breaks apart the time inside a date value,
                    ' which is why the date cases rejoin tmp(1) and tmp(2).
                    tmp = ss.Split(":"c)
                    If tmp.Length >= 2 Then
                        Select Case tmp(0)
                            Case "Count"
                                ' Each Count line counts as one series. LastSeriesCount keeps that
                                ' series' count to weight its mean, so this assumes Count comes
                                ' before Mean Value.
                                Count += tmp(1)
                                LastSeriesCount = tmp(1)
                                NumSeries += 1
                            Case "Non-Calc"
                                NonCalc += tmp(1)
                            Case "Non-Det"
                                NonDet += tmp(1)
                            Case "Exceed"
                                Exceed += Val(tmp(1))
                            Case "Min Date"
                                Dim dt As DateTime = CDate(tmp(1) & ":" & tmp(2))
                                If dt < MinDate Then MinDate = dt
                            Case "Max Date"
                                Dim dt As DateTime = CDate(tmp(1) & ":" & tmp(2))
                                If dt > MaxDate Then MaxDate = dt
                            Case "Min Value"
                                MinValue = Math.Min(MinValue, Val(tmp(1)))
                            Case "Max Value"
                                MaxValue = Math.Max(MaxValue, Val(tmp(1)))
                            Case "Mean Value"
                                ' Weighting by count makes the summary mean the overall mean:
                                ' counts 10 and 30 with means 2 and 4 give (20 + 120) / 40 = 3.5.
                                MeanSum += CDbl(tmp(1)) * LastSeriesCount
                        End Select
                    End If
                Next
                tn = Nothing
            Next

            ' The summary appears only when at least two series reported a Count line.
            If NumSeries > 1 Then
                Dim tn As TreeNode = .Nodes.Add("Summary for All Series")
                ' The Min and Max Value lines are left out when no series reported Min Value.
                ' Math.Max(Count, 1) keeps the percentage defined at zero count; Exceed 5 of Count
                ' 40 shows 12.5%.
                Dim sum As String = String.Format("Num Series: {0}\n" & _
                                                  "Count: {1}\n" & _
                                                  "Non-Calc: {2}\n" & _
                                                  "Non-Det: {3}\n" & _
                                                  "Exceed: {4} ({10:N1}%)\n" & _
                                                  "Min Date: {5}\n" & _
                                                  "Max Date: {6}\n" & _
                                                  IIf(MinValue = Double.MaxValue, "", "Min Value: {7:N3}\n" & "Max Value: {8:N3}\n") & _
                                                  "Mean Value: {9:N3}", _
                                                  NumSeries, Count, NonCalc, NonDet, Exceed, _
                                                  MinDate.ToString(MyDateFormat), MaxDate.ToString(MyDateFormat), MinValue, MaxValue, MeanSum / Count, Exceed * 100 / Math.Max(Count, 1))
                Dim ss() As String = StringSplit(sum, "\n", False)
                For Each s As String In ss
                    tn.Nodes.Add(s)
                Next
                tn = Nothing
            End If

            .ExpandAll()
        End With
    End Sub

    Private Sub mnuStatsClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExpand.Click, mnuCollapse.Click, mnuCopy.Click, mnuNotes.Click, tbExpand.Click, tbCollapse.Click, tbCopy.Click, tbNotes.Click, mnuFormat.Click, tbFormat.Click
        With Me.tvStats
            If sender Is mnuExpand Or sender Is tbExpand Then
                .ExpandAll()
            ElseIf sender Is mnuCollapse Or sender Is tbCollapse Then
                .CollapseAll()
            ElseIf sender Is mnuCopy Or sender Is tbCopy Then
                Dim s As String = ""
                For Each TopNode As TreeNode In .Nodes
                    AddNodes(s, TopNode, True)
                    s &= "\n\n"
                Next
                Clipboard.Clear()
                ' Turns the literal \n and \t tokens into real line breaks and tabs for pasting.
                Clipboard.SetText(s.Replace("\n", vbNewLine).Replace("\t", vbTab))
            ElseIf sender Is mnuNotes Or sender Is tbNotes Then
                Dim s As String = ""
                For Each TopNode As TreeNode In .Nodes
                    ' Only a selected top-level node contributes, and it is written without its
                    ' own title.
                    If TopNode.IsSelected Then AddNodes(s, TopNode, False)
                Next
                If s = "" Then
                    WarningMsg("Please select a major node to identify the statistics to place on the graph note.")
                    Exit Sub
                End If
                ' Hides every series' statistics and the graph note so that only the chosen
                ' statistics are shown.
                For i As Integer = 0 To ActiveGraphTab.Series.Count - 1
                    ActiveGraphTab.Series(i).StatsVisible = False
                Next
                With ActiveGraphTab.GraphOptions
                    .NoteText = ""
                    .NoteVisible = False
                End With
                If .SelectedNode.Text = "Summary for All Series" Then
                    With ActiveGraphTab.GraphOptions
                        .NoteText = s
                        .NoteAlignment = enumNoteAlignment.Center
                        .NoteVisible = True
                    End With
                Else
                    For i As Integer = 0 To ActiveGraphTab.Series.Count - 1
                        ' Top node i matches Series(i) because Refresh adds one top node per
                        ' series in order. The summary node comes last, so this loop never matches
                        ' it.
                        If .Nodes(i).IsSelected Then
                            ActiveGraphTab.Series(i).StatsVisible = True
                            Exit For
                        End If
                    Next
                End If
            ElseIf sender Is mnuFormat Or sender Is tbFormat Then
                Dim fo As New frmOptions
                ' Opens the options dialog on its second tab.
                fo.TabControl1.SelectedIndex = 1
                fo.ShowDialog(Me)
                fo.Dispose()
                fo = Nothing
            End If
        End With
    End Sub

    Private Sub AddNodes(ByRef s As String, ByVal node As TreeNode, ByVal IncludeTopNodeName As Boolean)
        'Checks for once if it needs to be initialized, retaining value in memory: http://support.microsoft.com/kb/309214
        Static Level As Integer = 0
        ' Level is the current depth. It is shared by all recursive calls and restored on return,
        ' so each nested node gets one tab per level and the root gets none.
        For i As Integer = 0 To Level - 1
            s &= "\t"
        Next
        ' The root node's text is written only when requested; descendant nodes are always
        ' written.
        If IncludeTopNodeName Or Level > 0 Then
            s &= node.Text & "\n"
        End If
        Level += 1
        For Each n As TreeNode In node.Nodes
            AddNodes(s, n, IncludeTopNodeName)
        Next
        Level -= 1
    End Sub

End Class
