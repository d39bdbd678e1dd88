' Declares the designer-managed part of a form that gathers data series. It holds a series grid,
' lists of files, stations and parameter codes, combo boxes, split buttons and context menus for
' open, add, calculate and build actions. It also keeps fixed lists of option strings for axis,
' index, line style, symbol, width and size, plus flags and a criteria object. The constructor
' calls InitializeComponent before anything else. Dispose releases the components container and
' then always calls the base form's Dispose.
Imports WRDB.Table

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets event handlers in any part of this partial class bind to these controls
    ''' through Handles clauses. These fields have no initializers here, so each stays Nothing until
    ''' it is assigned.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents frameSeries As System.Windows.Forms.GroupBox
    Friend WithEvents dgSeries As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSeriesSelect As System.Windows.Forms.Button
    Friend WithEvents btnSeriesRemove As System.Windows.Forms.Button
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnFileClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnStationsSelect As System.Windows.Forms.Button
    Friend WithEvents lstStations As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboBranch As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnPCodesSelect As System.Windows.Forms.Button
    Friend WithEvents lstPCodes As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnCalculate As System.Windows.Forms.Button
    Friend WithEvents lblSeries As System.Windows.Forms.Label
    Friend WithEvents mnuCalc As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuCalcConst As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcSubtract As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcMovingAvg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcDailyAvg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcSine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcSepAdjust As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuCalcAdjust As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcSepAdd As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cboGraphType As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnFileOpen As WRDB.Controls.SplitButton
    Friend WithEvents mnuOpen As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOpenFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOpenTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAddLeft As WRDB.Controls.SplitButton
    Friend WithEvents mnuAdd As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddExisting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAddCreate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAddRight As WRDB.Controls.SplitButton
    Friend WithEvents mnuCalcScatterLinear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcScatterPower As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcScatterExponential As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcProbNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcProbLogNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcProbLogPearson As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCalcPCodeLimit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnTop As System.Windows.Forms.Button
    Friend WithEvents btnBottom As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents lblRefreshing As System.Windows.Forms.Label
    Friend WithEvents mnuBuild As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuToolsBuildSingle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sep11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsBuildMultiSP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuToolsBuildMultiP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnBuild As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuToolsBuildCalibrate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFiles As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuFilesClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFilesManageCal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCriteria As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel

    ''' <summary>
    ''' With no initializer, this starts at the enumeration's zero value until code assigns it.
    ''' </summary>
    Private GraphType As modGraph.enumGraphType
    ''' <summary>
    ''' Holds exactly two choices, "Left" and "Right", in that order, so "Left" is index 0 and
    ''' "Right" is index 1.
    ''' </summary>
    Private AxisList As New List(Of String)(New String() {"Left", "Right"})

    ''' <summary>
    ''' Index choices are strings "1" through "5", not numbers, so parsing is needed to use one as a
    ''' count or position.
    ''' </summary>
    Private IndexList As New List(Of String)(New String() {"1", "2", "3", "4", "5"})

    ''' <summary>
    ''' Hyphens become em dashes and periods become middle dots, so "-  -  -" turns into "—  —  —".
    ''' This must be declared before StyleList, because instance field initializers run in
    ''' declaration order and Split on an unset string would throw.
    ''' </summary>
    Private s As String = "None,----,-  -  -,.  .  .  .  .,-  .  -,- .  . -,Bars".Replace("-", "—").Replace(".", "·")
    Friend ShowOpen As Boolean = False
    ''' <summary>
    ''' Splitting on commas gives seven entries, from "None" at index 0 to "Bars" at index 6. The
    ''' dash and dot patterns lie between them, with spacing kept as written.
    ''' </summary>
    Private StyleList As New List(Of String)(s.Split(","c))
    ''' <summary>
    ''' Holds twelve symbol names, starting with "None" at index 0 and ending with "Box &amp;
    ''' Whisker" at index 11.
    ''' </summary>
    Private SymbolList As New List(Of String)(New String() {"None", "Circle", "Square", "Diamond", "Triangle", "Triangle Dn", "Star", "XCross", "Plus", "HDash", "VDash", "Box & Whisker"})
    ''' <summary>
    ''' Width choices run from "0" to "5" as strings, so index and value match. For example, index 3
    ''' is "3".
    ''' </summary>
    Private WidthList As New List(Of String)(New String() {"0", "1", "2", "3", "4", "5"})
    ''' <summary>
    ''' Size choices skip values above 6: after "6" come "8", "10", "12", "14" and "16", eleven
    ''' entries in all. Index no longer equals value, so index 6 is "8".
    ''' </summary>
    Private SizeList As New List(Of String)(New String() {"1", "2", "3", "4", "5", "6", "8", "10", "12", "14", "16"})
    ''' <summary>
    ''' Starts False for each new form instance.
    ''' </summary>
    Private IsClosing As Boolean = False
    ''' <summary>
    ''' Each form instance creates its own criteria object, so separate instances do not share
    ''' criteria state.
    ''' </summary>
    Private MoreCriteria As New clsMoreCriteria

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the components
        ' container throws.
        Try
            ' Managed components are released only when disposing is True, meaning Dispose was
            ' called rather than finalization. The Nothing check covers a form that never created
            ' a components container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
