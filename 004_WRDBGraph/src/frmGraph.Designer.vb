Partial Class frmGraph
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGraph))
        Me.mnuMain = New WRDB.Controls.MenuStripEx()
        Me.mnuToolbars = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTbMain = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTbText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTbStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTbAnim = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCustomize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveGroup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileSaveGroupAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenLast = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpenTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileReplace = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileOpenExternal = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileCalibration = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileExcel = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileImage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileArchive = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileMovie = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFilePrintSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilePrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuFileRecent = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewZoomPrev = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomLimits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewZoomMode = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoomH = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoomV = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoomB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuZoomA = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep5 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewAnimate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewAnimateSpeed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnimateSlowest = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnimateSlow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnimateMedium = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnimateFast = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAnimateFastest = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewGridlines = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewLegend = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewData = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewProperties = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewToolbars = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolbarMain = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolbarText = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolbarStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolbarAnim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewTabs = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabRemoveAllButThis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabRemoveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTabRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabMoveBeg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabMoveLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabMoveRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabMoveEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTabApplyAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDraw = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawArrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawEllipse = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawTextbox = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDrawColor = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuDrawDeleteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawHideAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDrawShowAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphType = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTimeSeries = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphLongitudinal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphDepth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphScatter = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphHistogram = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphProbability = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphFlowDuration = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTimeRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR4Hr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR12Hr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR1Dy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR3Dy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR1Wk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR2Wk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR1Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR2Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR3Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR6Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR1Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR2Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR3Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR5Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR10Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR20Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR30Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR40Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR50Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR75Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTR100Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphPlotVersus = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphPlotRM = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphPlotSeg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRMileRange = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM01 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM05 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM75 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM100 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM150 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM250 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphRM500 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphDateTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTimeWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW0Mn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW1Mn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW5Mn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW15Mn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW30Mn = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW1Hr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW2Hr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW6Hr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW12Hr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW1Dy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW3Dy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW1Wk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW2Wk = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW1Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW3Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW6Mo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTW1Yr = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphTWAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGraphIntervals = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsManage = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep7 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsBuild = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsBuildSingle = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsBuildMultiSP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsBuildMultiP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsBuildCalib = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsAnnotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsAnnotateTitles = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsAnnotateStats = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsAnnotateLimits = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsCalc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcConst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcSubtract = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep8 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCalcMovingAvg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcDailyAvg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcSine = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep12 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsGIS = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep10 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpContents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpWhatsThis = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sep9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpEMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpUpdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbMain = New WRDB.Controls.ToolStripEx()
        Me.tbNewGroup = New System.Windows.Forms.ToolStripButton()
        Me.tbOpenGroup = New System.Windows.Forms.ToolStripButton()
        Me.tbSave = New System.Windows.Forms.ToolStripButton()
        Me.tbSaveAs = New System.Windows.Forms.ToolStripButton()
        Me.tbOpenLast = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tbClose = New System.Windows.Forms.ToolStripButton()
        Me.tbReplace = New System.Windows.Forms.ToolStripButton()
        Me.tbExtData = New System.Windows.Forms.ToolStripButton()
        Me.tbCalib = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbCopy = New System.Windows.Forms.ToolStripButton()
        Me.tbRefresh = New System.Windows.Forms.ToolStripButton()
        Me.tbImage = New System.Windows.Forms.ToolStripButton()
        Me.tbExcel = New System.Windows.Forms.ToolStripButton()
        Me.tbMovie = New System.Windows.Forms.ToolStripButton()
        Me.tbArchive = New System.Windows.Forms.ToolStripButton()
        Me.tbPageSetup = New System.Windows.Forms.ToolStripButton()
        Me.tbPrint = New System.Windows.Forms.ToolStripButton()
        Me.toolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbZoomPrev = New System.Windows.Forms.ToolStripButton()
        Me.tbZoomLimits = New System.Windows.Forms.ToolStripButton()
        Me.tbZoomAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbSeries = New System.Windows.Forms.ToolStripButton()
        Me.tbOptions = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbDraw = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbDrawArrow = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDrawLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDrawBox = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDrawEllipse = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDrawTextbox = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbDrawDeleteAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDrawHideAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDrawShowAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGridlines = New System.Windows.Forms.ToolStripButton()
        Me.tbLegend = New System.Windows.Forms.ToolStripButton()
        Me.tbTable = New System.Windows.Forms.ToolStripButton()
        Me.tbStats = New System.Windows.Forms.ToolStripButton()
        Me.tbGIS = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbGraphType = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbGraphTimeSeries = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphLongitudinal = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphDepth = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphWidth = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphScatter = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphHistogram = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphProbability = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbGraphFlowDuration = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbTimeRange = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbPlotVersus = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tbPlotVsRM = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbPlotVsSeg = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbRMileRange = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem25 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem26 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem27 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem28 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem29 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem30 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem31 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem32 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem33 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem34 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbDateTime = New System.Windows.Forms.ToolStripButton()
        Me.tbTimeWindow = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem35 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem36 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem37 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem38 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem39 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem40 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem41 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem42 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem43 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem44 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem45 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem46 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem47 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem48 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem49 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem50 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem51 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem52 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbIntervals = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbWhatsThis = New System.Windows.Forms.ToolStripButton()
        Me.tbHelp = New System.Windows.Forms.ToolStripButton()
        Me.tbTabs = New System.Windows.Forms.ToolStripDropDownButton()
        Me.statusMain = New System.Windows.Forms.StatusStrip()
        Me.Statusbar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.ilTabGraph = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuTabGraph = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTabGraphAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphRemoveAllButThis = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphRemoveAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTabGraphRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphMoveBeg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphMoveLeft = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphMoveRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTabGraphMoveEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTabGraphApplyAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbAnim = New WRDB.Controls.ToolStripEx()
        Me.tbAnimClose = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimAvi = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimSpeed = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SlowestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SlowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MediumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FastToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FastestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbAnimEnd = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimNext = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimPlay = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimPause = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimPrev = New System.Windows.Forms.ToolStripButton()
        Me.tbAnimBeg = New System.Windows.Forms.ToolStripButton()
        Me.trkAnim = New System.Windows.Forms.TrackBar()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.splitMain = New WRDB.Controls.CollapsibleSplitter()
        Me.TabGraph = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.tabProperties = New Dotnetrix.Controls.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.splitProperties = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lstSeries = New System.Windows.Forms.CheckedListBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnManage = New System.Windows.Forms.Button()
        Me.pgSeries = New System.Windows.Forms.PropertyGrid()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.pgGraphOptions = New System.Windows.Forms.PropertyGrid()
        Me.Axes = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboAxis = New System.Windows.Forms.ComboBox()
        Me.cboAxisIndex = New System.Windows.Forms.ComboBox()
        Me.pgAxes = New System.Windows.Forms.PropertyGrid()
        Me.mnuMain.SuspendLayout()
        Me.mnuToolbars.SuspendLayout()
        Me.tbMain.SuspendLayout()
        Me.statusMain.SuspendLayout()
        Me.mnuTabGraph.SuspendLayout()
        Me.tbAnim.SuspendLayout()
        CType(Me.trkAnim, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.TabGraph.SuspendLayout()
        Me.tabProperties.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.splitProperties.Panel1.SuspendLayout()
        Me.splitProperties.Panel2.SuspendLayout()
        Me.splitProperties.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.Axes.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.ClickThrough = True
        Me.mnuMain.ContextMenuStrip = Me.mnuToolbars
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuView, Me.mnuDraw, Me.mnuGraph, Me.mnuTools, Me.mnuHelp})
        Me.mnuMain.Location = New System.Drawing.Point(0, 0)
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.Size = New System.Drawing.Size(697, 24)
        Me.mnuMain.TabIndex = 0
        Me.mnuMain.Text = "MainMenu"
        '
        'mnuToolbars
        '
        Me.mnuToolbars.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTbMain, Me.mnuTbText, Me.mnuTbStatus, Me.mnuTbAnim, Me.ToolStripSeparator10, Me.mnuCustomize})
        Me.mnuToolbars.Name = "mnuToolbars"
        Me.mnuToolbars.Size = New System.Drawing.Size(214, 120)
        Me.mnuToolbars.Text = "Toolbar Visibility"
        '
        'mnuTbMain
        '
        Me.mnuTbMain.Checked = True
        Me.mnuTbMain.CheckOnClick = True
        Me.mnuTbMain.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTbMain.Name = "mnuTbMain"
        Me.mnuTbMain.Size = New System.Drawing.Size(213, 22)
        Me.mnuTbMain.Text = "&Toolbar"
        '
        'mnuTbText
        '
        Me.mnuTbText.Checked = True
        Me.mnuTbText.CheckOnClick = True
        Me.mnuTbText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTbText.Name = "mnuTbText"
        Me.mnuTbText.Size = New System.Drawing.Size(213, 22)
        Me.mnuTbText.Text = "T&oolbar Text"
        '
        'mnuTbStatus
        '
        Me.mnuTbStatus.Checked = True
        Me.mnuTbStatus.CheckOnClick = True
        Me.mnuTbStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTbStatus.Name = "mnuTbStatus"
        Me.mnuTbStatus.Size = New System.Drawing.Size(213, 22)
        Me.mnuTbStatus.Text = "&Statusbar"
        '
        'mnuTbAnim
        '
        Me.mnuTbAnim.Checked = True
        Me.mnuTbAnim.CheckOnClick = True
        Me.mnuTbAnim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuTbAnim.Name = "mnuTbAnim"
        Me.mnuTbAnim.Size = New System.Drawing.Size(213, 22)
        Me.mnuTbAnim.Text = "&Animation"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(210, 6)
        '
        'mnuCustomize
        '
        Me.mnuCustomize.Image = My.Resources.Resources.PropertiesHS
        Me.mnuCustomize.Name = "mnuCustomize"
        Me.mnuCustomize.Size = New System.Drawing.Size(213, 22)
        Me.mnuCustomize.Text = "Customize Main Toolbar..."
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileNew, Me.mnuFileOpenGroup, Me.mnuFileSaveGroup, Me.mnuFileSaveGroupAs, Me.mnuFileOpenLast, Me.Sep1, Me.mnuFileData, Me.Sep2, Me.mnuFileExcel, Me.mnuFileImage, Me.mnuFileArchive, Me.mnuFileMovie, Me.ToolStripSeparator16, Me.mnuFilePrintSetup, Me.mnuFilePrint, Me.Sep3, Me.mnuFileRecent, Me.mnuFileExit})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Size = New System.Drawing.Size(37, 20)
        Me.mnuFile.Text = "&File"
        Me.mnuFile.ToolTipText = "Open, save, and print data and graph"
        '
        'mnuFileNew
        '
        Me.mnuFileNew.Image = My.Resources.Resources.NewReportHS
        Me.mnuFileNew.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuFileNew.Name = "mnuFileNew"
        Me.mnuFileNew.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.mnuFileNew.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileNew.Text = "&New Graph..."
        Me.mnuFileNew.ToolTipText = "Close all files and tables and clear all tabs, then create a new graph optionally" & _
            " based on a previously saved template file"
        '
        'mnuFileOpenGroup
        '
        Me.mnuFileOpenGroup.Image = My.Resources.Resources.Book_openHS
        Me.mnuFileOpenGroup.Name = "mnuFileOpenGroup"
        Me.mnuFileOpenGroup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuFileOpenGroup.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileOpenGroup.Text = "&Open Graph File..."
        Me.mnuFileOpenGroup.ToolTipText = "Open graph file that describes the data files/tables," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "graph tabs," &
            " and and series that were previously saved; " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "can also be used to open additio" & _
            "nal data files or tables"
        '
        'mnuFileSaveGroup
        '
        Me.mnuFileSaveGroup.Image = CType(resources.GetObject("mnuFileSaveGroup.Image"), System.Drawing.Image)
        Me.mnuFileSaveGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileSaveGroup.Name = "mnuFileSaveGroup"
        Me.mnuFileSaveGroup.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.mnuFileSaveGroup.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileSaveGroup.Text = "&Save Graph File"
        Me.mnuFileSaveGroup.ToolTipText = "Save active data files/tables, graph tabs, and series to the previously named Gra" & _
            "ph file"
        '
        'mnuFileSaveGroupAs
        '
        Me.mnuFileSaveGroupAs.Image = My.Resources.Resources.SaveAllHS
        Me.mnuFileSaveGroupAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileSaveGroupAs.Name = "mnuFileSaveGroupAs"
        Me.mnuFileSaveGroupAs.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.mnuFileSaveGroupAs.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileSaveGroupAs.Text = "Save Graph &As..."
        Me.mnuFileSaveGroupAs.ToolTipText = "Save active data files/tables, graph tabs, and series to a new Graph file"
        '
        'mnuFileOpenLast
        '
        Me.mnuFileOpenLast.Image = My.Resources.Resources.PreviousPageHS
        Me.mnuFileOpenLast.Name = "mnuFileOpenLast"
        Me.mnuFileOpenLast.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.L), System.Windows.Forms.Keys)
        Me.mnuFileOpenLast.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileOpenLast.Text = "Open &Last Graph"
        Me.mnuFileOpenLast.ToolTipText = "Open the group of files, tabs, and series " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "active when you last exited program"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(208, 6)
        '
        'mnuFileData
        '
        Me.mnuFileData.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpen, Me.mnuFileOpenTable, Me.mnuFileClose, Me.mnuFileReplace, Me.ToolStripSeparator18, Me.mnuFileOpenExternal, Me.ToolStripSeparator19, Me.mnuFileCalibration})
        Me.mnuFileData.Image = My.Resources.Resources.ShowRulelinesHS
        Me.mnuFileData.Name = "mnuFileData"
        Me.mnuFileData.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileData.Text = "&Data Files && Tables"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Image = My.Resources.Resources.Open
        Me.mnuFileOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.mnuFileOpen.Size = New System.Drawing.Size(234, 22)
        Me.mnuFileOpen.Text = "Open Data &File..."
        Me.mnuFileOpen.ToolTipText = "Open another data file (.bmd,.db, .dbf,.txt,.csv) that contains data to be plotte" & _
            "d"
        '
        'mnuFileOpenTable
        '
        Me.mnuFileOpenTable.Image = My.Resources.Resources.OpenTable
        Me.mnuFileOpenTable.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileOpenTable.Name = "mnuFileOpenTable"
        Me.mnuFileOpenTable.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.mnuFileOpenTable.Size = New System.Drawing.Size(234, 22)
        Me.mnuFileOpenTable.Text = "Open Data &Table..."
        Me.mnuFileOpenTable.ToolTipText = "Open another WRDB or other table or data file (.mdb,.xls*,.fdb,.sdb,.sdf) using ad" & _
            "vanced form"
        '
        'mnuFileClose
        '
        Me.mnuFileClose.Image = My.Resources.Resources.Close
        Me.mnuFileClose.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuFileClose.Name = "mnuFileClose"
        Me.mnuFileClose.Size = New System.Drawing.Size(234, 22)
        Me.mnuFileClose.Text = "&Close Data Tables..."
        Me.mnuFileClose.ToolTipText = "Select data files/tables to close"
        '
        'mnuFileReplace
        '
        Me.mnuFileReplace.Image = My.Resources.Resources.IndentHS
        Me.mnuFileReplace.Name = "mnuFileReplace"
        Me.mnuFileReplace.Size = New System.Drawing.Size(234, 22)
        Me.mnuFileReplace.Text = "&Replace Data Table..."
        Me.mnuFileReplace.ToolTipText = "Replace an open data table without redefining series"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(231, 6)
        '
        'mnuFileOpenExternal
        '
        Me.mnuFileOpenExternal.Image = My.Resources.Resources.OpenSelectedItemHS
        Me.mnuFileOpenExternal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFileOpenExternal.Name = "mnuFileOpenExternal"
        Me.mnuFileOpenExternal.Size = New System.Drawing.Size(234, 22)
        Me.mnuFileOpenExternal.Text = "Manage &External Databases..."
        Me.mnuFileOpenExternal.ToolTipText = "Manage database connections to external tables"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(231, 6)
        '
        'mnuFileCalibration
        '
        Me.mnuFileCalibration.Image = My.Resources.Resources.compareversionsHS
        Me.mnuFileCalibration.Name = "mnuFileCalibration"
        Me.mnuFileCalibration.Size = New System.Drawing.Size(234, 22)
        Me.mnuFileCalibration.Text = "&Manage Calibration Datasets..."
        Me.mnuFileCalibration.ToolTipText = "Open Calibration Dataset Manager form"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Size = New System.Drawing.Size(208, 6)
        '
        'mnuFileExcel
        '
        Me.mnuFileExcel.Image = My.Resources.Resources.Excel
        Me.mnuFileExcel.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuFileExcel.Name = "mnuFileExcel"
        Me.mnuFileExcel.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.mnuFileExcel.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileExcel.Text = "Send to E&xcel..."
        Me.mnuFileExcel.ToolTipText = "Start up Microsoft Excel and create a new document containing the current data a" & _
            "nd graph"
        '
        'mnuFileImage
        '
        Me.mnuFileImage.Image = My.Resources.Resources.TaskHS
        Me.mnuFileImage.Name = "mnuFileImage"
        Me.mnuFileImage.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileImage.Text = "Send &Image to..."
        Me.mnuFileImage.ToolTipText = resources.GetString("mnuFileImage.ToolTipText")
        '
        'mnuFileArchive
        '
        Me.mnuFileArchive.Image = My.Resources.Resources.MoveToFolderHS
        Me.mnuFileArchive.Name = "mnuFileArchive"
        Me.mnuFileArchive.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileArchive.Text = "Send to Arc&hive..."
        Me.mnuFileArchive.ToolTipText = "Send the graph file and all associated data files to an archive (zip) file"
        '
        'mnuFileMovie
        '
        Me.mnuFileMovie.Image = My.Resources.Resources.RecolorPictureHS
        Me.mnuFileMovie.Name = "mnuFileMovie"
        Me.mnuFileMovie.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileMovie.Text = "Save Animation &Movie..."
        Me.mnuFileMovie.ToolTipText = "Save animation as an AVI animation that can be played on any computer"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(208, 6)
        '
        'mnuFilePrintSetup
        '
        Me.mnuFilePrintSetup.Image = My.Resources.Resources.PrintSetupHS
        Me.mnuFilePrintSetup.Name = "mnuFilePrintSetup"
        Me.mnuFilePrintSetup.Size = New System.Drawing.Size(211, 22)
        Me.mnuFilePrintSetup.Text = "Page Se&tup..."
        Me.mnuFilePrintSetup.ToolTipText = "Specify printer and page settings"
        '
        'mnuFilePrint
        '
        Me.mnuFilePrint.Image = CType(resources.GetObject("mnuFilePrint.Image"), System.Drawing.Image)
        Me.mnuFilePrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuFilePrint.Name = "mnuFilePrint"
        Me.mnuFilePrint.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.mnuFilePrint.Size = New System.Drawing.Size(211, 22)
        Me.mnuFilePrint.Text = "&Print Graph"
        Me.mnuFilePrint.ToolTipText = "Print this graph to a specified printer"
        '
        'Sep3
        '
        Me.Sep3.Name = "Sep3"
        Me.Sep3.Size = New System.Drawing.Size(208, 6)
        '
        'mnuFileRecent
        '
        Me.mnuFileRecent.Image = My.Resources.Resources.PushpinHS
        Me.mnuFileRecent.Name = "mnuFileRecent"
        Me.mnuFileRecent.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileRecent.Text = "R&ecent Files"
        Me.mnuFileRecent.ToolTipText = "Display recently used tables and files"
        '
        'mnuFileExit
        '
        Me.mnuFileExit.Image = My.Resources.Resources.StopHS
        Me.mnuFileExit.Name = "mnuFileExit"
        Me.mnuFileExit.Size = New System.Drawing.Size(211, 22)
        Me.mnuFileExit.Text = "E&xit WRDB Graph"
        Me.mnuFileExit.ToolTipText = "Exit application"
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewCopy, Me.mnuViewRefresh, Me.Sep4, Me.mnuViewZoomPrev, Me.mnuViewZoomLimits, Me.mnuViewZoomAll, Me.mnuViewZoomMode, Me.Sep5, Me.mnuViewAnimate, Me.mnuViewAnimateSpeed, Me.Sep6, Me.mnuViewGridlines, Me.mnuViewLegend, Me.mnuViewData, Me.mnuViewStats, Me.ToolStripSeparator8, Me.mnuViewProperties, Me.mnuViewToolbars, Me.mnuViewTabs})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(44, 20)
        Me.mnuView.Text = "&View"
        Me.mnuView.ToolTipText = "Control view properties"
        '
        'mnuViewCopy
        '
        Me.mnuViewCopy.Image = CType(resources.GetObject("mnuViewCopy.Image"), System.Drawing.Image)
        Me.mnuViewCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuViewCopy.Name = "mnuViewCopy"
        Me.mnuViewCopy.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.mnuViewCopy.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewCopy.Text = "&Copy to Clipboard"
        Me.mnuViewCopy.ToolTipText = "Copy graph image to clipboard"
        '
        'mnuViewRefresh
        '
        Me.mnuViewRefresh.Image = My.Resources.Resources.RefreshDocViewHS
        Me.mnuViewRefresh.Name = "mnuViewRefresh"
        Me.mnuViewRefresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.mnuViewRefresh.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewRefresh.Text = "&Refresh Display"
        Me.mnuViewRefresh.ToolTipText = "Refresh graph using updated data in tables"
        '
        'Sep4
        '
        Me.Sep4.Name = "Sep4"
        Me.Sep4.Size = New System.Drawing.Size(224, 6)
        '
        'mnuViewZoomPrev
        '
        Me.mnuViewZoomPrev.Image = My.Resources.Resources.ZoomPrev
        Me.mnuViewZoomPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuViewZoomPrev.Name = "mnuViewZoomPrev"
        Me.mnuViewZoomPrev.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewZoomPrev.Text = "&Zoom Previous"
        Me.mnuViewZoomPrev.ToolTipText = "Redraw graph at previous extents"
        '
        'mnuViewZoomLimits
        '
        Me.mnuViewZoomLimits.Image = CType(resources.GetObject("mnuViewZoomLimits.Image"), System.Drawing.Image)
        Me.mnuViewZoomLimits.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewZoomLimits.ImageTransparentColor = System.Drawing.Color.Silver
        Me.mnuViewZoomLimits.Name = "mnuViewZoomLimits"
        Me.mnuViewZoomLimits.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewZoomLimits.Text = "Zoo&m Limits"
        Me.mnuViewZoomLimits.ToolTipText = "Redraw graph and set each axis limit to " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the last ma" & _
            "nually set min/max values"
        '
        'mnuViewZoomAll
        '
        Me.mnuViewZoomAll.Image = My.Resources.Resources.ZoomExtents
        Me.mnuViewZoomAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuViewZoomAll.Name = "mnuViewZoomAll"
        Me.mnuViewZoomAll.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewZoomAll.Text = "Z&oom All"
        Me.mnuViewZoomAll.ToolTipText = "Redraw graph at full extents of data"
        '
        'mnuViewZoomMode
        '
        Me.mnuViewZoomMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuZoomH, Me.mnuZoomV, Me.mnuZoomB, Me.mnuZoomA})
        Me.mnuViewZoomMode.Image = My.Resources.Resources.ZoomHS
        Me.mnuViewZoomMode.Name = "mnuViewZoomMode"
        Me.mnuViewZoomMode.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewZoomMode.Text = "Zoom/Pan Mod&e"
        '
        'mnuZoomH
        '
        Me.mnuZoomH.Name = "mnuZoomH"
        Me.mnuZoomH.Size = New System.Drawing.Size(129, 22)
        Me.mnuZoomH.Text = "&Horizontal"
        Me.mnuZoomH.ToolTipText = "Allow only horizontal zooming and panning"
        '
        'mnuZoomV
        '
        Me.mnuZoomV.Name = "mnuZoomV"
        Me.mnuZoomV.Size = New System.Drawing.Size(129, 22)
        Me.mnuZoomV.Text = "&Vertical"
        Me.mnuZoomV.ToolTipText = "Allow only vertical zooming and panning"
        '
        'mnuZoomB
        '
        Me.mnuZoomB.Name = "mnuZoomB"
        Me.mnuZoomB.Size = New System.Drawing.Size(129, 22)
        Me.mnuZoomB.Text = "&Both"
        Me.mnuZoomB.ToolTipText = "Allow both horizontal and vertical zooming and panning"
        '
        'mnuZoomA
        '
        Me.mnuZoomA.Name = "mnuZoomA"
        Me.mnuZoomA.Size = New System.Drawing.Size(129, 22)
        Me.mnuZoomA.Text = "&Auto"
        Me.mnuZoomA.ToolTipText = "Automatically set the zoom/pan mode depending on where you click on the graph:" & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "if near the Y axis, sets to Vertical, if near X axi" & _
            "s: Horizontal; otherwise Both"
        '
        'Sep5
        '
        Me.Sep5.Name = "Sep5"
        Me.Sep5.Size = New System.Drawing.Size(224, 6)
        '
        'mnuViewAnimate
        '
        Me.mnuViewAnimate.CheckOnClick = True
        Me.mnuViewAnimate.Image = CType(resources.GetObject("mnuViewAnimate.Image"), System.Drawing.Image)
        Me.mnuViewAnimate.Name = "mnuViewAnimate"
        Me.mnuViewAnimate.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.mnuViewAnimate.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewAnimate.Text = "&Animate"
        Me.mnuViewAnimate.ToolTipText = "Show toolbar to automatically increment time and animate profile graph"
        '
        'mnuViewAnimateSpeed
        '
        Me.mnuViewAnimateSpeed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAnimateSlowest, Me.mnuAnimateSlow, Me.mnuAnimateMedium, Me.mnuAnimateFast, Me.mnuAnimateFastest})
        Me.mnuViewAnimateSpeed.Image = CType(resources.GetObject("mnuViewAnimateSpeed.Image"), System.Drawing.Image)
        Me.mnuViewAnimateSpeed.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuViewAnimateSpeed.Name = "mnuViewAnimateSpeed"
        Me.mnuViewAnimateSpeed.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewAnimateSpeed.Text = "Animation &Speed"
        Me.mnuViewAnimateSpeed.ToolTipText = "Set animation speed"
        '
        'mnuAnimateSlowest
        '
        Me.mnuAnimateSlowest.Name = "mnuAnimateSlowest"
        Me.mnuAnimateSlowest.Size = New System.Drawing.Size(119, 22)
        Me.mnuAnimateSlowest.Text = "&Slowest"
        Me.mnuAnimateSlowest.ToolTipText = "Set animation speed to slowest"
        '
        'mnuAnimateSlow
        '
        Me.mnuAnimateSlow.Name = "mnuAnimateSlow"
        Me.mnuAnimateSlow.Size = New System.Drawing.Size(119, 22)
        Me.mnuAnimateSlow.Text = "S&low"
        Me.mnuAnimateSlow.ToolTipText = "Set animation speed to slow"
        '
        'mnuAnimateMedium
        '
        Me.mnuAnimateMedium.Name = "mnuAnimateMedium"
        Me.mnuAnimateMedium.Size = New System.Drawing.Size(119, 22)
        Me.mnuAnimateMedium.Text = "&Medium"
        Me.mnuAnimateMedium.ToolTipText = "Set animation speed to medium"
        '
        'mnuAnimateFast
        '
        Me.mnuAnimateFast.Name = "mnuAnimateFast"
        Me.mnuAnimateFast.Size = New System.Drawing.Size(119, 22)
        Me.mnuAnimateFast.Text = "&Fast"
        Me.mnuAnimateFast.ToolTipText = "Set animation speed to fast"
        '
        'mnuAnimateFastest
        '
        Me.mnuAnimateFastest.Name = "mnuAnimateFastest"
        Me.mnuAnimateFastest.Size = New System.Drawing.Size(119, 22)
        Me.mnuAnimateFastest.Text = "F&astest"
        Me.mnuAnimateFastest.ToolTipText = "Set animation speed to fastest"
        '
        'Sep6
        '
        Me.Sep6.Name = "Sep6"
        Me.Sep6.Size = New System.Drawing.Size(224, 6)
        '
        'mnuViewGridlines
        '
        Me.mnuViewGridlines.CheckOnClick = True
        Me.mnuViewGridlines.Image = My.Resources.Resources.ShowGridlines2HS
        Me.mnuViewGridlines.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuViewGridlines.Name = "mnuViewGridlines"
        Me.mnuViewGridlines.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewGridlines.Text = "&Gridlines"
        Me.mnuViewGridlines.ToolTipText = "Are gridlines displayed?"
        '
        'mnuViewLegend
        '
        Me.mnuViewLegend.CheckOnClick = True
        Me.mnuViewLegend.Image = My.Resources.Resources.Legend
        Me.mnuViewLegend.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuViewLegend.Name = "mnuViewLegend"
        Me.mnuViewLegend.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewLegend.Text = "&Legend"
        Me.mnuViewLegend.ToolTipText = "Is legend displayed?"
        '
        'mnuViewData
        '
        Me.mnuViewData.Image = My.Resources.Resources.DataGrid
        Me.mnuViewData.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuViewData.Name = "mnuViewData"
        Me.mnuViewData.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewData.Text = "&Data Table"
        Me.mnuViewData.ToolTipText = "Show grid containing data for selected series"
        '
        'mnuViewStats
        '
        Me.mnuViewStats.Image = My.Resources.Resources.TextboxHS
        Me.mnuViewStats.Name = "mnuViewStats"
        Me.mnuViewStats.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewStats.Text = "&Summary Statistics"
        Me.mnuViewStats.ToolTipText = "Show selected statistics for series"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(224, 6)
        '
        'mnuViewProperties
        '
        Me.mnuViewProperties.Image = My.Resources.Resources.EditCodeHS
        Me.mnuViewProperties.Name = "mnuViewProperties"
        Me.mnuViewProperties.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.mnuViewProperties.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewProperties.Text = "Series && Graph &Properties"
        Me.mnuViewProperties.ToolTipText = "Make the series and graph properties panel visible (to the right of the graph)"
        '
        'mnuViewToolbars
        '
        Me.mnuViewToolbars.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolbarMain, Me.mnuToolbarText, Me.mnuToolbarStatus, Me.mnuToolbarAnim})
        Me.mnuViewToolbars.Image = My.Resources.Resources.TileWindowsHorizontallyHS
        Me.mnuViewToolbars.Name = "mnuViewToolbars"
        Me.mnuViewToolbars.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewToolbars.Text = "&Toolbars"
        Me.mnuViewToolbars.ToolTipText = "Set visibility of toolbars"
        '
        'mnuToolbarMain
        '
        Me.mnuToolbarMain.Checked = True
        Me.mnuToolbarMain.CheckOnClick = True
        Me.mnuToolbarMain.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolbarMain.Name = "mnuToolbarMain"
        Me.mnuToolbarMain.Size = New System.Drawing.Size(140, 22)
        Me.mnuToolbarMain.Text = "&Toolbar"
        '
        'mnuToolbarText
        '
        Me.mnuToolbarText.Checked = True
        Me.mnuToolbarText.CheckOnClick = True
        Me.mnuToolbarText.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolbarText.Name = "mnuToolbarText"
        Me.mnuToolbarText.Size = New System.Drawing.Size(140, 22)
        Me.mnuToolbarText.Text = "T&oolbar Text"
        '
        'mnuToolbarStatus
        '
        Me.mnuToolbarStatus.Checked = True
        Me.mnuToolbarStatus.CheckOnClick = True
        Me.mnuToolbarStatus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolbarStatus.Name = "mnuToolbarStatus"
        Me.mnuToolbarStatus.Size = New System.Drawing.Size(140, 22)
        Me.mnuToolbarStatus.Text = "&Statusbar"
        '
        'mnuToolbarAnim
        '
        Me.mnuToolbarAnim.Checked = True
        Me.mnuToolbarAnim.CheckOnClick = True
        Me.mnuToolbarAnim.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuToolbarAnim.Name = "mnuToolbarAnim"
        Me.mnuToolbarAnim.Size = New System.Drawing.Size(140, 22)
        Me.mnuToolbarAnim.Text = "&Animation"
        '
        'mnuViewTabs
        '
        Me.mnuViewTabs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTabAdd, Me.mnuTabCopy, Me.mnuTabRemove, Me.mnuTabRemoveAllButThis, Me.mnuTabRemoveAll, Me.ToolStripSeparator12, Me.mnuTabRename, Me.mnuTabMove, Me.ToolStripSeparator13, Me.mnuTabApplyAll})
        Me.mnuViewTabs.Image = My.Resources.Resources.InsertTabControlHS
        Me.mnuViewTabs.Name = "mnuViewTabs"
        Me.mnuViewTabs.Size = New System.Drawing.Size(227, 22)
        Me.mnuViewTabs.Text = "Ta&bs"
        Me.mnuViewTabs.ToolTipText = "Control graph tabs"
        '
        'mnuTabAdd
        '
        Me.mnuTabAdd.Image = My.Resources.Resources.NewFolderHS
        Me.mnuTabAdd.Name = "mnuTabAdd"
        Me.mnuTabAdd.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabAdd.Text = "&Add New Graph Tab"
        Me.mnuTabAdd.ToolTipText = "Insert a new graph tab before the current tab"
        '
        'mnuTabCopy
        '
        Me.mnuTabCopy.Image = My.Resources.Resources.CopyFolderHS
        Me.mnuTabCopy.Name = "mnuTabCopy"
        Me.mnuTabCopy.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabCopy.Text = "&Copy Graph Tab"
        Me.mnuTabCopy.ToolTipText = "Make an exact copy of the selected graph tab"
        '
        'mnuTabRemove
        '
        Me.mnuTabRemove.Image = My.Resources.Resources.DeleteFolderHS
        Me.mnuTabRemove.Name = "mnuTabRemove"
        Me.mnuTabRemove.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabRemove.Text = "&Remove This Graph Tab"
        Me.mnuTabRemove.ToolTipText = "Permanently delete the selected tab"
        '
        'mnuTabRemoveAllButThis
        '
        Me.mnuTabRemoveAllButThis.Image = My.Resources.Resources.Close
        Me.mnuTabRemoveAllButThis.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTabRemoveAllButThis.Name = "mnuTabRemoveAllButThis"
        Me.mnuTabRemoveAllButThis.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabRemoveAllButThis.Text = "Remove All &But This"
        Me.mnuTabRemoveAllButThis.ToolTipText = "Permanently delete all but the current tab"
        '
        'mnuTabRemoveAll
        '
        Me.mnuTabRemoveAll.Image = My.Resources.Resources.WindowsHS
        Me.mnuTabRemoveAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuTabRemoveAll.Name = "mnuTabRemoveAll"
        Me.mnuTabRemoveAll.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabRemoveAll.Text = "Remove All &Graph Tabs"
        Me.mnuTabRemoveAll.ToolTipText = "Permanently delete all tabs"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTabRename
        '
        Me.mnuTabRename.Image = My.Resources.Resources.RenameFolderHS
        Me.mnuTabRename.Name = "mnuTabRename"
        Me.mnuTabRename.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabRename.Text = "Re&name Tab"
        Me.mnuTabRename.ToolTipText = "Rename the current tab"
        '
        'mnuTabMove
        '
        Me.mnuTabMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTabMoveBeg, Me.mnuTabMoveLeft, Me.mnuTabMoveRight, Me.mnuTabMoveEnd})
        Me.mnuTabMove.Image = My.Resources.Resources.MoveFolderHS
        Me.mnuTabMove.Name = "mnuTabMove"
        Me.mnuTabMove.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabMove.Text = "&Move Tab"
        Me.mnuTabMove.ToolTipText = "Note: you can easily move tabs by dragging and dropping"
        '
        'mnuTabMoveBeg
        '
        Me.mnuTabMoveBeg.Image = My.Resources.Resources.DataContainer_MoveFirstHS
        Me.mnuTabMoveBeg.Name = "mnuTabMoveBeg"
        Me.mnuTabMoveBeg.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabMoveBeg.Text = "&Beginning"
        Me.mnuTabMoveBeg.ToolTipText = "Move current tab to the first position"
        '
        'mnuTabMoveLeft
        '
        Me.mnuTabMoveLeft.Image = My.Resources.Resources.DataContainer_MovePreviousHS
        Me.mnuTabMoveLeft.Name = "mnuTabMoveLeft"
        Me.mnuTabMoveLeft.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabMoveLeft.Text = "&Left"
        Me.mnuTabMoveLeft.ToolTipText = "Move the current tab left one position"
        '
        'mnuTabMoveRight
        '
        Me.mnuTabMoveRight.Image = My.Resources.Resources.DataContainer_MoveNextHS
        Me.mnuTabMoveRight.Name = "mnuTabMoveRight"
        Me.mnuTabMoveRight.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabMoveRight.Text = "&Right"
        Me.mnuTabMoveRight.ToolTipText = "Move the current tab right one position" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'mnuTabMoveEnd
        '
        Me.mnuTabMoveEnd.Image = My.Resources.Resources.DataContainer_MoveLastHS
        Me.mnuTabMoveEnd.Name = "mnuTabMoveEnd"
        Me.mnuTabMoveEnd.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabMoveEnd.Text = "&End"
        Me.mnuTabMoveEnd.ToolTipText = "Move the current tab to the last position" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTabApplyAll
        '
        Me.mnuTabApplyAll.CheckOnClick = True
        Me.mnuTabApplyAll.Image = My.Resources.Resources.CascadeWindowsHS
        Me.mnuTabApplyAll.Name = "mnuTabApplyAll"
        Me.mnuTabApplyAll.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabApplyAll.Text = "Apply to All &Tabs"
        Me.mnuTabApplyAll.ToolTipText = resources.GetString("mnuTabApplyAll.ToolTipText")
        '
        'mnuDraw
        '
        Me.mnuDraw.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDrawArrow, Me.mnuDrawLine, Me.mnuDrawBox, Me.mnuDrawEllipse, Me.mnuDrawTextbox, Me.ToolStripSeparator17, Me.mnuDrawColor, Me.ToolStripSeparator14, Me.mnuDrawDeleteAll, Me.mnuDrawHideAll, Me.mnuDrawShowAll})
        Me.mnuDraw.Name = "mnuDraw"
        Me.mnuDraw.Size = New System.Drawing.Size(46, 20)
        Me.mnuDraw.Text = "&Draw"
        '
        'mnuDrawArrow
        '
        Me.mnuDrawArrow.Image = My.Resources.Resources.DrawArrow
        Me.mnuDrawArrow.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuDrawArrow.Name = "mnuDrawArrow"
        Me.mnuDrawArrow.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawArrow.Text = "&Arrow"
        Me.mnuDrawArrow.ToolTipText = "Draw arrow on graph (note, second point is arrowhead)"
        '
        'mnuDrawLine
        '
        Me.mnuDrawLine.Image = My.Resources.Resources.DrawLine
        Me.mnuDrawLine.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuDrawLine.Name = "mnuDrawLine"
        Me.mnuDrawLine.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawLine.Text = "&Line"
        Me.mnuDrawLine.ToolTipText = "Draw line on graph"
        '
        'mnuDrawBox
        '
        Me.mnuDrawBox.Image = My.Resources.Resources.DrawBox
        Me.mnuDrawBox.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuDrawBox.Name = "mnuDrawBox"
        Me.mnuDrawBox.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawBox.Text = "&Box"
        Me.mnuDrawBox.ToolTipText = "Draw box on graph"
        '
        'mnuDrawEllipse
        '
        Me.mnuDrawEllipse.Image = My.Resources.Resources.DrawEllipse
        Me.mnuDrawEllipse.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuDrawEllipse.Name = "mnuDrawEllipse"
        Me.mnuDrawEllipse.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawEllipse.Text = "&Ellipse"
        Me.mnuDrawEllipse.ToolTipText = "Draw ellipse on graph"
        '
        'mnuDrawTextbox
        '
        Me.mnuDrawTextbox.Image = My.Resources.Resources.DrawText
        Me.mnuDrawTextbox.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuDrawTextbox.Name = "mnuDrawTextbox"
        Me.mnuDrawTextbox.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawTextbox.Text = "&Textbox"
        Me.mnuDrawTextbox.ToolTipText = "Draw textbox on graph"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(134, 6)
        '
        'mnuDrawColor
        '
        Me.mnuDrawColor.Image = My.Resources.Resources.LineColorHS
        Me.mnuDrawColor.Name = "mnuDrawColor"
        Me.mnuDrawColor.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawColor.Text = "Line &Color..."
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(134, 6)
        '
        'mnuDrawDeleteAll
        '
        Me.mnuDrawDeleteAll.Image = My.Resources.Resources.DeleteFolderHS
        Me.mnuDrawDeleteAll.Name = "mnuDrawDeleteAll"
        Me.mnuDrawDeleteAll.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawDeleteAll.Text = "&Delete All"
        Me.mnuDrawDeleteAll.ToolTipText = "Delete all drawing objects" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: right-click on objects" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to" & _
            " delete individually"
        '
        'mnuDrawHideAll
        '
        Me.mnuDrawHideAll.Image = My.Resources.Resources.ZoomOut
        Me.mnuDrawHideAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDrawHideAll.ImageTransparentColor = System.Drawing.Color.Silver
        Me.mnuDrawHideAll.Name = "mnuDrawHideAll"
        Me.mnuDrawHideAll.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawHideAll.Text = "&Hide All"
        Me.mnuDrawHideAll.ToolTipText = "Hide all drawing objects"
        '
        'mnuDrawShowAll
        '
        Me.mnuDrawShowAll.Image = My.Resources.Resources.ZoomIn
        Me.mnuDrawShowAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuDrawShowAll.ImageTransparentColor = System.Drawing.Color.Silver
        Me.mnuDrawShowAll.Name = "mnuDrawShowAll"
        Me.mnuDrawShowAll.Size = New System.Drawing.Size(137, 22)
        Me.mnuDrawShowAll.Text = "&Show All"
        Me.mnuDrawShowAll.ToolTipText = "Show all drawing objects"
        '
        'mnuGraph
        '
        Me.mnuGraph.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGraphType, Me.mnuGraphTimeRange, Me.mnuGraphPlotVersus, Me.mnuGraphRMileRange, Me.mnuGraphDateTime, Me.mnuGraphTimeWindow, Me.mnuGraphIntervals})
        Me.mnuGraph.Name = "mnuGraph"
        Me.mnuGraph.Size = New System.Drawing.Size(51, 20)
        Me.mnuGraph.Text = "&Graph"
        Me.mnuGraph.ToolTipText = "Control graph options"
        '
        'mnuGraphType
        '
        Me.mnuGraphType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGraphTimeSeries, Me.mnuGraphLongitudinal, Me.mnuGraphDepth, Me.mnuGraphWidth, Me.mnuGraphScatter, Me.mnuGraphHistogram, Me.mnuGraphProbability, Me.mnuGraphFlowDuration})
        Me.mnuGraphType.Image = My.Resources.Resources.GraphType
        Me.mnuGraphType.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuGraphType.Name = "mnuGraphType"
        Me.mnuGraphType.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphType.Text = "&Graph Type"
        Me.mnuGraphType.ToolTipText = "Set the desired graph type"
        '
        'mnuGraphTimeSeries
        '
        Me.mnuGraphTimeSeries.Name = "mnuGraphTimeSeries"
        Me.mnuGraphTimeSeries.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphTimeSeries.Text = "&Time Series"
        Me.mnuGraphTimeSeries.ToolTipText = "Plot data versus time"
        '
        'mnuGraphLongitudinal
        '
        Me.mnuGraphLongitudinal.Name = "mnuGraphLongitudinal"
        Me.mnuGraphLongitudinal.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphLongitudinal.Text = "&Longitudinal Profile"
        Me.mnuGraphLongitudinal.ToolTipText = "Plot data versus river mile"
        '
        'mnuGraphDepth
        '
        Me.mnuGraphDepth.Name = "mnuGraphDepth"
        Me.mnuGraphDepth.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphDepth.Text = "&Depth Profile"
        Me.mnuGraphDepth.ToolTipText = "Plot data versus depth"
        '
        'mnuGraphWidth
        '
        Me.mnuGraphWidth.Name = "mnuGraphWidth"
        Me.mnuGraphWidth.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphWidth.Text = "&Width Profile"
        Me.mnuGraphWidth.ToolTipText = "Plot data versus width"
        '
        'mnuGraphScatter
        '
        Me.mnuGraphScatter.Name = "mnuGraphScatter"
        Me.mnuGraphScatter.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphScatter.Text = "&Scatter Plot"
        Me.mnuGraphScatter.ToolTipText = "Plot one data series against another"
        '
        'mnuGraphHistogram
        '
        Me.mnuGraphHistogram.Name = "mnuGraphHistogram"
        Me.mnuGraphHistogram.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphHistogram.Text = "&Histogram"
        Me.mnuGraphHistogram.ToolTipText = "Plot a probability histogram"
        '
        'mnuGraphProbability
        '
        Me.mnuGraphProbability.Name = "mnuGraphProbability"
        Me.mnuGraphProbability.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphProbability.Text = "&Probability"
        Me.mnuGraphProbability.ToolTipText = "Plot a cumulative probability graph"
        '
        'mnuGraphFlowDuration
        '
        Me.mnuGraphFlowDuration.Name = "mnuGraphFlowDuration"
        Me.mnuGraphFlowDuration.Size = New System.Drawing.Size(178, 22)
        Me.mnuGraphFlowDuration.Text = "L&oad-Duration"
        Me.mnuGraphFlowDuration.ToolTipText = "Plot a flow- or load-duration graph"
        '
        'mnuGraphTimeRange
        '
        Me.mnuGraphTimeRange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGraphTR4Hr, Me.mnuGraphTR12Hr, Me.mnuGraphTR1Dy, Me.mnuGraphTR3Dy, Me.mnuGraphTR1Wk, Me.mnuGraphTR2Wk, Me.mnuGraphTR1Mo, Me.mnuGraphTR2Mo, Me.mnuGraphTR3Mo, Me.mnuGraphTR6Mo, Me.mnuGraphTR1Yr, Me.mnuGraphTR2Yr, Me.mnuGraphTR3Yr, Me.mnuGraphTR5Yr, Me.mnuGraphTR10Yr, Me.mnuGraphTR20Yr, Me.mnuGraphTR30Yr, Me.mnuGraphTR40Yr, Me.mnuGraphTR50Yr, Me.mnuGraphTR75Yr, Me.mnuGraphTR100Yr})
        Me.mnuGraphTimeRange.Image = CType(resources.GetObject("mnuGraphTimeRange.Image"), System.Drawing.Image)
        Me.mnuGraphTimeRange.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuGraphTimeRange.Name = "mnuGraphTimeRange"
        Me.mnuGraphTimeRange.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphTimeRange.Text = "&Time Range"
        Me.mnuGraphTimeRange.ToolTipText = "Set the desire time range for the time series plot"
        '
        'mnuGraphTR4Hr
        '
        Me.mnuGraphTR4Hr.Name = "mnuGraphTR4Hr"
        Me.mnuGraphTR4Hr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR4Hr.Text = "4 Hours"
        '
        'mnuGraphTR12Hr
        '
        Me.mnuGraphTR12Hr.Name = "mnuGraphTR12Hr"
        Me.mnuGraphTR12Hr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR12Hr.Text = "12 Hours"
        '
        'mnuGraphTR1Dy
        '
        Me.mnuGraphTR1Dy.Name = "mnuGraphTR1Dy"
        Me.mnuGraphTR1Dy.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR1Dy.Text = "1 Day"
        '
        'mnuGraphTR3Dy
        '
        Me.mnuGraphTR3Dy.Name = "mnuGraphTR3Dy"
        Me.mnuGraphTR3Dy.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR3Dy.Text = "3 Days"
        '
        'mnuGraphTR1Wk
        '
        Me.mnuGraphTR1Wk.Name = "mnuGraphTR1Wk"
        Me.mnuGraphTR1Wk.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR1Wk.Text = "1 Week"
        '
        'mnuGraphTR2Wk
        '
        Me.mnuGraphTR2Wk.Name = "mnuGraphTR2Wk"
        Me.mnuGraphTR2Wk.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR2Wk.Text = "2 Weeks"
        '
        'mnuGraphTR1Mo
        '
        Me.mnuGraphTR1Mo.Name = "mnuGraphTR1Mo"
        Me.mnuGraphTR1Mo.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR1Mo.Text = "1 Month"
        '
        'mnuGraphTR2Mo
        '
        Me.mnuGraphTR2Mo.Name = "mnuGraphTR2Mo"
        Me.mnuGraphTR2Mo.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR2Mo.Text = "2 Months"
        '
        'mnuGraphTR3Mo
        '
        Me.mnuGraphTR3Mo.Name = "mnuGraphTR3Mo"
        Me.mnuGraphTR3Mo.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR3Mo.Text = "3 Months"
        '
        'mnuGraphTR6Mo
        '
        Me.mnuGraphTR6Mo.Name = "mnuGraphTR6Mo"
        Me.mnuGraphTR6Mo.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR6Mo.Text = "6 Months"
        '
        'mnuGraphTR1Yr
        '
        Me.mnuGraphTR1Yr.Name = "mnuGraphTR1Yr"
        Me.mnuGraphTR1Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR1Yr.Text = "1 Year"
        '
        'mnuGraphTR2Yr
        '
        Me.mnuGraphTR2Yr.Name = "mnuGraphTR2Yr"
        Me.mnuGraphTR2Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR2Yr.Text = "2 Years"
        '
        'mnuGraphTR3Yr
        '
        Me.mnuGraphTR3Yr.Name = "mnuGraphTR3Yr"
        Me.mnuGraphTR3Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR3Yr.Text = "3 Years"
        '
        'mnuGraphTR5Yr
        '
        Me.mnuGraphTR5Yr.Name = "mnuGraphTR5Yr"
        Me.mnuGraphTR5Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR5Yr.Text = "5 Years"
        '
        'mnuGraphTR10Yr
        '
        Me.mnuGraphTR10Yr.Name = "mnuGraphTR10Yr"
        Me.mnuGraphTR10Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR10Yr.Text = "10 Years"
        '
        'mnuGraphTR20Yr
        '
        Me.mnuGraphTR20Yr.Name = "mnuGraphTR20Yr"
        Me.mnuGraphTR20Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR20Yr.Text = "20 Years"
        '
        'mnuGraphTR30Yr
        '
        Me.mnuGraphTR30Yr.Name = "mnuGraphTR30Yr"
        Me.mnuGraphTR30Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR30Yr.Text = "30 Years"
        '
        'mnuGraphTR40Yr
        '
        Me.mnuGraphTR40Yr.Name = "mnuGraphTR40Yr"
        Me.mnuGraphTR40Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR40Yr.Text = "40 Years"
        '
        'mnuGraphTR50Yr
        '
        Me.mnuGraphTR50Yr.Name = "mnuGraphTR50Yr"
        Me.mnuGraphTR50Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR50Yr.Text = "50 Years"
        '
        'mnuGraphTR75Yr
        '
        Me.mnuGraphTR75Yr.Name = "mnuGraphTR75Yr"
        Me.mnuGraphTR75Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR75Yr.Text = "75 Years"
        '
        'mnuGraphTR100Yr
        '
        Me.mnuGraphTR100Yr.Name = "mnuGraphTR100Yr"
        Me.mnuGraphTR100Yr.Size = New System.Drawing.Size(124, 22)
        Me.mnuGraphTR100Yr.Text = "100 Years"
        '
        'mnuGraphPlotVersus
        '
        Me.mnuGraphPlotVersus.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGraphPlotRM, Me.mnuGraphPlotSeg})
        Me.mnuGraphPlotVersus.Image = My.Resources.Resources.GraphFormat
        Me.mnuGraphPlotVersus.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuGraphPlotVersus.ImageTransparentColor = System.Drawing.Color.Silver
        Me.mnuGraphPlotVersus.Name = "mnuGraphPlotVersus"
        Me.mnuGraphPlotVersus.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphPlotVersus.Text = "&Plot Versus..."
        Me.mnuGraphPlotVersus.ToolTipText = "Indicate the variable to use on the X axis"
        '
        'mnuGraphPlotRM
        '
        Me.mnuGraphPlotRM.Name = "mnuGraphPlotRM"
        Me.mnuGraphPlotRM.Size = New System.Drawing.Size(168, 22)
        Me.mnuGraphPlotRM.Text = "&River Mile"
        Me.mnuGraphPlotRM.ToolTipText = "Plot the longitudinal profile versus river mile"
        '
        'mnuGraphPlotSeg
        '
        Me.mnuGraphPlotSeg.Name = "mnuGraphPlotSeg"
        Me.mnuGraphPlotSeg.Size = New System.Drawing.Size(168, 22)
        Me.mnuGraphPlotSeg.Text = "&Segment Number"
        Me.mnuGraphPlotSeg.ToolTipText = "Plot the longitudinal profile versus segment number"
        '
        'mnuGraphRMileRange
        '
        Me.mnuGraphRMileRange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGraphRM01, Me.mnuGraphRM05, Me.mnuGraphRM1, Me.mnuGraphRM2, Me.mnuGraphRM5, Me.mnuGraphRM10, Me.mnuGraphRM25, Me.mnuGraphRM50, Me.mnuGraphRM75, Me.mnuGraphRM100, Me.mnuGraphRM150, Me.mnuGraphRM250, Me.mnuGraphRM500})
        Me.mnuGraphRMileRange.Image = My.Resources.Resources.RMRange
        Me.mnuGraphRMileRange.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuGraphRMileRange.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuGraphRMileRange.Name = "mnuGraphRMileRange"
        Me.mnuGraphRMileRange.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphRMileRange.Text = "&River Mile Range"
        Me.mnuGraphRMileRange.ToolTipText = "Set the desired river mile range for the longitudinal profile plot"
        '
        'mnuGraphRM01
        '
        Me.mnuGraphRM01.Name = "mnuGraphRM01"
        Me.mnuGraphRM01.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM01.Text = "0.1 Miles"
        '
        'mnuGraphRM05
        '
        Me.mnuGraphRM05.Name = "mnuGraphRM05"
        Me.mnuGraphRM05.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM05.Text = "0.5 Miles"
        '
        'mnuGraphRM1
        '
        Me.mnuGraphRM1.Name = "mnuGraphRM1"
        Me.mnuGraphRM1.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM1.Text = "1 Miles"
        '
        'mnuGraphRM2
        '
        Me.mnuGraphRM2.Name = "mnuGraphRM2"
        Me.mnuGraphRM2.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM2.Text = "2 Miles"
        '
        'mnuGraphRM5
        '
        Me.mnuGraphRM5.Name = "mnuGraphRM5"
        Me.mnuGraphRM5.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM5.Text = "5 Miles"
        '
        'mnuGraphRM10
        '
        Me.mnuGraphRM10.Name = "mnuGraphRM10"
        Me.mnuGraphRM10.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM10.Text = "10 Miles"
        '
        'mnuGraphRM25
        '
        Me.mnuGraphRM25.Name = "mnuGraphRM25"
        Me.mnuGraphRM25.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM25.Text = "25 Miles"
        '
        'mnuGraphRM50
        '
        Me.mnuGraphRM50.Name = "mnuGraphRM50"
        Me.mnuGraphRM50.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM50.Text = "50 Miles"
        '
        'mnuGraphRM75
        '
        Me.mnuGraphRM75.Name = "mnuGraphRM75"
        Me.mnuGraphRM75.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM75.Text = "75 Miles"
        '
        'mnuGraphRM100
        '
        Me.mnuGraphRM100.Name = "mnuGraphRM100"
        Me.mnuGraphRM100.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM100.Text = "100 Miles"
        '
        'mnuGraphRM150
        '
        Me.mnuGraphRM150.Name = "mnuGraphRM150"
        Me.mnuGraphRM150.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM150.Text = "150 Miles"
        '
        'mnuGraphRM250
        '
        Me.mnuGraphRM250.Name = "mnuGraphRM250"
        Me.mnuGraphRM250.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM250.Text = "250 Miles"
        '
        'mnuGraphRM500
        '
        Me.mnuGraphRM500.Name = "mnuGraphRM500"
        Me.mnuGraphRM500.Size = New System.Drawing.Size(123, 22)
        Me.mnuGraphRM500.Text = "500 Miles"
        '
        'mnuGraphDateTime
        '
        Me.mnuGraphDateTime.Image = My.Resources.Resources.Calendar_scheduleHS
        Me.mnuGraphDateTime.Name = "mnuGraphDateTime"
        Me.mnuGraphDateTime.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphDateTime.Text = "&Date/Time..."
        Me.mnuGraphDateTime.ToolTipText = "Set the center date-time for the profile plot"
        '
        'mnuGraphTimeWindow
        '
        Me.mnuGraphTimeWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuGraphTW0Mn, Me.mnuGraphTW1Mn, Me.mnuGraphTW5Mn, Me.mnuGraphTW15Mn, Me.mnuGraphTW30Mn, Me.mnuGraphTW1Hr, Me.mnuGraphTW2Hr, Me.mnuGraphTW6Hr, Me.mnuGraphTW12Hr, Me.mnuGraphTW1Dy, Me.mnuGraphTW3Dy, Me.mnuGraphTW1Wk, Me.mnuGraphTW2Wk, Me.mnuGraphTW1Mo, Me.mnuGraphTW3Mo, Me.mnuGraphTW6Mo, Me.mnuGraphTW1Yr, Me.mnuGraphTWAll})
        Me.mnuGraphTimeWindow.Image = My.Resources.Resources.TimeWindow
        Me.mnuGraphTimeWindow.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuGraphTimeWindow.Name = "mnuGraphTimeWindow"
        Me.mnuGraphTimeWindow.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphTimeWindow.Text = "Time &Window"
        Me.mnuGraphTimeWindow.ToolTipText = "Set the time window for the profile plot and animation timestep"
        '
        'mnuGraphTW0Mn
        '
        Me.mnuGraphTW0Mn.Name = "mnuGraphTW0Mn"
        Me.mnuGraphTW0Mn.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW0Mn.Text = "0 Minutes"
        '
        'mnuGraphTW1Mn
        '
        Me.mnuGraphTW1Mn.Name = "mnuGraphTW1Mn"
        Me.mnuGraphTW1Mn.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW1Mn.Text = "1 Minutes"
        '
        'mnuGraphTW5Mn
        '
        Me.mnuGraphTW5Mn.Name = "mnuGraphTW5Mn"
        Me.mnuGraphTW5Mn.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW5Mn.Text = "5 Minutes"
        '
        'mnuGraphTW15Mn
        '
        Me.mnuGraphTW15Mn.Name = "mnuGraphTW15Mn"
        Me.mnuGraphTW15Mn.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW15Mn.Text = "15 Minutes"
        '
        'mnuGraphTW30Mn
        '
        Me.mnuGraphTW30Mn.Name = "mnuGraphTW30Mn"
        Me.mnuGraphTW30Mn.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW30Mn.Text = "30 Minutes"
        '
        'mnuGraphTW1Hr
        '
        Me.mnuGraphTW1Hr.Name = "mnuGraphTW1Hr"
        Me.mnuGraphTW1Hr.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW1Hr.Text = "1 Hour"
        '
        'mnuGraphTW2Hr
        '
        Me.mnuGraphTW2Hr.Name = "mnuGraphTW2Hr"
        Me.mnuGraphTW2Hr.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW2Hr.Text = "2 Hours"
        '
        'mnuGraphTW6Hr
        '
        Me.mnuGraphTW6Hr.Name = "mnuGraphTW6Hr"
        Me.mnuGraphTW6Hr.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW6Hr.Text = "6 Hours"
        '
        'mnuGraphTW12Hr
        '
        Me.mnuGraphTW12Hr.Name = "mnuGraphTW12Hr"
        Me.mnuGraphTW12Hr.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW12Hr.Text = "12 Hours"
        '
        'mnuGraphTW1Dy
        '
        Me.mnuGraphTW1Dy.Name = "mnuGraphTW1Dy"
        Me.mnuGraphTW1Dy.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW1Dy.Text = "1 Day"
        '
        'mnuGraphTW3Dy
        '
        Me.mnuGraphTW3Dy.Name = "mnuGraphTW3Dy"
        Me.mnuGraphTW3Dy.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW3Dy.Text = "3 Days"
        '
        'mnuGraphTW1Wk
        '
        Me.mnuGraphTW1Wk.Name = "mnuGraphTW1Wk"
        Me.mnuGraphTW1Wk.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW1Wk.Text = "1 Week"
        '
        'mnuGraphTW2Wk
        '
        Me.mnuGraphTW2Wk.Name = "mnuGraphTW2Wk"
        Me.mnuGraphTW2Wk.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW2Wk.Text = "2 Weeks"
        '
        'mnuGraphTW1Mo
        '
        Me.mnuGraphTW1Mo.Name = "mnuGraphTW1Mo"
        Me.mnuGraphTW1Mo.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW1Mo.Text = "1 Month"
        '
        'mnuGraphTW3Mo
        '
        Me.mnuGraphTW3Mo.Name = "mnuGraphTW3Mo"
        Me.mnuGraphTW3Mo.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW3Mo.Text = "3 Months"
        '
        'mnuGraphTW6Mo
        '
        Me.mnuGraphTW6Mo.Name = "mnuGraphTW6Mo"
        Me.mnuGraphTW6Mo.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW6Mo.Text = "6 Months"
        '
        'mnuGraphTW1Yr
        '
        Me.mnuGraphTW1Yr.Name = "mnuGraphTW1Yr"
        Me.mnuGraphTW1Yr.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTW1Yr.Text = "1 Year"
        '
        'mnuGraphTWAll
        '
        Me.mnuGraphTWAll.Name = "mnuGraphTWAll"
        Me.mnuGraphTWAll.Size = New System.Drawing.Size(132, 22)
        Me.mnuGraphTWAll.Text = "All"
        '
        'mnuGraphIntervals
        '
        Me.mnuGraphIntervals.Image = My.Resources.Resources.AlignObjectsBottomHS
        Me.mnuGraphIntervals.Name = "mnuGraphIntervals"
        Me.mnuGraphIntervals.Size = New System.Drawing.Size(188, 22)
        Me.mnuGraphIntervals.Text = "&Number of Intervals..."
        Me.mnuGraphIntervals.ToolTipText = "Specify the desired number of histogram intervals (bins)"
        '
        'mnuTools
        '
        Me.mnuTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsManage, Me.Sep7, Me.mnuToolsBuild, Me.mnuToolsAnnotate, Me.mnuToolsCalc, Me.sep12, Me.mnuToolsGIS, Me.sep10, Me.mnuToolsOptions})
        Me.mnuTools.Name = "mnuTools"
        Me.mnuTools.Size = New System.Drawing.Size(48, 20)
        Me.mnuTools.Text = "&Tools"
        Me.mnuTools.ToolTipText = "Manage series, graph options, and calculate new series"
        '
        'mnuToolsManage
        '
        Me.mnuToolsManage.Image = My.Resources.Resources.Tools
        Me.mnuToolsManage.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuToolsManage.Name = "mnuToolsManage"
        Me.mnuToolsManage.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mnuToolsManage.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsManage.Text = "&Manage Series..."
        Me.mnuToolsManage.ToolTipText = "Manage tables and files and configure series"
        '
        'Sep7
        '
        Me.Sep7.Name = "Sep7"
        Me.Sep7.Size = New System.Drawing.Size(180, 6)
        '
        'mnuToolsBuild
        '
        Me.mnuToolsBuild.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsBuildSingle, Me.sep11, Me.mnuToolsBuildMultiSP, Me.mnuToolsBuildMultiP, Me.ToolStripSeparator20, Me.mnuToolsBuildCalib})
        Me.mnuToolsBuild.Image = My.Resources.Resources.NewDocumentHS
        Me.mnuToolsBuild.Name = "mnuToolsBuild"
        Me.mnuToolsBuild.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsBuild.Text = "&Build Graphs"
        '
        'mnuToolsBuildSingle
        '
        Me.mnuToolsBuildSingle.Name = "mnuToolsBuildSingle"
        Me.mnuToolsBuildSingle.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsBuildSingle.Text = "Single &Graph Tab..."
        Me.mnuToolsBuildSingle.ToolTipText = "Create new single tab graph with all unique stations and PCodes added as series;" & _
            " each PCode will be assigned its own left Y Axis (up to five)"
        '
        'sep11
        '
        Me.sep11.Name = "sep11"
        Me.sep11.Size = New System.Drawing.Size(237, 6)
        '
        'mnuToolsBuildMultiSP
        '
        Me.mnuToolsBuildMultiSP.Name = "mnuToolsBuildMultiSP"
        Me.mnuToolsBuildMultiSP.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsBuildMultiSP.Text = "Multi-tab by &Station && PCode..."
        Me.mnuToolsBuildMultiSP.ToolTipText = "Create new graph tabs, one for each unique Station and PCode combination"
        '
        'mnuToolsBuildMultiP
        '
        Me.mnuToolsBuildMultiP.Name = "mnuToolsBuildMultiP"
        Me.mnuToolsBuildMultiP.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsBuildMultiP.Text = "Multi-tab by &PCode..."
        Me.mnuToolsBuildMultiP.ToolTipText = "Create new graph tabs, one for each unique PCode"
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(237, 6)
        '
        'mnuToolsBuildCalib
        '
        Me.mnuToolsBuildCalib.Name = "mnuToolsBuildCalib"
        Me.mnuToolsBuildCalib.Size = New System.Drawing.Size(240, 22)
        Me.mnuToolsBuildCalib.Text = "&Calibration Tabs && Layouts..."
        '
        'mnuToolsAnnotate
        '
        Me.mnuToolsAnnotate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsAnnotateTitles, Me.mnuToolsAnnotateStats, Me.mnuToolsAnnotateLimits})
        Me.mnuToolsAnnotate.Image = My.Resources.Resources.TextboxHS
        Me.mnuToolsAnnotate.Name = "mnuToolsAnnotate"
        Me.mnuToolsAnnotate.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsAnnotate.Text = "&Annotate Graphs"
        '
        'mnuToolsAnnotateTitles
        '
        Me.mnuToolsAnnotateTitles.Name = "mnuToolsAnnotateTitles"
        Me.mnuToolsAnnotateTitles.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsAnnotateTitles.Text = "Graph &Titles..."
        '
        'mnuToolsAnnotateStats
        '
        Me.mnuToolsAnnotateStats.Name = "mnuToolsAnnotateStats"
        Me.mnuToolsAnnotateStats.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsAnnotateStats.Text = "Summary &Statistics..."
        '
        'mnuToolsAnnotateLimits
        '
        Me.mnuToolsAnnotateLimits.Name = "mnuToolsAnnotateLimits"
        Me.mnuToolsAnnotateLimits.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsAnnotateLimits.Text = "Add &PCode Limits..."
        '
        'mnuToolsCalc
        '
        Me.mnuToolsCalc.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalcConst, Me.mnuCalcAdd, Me.mnuCalcSubtract, Me.Sep8, Me.mnuCalcMovingAvg, Me.mnuCalcDailyAvg, Me.mnuCalcSine})
        Me.mnuToolsCalc.Image = My.Resources.Resources.CalculatorHS
        Me.mnuToolsCalc.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuToolsCalc.Name = "mnuToolsCalc"
        Me.mnuToolsCalc.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsCalc.Text = "&Calculate Series"
        Me.mnuToolsCalc.ToolTipText = "Calculate new series"
        Me.mnuToolsCalc.Visible = False
        '
        'mnuCalcConst
        '
        Me.mnuCalcConst.Name = "mnuCalcConst"
        Me.mnuCalcConst.Size = New System.Drawing.Size(186, 22)
        Me.mnuCalcConst.Text = "&Constant Value..."
        Me.mnuCalcConst.ToolTipText = "Calculate a series consisting of a constant value"
        '
        'mnuCalcAdd
        '
        Me.mnuCalcAdd.Name = "mnuCalcAdd"
        Me.mnuCalcAdd.Size = New System.Drawing.Size(186, 22)
        Me.mnuCalcAdd.Text = "&Add Two Series..."
        Me.mnuCalcAdd.ToolTipText = "Create a new series by adding two other series"
        '
        'mnuCalcSubtract
        '
        Me.mnuCalcSubtract.Name = "mnuCalcSubtract"
        Me.mnuCalcSubtract.Size = New System.Drawing.Size(186, 22)
        Me.mnuCalcSubtract.Text = "&Subtract Two Series..."
        Me.mnuCalcSubtract.ToolTipText = "Create a new series by subtracting two series"
        '
        'Sep8
        '
        Me.Sep8.Name = "Sep8"
        Me.Sep8.Size = New System.Drawing.Size(183, 6)
        '
        'mnuCalcMovingAvg
        '
        Me.mnuCalcMovingAvg.Name = "mnuCalcMovingAvg"
        Me.mnuCalcMovingAvg.Size = New System.Drawing.Size(186, 22)
        Me.mnuCalcMovingAvg.Text = "&Moving Average..."
        Me.mnuCalcMovingAvg.ToolTipText = "Calculate a moving average series"
        '
        'mnuCalcDailyAvg
        '
        Me.mnuCalcDailyAvg.Name = "mnuCalcDailyAvg"
        Me.mnuCalcDailyAvg.Size = New System.Drawing.Size(186, 22)
        Me.mnuCalcDailyAvg.Text = "&Daily Averages..."
        Me.mnuCalcDailyAvg.ToolTipText = "Calculate a moving average series"
        '
        'mnuCalcSine
        '
        Me.mnuCalcSine.Name = "mnuCalcSine"
        Me.mnuCalcSine.Size = New System.Drawing.Size(186, 22)
        Me.mnuCalcSine.Text = "Sine Curve &Fit..."
        Me.mnuCalcSine.ToolTipText = "Calculate a sine curve series"
        '
        'sep12
        '
        Me.sep12.Name = "sep12"
        Me.sep12.Size = New System.Drawing.Size(180, 6)
        '
        'mnuToolsGIS
        '
        Me.mnuToolsGIS.Image = My.Resources.Resources.DataContainer_MoveNextHS
        Me.mnuToolsGIS.Name = "mnuToolsGIS"
        Me.mnuToolsGIS.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsGIS.Text = "&Animate on GIS Map"
        Me.mnuToolsGIS.ToolTipText = "Open the GIS form so that data can be mapped to a GIS polygon shape file for anim" & _
            "ation"
        '
        'sep10
        '
        Me.sep10.Name = "sep10"
        Me.sep10.Size = New System.Drawing.Size(180, 6)
        '
        'mnuToolsOptions
        '
        Me.mnuToolsOptions.Image = My.Resources.Resources.PropertiesHS
        Me.mnuToolsOptions.Name = "mnuToolsOptions"
        Me.mnuToolsOptions.ShortcutKeys = System.Windows.Forms.Keys.F12
        Me.mnuToolsOptions.Size = New System.Drawing.Size(183, 22)
        Me.mnuToolsOptions.Text = "&Options..."
        Me.mnuToolsOptions.ToolTipText = "Configure graph options"
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpContents, Me.mnuHelpWhatsThis, Me.Sep9, Me.mnuHelpWeb, Me.mnuHelpEMail, Me.mnuHelpSep2, Me.mnuHelpUpdates, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuHelp.Text = "&Help"
        Me.mnuHelp.ToolTipText = "Get help on Graph"
        '
        'mnuHelpContents
        '
        Me.mnuHelpContents.Image = My.Resources.Resources.Help
        Me.mnuHelpContents.Name = "mnuHelpContents"
        Me.mnuHelpContents.Size = New System.Drawing.Size(178, 22)
        Me.mnuHelpContents.Text = "&Contents && Index"
        Me.mnuHelpContents.ToolTipText = "Display help manual"
        '
        'mnuHelpWhatsThis
        '
        Me.mnuHelpWhatsThis.Image = My.Resources.Resources.QuickInfo
        Me.mnuHelpWhatsThis.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuHelpWhatsThis.Name = "mnuHelpWhatsThis"
        Me.mnuHelpWhatsThis.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.mnuHelpWhatsThis.Size = New System.Drawing.Size(178, 22)
        Me.mnuHelpWhatsThis.Text = "&What's This?"
        Me.mnuHelpWhatsThis.ToolTipText = "Display What's This? help"
        '
        'Sep9
        '
        Me.Sep9.Name = "Sep9"
        Me.Sep9.Size = New System.Drawing.Size(175, 6)
        '
        'mnuHelpWeb
        '
        Me.mnuHelpWeb.Image = My.Resources.Resources.Web
        Me.mnuHelpWeb.Name = "mnuHelpWeb"
        Me.mnuHelpWeb.Size = New System.Drawing.Size(178, 22)
        Me.mnuHelpWeb.Text = "&WRDB Web Site"
        Me.mnuHelpWeb.ToolTipText = "Browse to WRDB web site"
        '
        'mnuHelpEMail
        '
        Me.mnuHelpEMail.Image = My.Resources.Resources.EnvelopeHS
        Me.mnuHelpEMail.Name = "mnuHelpEMail"
        Me.mnuHelpEMail.Size = New System.Drawing.Size(178, 22)
        Me.mnuHelpEMail.Text = "&Mail Tech Support"
        Me.mnuHelpEMail.ToolTipText = "Send an email to technical support"
        '
        'mnuHelpSep2
        '
        Me.mnuHelpSep2.Name = "mnuHelpSep2"
        Me.mnuHelpSep2.Size = New System.Drawing.Size(175, 6)
        '
        'mnuHelpUpdates
        '
        Me.mnuHelpUpdates.Image = My.Resources.Resources.CheckGrammarHS
        Me.mnuHelpUpdates.Name = "mnuHelpUpdates"
        Me.mnuHelpUpdates.Size = New System.Drawing.Size(178, 22)
        Me.mnuHelpUpdates.Text = "Check for &Updates"
        Me.mnuHelpUpdates.ToolTipText = "Check WRDB web site for new versions of program of data provider libraries"
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Image = My.Resources.Resources.btnPostRiv
        Me.mnuHelpAbout.ImageTransparentColor = System.Drawing.Color.Silver
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        Me.mnuHelpAbout.Size = New System.Drawing.Size(178, 22)
        Me.mnuHelpAbout.Text = "&About WRDB Graph"
        '
        'tbMain
        '
        Me.tbMain.CanOverflow = False
        Me.tbMain.ClickThrough = True
        Me.tbMain.ContextMenuStrip = Me.mnuToolbars
        Me.tbMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HelpProvider1.SetHelpString(Me.tbMain, "This toolbar provides shortcuts to frequently used commands found on menus.")
        Me.tbMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbNewGroup, Me.tbOpenGroup, Me.tbSave, Me.tbSaveAs, Me.tbOpenLast, Me.ToolStripSeparator1, Me.tbOpen, Me.tbClose, Me.tbReplace, Me.tbExtData, Me.tbCalib, Me.toolStripSeparator6, Me.tbCopy, Me.tbRefresh, Me.tbImage, Me.tbExcel, Me.tbMovie, Me.tbArchive, Me.tbPageSetup, Me.tbPrint, Me.toolStripSeparator7, Me.tbZoomPrev, Me.tbZoomLimits, Me.tbZoomAll, Me.ToolStripSeparator3, Me.tbSeries, Me.tbOptions, Me.ToolStripSeparator2, Me.tbDraw, Me.tbGridlines, Me.tbLegend, Me.tbTable, Me.tbStats, Me.tbGIS, Me.ToolStripSeparator4, Me.tbGraphType, Me.tbTimeRange, Me.tbPlotVersus, Me.tbRMileRange, Me.tbDateTime, Me.tbTimeWindow, Me.tbIntervals, Me.ToolStripSeparator5, Me.tbWhatsThis, Me.tbHelp, Me.tbTabs})
        Me.tbMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tbMain.Location = New System.Drawing.Point(0, 24)
        Me.tbMain.Name = "tbMain"
        Me.HelpProvider1.SetShowHelp(Me.tbMain, True)
        Me.tbMain.Size = New System.Drawing.Size(697, 38)
        Me.tbMain.TabIndex = 1
        Me.tbMain.Text = "ToolStrip1"
        '
        'tbNewGroup
        '
        Me.tbNewGroup.Image = My.Resources.Resources.NewReportHS
        Me.tbNewGroup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbNewGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbNewGroup.Name = "tbNewGroup"
        Me.tbNewGroup.Size = New System.Drawing.Size(35, 35)
        Me.tbNewGroup.Tag = "New Graph"
        Me.tbNewGroup.Text = "New"
        Me.tbNewGroup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbNewGroup.ToolTipText = "Close all files and tables and clear all tabs, then create a new " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "graph optionally based on a prev" & _
            "iously saved template file"
        '
        'tbOpenGroup
        '
        Me.tbOpenGroup.Image = My.Resources.Resources.Book_openHS
        Me.tbOpenGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbOpenGroup.Name = "tbOpenGroup"
        Me.tbOpenGroup.Size = New System.Drawing.Size(40, 35)
        Me.tbOpenGroup.Tag = "Open Graph File"
        Me.tbOpenGroup.Text = "Open"
        Me.tbOpenGroup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbOpenGroup.ToolTipText = "Open graph file that describes the data files/tables," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "graph tabs," &
            " and and series that were previously saved; " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "can also be used to open additio" & _
            "nal data files or tables"
        '
        'tbSave
        '
        Me.tbSave.Image = CType(resources.GetObject("tbSave.Image"), System.Drawing.Image)
        Me.tbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSave.Name = "tbSave"
        Me.tbSave.Size = New System.Drawing.Size(35, 35)
        Me.tbSave.Tag = "Save Graph File"
        Me.tbSave.Text = "Save"
        Me.tbSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbSave.ToolTipText = "Save active data files/tables, graph tabs, and series to named Graph file"
        '
        'tbSaveAs
        '
        Me.tbSaveAs.Image = My.Resources.Resources.SaveAllHS
        Me.tbSaveAs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSaveAs.Name = "tbSaveAs"
        Me.tbSaveAs.Size = New System.Drawing.Size(39, 35)
        Me.tbSaveAs.Tag = "Save Graph As"
        Me.tbSaveAs.Text = "Sv As"
        Me.tbSaveAs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbSaveAs.ToolTipText = "Save active data files/tables, graph tabs, and series to a new Graph file"
        '
        'tbOpenLast
        '
        Me.tbOpenLast.Image = My.Resources.Resources.PreviousPageHS
        Me.tbOpenLast.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbOpenLast.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbOpenLast.Name = "tbOpenLast"
        Me.tbOpenLast.Size = New System.Drawing.Size(32, 35)
        Me.tbOpenLast.Tag = "Open Last Graph"
        Me.tbOpenLast.Text = "Last"
        Me.tbOpenLast.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbOpenLast.ToolTipText = "Open the group of data files/tables, tabs, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "and series active when you last exit" & _
            "ed program" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 38)
        Me.ToolStripSeparator1.Tag = "Open Last Separator"
        '
        'tbOpen
        '
        Me.tbOpen.Image = My.Resources.Resources.Open
        Me.tbOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbOpen.Name = "tbOpen"
        Me.tbOpen.Size = New System.Drawing.Size(35, 35)
        Me.tbOpen.Tag = "Open Data or Table"
        Me.tbOpen.Text = "Data"
        Me.tbOpen.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbOpen.ToolTipText = "Open another data file or table (form used depends on whether you" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "last ch" & _
            "ose File | Open Data File or Open Data Table)"
        '
        'tbClose
        '
        Me.tbClose.Image = My.Resources.Resources.Close
        Me.tbClose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbClose.Name = "tbClose"
        Me.tbClose.Size = New System.Drawing.Size(40, 35)
        Me.tbClose.Tag = "Close Data or Table"
        Me.tbClose.Text = "Close"
        Me.tbClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbClose.ToolTipText = "Select data file/table to close"
        '
        'tbReplace
        '
        Me.tbReplace.Image = My.Resources.Resources.IndentHS
        Me.tbReplace.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbReplace.Name = "tbReplace"
        Me.tbReplace.Size = New System.Drawing.Size(52, 35)
        Me.tbReplace.Tag = "Replace Data Table"
        Me.tbReplace.Text = "Replace"
        Me.tbReplace.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbReplace.ToolTipText = "Replace an open data table without redefining series"
        Me.tbReplace.Visible = False
        '
        'tbExtData
        '
        Me.tbExtData.Image = My.Resources.Resources.OpenSelectedItemHS
        Me.tbExtData.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbExtData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbExtData.Name = "tbExtData"
        Me.tbExtData.Size = New System.Drawing.Size(50, 35)
        Me.tbExtData.Tag = "Open External Database"
        Me.tbExtData.Text = "ExtData"
        Me.tbExtData.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbExtData.ToolTipText = "Manage database connections to external tables"
        '
        'tbCalib
        '
        Me.tbCalib.Image = My.Resources.Resources.compareversionsHS
        Me.tbCalib.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbCalib.Name = "tbCalib"
        Me.tbCalib.Size = New System.Drawing.Size(38, 35)
        Me.tbCalib.Tag = "Manage Calibration Datasets"
        Me.tbCalib.Text = "Calib"
        Me.tbCalib.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbCalib.ToolTipText = "Open Calibration Dataset Manager form"
        Me.tbCalib.Visible = False
        '
        'toolStripSeparator6
        '
        Me.toolStripSeparator6.Name = "toolStripSeparator6"
        Me.toolStripSeparator6.Size = New System.Drawing.Size(6, 38)
        Me.toolStripSeparator6.Tag = "Data Separator"
        '
        'tbCopy
        '
        Me.tbCopy.Image = CType(resources.GetObject("tbCopy.Image"), System.Drawing.Image)
        Me.tbCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbCopy.Name = "tbCopy"
        Me.tbCopy.Size = New System.Drawing.Size(39, 35)
        Me.tbCopy.Tag = "Copy to Clipboard"
        Me.tbCopy.Text = "Copy"
        Me.tbCopy.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbCopy.ToolTipText = "Copy graph image to clipboard"
        '
        'tbRefresh
        '
        Me.tbRefresh.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbRefresh.Image = My.Resources.Resources.RefreshDocViewHS
        Me.tbRefresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbRefresh.Name = "tbRefresh"
        Me.tbRefresh.Size = New System.Drawing.Size(52, 35)
        Me.tbRefresh.Tag = "Refresh Display"
        Me.tbRefresh.Text = "Refresh"
        Me.tbRefresh.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbRefresh.ToolTipText = "Refresh graph using updated data in tables"
        '
        'tbImage
        '
        Me.tbImage.Image = My.Resources.Resources.TaskHS
        Me.tbImage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbImage.Name = "tbImage"
        Me.tbImage.Size = New System.Drawing.Size(44, 35)
        Me.tbImage.Tag = "Send Image to"
        Me.tbImage.Text = "Image"
        Me.tbImage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbImage.ToolTipText = resources.GetString("tbImage.ToolTipText")
        Me.tbImage.Visible = False
        '
        'tbExcel
        '
        Me.tbExcel.Image = My.Resources.Resources.Excel
        Me.tbExcel.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbExcel.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbExcel.Name = "tbExcel"
        Me.tbExcel.Size = New System.Drawing.Size(37, 35)
        Me.tbExcel.Tag = "Send to Excel"
        Me.tbExcel.Text = "Excel"
        Me.tbExcel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbExcel.ToolTipText = "Send data and graph to Microsoft Excel"
        '
        'tbMovie
        '
        Me.tbMovie.Image = My.Resources.Resources.RecolorPictureHS
        Me.tbMovie.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbMovie.Name = "tbMovie"
        Me.tbMovie.Size = New System.Drawing.Size(44, 35)
        Me.tbMovie.Tag = "Save Animation Movie"
        Me.tbMovie.Text = "Movie"
        Me.tbMovie.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbMovie.ToolTipText = "Save animation as an AVI animation that can be played on any computer"
        Me.tbMovie.Visible = False
        '
        'tbArchive
        '
        Me.tbArchive.Image = My.Resources.Resources.MoveToFolderHS
        Me.tbArchive.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbArchive.Name = "tbArchive"
        Me.tbArchive.Size = New System.Drawing.Size(51, 35)
        Me.tbArchive.Tag = "Send to Archive"
        Me.tbArchive.Text = "Archive"
        Me.tbArchive.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbArchive.ToolTipText = "Send the graph file and all associated data files to an archive (zip) file"
        Me.tbArchive.Visible = False
        '
        'tbPageSetup
        '
        Me.tbPageSetup.Image = My.Resources.Resources.PrintSetupHS
        Me.tbPageSetup.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbPageSetup.Name = "tbPageSetup"
        Me.tbPageSetup.Size = New System.Drawing.Size(37, 35)
        Me.tbPageSetup.Tag = "Page Setup"
        Me.tbPageSetup.Text = "Page"
        Me.tbPageSetup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbPageSetup.ToolTipText = "Specify printer and page settings"
        Me.tbPageSetup.Visible = False
        '
        'tbPrint
        '
        Me.tbPrint.Image = CType(resources.GetObject("tbPrint.Image"), System.Drawing.Image)
        Me.tbPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbPrint.Name = "tbPrint"
        Me.tbPrint.Size = New System.Drawing.Size(36, 35)
        Me.tbPrint.Tag = "Print Graph"
        Me.tbPrint.Text = "Print"
        Me.tbPrint.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbPrint.ToolTipText = "Print graph image"
        Me.tbPrint.Visible = False
        '
        'toolStripSeparator7
        '
        Me.toolStripSeparator7.Name = "toolStripSeparator7"
        Me.toolStripSeparator7.Size = New System.Drawing.Size(6, 38)
        Me.toolStripSeparator7.Tag = "Print Separator"
        '
        'tbZoomPrev
        '
        Me.tbZoomPrev.Image = My.Resources.Resources.ZoomPrev
        Me.tbZoomPrev.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbZoomPrev.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbZoomPrev.Name = "tbZoomPrev"
        Me.tbZoomPrev.Size = New System.Drawing.Size(34, 35)
        Me.tbZoomPrev.Tag = "Zoom to Previous"
        Me.tbZoomPrev.Text = "Prev"
        Me.tbZoomPrev.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbZoomPrev.ToolTipText = "Zoom previous"
        '
        'tbZoomLimits
        '
        Me.tbZoomLimits.Image = CType(resources.GetObject("tbZoomLimits.Image"), System.Drawing.Image)
        Me.tbZoomLimits.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbZoomLimits.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tbZoomLimits.Name = "tbZoomLimits"
        Me.tbZoomLimits.Size = New System.Drawing.Size(43, 35)
        Me.tbZoomLimits.Tag = "Zoom to Limits"
        Me.tbZoomLimits.Text = "Limits"
        Me.tbZoomLimits.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbZoomLimits.ToolTipText = "Zoom limits (last manually set min/max limits)"
        '
        'tbZoomAll
        '
        Me.tbZoomAll.Image = My.Resources.Resources.ZoomExtents
        Me.tbZoomAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbZoomAll.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbZoomAll.Name = "tbZoomAll"
        Me.tbZoomAll.Size = New System.Drawing.Size(37, 35)
        Me.tbZoomAll.Tag = "Zoom to All"
        Me.tbZoomAll.Text = "  All  "
        Me.tbZoomAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbZoomAll.ToolTipText = "Zoom all (axis limits all reset to " & Global.Microsoft.VisualBasic.ChrW(34) & "auto" & Global.Microsoft.VisualBasic.ChrW(34) & ")"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 38)
        Me.ToolStripSeparator3.Tag = "Zoom Separator"
        '
        'tbSeries
        '
        Me.tbSeries.Image = My.Resources.Resources.Tools
        Me.tbSeries.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbSeries.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbSeries.Name = "tbSeries"
        Me.tbSeries.Size = New System.Drawing.Size(41, 35)
        Me.tbSeries.Tag = "Manage Series"
        Me.tbSeries.Text = "Series"
        Me.tbSeries.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbSeries.ToolTipText = "Add, remove, or edit data series in this graph"
        '
        'tbOptions
        '
        Me.tbOptions.Image = My.Resources.Resources.PropertiesHS
        Me.tbOptions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbOptions.Name = "tbOptions"
        Me.tbOptions.Size = New System.Drawing.Size(53, 35)
        Me.tbOptions.Tag = "Graph Options"
        Me.tbOptions.Text = "Options"
        Me.tbOptions.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbOptions.ToolTipText = "Display graph properties and options"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 38)
        Me.ToolStripSeparator2.Tag = "Options Separator"
        '
        'tbDraw
        '
        Me.tbDraw.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbDrawArrow, Me.tbDrawLine, Me.tbDrawBox, Me.tbDrawEllipse, Me.tbDrawTextbox, Me.ToolStripSeparator15, Me.tbDrawDeleteAll, Me.tbDrawHideAll, Me.tbDrawShowAll})
        Me.tbDraw.Image = My.Resources.Resources.CommentHS
        Me.tbDraw.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDraw.Name = "tbDraw"
        Me.tbDraw.Size = New System.Drawing.Size(47, 35)
        Me.tbDraw.Tag = "Draw Objects"
        Me.tbDraw.Text = "Draw"
        Me.tbDraw.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.tbDraw.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbDraw.ToolTipText = "Draw shapes on graph"
        '
        'tbDrawArrow
        '
        Me.tbDrawArrow.Image = My.Resources.Resources.DrawArrow
        Me.tbDrawArrow.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tbDrawArrow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawArrow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawArrow.Name = "tbDrawArrow"
        Me.tbDrawArrow.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawArrow.Text = "&Arrow"
        Me.tbDrawArrow.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawArrow.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawArrow.ToolTipText = "Draw arrow on graph" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: second point will" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "contain ar" & _
            "rowhead"
        '
        'tbDrawLine
        '
        Me.tbDrawLine.Image = My.Resources.Resources.DrawLine
        Me.tbDrawLine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawLine.Name = "tbDrawLine"
        Me.tbDrawLine.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawLine.Text = "&Line"
        Me.tbDrawLine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawLine.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawLine.ToolTipText = "Draw line on graph"
        '
        'tbDrawBox
        '
        Me.tbDrawBox.Image = My.Resources.Resources.DrawBox
        Me.tbDrawBox.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawBox.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawBox.Name = "tbDrawBox"
        Me.tbDrawBox.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawBox.Text = "&Box"
        Me.tbDrawBox.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawBox.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawBox.ToolTipText = "Draw box on graph"
        '
        'tbDrawEllipse
        '
        Me.tbDrawEllipse.Image = My.Resources.Resources.DrawEllipse
        Me.tbDrawEllipse.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawEllipse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawEllipse.Name = "tbDrawEllipse"
        Me.tbDrawEllipse.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawEllipse.Text = "&Ellipse"
        Me.tbDrawEllipse.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawEllipse.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawEllipse.ToolTipText = "Draw ellipse on graph"
        '
        'tbDrawTextbox
        '
        Me.tbDrawTextbox.Image = My.Resources.Resources.DrawText
        Me.tbDrawTextbox.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawTextbox.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawTextbox.Name = "tbDrawTextbox"
        Me.tbDrawTextbox.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawTextbox.Text = "&Textbox"
        Me.tbDrawTextbox.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawTextbox.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawTextbox.ToolTipText = "Draw textbox on graph"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(121, 6)
        '
        'tbDrawDeleteAll
        '
        Me.tbDrawDeleteAll.Image = My.Resources.Resources.DeleteFolderHS
        Me.tbDrawDeleteAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawDeleteAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDrawDeleteAll.Name = "tbDrawDeleteAll"
        Me.tbDrawDeleteAll.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawDeleteAll.Text = "&Delete All"
        Me.tbDrawDeleteAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawDeleteAll.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawDeleteAll.ToolTipText = "Delete all drawing objects" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Note: right-click on objects" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "to" & _
            " delete individually" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'tbDrawHideAll
        '
        Me.tbDrawHideAll.Image = My.Resources.Resources.ZoomOut
        Me.tbDrawHideAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawHideAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawHideAll.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tbDrawHideAll.Name = "tbDrawHideAll"
        Me.tbDrawHideAll.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawHideAll.Text = "&Hide All"
        Me.tbDrawHideAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawHideAll.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawHideAll.ToolTipText = "Hide all drawing objects"
        '
        'tbDrawShowAll
        '
        Me.tbDrawShowAll.Image = My.Resources.Resources.ZoomIn
        Me.tbDrawShowAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawShowAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDrawShowAll.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tbDrawShowAll.Name = "tbDrawShowAll"
        Me.tbDrawShowAll.Size = New System.Drawing.Size(124, 22)
        Me.tbDrawShowAll.Text = "&Show All"
        Me.tbDrawShowAll.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tbDrawShowAll.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.tbDrawShowAll.ToolTipText = "Show all drawing objects"
        '
        'tbGridlines
        '
        Me.tbGridlines.Image = My.Resources.Resources.ShowGridlines2HS
        Me.tbGridlines.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbGridlines.Name = "tbGridlines"
        Me.tbGridlines.Size = New System.Drawing.Size(33, 35)
        Me.tbGridlines.Tag = "Show Gridlines"
        Me.tbGridlines.Text = "Grid"
        Me.tbGridlines.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbGridlines.ToolTipText = "Are gridlines displayed?"
        Me.tbGridlines.Visible = False
        '
        'tbLegend
        '
        Me.tbLegend.Image = My.Resources.Resources.Legend
        Me.tbLegend.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbLegend.Name = "tbLegend"
        Me.tbLegend.Size = New System.Drawing.Size(38, 35)
        Me.tbLegend.Tag = "Show Legend"
        Me.tbLegend.Text = "Lgnd"
        Me.tbLegend.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbLegend.ToolTipText = "Is legend displayed?"
        Me.tbLegend.Visible = False
        '
        'tbTable
        '
        Me.tbTable.Image = My.Resources.Resources.DataGrid
        Me.tbTable.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbTable.Name = "tbTable"
        Me.tbTable.Size = New System.Drawing.Size(40, 35)
        Me.tbTable.Tag = "Display Data Table"
        Me.tbTable.Text = "Table"
        Me.tbTable.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbTable.ToolTipText = "Display data table"
        '
        'tbStats
        '
        Me.tbStats.Image = My.Resources.Resources.TextboxHS
        Me.tbStats.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbStats.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbStats.Name = "tbStats"
        Me.tbStats.Size = New System.Drawing.Size(36, 35)
        Me.tbStats.Tag = "Display Statistics"
        Me.tbStats.Text = "Stats"
        Me.tbStats.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbStats.ToolTipText = "Display summary statistics"
        '
        'tbGIS
        '
        Me.tbGIS.Image = My.Resources.Resources.DataContainer_MoveNextHS
        Me.tbGIS.Name = "tbGIS"
        Me.tbGIS.Size = New System.Drawing.Size(28, 35)
        Me.tbGIS.Tag = "Animate on GIS Map"
        Me.tbGIS.Text = "GIS"
        Me.tbGIS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbGIS.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 38)
        Me.ToolStripSeparator4.Tag = "Stats Separator"
        '
        'tbGraphType
        '
        Me.tbGraphType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbGraphTimeSeries, Me.tbGraphLongitudinal, Me.tbGraphDepth, Me.tbGraphWidth, Me.tbGraphScatter, Me.tbGraphHistogram, Me.tbGraphProbability, Me.tbGraphFlowDuration})
        Me.tbGraphType.Image = My.Resources.Resources.GraphType
        Me.tbGraphType.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbGraphType.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbGraphType.Name = "tbGraphType"
        Me.tbGraphType.Size = New System.Drawing.Size(46, 35)
        Me.tbGraphType.Tag = "Select Graph Type"
        Me.tbGraphType.Text = "Type"
        Me.tbGraphType.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbGraphType.ToolTipText = "Select graph type"
        '
        'tbGraphTimeSeries
        '
        Me.tbGraphTimeSeries.Name = "tbGraphTimeSeries"
        Me.tbGraphTimeSeries.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphTimeSeries.Text = "Time Series"
        '
        'tbGraphLongitudinal
        '
        Me.tbGraphLongitudinal.Name = "tbGraphLongitudinal"
        Me.tbGraphLongitudinal.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphLongitudinal.Text = "Longitudinal Profile"
        '
        'tbGraphDepth
        '
        Me.tbGraphDepth.Name = "tbGraphDepth"
        Me.tbGraphDepth.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphDepth.Text = "Depth Profile"
        '
        'tbGraphWidth
        '
        Me.tbGraphWidth.Name = "tbGraphWidth"
        Me.tbGraphWidth.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphWidth.Text = "Width Profile"
        '
        'tbGraphScatter
        '
        Me.tbGraphScatter.Name = "tbGraphScatter"
        Me.tbGraphScatter.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphScatter.Text = "Scatter Plot"
        '
        'tbGraphHistogram
        '
        Me.tbGraphHistogram.Name = "tbGraphHistogram"
        Me.tbGraphHistogram.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphHistogram.Text = "Histogram"
        '
        'tbGraphProbability
        '
        Me.tbGraphProbability.Name = "tbGraphProbability"
        Me.tbGraphProbability.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphProbability.Text = "Probability"
        '
        'tbGraphFlowDuration
        '
        Me.tbGraphFlowDuration.Name = "tbGraphFlowDuration"
        Me.tbGraphFlowDuration.Size = New System.Drawing.Size(178, 22)
        Me.tbGraphFlowDuration.Text = "Load-Duration"
        '
        'tbTimeRange
        '
        Me.tbTimeRange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20, Me.ToolStripMenuItem21})
        Me.tbTimeRange.Image = CType(resources.GetObject("tbTimeRange.Image"), System.Drawing.Image)
        Me.tbTimeRange.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTimeRange.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbTimeRange.Name = "tbTimeRange"
        Me.tbTimeRange.Size = New System.Drawing.Size(47, 35)
        Me.tbTimeRange.Tag = "Select Time Range"
        Me.tbTimeRange.Text = "Time"
        Me.tbTimeRange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbTimeRange.ToolTipText = "Select time range"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem1.Text = "4 Hours"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem2.Text = "12 Hours"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem3.Text = "1 Day"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem4.Text = "3 Days"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem5.Text = "1 Week"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem6.Text = "2 Weeks"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem7.Text = "1 Month"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem8.Text = "2 Months"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem9.Text = "3 Months"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem10.Text = "6 Months"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem11.Text = "1 Year"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem12.Text = "2 Years"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem13.Text = "3 Years"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem14.Text = "5 Years"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem15.Text = "10 Years"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem16.Text = "20 Years"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem17.Text = "30 Years"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem18.Text = "40 Years"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem19.Text = "50 Years"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem20.Text = "75 Years"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(124, 22)
        Me.ToolStripMenuItem21.Text = "100 Years"
        '
        'tbPlotVersus
        '
        Me.tbPlotVersus.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbPlotVsRM, Me.tbPlotVsSeg})
        Me.tbPlotVersus.Image = My.Resources.Resources.GraphFormat
        Me.tbPlotVersus.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbPlotVersus.ImageTransparentColor = System.Drawing.Color.Silver
        Me.tbPlotVersus.Name = "tbPlotVersus"
        Me.tbPlotVersus.Size = New System.Drawing.Size(48, 35)
        Me.tbPlotVersus.Tag = "Select X-Axis Type"
        Me.tbPlotVersus.Text = "XAxis"
        Me.tbPlotVersus.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbPlotVersus.ToolTipText = "Select X-Axis type (river mile or segment number)"
        '
        'tbPlotVsRM
        '
        Me.tbPlotVsRM.Name = "tbPlotVsRM"
        Me.tbPlotVsRM.Size = New System.Drawing.Size(168, 22)
        Me.tbPlotVsRM.Text = "&River Mile"
        '
        'tbPlotVsSeg
        '
        Me.tbPlotVsSeg.Name = "tbPlotVsSeg"
        Me.tbPlotVsSeg.Size = New System.Drawing.Size(168, 22)
        Me.tbPlotVsSeg.Text = "&Segment Number"
        '
        'tbRMileRange
        '
        Me.tbRMileRange.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem22, Me.ToolStripMenuItem23, Me.ToolStripMenuItem24, Me.ToolStripMenuItem25, Me.ToolStripMenuItem26, Me.ToolStripMenuItem27, Me.ToolStripMenuItem28, Me.ToolStripMenuItem29, Me.ToolStripMenuItem30, Me.ToolStripMenuItem31, Me.ToolStripMenuItem32, Me.ToolStripMenuItem33, Me.ToolStripMenuItem34})
        Me.tbRMileRange.Image = My.Resources.Resources.RMRange
        Me.tbRMileRange.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbRMileRange.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbRMileRange.Name = "tbRMileRange"
        Me.tbRMileRange.Size = New System.Drawing.Size(50, 35)
        Me.tbRMileRange.Tag = "Select River Mile Range"
        Me.tbRMileRange.Text = "RMile"
        Me.tbRMileRange.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbRMileRange.ToolTipText = "Select river mile range"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem22.Text = "0.1 Miles"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem23.Text = "0.5 Miles"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem24.Text = "1 Miles"
        '
        'ToolStripMenuItem25
        '
        Me.ToolStripMenuItem25.Name = "ToolStripMenuItem25"
        Me.ToolStripMenuItem25.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem25.Text = "2 Miles"
        '
        'ToolStripMenuItem26
        '
        Me.ToolStripMenuItem26.Name = "ToolStripMenuItem26"
        Me.ToolStripMenuItem26.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem26.Text = "5 Miles"
        '
        'ToolStripMenuItem27
        '
        Me.ToolStripMenuItem27.Name = "ToolStripMenuItem27"
        Me.ToolStripMenuItem27.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem27.Text = "10 Miles"
        '
        'ToolStripMenuItem28
        '
        Me.ToolStripMenuItem28.Name = "ToolStripMenuItem28"
        Me.ToolStripMenuItem28.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem28.Text = "25 Miles"
        '
        'ToolStripMenuItem29
        '
        Me.ToolStripMenuItem29.Name = "ToolStripMenuItem29"
        Me.ToolStripMenuItem29.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem29.Text = "50 Miles"
        '
        'ToolStripMenuItem30
        '
        Me.ToolStripMenuItem30.Name = "ToolStripMenuItem30"
        Me.ToolStripMenuItem30.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem30.Text = "75 Miles"
        '
        'ToolStripMenuItem31
        '
        Me.ToolStripMenuItem31.Name = "ToolStripMenuItem31"
        Me.ToolStripMenuItem31.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem31.Text = "100 Miles"
        '
        'ToolStripMenuItem32
        '
        Me.ToolStripMenuItem32.Name = "ToolStripMenuItem32"
        Me.ToolStripMenuItem32.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem32.Text = "150 Miles"
        '
        'ToolStripMenuItem33
        '
        Me.ToolStripMenuItem33.Name = "ToolStripMenuItem33"
        Me.ToolStripMenuItem33.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem33.Text = "250 Miles"
        '
        'ToolStripMenuItem34
        '
        Me.ToolStripMenuItem34.Name = "ToolStripMenuItem34"
        Me.ToolStripMenuItem34.Size = New System.Drawing.Size(123, 22)
        Me.ToolStripMenuItem34.Text = "500 Miles"
        '
        'tbDateTime
        '
        Me.tbDateTime.Image = My.Resources.Resources.Calendar_scheduleHS
        Me.tbDateTime.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbDateTime.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbDateTime.Name = "tbDateTime"
        Me.tbDateTime.Size = New System.Drawing.Size(35, 35)
        Me.tbDateTime.Tag = "Enter Date-Time Value"
        Me.tbDateTime.Text = "Date"
        Me.tbDateTime.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbDateTime.ToolTipText = "Enter date and time of profile"
        '
        'tbTimeWindow
        '
        Me.tbTimeWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem35, Me.ToolStripMenuItem36, Me.ToolStripMenuItem37, Me.ToolStripMenuItem38, Me.ToolStripMenuItem39, Me.ToolStripMenuItem40, Me.ToolStripMenuItem41, Me.ToolStripMenuItem42, Me.ToolStripMenuItem43, Me.ToolStripMenuItem44, Me.ToolStripMenuItem45, Me.ToolStripMenuItem46, Me.ToolStripMenuItem47, Me.ToolStripMenuItem48, Me.ToolStripMenuItem49, Me.ToolStripMenuItem50, Me.ToolStripMenuItem51, Me.ToolStripMenuItem52})
        Me.tbTimeWindow.Image = My.Resources.Resources.TimeWindow
        Me.tbTimeWindow.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbTimeWindow.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbTimeWindow.Name = "tbTimeWindow"
        Me.tbTimeWindow.Size = New System.Drawing.Size(47, 35)
        Me.tbTimeWindow.Tag = "Select Time Window"
        Me.tbTimeWindow.Text = "Time"
        Me.tbTimeWindow.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbTimeWindow.ToolTipText = "Select time window for profile and animation timestep"
        '
        'ToolStripMenuItem35
        '
        Me.ToolStripMenuItem35.Name = "ToolStripMenuItem35"
        Me.ToolStripMenuItem35.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem35.Text = "0 Minutes"
        '
        'ToolStripMenuItem36
        '
        Me.ToolStripMenuItem36.Name = "ToolStripMenuItem36"
        Me.ToolStripMenuItem36.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem36.Text = "1 Minutes"
        '
        'ToolStripMenuItem37
        '
        Me.ToolStripMenuItem37.Name = "ToolStripMenuItem37"
        Me.ToolStripMenuItem37.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem37.Text = "5 Minutes"
        '
        'ToolStripMenuItem38
        '
        Me.ToolStripMenuItem38.Name = "ToolStripMenuItem38"
        Me.ToolStripMenuItem38.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem38.Text = "15 Minutes"
        '
        'ToolStripMenuItem39
        '
        Me.ToolStripMenuItem39.Name = "ToolStripMenuItem39"
        Me.ToolStripMenuItem39.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem39.Text = "30 Minutes"
        '
        'ToolStripMenuItem40
        '
        Me.ToolStripMenuItem40.Name = "ToolStripMenuItem40"
        Me.ToolStripMenuItem40.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem40.Text = "1 Hour"
        '
        'ToolStripMenuItem41
        '
        Me.ToolStripMenuItem41.Name = "ToolStripMenuItem41"
        Me.ToolStripMenuItem41.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem41.Text = "2 Hours"
        '
        'ToolStripMenuItem42
        '
        Me.ToolStripMenuItem42.Name = "ToolStripMenuItem42"
        Me.ToolStripMenuItem42.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem42.Text = "6 Hours"
        '
        'ToolStripMenuItem43
        '
        Me.ToolStripMenuItem43.Name = "ToolStripMenuItem43"
        Me.ToolStripMenuItem43.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem43.Text = "12 Hours"
        '
        'ToolStripMenuItem44
        '
        Me.ToolStripMenuItem44.Name = "ToolStripMenuItem44"
        Me.ToolStripMenuItem44.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem44.Text = "1 Day"
        '
        'ToolStripMenuItem45
        '
        Me.ToolStripMenuItem45.Name = "ToolStripMenuItem45"
        Me.ToolStripMenuItem45.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem45.Text = "3 Days"
        '
        'ToolStripMenuItem46
        '
        Me.ToolStripMenuItem46.Name = "ToolStripMenuItem46"
        Me.ToolStripMenuItem46.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem46.Text = "1 Week"
        '
        'ToolStripMenuItem47
        '
        Me.ToolStripMenuItem47.Name = "ToolStripMenuItem47"
        Me.ToolStripMenuItem47.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem47.Text = "2 Weeks"
        '
        'ToolStripMenuItem48
        '
        Me.ToolStripMenuItem48.Name = "ToolStripMenuItem48"
        Me.ToolStripMenuItem48.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem48.Text = "1 Month"
        '
        'ToolStripMenuItem49
        '
        Me.ToolStripMenuItem49.Name = "ToolStripMenuItem49"
        Me.ToolStripMenuItem49.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem49.Text = "3 Months"
        '
        'ToolStripMenuItem50
        '
        Me.ToolStripMenuItem50.Name = "ToolStripMenuItem50"
        Me.ToolStripMenuItem50.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem50.Text = "6 Months"
        '
        'ToolStripMenuItem51
        '
        Me.ToolStripMenuItem51.Name = "ToolStripMenuItem51"
        Me.ToolStripMenuItem51.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem51.Text = "1 Year"
        '
        'ToolStripMenuItem52
        '
        Me.ToolStripMenuItem52.Name = "ToolStripMenuItem52"
        Me.ToolStripMenuItem52.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem52.Text = "All"
        '
        'tbIntervals
        '
        Me.tbIntervals.Image = My.Resources.Resources.AlignObjectsBottomHS
        Me.tbIntervals.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbIntervals.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbIntervals.Name = "tbIntervals"
        Me.tbIntervals.Size = New System.Drawing.Size(35, 35)
        Me.tbIntervals.Tag = "Specify Number of Intervals"
        Me.tbIntervals.Text = "# Int"
        Me.tbIntervals.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbIntervals.ToolTipText = "Specify the desired number of histogram intervals (bins)"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 38)
        Me.ToolStripSeparator5.Tag = "Intervals Separator"
        '
        'tbWhatsThis
        '
        Me.tbWhatsThis.Image = CType(resources.GetObject("tbWhatsThis.Image"), System.Drawing.Image)
        Me.tbWhatsThis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbWhatsThis.Name = "tbWhatsThis"
        Me.tbWhatsThis.Size = New System.Drawing.Size(44, 35)
        Me.tbWhatsThis.Tag = "What's This? Help"
        Me.tbWhatsThis.Text = "What?"
        Me.tbWhatsThis.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbWhatsThis.ToolTipText = "Display What's This? help"
        '
        'tbHelp
        '
        Me.tbHelp.Image = CType(resources.GetObject("tbHelp.Image"), System.Drawing.Image)
        Me.tbHelp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbHelp.Name = "tbHelp"
        Me.tbHelp.Size = New System.Drawing.Size(36, 35)
        Me.tbHelp.Tag = "Show Help Manual"
        Me.tbHelp.Text = "Help"
        Me.tbHelp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbHelp.ToolTipText = "Display help manual"
        '
        'tbTabs
        '
        Me.tbTabs.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbTabs.Image = My.Resources.Resources.CascadeWindowsHS
        Me.tbTabs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbTabs.Name = "tbTabs"
        Me.tbTabs.Size = New System.Drawing.Size(45, 35)
        Me.tbTabs.Tag = "Tab dropdown menu"
        Me.tbTabs.Text = "Tabs"
        Me.tbTabs.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.tbTabs.ToolTipText = "Display list of tabs"
        '
        'statusMain
        '
        Me.statusMain.ContextMenuStrip = Me.mnuToolbars
        Me.statusMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Statusbar, Me.ProgressBar})
        Me.statusMain.Location = New System.Drawing.Point(0, 373)
        Me.statusMain.Name = "statusMain"
        Me.statusMain.Size = New System.Drawing.Size(697, 22)
        Me.statusMain.TabIndex = 5
        Me.statusMain.Text = "StatusStrip1"
        '
        'Statusbar
        '
        Me.Statusbar.Name = "Statusbar"
        Me.Statusbar.Size = New System.Drawing.Size(682, 17)
        Me.Statusbar.Spring = True
        Me.Statusbar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar.Visible = False
        '
        'ilTabGraph
        '
        Me.ilTabGraph.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ilTabGraph.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilTabGraph.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuTabGraph
        '
        Me.mnuTabGraph.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTabGraphAdd, Me.mnuTabGraphCopy, Me.mnuTabGraphRemove, Me.mnuTabGraphRemoveAllButThis, Me.mnuTabGraphRemoveAll, Me.ToolStripSeparator9, Me.mnuTabGraphRename, Me.mnuTabGraphMove, Me.ToolStripSeparator11, Me.mnuTabGraphApplyAll})
        Me.mnuTabGraph.Name = "mnuTabGraph"
        Me.mnuTabGraph.Size = New System.Drawing.Size(201, 192)
        '
        'mnuTabGraphAdd
        '
        Me.mnuTabGraphAdd.Image = My.Resources.Resources.NewFolderHS
        Me.mnuTabGraphAdd.Name = "mnuTabGraphAdd"
        Me.mnuTabGraphAdd.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphAdd.Text = "&Add New Graph Tab"
        Me.mnuTabGraphAdd.ToolTipText = "Insert a new graph tab before the current tab"
        '
        'mnuTabGraphCopy
        '
        Me.mnuTabGraphCopy.Image = My.Resources.Resources.CopyFolderHS
        Me.mnuTabGraphCopy.Name = "mnuTabGraphCopy"
        Me.mnuTabGraphCopy.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphCopy.Text = "&Copy Graph Tab"
        Me.mnuTabGraphCopy.ToolTipText = "Make an exact copy of the selected graph tab"
        '
        'mnuTabGraphRemove
        '
        Me.mnuTabGraphRemove.Image = My.Resources.Resources.DeleteFolderHS
        Me.mnuTabGraphRemove.Name = "mnuTabGraphRemove"
        Me.mnuTabGraphRemove.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphRemove.Text = "&Remove This Graph Tab"
        Me.mnuTabGraphRemove.ToolTipText = "Permanently delete the selected tab"
        '
        'mnuTabGraphRemoveAllButThis
        '
        Me.mnuTabGraphRemoveAllButThis.Image = My.Resources.Resources.Close
        Me.mnuTabGraphRemoveAllButThis.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuTabGraphRemoveAllButThis.Name = "mnuTabGraphRemoveAllButThis"
        Me.mnuTabGraphRemoveAllButThis.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphRemoveAllButThis.Text = "Remove All &But This"
        Me.mnuTabGraphRemoveAllButThis.ToolTipText = "Permanently delete all but the current tab"
        '
        'mnuTabGraphRemoveAll
        '
        Me.mnuTabGraphRemoveAll.Image = My.Resources.Resources.WindowsHS
        Me.mnuTabGraphRemoveAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.mnuTabGraphRemoveAll.Name = "mnuTabGraphRemoveAll"
        Me.mnuTabGraphRemoveAll.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphRemoveAll.Text = "Remove All &Graph Tabs"
        Me.mnuTabGraphRemoveAll.ToolTipText = "Permanently delete all tabs"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTabGraphRename
        '
        Me.mnuTabGraphRename.Image = My.Resources.Resources.RenameFolderHS
        Me.mnuTabGraphRename.Name = "mnuTabGraphRename"
        Me.mnuTabGraphRename.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphRename.Text = "Re&name Tab"
        Me.mnuTabGraphRename.ToolTipText = "Rename the current tab"
        '
        'mnuTabGraphMove
        '
        Me.mnuTabGraphMove.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTabGraphMoveBeg, Me.mnuTabGraphMoveLeft, Me.mnuTabGraphMoveRight, Me.mnuTabGraphMoveEnd})
        Me.mnuTabGraphMove.Image = My.Resources.Resources.MoveFolderHS
        Me.mnuTabGraphMove.Name = "mnuTabGraphMove"
        Me.mnuTabGraphMove.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphMove.Text = "&Move Tab"
        Me.mnuTabGraphMove.ToolTipText = "Note: you can easily move tabs by dragging and dropping"
        '
        'mnuTabGraphMoveBeg
        '
        Me.mnuTabGraphMoveBeg.Image = My.Resources.Resources.DataContainer_MoveFirstHS
        Me.mnuTabGraphMoveBeg.Name = "mnuTabGraphMoveBeg"
        Me.mnuTabGraphMoveBeg.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabGraphMoveBeg.Text = "&Beginning"
        Me.mnuTabGraphMoveBeg.ToolTipText = "Move current tab to the first position"
        '
        'mnuTabGraphMoveLeft
        '
        Me.mnuTabGraphMoveLeft.Image = My.Resources.Resources.DataContainer_MovePreviousHS
        Me.mnuTabGraphMoveLeft.Name = "mnuTabGraphMoveLeft"
        Me.mnuTabGraphMoveLeft.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabGraphMoveLeft.Text = "&Left"
        Me.mnuTabGraphMoveLeft.ToolTipText = "Move the current tab left one position"
        '
        'mnuTabGraphMoveRight
        '
        Me.mnuTabGraphMoveRight.Image = My.Resources.Resources.DataContainer_MoveNextHS
        Me.mnuTabGraphMoveRight.Name = "mnuTabGraphMoveRight"
        Me.mnuTabGraphMoveRight.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabGraphMoveRight.Text = "&Right"
        Me.mnuTabGraphMoveRight.ToolTipText = "Move the current tab right one position" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'mnuTabGraphMoveEnd
        '
        Me.mnuTabGraphMoveEnd.Image = My.Resources.Resources.DataContainer_MoveLastHS
        Me.mnuTabGraphMoveEnd.Name = "mnuTabGraphMoveEnd"
        Me.mnuTabGraphMoveEnd.Size = New System.Drawing.Size(128, 22)
        Me.mnuTabGraphMoveEnd.Text = "&End"
        Me.mnuTabGraphMoveEnd.ToolTipText = "Move the current tab to the last position" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(197, 6)
        '
        'mnuTabGraphApplyAll
        '
        Me.mnuTabGraphApplyAll.CheckOnClick = True
        Me.mnuTabGraphApplyAll.Image = My.Resources.Resources.CascadeWindowsHS
        Me.mnuTabGraphApplyAll.Name = "mnuTabGraphApplyAll"
        Me.mnuTabGraphApplyAll.Size = New System.Drawing.Size(200, 22)
        Me.mnuTabGraphApplyAll.Text = "Apply to All &Tabs"
        Me.mnuTabGraphApplyAll.ToolTipText = resources.GetString("mnuTabGraphApplyAll.ToolTipText")
        '
        'tbAnim
        '
        Me.tbAnim.ClickThrough = True
        Me.tbAnim.ContextMenuStrip = Me.mnuToolbars
        Me.tbAnim.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tbAnim.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HelpProvider1.SetHelpString(Me.tbAnim, "This toolbar provides shortcuts to animation commands found on the View menu.")
        Me.tbAnim.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbAnimClose, Me.tbAnimAvi, Me.tbAnimSpeed, Me.tbAnimEnd, Me.tbAnimNext, Me.tbAnimPlay, Me.tbAnimPause, Me.tbAnimPrev, Me.tbAnimBeg})
        Me.tbAnim.Location = New System.Drawing.Point(0, 348)
        Me.tbAnim.Name = "tbAnim"
        Me.HelpProvider1.SetShowHelp(Me.tbAnim, True)
        Me.tbAnim.Size = New System.Drawing.Size(697, 25)
        Me.tbAnim.TabIndex = 3
        Me.tbAnim.Text = "ToolStrip2"
        '
        'tbAnimClose
        '
        Me.tbAnimClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimClose.Image = My.Resources.Resources.DeleteHS
        Me.tbAnimClose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbAnimClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimClose.Name = "tbAnimClose"
        Me.tbAnimClose.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimClose.Text = "ToolStripButton1"
        Me.tbAnimClose.ToolTipText = "Hide this animation toolbar"
        '
        'tbAnimAvi
        '
        Me.tbAnimAvi.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimAvi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimAvi.Image = My.Resources.Resources.RecolorPictureHS
        Me.tbAnimAvi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimAvi.Name = "tbAnimAvi"
        Me.tbAnimAvi.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimAvi.Text = "ToolStripButton1"
        Me.tbAnimAvi.ToolTipText = "Save to AVI movie file"
        '
        'tbAnimSpeed
        '
        Me.tbAnimSpeed.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimSpeed.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimSpeed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SlowestToolStripMenuItem, Me.SlowToolStripMenuItem, Me.MediumToolStripMenuItem, Me.FastToolStripMenuItem, Me.FastestToolStripMenuItem})
        Me.tbAnimSpeed.Image = CType(resources.GetObject("tbAnimSpeed.Image"), System.Drawing.Image)
        Me.tbAnimSpeed.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbAnimSpeed.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.tbAnimSpeed.Name = "tbAnimSpeed"
        Me.tbAnimSpeed.Size = New System.Drawing.Size(29, 22)
        Me.tbAnimSpeed.Text = "ToolStripButton19"
        Me.tbAnimSpeed.ToolTipText = "Set animation speed"
        '
        'SlowestToolStripMenuItem
        '
        Me.SlowestToolStripMenuItem.Name = "SlowestToolStripMenuItem"
        Me.SlowestToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.SlowestToolStripMenuItem.Text = "Slowest"
        '
        'SlowToolStripMenuItem
        '
        Me.SlowToolStripMenuItem.Name = "SlowToolStripMenuItem"
        Me.SlowToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.SlowToolStripMenuItem.Text = "Slow"
        '
        'MediumToolStripMenuItem
        '
        Me.MediumToolStripMenuItem.Name = "MediumToolStripMenuItem"
        Me.MediumToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.MediumToolStripMenuItem.Text = "Medium"
        '
        'FastToolStripMenuItem
        '
        Me.FastToolStripMenuItem.Name = "FastToolStripMenuItem"
        Me.FastToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.FastToolStripMenuItem.Text = "Fast"
        '
        'FastestToolStripMenuItem
        '
        Me.FastestToolStripMenuItem.Name = "FastestToolStripMenuItem"
        Me.FastestToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.FastestToolStripMenuItem.Text = "Fastest"
        '
        'tbAnimEnd
        '
        Me.tbAnimEnd.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimEnd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimEnd.Image = My.Resources.Resources.DataContainer_MoveLastHS
        Me.tbAnimEnd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimEnd.Name = "tbAnimEnd"
        Me.tbAnimEnd.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimEnd.Text = "ToolStripButton9"
        Me.tbAnimEnd.ToolTipText = "Ending"
        '
        'tbAnimNext
        '
        Me.tbAnimNext.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimNext.Image = My.Resources.Resources.DataContainer_MoveNextHS
        Me.tbAnimNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimNext.Name = "tbAnimNext"
        Me.tbAnimNext.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimNext.Text = "ToolStripButton9"
        Me.tbAnimNext.ToolTipText = "Next step"
        '
        'tbAnimPlay
        '
        Me.tbAnimPlay.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimPlay.CheckOnClick = True
        Me.tbAnimPlay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimPlay.Image = CType(resources.GetObject("tbAnimPlay.Image"), System.Drawing.Image)
        Me.tbAnimPlay.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimPlay.Name = "tbAnimPlay"
        Me.tbAnimPlay.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimPlay.Text = "ToolStripButton9"
        Me.tbAnimPlay.ToolTipText = "Start animation"
        '
        'tbAnimPause
        '
        Me.tbAnimPause.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimPause.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimPause.Image = My.Resources.Resources.PauseHS
        Me.tbAnimPause.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimPause.Name = "tbAnimPause"
        Me.tbAnimPause.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimPause.Text = "ToolStripButton9"
        Me.tbAnimPause.ToolTipText = "Pause animation"
        '
        'tbAnimPrev
        '
        Me.tbAnimPrev.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimPrev.Image = My.Resources.Resources.DataContainer_MovePreviousHS
        Me.tbAnimPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimPrev.Name = "tbAnimPrev"
        Me.tbAnimPrev.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimPrev.Text = "ToolStripButton9"
        Me.tbAnimPrev.ToolTipText = "Previous step"
        '
        'tbAnimBeg
        '
        Me.tbAnimBeg.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbAnimBeg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAnimBeg.Image = My.Resources.Resources.DataContainer_MoveFirstHS
        Me.tbAnimBeg.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAnimBeg.Name = "tbAnimBeg"
        Me.tbAnimBeg.Size = New System.Drawing.Size(23, 22)
        Me.tbAnimBeg.Text = "ToolStripButton9"
        Me.tbAnimBeg.ToolTipText = "Beginning"
        '
        'trkAnim
        '
        Me.trkAnim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trkAnim.AutoSize = False
        Me.trkAnim.BackColor = System.Drawing.SystemColors.Control
        Me.trkAnim.ContextMenuStrip = Me.mnuToolbars
        Me.trkAnim.Location = New System.Drawing.Point(0, 348)
        Me.trkAnim.Name = "trkAnim"
        Me.trkAnim.Size = New System.Drawing.Size(482, 25)
        Me.trkAnim.TabIndex = 4
        '
        'splitMain
        '
        Me.splitMain.AnimationDelay = 1
        Me.splitMain.AnimationStep = 20
        Me.splitMain.Cursor = System.Windows.Forms.Cursors.Default
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.ExpandedDistance = 482
        Me.splitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.HelpProvider1.SetHelpString(Me.splitMain, "This splitter control allows you to display and hide the series and graph property" & _
                " grids, thus allowing you to instantly format your graph and series without open" & _
                "ing the Manage Series form.")
        Me.splitMain.IsCollapsed = False
        Me.splitMain.Location = New System.Drawing.Point(0, 62)
        Me.splitMain.Name = "splitMain"
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.TabGraph)
        Me.splitMain.Panel1MinSize = 0
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.tabProperties)
        Me.splitMain.Panel2MinSize = 0
        Me.HelpProvider1.SetShowHelp(Me.splitMain, True)
        Me.splitMain.Size = New System.Drawing.Size(697, 286)
        Me.splitMain.SplitterDistance = 482
        Me.splitMain.SplitterWidth = 8
        Me.splitMain.TabIndex = 2
        Me.splitMain.TabStop = False
        Me.splitMain.UseAnimations = False
        Me.splitMain.VisualStyle = WRDB.Controls.VisualStyles.Default
        '
        'TabGraph
        '
        Me.TabGraph.AllowDrop = True
        Me.TabGraph.Controls.Add(Me.TabPage2)
        Me.TabGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpString(Me.TabGraph, "Use these tabs to switch between graphs. Click the ""New..."" tab to create a new g" & _
                "raph. Right-click for additional options; click and drag to reorder tabs; double" & _
                "-click to rename a tab.")
        Me.TabGraph.ImageList = Me.ilTabGraph
        Me.TabGraph.Location = New System.Drawing.Point(0, 0)
        Me.TabGraph.Name = "TabGraph"
        Me.TabGraph.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.TabGraph, True)
        Me.TabGraph.ShowToolTips = True
        Me.TabGraph.Size = New System.Drawing.Size(482, 286)
        Me.TabGraph.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.ImageIndex = 1
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(474, 259)
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "New..."
        Me.TabPage2.ToolTipText = "Click here to add a new graph tab"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'tabProperties
        '
        Me.tabProperties.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabProperties.Controls.Add(Me.TabPage4)
        Me.tabProperties.Controls.Add(Me.TabPage5)
        Me.tabProperties.Controls.Add(Me.Axes)
        Me.tabProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpString(Me.tabProperties, "This property grid controls the properties of the axis selected above. Changes you" & _
                " make are immediately reflected in the specified axis.")
        Me.tabProperties.Location = New System.Drawing.Point(0, 0)
        Me.tabProperties.Name = "tabProperties"
        Me.tabProperties.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tabProperties, True)
        Me.tabProperties.Size = New System.Drawing.Size(207, 286)
        Me.tabProperties.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.splitProperties)
        Me.TabPage4.Location = New System.Drawing.Point(4, 4)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(199, 259)
        Me.TabPage4.TabIndex = 0
        Me.TabPage4.Text = "Series"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'splitProperties
        '
        Me.splitProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitProperties.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.splitProperties.Location = New System.Drawing.Point(3, 3)
        Me.splitProperties.Name = "splitProperties"
        Me.splitProperties.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitProperties.Panel1
        '
        Me.splitProperties.Panel1.Controls.Add(Me.TableLayoutPanel2)
        Me.splitProperties.Panel1MinSize = 60
        '
        'splitProperties.Panel2
        '
        Me.splitProperties.Panel2.Controls.Add(Me.pgSeries)
        Me.splitProperties.Size = New System.Drawing.Size(193, 253)
        Me.splitProperties.SplitterDistance = 60
        Me.splitProperties.TabIndex = 0
        Me.splitProperties.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.lstSeries, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnRemove, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnManage, 2, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(193, 60)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'lstSeries
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.lstSeries, 3)
        Me.lstSeries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSeries.FormattingEnabled = True
        Me.HelpProvider1.SetHelpKeyword(Me.lstSeries, "")
        Me.HelpProvider1.SetHelpString(Me.lstSeries, "This is a list of series you've already added to this graph; checking the series c" & _
                "ontrols the visibility.")
        Me.lstSeries.IntegralHeight = False
        Me.lstSeries.Location = New System.Drawing.Point(3, 3)
        Me.lstSeries.Name = "lstSeries"
        Me.HelpProvider1.SetShowHelp(Me.lstSeries, True)
        Me.lstSeries.Size = New System.Drawing.Size(187, 25)
        Me.lstSeries.TabIndex = 0
        '
        'btnRemove
        '
        Me.HelpProvider1.SetHelpString(Me.btnRemove, "Remove the selected series from the graph.")
        Me.btnRemove.Location = New System.Drawing.Point(34, 34)
        Me.btnRemove.Name = "btnRemove"
        Me.HelpProvider1.SetShowHelp(Me.btnRemove, True)
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 1
        Me.btnRemove.Text = "&Remove"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnManage
        '
        Me.HelpProvider1.SetHelpString(Me.btnManage, "Open the Manage Series form so you can add additional series, change their order," & _
                " and calculate new series.")
        Me.btnManage.Location = New System.Drawing.Point(115, 34)
        Me.btnManage.Name = "btnManage"
        Me.HelpProvider1.SetShowHelp(Me.btnManage, True)
        Me.btnManage.Size = New System.Drawing.Size(75, 23)
        Me.btnManage.TabIndex = 2
        Me.btnManage.Text = "&Manage..."
        Me.btnManage.UseVisualStyleBackColor = True
        '
        'pgSeries
        '
        Me.pgSeries.CommandsVisibleIfAvailable = False
        Me.pgSeries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpString(Me.pgSeries, "This property grid controls the properties of the series selected above. Changes " & _
                "you make are immediately reflected in the series.")
        Me.pgSeries.Location = New System.Drawing.Point(0, 0)
        Me.pgSeries.Name = "pgSeries"
        Me.HelpProvider1.SetShowHelp(Me.pgSeries, True)
        Me.pgSeries.Size = New System.Drawing.Size(193, 189)
        Me.pgSeries.TabIndex = 0
        Me.pgSeries.ToolbarVisible = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.pgGraphOptions)
        Me.TabPage5.Location = New System.Drawing.Point(4, 4)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(348, 428)
        Me.TabPage5.TabIndex = 1
        Me.TabPage5.Text = "Graph"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'pgGraphOptions
        '
        Me.pgGraphOptions.CommandsVisibleIfAvailable = False
        Me.pgGraphOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpString(Me.pgGraphOptions, "This property grid controls the overall graph properties for this tab. Changes yo" & _
                "u make are immediately reflected in the graph.")
        Me.pgGraphOptions.Location = New System.Drawing.Point(3, 3)
        Me.pgGraphOptions.Name = "pgGraphOptions"
        Me.HelpProvider1.SetShowHelp(Me.pgGraphOptions, True)
        Me.pgGraphOptions.Size = New System.Drawing.Size(342, 422)
        Me.pgGraphOptions.TabIndex = 0
        Me.pgGraphOptions.ToolbarVisible = False
        '
        'Axes
        '
        Me.Axes.Controls.Add(Me.TableLayoutPanel1)
        Me.Axes.Location = New System.Drawing.Point(4, 4)
        Me.Axes.Name = "Axes"
        Me.Axes.Padding = New System.Windows.Forms.Padding(3)
        Me.Axes.Size = New System.Drawing.Size(348, 428)
        Me.Axes.TabIndex = 2
        Me.Axes.Text = "Axes"
        Me.Axes.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.cboAxis, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboAxisIndex, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.pgAxes, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 186.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(342, 422)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&Axis:"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&No.:"
        '
        'cboAxis
        '
        Me.cboAxis.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxis.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboAxis, "Select which axis you want to format.")
        Me.cboAxis.Items.AddRange(New Object() {"Bottom X Axis", "Left Y Axis", "Right Y Axis"})
        Me.cboAxis.Location = New System.Drawing.Point(38, 3)
        Me.cboAxis.Name = "cboAxis"
        Me.HelpProvider1.SetShowHelp(Me.cboAxis, True)
        Me.cboAxis.Size = New System.Drawing.Size(301, 21)
        Me.cboAxis.TabIndex = 1
        '
        'cboAxisIndex
        '
        Me.cboAxisIndex.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboAxisIndex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAxisIndex.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboAxisIndex, "Each y axis can have up to 5 axes, each with their own formatting. Select the axis" & _
                " number here.")
        Me.cboAxisIndex.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.cboAxisIndex.Location = New System.Drawing.Point(38, 30)
        Me.cboAxisIndex.Name = "cboAxisIndex"
        Me.HelpProvider1.SetShowHelp(Me.cboAxisIndex, True)
        Me.cboAxisIndex.Size = New System.Drawing.Size(301, 21)
        Me.cboAxisIndex.TabIndex = 3
        '
        'pgAxes
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.pgAxes, 2)
        Me.pgAxes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pgAxes.Location = New System.Drawing.Point(3, 57)
        Me.pgAxes.Name = "pgAxes"
        Me.pgAxes.Size = New System.Drawing.Size(336, 362)
        Me.pgAxes.TabIndex = 4
        Me.pgAxes.ToolbarVisible = False
        '
        'frmGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(697, 395)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.trkAnim)
        Me.Controls.Add(Me.tbAnim)
        Me.Controls.Add(Me.statusMain)
        Me.Controls.Add(Me.tbMain)
        Me.Controls.Add(Me.mnuMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.mnuMain
        Me.MinimumSize = New System.Drawing.Size(454, 362)
        Me.Name = "frmGraph"
        Me.Text = "WRDB Graph 5.0"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.mnuToolbars.ResumeLayout(False)
        Me.tbMain.ResumeLayout(False)
        Me.tbMain.PerformLayout()
        Me.statusMain.ResumeLayout(False)
        Me.statusMain.PerformLayout()
        Me.mnuTabGraph.ResumeLayout(False)
        Me.tbAnim.ResumeLayout(False)
        Me.tbAnim.PerformLayout()
        CType(Me.trkAnim, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        Me.splitMain.ResumeLayout(False)
        Me.TabGraph.ResumeLayout(False)
        Me.tabProperties.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.splitProperties.Panel1.ResumeLayout(False)
        Me.splitProperties.Panel2.ResumeLayout(False)
        Me.splitProperties.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.Axes.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
