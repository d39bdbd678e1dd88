''' <summary>
''' Animation state of one graph tab: the date (or BMD node) shown, its range, the step and speed,
''' the data time window around the shown date, and the number of histogram intervals.
''' </summary>
Friend Class clsAnimationInfo
    Friend Property DateTime As Date = Date.Today
    Friend Property MinDate As Date = Date.Today
    Friend Property MaxDate As Date = Date.Today
    Friend Property NodeNum As Integer = 0
    Friend Property MaxNode As Integer = 0
    ''' <summary>Speed menu position (2 is the default, as checked at start)</summary>
    Friend Property Speed As Integer = 2
    ''' <summary>Animation step, minutes</summary>
    Friend Property TimeStep As Double = 60
    ''' <summary>Data window around DateTime; an index into clsSeries._TimeWindowMin (60 minutes, as TimeStep)</summary>
    Friend Property TimeWindow As enumTimeWindow = enumTimeWindow._1_Hour
    Friend Property ToolbarVisible As Boolean = False
    ''' <summary>Histogram intervals (bins)</summary>
    Friend Property NumIntervals As Integer = 10
End Class
