Partial Class frmSeries
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSeries))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lstPCodes = New System.Windows.Forms.ListBox()
        Me.btnPCodesSelect = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnCriteria = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.cboBranch = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstStations = New System.Windows.Forms.ListBox()
        Me.btnStationsSelect = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblSeries = New System.Windows.Forms.Label()
        Me.btnAddLeft = New WRDB.Controls.SplitButton()
        Me.mnuAdd = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddExisting = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddCreate = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAddRight = New WRDB.Controls.SplitButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnFileClose = New System.Windows.Forms.Button()
        Me.btnFileOpen = New WRDB.Controls.SplitButton()
        Me.mnuOpen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpenFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpenTable = New System.Windows.Forms.ToolStripMenuItem()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.mnuFiles = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuFilesClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFilesManageCal = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.frameSeries = New System.Windows.Forms.GroupBox()
        Me.lblRefreshing = New System.Windows.Forms.Label()
        Me.btnBottom = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnTop = New System.Windows.Forms.Button()
        Me.dgSeries = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSeriesSelect = New System.Windows.Forms.Button()
        Me.btnSeriesRemove = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnCalculate = New System.Windows.Forms.Button()
        Me.mnuCalc = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCalcConst = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcPCodeLimit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcMovingAvg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcDailyAvg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcSine = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcSepAdjust = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCalcAdjust = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcSepAdd = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuCalcAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcSubtract = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcScatterLinear = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcScatterPower = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcScatterExponential = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcProbNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcProbLogNormal = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCalcProbLogPearson = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.cboGraphType = New System.Windows.Forms.ComboBox()
        Me.btnBuild = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuBuild = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuToolsBuildSingle = New System.Windows.Forms.ToolStripMenuItem()
        Me.sep11 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsBuildMultiSP = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuToolsBuildMultiP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuToolsBuildCalibrate = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.mnuAdd.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.mnuOpen.SuspendLayout()
        Me.mnuFiles.SuspendLayout()
        Me.frameSeries.SuspendLayout()
        CType(Me.dgSeries, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.mnuCalc.SuspendLayout()
        Me.mnuBuild.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(636, 184)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Available Data for New Series"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSeries, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAddLeft, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btnAddRight, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 17)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(630, 164)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.Controls.Add(Me.lstPCodes, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btnPCodesSelect, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label5, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btnCriteria, 0, 2)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(405, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel1.SetRowSpan(Me.TableLayoutPanel3, 3)
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(137, 158)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'lstPCodes
        '
        Me.lstPCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.SetColumnSpan(Me.lstPCodes, 3)
        Me.lstPCodes.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.lstPCodes, "This is a list of all PCodes in the selected table having the station IDs selected" & _
                " to the left.")
        Me.lstPCodes.HorizontalScrollbar = True
        Me.lstPCodes.IntegralHeight = False
        Me.lstPCodes.Location = New System.Drawing.Point(3, 32)
        Me.lstPCodes.Name = "lstPCodes"
        Me.lstPCodes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HelpProvider1.SetShowHelp(Me.lstPCodes, True)
        Me.lstPCodes.Size = New System.Drawing.Size(131, 94)
        Me.lstPCodes.TabIndex = 1
        '
        'btnPCodesSelect
        '
        Me.btnPCodesSelect.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnPCodesSelect, "Select all pcodes in the list below")
        Me.btnPCodesSelect.Location = New System.Drawing.Point(74, 3)
        Me.btnPCodesSelect.Name = "btnPCodesSelect"
        Me.HelpProvider1.SetShowHelp(Me.btnPCodesSelect, True)
        Me.btnPCodesSelect.Size = New System.Drawing.Size(60, 23)
        Me.btnPCodesSelect.TabIndex = 2
        Me.btnPCodesSelect.Text = "Selec&t All"
        Me.btnPCodesSelect.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label5, 2)
        Me.Label5.Location = New System.Drawing.Point(3, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "&PCodes:"
        '
        'btnCriteria
        '
        Me.btnCriteria.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.SetColumnSpan(Me.btnCriteria, 3)
        Me.HelpProvider1.SetHelpString(Me.btnCriteria, "When this button is clicked, you will be able to specify addition selection criteri" & _
                "a for graphing.")
        Me.btnCriteria.Location = New System.Drawing.Point(3, 132)
        Me.btnCriteria.Name = "btnCriteria"
        Me.HelpProvider1.SetShowHelp(Me.btnCriteria, True)
        Me.btnCriteria.Size = New System.Drawing.Size(131, 23)
        Me.btnCriteria.TabIndex = 3
        Me.btnCriteria.Text = "&More Criteria..."
        Me.btnCriteria.UseVisualStyleBackColor = True
        Me.btnCriteria.Visible = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.Controls.Add(Me.cboBranch, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lstStations, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.btnStationsSelect, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(214, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 3
        Me.TableLayoutPanel1.SetRowSpan(Me.TableLayoutPanel2, 3)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(185, 158)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'cboBranch
        '
        Me.cboBranch.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.cboBranch, 2)
        Me.cboBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBranch.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboBranch, "This is a list of branches found in the selected data table (only if you have sele" & _
                "cted the table from an existing WRDB project).")
        Me.cboBranch.Location = New System.Drawing.Point(53, 133)
        Me.cboBranch.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cboBranch.Name = "cboBranch"
        Me.HelpProvider1.SetShowHelp(Me.cboBranch, True)
        Me.cboBranch.Size = New System.Drawing.Size(129, 21)
        Me.cboBranch.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 137)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "&Branch:"
        '
        'lstStations
        '
        Me.lstStations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.SetColumnSpan(Me.lstStations, 3)
        Me.lstStations.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.lstStations, "This is a list of stations found in the selected data table.")
        Me.lstStations.HorizontalScrollbar = True
        Me.lstStations.IntegralHeight = False
        Me.lstStations.Location = New System.Drawing.Point(3, 32)
        Me.lstStations.Name = "lstStations"
        Me.lstStations.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.HelpProvider1.SetShowHelp(Me.lstStations, True)
        Me.lstStations.Size = New System.Drawing.Size(179, 94)
        Me.lstStations.TabIndex = 1
        '
        'btnStationsSelect
        '
        Me.btnStationsSelect.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnStationsSelect, "Select all stations in the list below")
        Me.btnStationsSelect.Location = New System.Drawing.Point(122, 3)
        Me.btnStationsSelect.Name = "btnStationsSelect"
        Me.HelpProvider1.SetShowHelp(Me.btnStationsSelect, True)
        Me.btnStationsSelect.Size = New System.Drawing.Size(60, 23)
        Me.btnStationsSelect.TabIndex = 2
        Me.btnStationsSelect.Text = "S&elect All"
        Me.btnStationsSelect.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.Label2, 2)
        Me.Label2.Location = New System.Drawing.Point(3, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "&Station IDs:"
        '
        'lblSeries
        '
        Me.lblSeries.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblSeries.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSeries.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HelpProvider1.SetHelpString(Me.lblSeries, "This is equal to the number of stations selected times the number of PCodes select" & _
                "ed.")
        Me.lblSeries.Location = New System.Drawing.Point(548, 1)
        Me.lblSeries.Name = "lblSeries"
        Me.HelpProvider1.SetShowHelp(Me.lblSeries, True)
        Me.lblSeries.Size = New System.Drawing.Size(79, 45)
        Me.lblSeries.TabIndex = 0
        Me.lblSeries.Text = "0 Series Selected"
        Me.lblSeries.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAddLeft
        '
        Me.btnAddLeft.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddLeft.AutoSize = True
        Me.btnAddLeft.ContextMenuStrip = Me.mnuAdd
        Me.HelpProvider1.SetHelpString(Me.btnAddLeft, "Add all selected stations and PCodes as separate series to the left axis (the axis" & _
                " number 1-5 can be manually or automatically be assigned by clicking the down ar" & _
                "row).")
        Me.btnAddLeft.Image = My.Resources.Resources.GoToPrevious
        Me.btnAddLeft.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddLeft.Location = New System.Drawing.Point(551, 51)
        Me.btnAddLeft.Name = "btnAddLeft"
        Me.HelpProvider1.SetShowHelp(Me.btnAddLeft, True)
        Me.btnAddLeft.Size = New System.Drawing.Size(73, 52)
        Me.btnAddLeft.SplitMenu = Nothing
        Me.btnAddLeft.SplitMenuStrip = Me.mnuAdd
        Me.btnAddLeft.TabIndex = 4
        Me.btnAddLeft.Text = "  Add to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "&Left Axis"
        Me.btnAddLeft.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAddLeft.UseVisualStyleBackColor = True
        '
        'mnuAdd
        '
        Me.mnuAdd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddExisting, Me.mnuAddCreate})
        Me.mnuAdd.Name = "ContextMenuStrip1"
        Me.mnuAdd.Size = New System.Drawing.Size(170, 48)
        '
        'mnuAddExisting
        '
        Me.mnuAddExisting.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.mnuAddExisting.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuAddExisting.Name = "mnuAddExisting"
        Me.mnuAddExisting.Size = New System.Drawing.Size(169, 22)
        Me.mnuAddExisting.Text = "Use &Existing Axis"
        Me.mnuAddExisting.ToolTipText = "Will add series to an existing axis," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "even if the PCodes are different"
        '
        'mnuAddCreate
        '
        Me.mnuAddCreate.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuAddCreate.Name = "mnuAddCreate"
        Me.mnuAddCreate.Size = New System.Drawing.Size(169, 22)
        Me.mnuAddCreate.Text = "Create &New Axis"
        Me.mnuAddCreate.ToolTipText = "Will automatically create a new axis (up to five)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "unless the PCode is identical to " & _
            "one used on an" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "existing axis"
        '
        'btnAddRight
        '
        Me.btnAddRight.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnAddRight.AutoSize = True
        Me.btnAddRight.ContextMenuStrip = Me.mnuAdd
        Me.HelpProvider1.SetHelpString(Me.btnAddRight, "Add all selected stations and PCodes as separate series to the right axis (the axi" & _
                "s number 1-5 can be manually or automatically be assigned by clicking the down a" & _
                "rrow).")
        Me.btnAddRight.Image = My.Resources.Resources.GoToNextHS
        Me.btnAddRight.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnAddRight.Location = New System.Drawing.Point(548, 109)
        Me.btnAddRight.Name = "btnAddRight"
        Me.HelpProvider1.SetShowHelp(Me.btnAddRight, True)
        Me.btnAddRight.Size = New System.Drawing.Size(79, 52)
        Me.btnAddRight.SplitMenu = Nothing
        Me.btnAddRight.SplitMenuStrip = Me.mnuAdd
        Me.btnAddRight.TabIndex = 5
        Me.btnAddRight.Text = "   Add to" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "&Right Axis"
        Me.btnAddRight.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnAddRight.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.btnFileClose)
        Me.Panel1.Controls.Add(Me.btnFileOpen)
        Me.Panel1.Controls.Add(Me.lstFiles)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.TableLayoutPanel1.SetRowSpan(Me.Panel1, 3)
        Me.Panel1.Size = New System.Drawing.Size(205, 158)
        Me.Panel1.TabIndex = 1
        '
        'btnFileClose
        '
        Me.btnFileClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.btnFileClose, "Close the selected tables")
        Me.btnFileClose.Location = New System.Drawing.Point(142, 3)
        Me.btnFileClose.Name = "btnFileClose"
        Me.HelpProvider1.SetShowHelp(Me.btnFileClose, True)
        Me.btnFileClose.Size = New System.Drawing.Size(60, 23)
        Me.btnFileClose.TabIndex = 3
        Me.btnFileClose.Text = "&Close"
        Me.btnFileClose.UseVisualStyleBackColor = True
        '
        'btnFileOpen
        '
        Me.btnFileOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFileOpen.AutoSize = True
        Me.btnFileOpen.ContextMenuStrip = Me.mnuOpen
        Me.HelpProvider1.SetHelpString(Me.btnFileOpen, "Select a file or table to open (click the down arrow to select whether you want to" & _
                " select a data file or WRDB or other database table)")
        Me.btnFileOpen.Location = New System.Drawing.Point(76, 3)
        Me.btnFileOpen.Name = "btnFileOpen"
        Me.HelpProvider1.SetShowHelp(Me.btnFileOpen, True)
        Me.btnFileOpen.Size = New System.Drawing.Size(60, 23)
        Me.btnFileOpen.SplitMenu = Nothing
        Me.btnFileOpen.SplitMenuStrip = Me.mnuOpen
        Me.btnFileOpen.TabIndex = 2
        Me.btnFileOpen.Text = "&Open"
        Me.btnFileOpen.UseVisualStyleBackColor = True
        '
        'mnuOpen
        '
        Me.mnuOpen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpenFile, Me.mnuOpenTable})
        Me.mnuOpen.Name = "ContextMenuStrip1"
        Me.mnuOpen.Size = New System.Drawing.Size(145, 48)
        '
        'mnuOpenFile
        '
        Me.mnuOpenFile.Image = My.Resources.Resources.Open
        Me.mnuOpenFile.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuOpenFile.Name = "mnuOpenFile"
        Me.mnuOpenFile.Size = New System.Drawing.Size(144, 22)
        Me.mnuOpenFile.Text = "Open File..."
        Me.mnuOpenFile.ToolTipText = "Open an existing data file; cannot be displayed on profile graph"
        '
        'mnuOpenTable
        '
        Me.mnuOpenTable.Image = My.Resources.Resources.OpenTable
        Me.mnuOpenTable.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnuOpenTable.Name = "mnuOpenTable"
        Me.mnuOpenTable.Size = New System.Drawing.Size(144, 22)
        Me.mnuOpenTable.Text = "Open Table..."
        Me.mnuOpenTable.ToolTipText = "Open an existing WRDB or other table or data file using advanced form"
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFiles.ContextMenuStrip = Me.mnuFiles
        Me.lstFiles.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.lstFiles, "This is a list of all previously loaded data tables")
        Me.lstFiles.HorizontalScrollbar = True
        Me.lstFiles.IntegralHeight = False
        Me.lstFiles.Location = New System.Drawing.Point(3, 32)
        Me.lstFiles.Name = "lstFiles"
        Me.HelpProvider1.SetShowHelp(Me.lstFiles, True)
        Me.lstFiles.Size = New System.Drawing.Size(199, 123)
        Me.lstFiles.TabIndex = 1
        '
        'mnuFiles
        '
        Me.mnuFiles.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFilesClose, Me.mnuFilesManageCal})
        Me.mnuFiles.Name = "mnuFiles"
        Me.mnuFiles.Size = New System.Drawing.Size(221, 48)
        '
        'mnuFilesClose
        '
        Me.mnuFilesClose.Name = "mnuFilesClose"
        Me.mnuFilesClose.Size = New System.Drawing.Size(220, 22)
        Me.mnuFilesClose.Text = "Close"
        Me.mnuFilesClose.ToolTipText = "Close selected table"
        '
        'mnuFilesManageCal
        '
        Me.mnuFilesManageCal.Name = "mnuFilesManageCal"
        Me.mnuFilesManageCal.Size = New System.Drawing.Size(220, 22)
        Me.mnuFilesManageCal.Text = "Manage Calibration Dataset"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ope&n Tables:"
        '
        'frameSeries
        '
        Me.frameSeries.Controls.Add(Me.lblRefreshing)
        Me.frameSeries.Controls.Add(Me.btnBottom)
        Me.frameSeries.Controls.Add(Me.btnDown)
        Me.frameSeries.Controls.Add(Me.btnUp)
        Me.frameSeries.Controls.Add(Me.btnTop)
        Me.frameSeries.Controls.Add(Me.dgSeries)
        Me.frameSeries.Dock = System.Windows.Forms.DockStyle.Fill
        Me.frameSeries.Location = New System.Drawing.Point(0, 0)
        Me.frameSeries.Name = "frameSeries"
        Me.frameSeries.Size = New System.Drawing.Size(636, 188)
        Me.frameSeries.TabIndex = 0
        Me.frameSeries.TabStop = False
        Me.frameSeries.Text = "Series Currently in &Graph"
        '
        'lblRefreshing
        '
        Me.lblRefreshing.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblRefreshing.AutoSize = True
        Me.lblRefreshing.Location = New System.Drawing.Point(212, 89)
        Me.lblRefreshing.Name = "lblRefreshing"
        Me.lblRefreshing.Size = New System.Drawing.Size(187, 13)
        Me.lblRefreshing.TabIndex = 5
        Me.lblRefreshing.Text = "Please stand by; refreshing display..."
        Me.lblRefreshing.Visible = False
        '
        'btnBottom
        '
        Me.btnBottom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.btnBottom, "Move selected series to bottom of list (and in front of all other series); series " & _
                "at the bottom of the list are plotted first and thus appear on top of series belo" & _
                "w.")
        Me.btnBottom.Image = My.Resources.Resources.gotolastmsg
        Me.btnBottom.Location = New System.Drawing.Point(608, 86)
        Me.btnBottom.Name = "btnBottom"
        Me.HelpProvider1.SetShowHelp(Me.btnBottom, True)
        Me.btnBottom.Size = New System.Drawing.Size(22, 22)
        Me.btnBottom.TabIndex = 4
        Me.btnBottom.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnBottom, "Bring to front (bottom of list)")
        Me.btnBottom.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.btnDown, "Move selected series down in list (and in front of the series below); series at th" & _
                "e bottom of the list are plotted first and thus appear on top of series below.")
        Me.btnDown.Image = My.Resources.Resources.gotonextmsg
        Me.btnDown.Location = New System.Drawing.Point(608, 64)
        Me.btnDown.Name = "btnDown"
        Me.HelpProvider1.SetShowHelp(Me.btnDown, True)
        Me.btnDown.Size = New System.Drawing.Size(22, 22)
        Me.btnDown.TabIndex = 3
        Me.btnDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnDown, "Bring forward (down in list)")
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.btnUp, "Move selected series up in list (and in behind the series above); series at the bo" & _
                "ttom of the list are plotted first and thus appear on top of series below.")
        Me.btnUp.Image = My.Resources.Resources.GoToPreviousMessage
        Me.btnUp.Location = New System.Drawing.Point(608, 42)
        Me.btnUp.Name = "btnUp"
        Me.HelpProvider1.SetShowHelp(Me.btnUp, True)
        Me.btnUp.Size = New System.Drawing.Size(22, 22)
        Me.btnUp.TabIndex = 2
        Me.btnUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnUp, "Send backward (up in list)")
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnTop
        '
        Me.btnTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.btnTop, "Move selected series to top of list (and behind all other series); series at the b" & _
                "ottom of the list are plotted first and thus appear on top of series below.")
        Me.btnTop.Image = My.Resources.Resources.gotofirstmsg
        Me.btnTop.Location = New System.Drawing.Point(608, 20)
        Me.btnTop.Name = "btnTop"
        Me.HelpProvider1.SetShowHelp(Me.btnTop, True)
        Me.btnTop.Size = New System.Drawing.Size(22, 22)
        Me.btnTop.TabIndex = 1
        Me.btnTop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ToolTip1.SetToolTip(Me.btnTop, "Send to back (top of list)")
        Me.btnTop.UseVisualStyleBackColor = True
        '
        'dgSeries
        '
        Me.dgSeries.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgSeries.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HelpProvider1.SetHelpString(Me.dgSeries, resources.GetString("dgSeries.HelpString"))
        Me.dgSeries.Location = New System.Drawing.Point(7, 20)
        Me.dgSeries.Name = "dgSeries"
        Me.HelpProvider1.SetShowHelp(Me.dgSeries, True)
        Me.dgSeries.Size = New System.Drawing.Size(595, 162)
        Me.dgSeries.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(573, 394)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSeriesSelect
        '
        Me.btnSeriesSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSeriesSelect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpString(Me.btnSeriesSelect, "Select all series in the graph")
        Me.btnSeriesSelect.Location = New System.Drawing.Point(12, 394)
        Me.btnSeriesSelect.Name = "btnSeriesSelect"
        Me.HelpProvider1.SetShowHelp(Me.btnSeriesSelect, True)
        Me.btnSeriesSelect.Size = New System.Drawing.Size(75, 23)
        Me.btnSeriesSelect.TabIndex = 1
        Me.btnSeriesSelect.Text = "Select &All"
        Me.btnSeriesSelect.UseVisualStyleBackColor = True
        '
        'btnSeriesRemove
        '
        Me.btnSeriesRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSeriesRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpString(Me.btnSeriesRemove, "Remove all selected series from the graph")
        Me.btnSeriesRemove.Location = New System.Drawing.Point(93, 394)
        Me.btnSeriesRemove.Name = "btnSeriesRemove"
        Me.HelpProvider1.SetShowHelp(Me.btnSeriesRemove, True)
        Me.btnSeriesRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnSeriesRemove.TabIndex = 2
        Me.btnSeriesRemove.Text = "Remo&ve"
        Me.btnSeriesRemove.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 12)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Panel1MinSize = 184
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.frameSeries)
        Me.SplitContainer1.Panel2MinSize = 100
        Me.SplitContainer1.Size = New System.Drawing.Size(636, 376)
        Me.SplitContainer1.SplitterDistance = 184
        Me.SplitContainer1.TabIndex = 0
        '
        'btnCalculate
        '
        Me.btnCalculate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCalculate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpString(Me.btnCalculate, "This allows you to calculate new series using data from one or two selected series " & _
                "in the grid above.")
        Me.btnCalculate.Location = New System.Drawing.Point(174, 394)
        Me.btnCalculate.Name = "btnCalculate"
        Me.HelpProvider1.SetShowHelp(Me.btnCalculate, True)
        Me.btnCalculate.Size = New System.Drawing.Size(75, 23)
        Me.btnCalculate.TabIndex = 3
        Me.btnCalculate.Text = "Calc&ulate..."
        Me.btnCalculate.UseVisualStyleBackColor = True
        '
        'mnuCalc
        '
        Me.mnuCalc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCalcConst, Me.mnuCalcPCodeLimit, Me.mnuCalcMovingAvg, Me.mnuCalcDailyAvg, Me.mnuCalcSine, Me.mnuCalcSepAdjust, Me.mnuCalcAdjust, Me.mnuCalcSepAdd, Me.mnuCalcAdd, Me.mnuCalcSubtract, Me.mnuCalcScatterLinear, Me.mnuCalcScatterPower, Me.mnuCalcScatterExponential, Me.mnuCalcProbNormal, Me.mnuCalcProbLogNormal, Me.mnuCalcProbLogPearson})
        Me.mnuCalc.Name = "mnuCalc"
        Me.mnuCalc.Size = New System.Drawing.Size(217, 324)
        '
        'mnuCalcConst
        '
        Me.mnuCalcConst.Name = "mnuCalcConst"
        Me.mnuCalcConst.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcConst.Text = "&Constant Value..."
        Me.mnuCalcConst.ToolTipText = "Calculate a series consisting of a constant value"
        '
        'mnuCalcPCodeLimit
        '
        Me.mnuCalcPCodeLimit.Name = "mnuCalcPCodeLimit"
        Me.mnuCalcPCodeLimit.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcPCodeLimit.Text = "&PCode Criteria Limit"
        Me.mnuCalcPCodeLimit.ToolTipText = "Create a constant-value calculated series equal to the Criteria Limit for the PCo" & _
            "de associated with the selected series"
        '
        'mnuCalcMovingAvg
        '
        Me.mnuCalcMovingAvg.Name = "mnuCalcMovingAvg"
        Me.mnuCalcMovingAvg.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcMovingAvg.Text = "&Moving Average..."
        Me.mnuCalcMovingAvg.ToolTipText = "Calculate a moving average series based on the selected series"
        '
        'mnuCalcDailyAvg
        '
        Me.mnuCalcDailyAvg.Name = "mnuCalcDailyAvg"
        Me.mnuCalcDailyAvg.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcDailyAvg.Text = "&Daily Averages..."
        Me.mnuCalcDailyAvg.ToolTipText = "Calculate the series of daily average values"
        '
        'mnuCalcSine
        '
        Me.mnuCalcSine.Name = "mnuCalcSine"
        Me.mnuCalcSine.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcSine.Text = "Sine Curve &Fit..."
        Me.mnuCalcSine.ToolTipText = "Calculate a sine curve series using data from the selected series"
        '
        'mnuCalcSepAdjust
        '
        Me.mnuCalcSepAdjust.Name = "mnuCalcSepAdjust"
        Me.mnuCalcSepAdjust.Size = New System.Drawing.Size(213, 6)
        '
        'mnuCalcAdjust
        '
        Me.mnuCalcAdjust.Name = "mnuCalcAdjust"
        Me.mnuCalcAdjust.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcAdjust.Text = "Adjust by Constant &Value..."
        Me.mnuCalcAdjust.ToolTipText = "Calculate a new series by adding, subtracting, multiplying, or dividing the selec" & _
            "ted series by a constant value"
        '
        'mnuCalcSepAdd
        '
        Me.mnuCalcSepAdd.Name = "mnuCalcSepAdd"
        Me.mnuCalcSepAdd.Size = New System.Drawing.Size(213, 6)
        '
        'mnuCalcAdd
        '
        Me.mnuCalcAdd.Name = "mnuCalcAdd"
        Me.mnuCalcAdd.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcAdd.Text = "&Add Two Series..."
        Me.mnuCalcAdd.ToolTipText = "Create a new series by adding one selected series to another"
        '
        'mnuCalcSubtract
        '
        Me.mnuCalcSubtract.Name = "mnuCalcSubtract"
        Me.mnuCalcSubtract.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcSubtract.Text = "&Subtract Two Series..."
        Me.mnuCalcSubtract.ToolTipText = "Create a new series by subtracting one selected series from another"
        '
        'mnuCalcScatterLinear
        '
        Me.mnuCalcScatterLinear.Name = "mnuCalcScatterLinear"
        Me.mnuCalcScatterLinear.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcScatterLinear.Text = "&Linear Fit"
        '
        'mnuCalcScatterPower
        '
        Me.mnuCalcScatterPower.Name = "mnuCalcScatterPower"
        Me.mnuCalcScatterPower.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcScatterPower.Text = "&Power Fit"
        '
        'mnuCalcScatterExponential
        '
        Me.mnuCalcScatterExponential.Name = "mnuCalcScatterExponential"
        Me.mnuCalcScatterExponential.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcScatterExponential.Text = "&Exponential Fit"
        '
        'mnuCalcProbNormal
        '
        Me.mnuCalcProbNormal.Name = "mnuCalcProbNormal"
        Me.mnuCalcProbNormal.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcProbNormal.Text = "&Normal Fit"
        '
        'mnuCalcProbLogNormal
        '
        Me.mnuCalcProbLogNormal.Name = "mnuCalcProbLogNormal"
        Me.mnuCalcProbLogNormal.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcProbLogNormal.Text = "&Log-normal Fit"
        '
        'mnuCalcProbLogPearson
        '
        Me.mnuCalcProbLogPearson.Name = "mnuCalcProbLogPearson"
        Me.mnuCalcProbLogPearson.Size = New System.Drawing.Size(216, 22)
        Me.mnuCalcProbLogPearson.Text = "Log-&Pearson III Fit"
        '
        'cboGraphType
        '
        Me.cboGraphType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboGraphType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGraphType.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboGraphType, "Select the graph type you desire. If you change it, all previously added series mu" & _
                "st be removed.")
        Me.cboGraphType.Items.AddRange(New Object() {"Time Series", "Longitudinal Profile", "Depth Profile", "Width Profile", "Scatter Plot", "Histogram", "Probability", "Load-Duration"})
        Me.cboGraphType.Location = New System.Drawing.Point(412, 396)
        Me.cboGraphType.Name = "cboGraphType"
        Me.HelpProvider1.SetShowHelp(Me.cboGraphType, True)
        Me.cboGraphType.Size = New System.Drawing.Size(143, 21)
        Me.cboGraphType.TabIndex = 6
        '
        'btnBuild
        '
        Me.btnBuild.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnBuild.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpString(Me.btnBuild, "Click this button to display options to automatically build multiple graph tabs")
        Me.btnBuild.Location = New System.Drawing.Point(255, 394)
        Me.btnBuild.Name = "btnBuild"
        Me.HelpProvider1.SetShowHelp(Me.btnBuild, True)
        Me.btnBuild.Size = New System.Drawing.Size(75, 23)
        Me.btnBuild.TabIndex = 4
        Me.btnBuild.Text = "&Build..."
        Me.btnBuild.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(340, 399)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Graph T&ype:"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'mnuBuild
        '
        Me.mnuBuild.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuToolsBuildSingle, Me.sep11, Me.mnuToolsBuildMultiSP, Me.mnuToolsBuildMultiP, Me.ToolStripSeparator1, Me.mnuToolsBuildCalibrate})
        Me.mnuBuild.Name = "mnuBuild"
        Me.mnuBuild.Size = New System.Drawing.Size(235, 104)
        '
        'mnuToolsBuildSingle
        '
        Me.mnuToolsBuildSingle.Name = "mnuToolsBuildSingle"
        Me.mnuToolsBuildSingle.Size = New System.Drawing.Size(234, 22)
        Me.mnuToolsBuildSingle.Text = "Single &Graph Tab"
        Me.mnuToolsBuildSingle.ToolTipText = "Create new single tab graph with all unique stations and PCodes added as series; " & _
            "each PCode will be assigned its own left Y Axis (up to five)"
        '
        'sep11
        '
        Me.sep11.Name = "sep11"
        Me.sep11.Size = New System.Drawing.Size(231, 6)
        '
        'mnuToolsBuildMultiSP
        '
        Me.mnuToolsBuildMultiSP.Name = "mnuToolsBuildMultiSP"
        Me.mnuToolsBuildMultiSP.Size = New System.Drawing.Size(234, 22)
        Me.mnuToolsBuildMultiSP.Text = "Multi-tab by &Station && PCode"
        Me.mnuToolsBuildMultiSP.ToolTipText = "Create new graph tabs, one for each unique Station and PCode combination"
        '
        'mnuToolsBuildMultiP
        '
        Me.mnuToolsBuildMultiP.Name = "mnuToolsBuildMultiP"
        Me.mnuToolsBuildMultiP.Size = New System.Drawing.Size(234, 22)
        Me.mnuToolsBuildMultiP.Text = "Multi-tab by &PCode"
        Me.mnuToolsBuildMultiP.ToolTipText = "Create new graph tabs, one for each unique PCode"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(231, 6)
        '
        'mnuToolsBuildCalibrate
        '
        Me.mnuToolsBuildCalibrate.Name = "mnuToolsBuildCalibrate"
        Me.mnuToolsBuildCalibrate.Size = New System.Drawing.Size(234, 22)
        Me.mnuToolsBuildCalibrate.Text = "Manage Calibration &Datasets..."
        Me.mnuToolsBuildCalibrate.ToolTipText = "Open the Manage Calibration Datasets form which allows you to configure ""Calibrat" & _
            "ions Datasets"" in which two datatables are identified for advanced calibration a" & _
            "nalysis"
        '
        'frmSeries
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(660, 429)
        Me.Controls.Add(Me.btnCalculate)
        Me.Controls.Add(Me.btnSeriesRemove)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cboGraphType)
        Me.Controls.Add(Me.btnSeriesSelect)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnBuild)
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(676, 388)
        Me.Name = "frmSeries"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Manage Data Series"
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.mnuAdd.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.mnuOpen.ResumeLayout(False)
        Me.mnuFiles.ResumeLayout(False)
        Me.frameSeries.ResumeLayout(False)
        Me.frameSeries.PerformLayout()
        CType(Me.dgSeries, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.mnuCalc.ResumeLayout(False)
        Me.mnuBuild.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
