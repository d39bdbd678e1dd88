Partial Class frmCalibration
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalibration))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.lstStationsAgg = New System.Windows.Forms.ListBox
        Me.mnuStaList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewSta = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewStaChecked = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDeleteSta = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteStaAll = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstParmsAgg = New System.Windows.Forms.ListBox
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.LabelLength = New System.Windows.Forms.Label
        Me.txtLength = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.btnDeleteBranch = New System.Windows.Forms.Button
        Me.btnNewBranch = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.cboBranch = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.tblMeas = New System.Windows.Forms.TableLayoutPanel
        Me.cboTableMeas = New System.Windows.Forms.ComboBox
        Me.lblStaMeas = New System.Windows.Forms.Label
        Me.lblParmMeas = New System.Windows.Forms.Label
        Me.chkStationsMeas = New System.Windows.Forms.CheckedListBox
        Me.mnuChkList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCheckAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuCheckNone = New System.Windows.Forms.ToolStripMenuItem
        Me.chkParmsMeas = New System.Windows.Forms.CheckedListBox
        Me.lnkBuildMeas = New System.Windows.Forms.LinkLabel
        Me.grpDepth = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.txtMinDepth = New System.Windows.Forms.TextBox
        Me.txtMaxDepth = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.tblSim = New System.Windows.Forms.TableLayoutPanel
        Me.tblSimGeneral = New System.Windows.Forms.TableLayoutPanel
        Me.lblStaSim = New System.Windows.Forms.Label
        Me.chkParmsSim = New System.Windows.Forms.CheckedListBox
        Me.chkStationsSim = New System.Windows.Forms.CheckedListBox
        Me.lblParmSim = New System.Windows.Forms.Label
        Me.cboTableSim = New System.Windows.Forms.ComboBox
        Me.tabSim = New Dotnetrix.Controls.TabControl
        Me.tpEFDC = New System.Windows.Forms.TabPage
        Me.tblSimEFDC = New System.Windows.Forms.TableLayoutPanel
        Me.chkEFDCParms = New System.Windows.Forms.CheckedListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblEFDCNum = New System.Windows.Forms.Label
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel
        Me.Label8 = New System.Windows.Forms.Label
        Me.cboEFDCWeightingParm = New System.Windows.Forms.ComboBox
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboEFDCMinI = New System.Windows.Forms.ComboBox
        Me.chkEFDCDepth = New System.Windows.Forms.CheckedListBox
        Me.cboEFDCMinJ = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboEFDCMaxJ = New System.Windows.Forms.ComboBox
        Me.cboEFDCMaxI = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.tpTools = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel
        Me.dgEFDC = New System.Windows.Forms.DataGridView
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel
        Me.lblEfdcIndices = New System.Windows.Forms.Label
        Me.btnEfdcBuildBranches = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.cboEfdcBranchType = New System.Windows.Forms.ComboBox
        Me.txtEfdcIndices = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.txtEfdcParmList = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.dtMinDate = New System.Windows.Forms.DateTimePicker
        Me.dtMaxDate = New System.Windows.Forms.DateTimePicker
        Me.btnStationsAgg = New InstantUpdate.Controls.SplitButton
        Me.btnParmsAgg = New InstantUpdate.Controls.SplitButton
        Me.mnuParmList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNewParm = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNewParmAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAssignParm = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDeleteParm = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteParmAll = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.TableLayoutPanel1.SuspendLayout()
        Me.mnuStaList.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.tblMeas.SuspendLayout()
        Me.mnuChkList.SuspendLayout()
        Me.grpDepth.SuspendLayout()
        Me.TableLayoutPanel7.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.tblSim.SuspendLayout()
        Me.tblSimGeneral.SuspendLayout()
        Me.tabSim.SuspendLayout()
        Me.tpEFDC.SuspendLayout()
        Me.tblSimEFDC.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.tpTools.SuspendLayout()
        Me.TableLayoutPanel13.SuspendLayout()
        CType(Me.dgEFDC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel14.SuspendLayout()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.mnuParmList.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 60.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lstStationsAgg, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lstParmsAgg, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel5, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label13, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.tabMain, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel9, 2, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox2, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.btnStationsAgg, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btnParmsAgg, 1, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(5, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 8
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(706, 549)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'lstStationsAgg
        '
        Me.lstStationsAgg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstStationsAgg.ContextMenuStrip = Me.mnuStaList
        Me.lstStationsAgg.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.lstStationsAgg, "This is the list of aggregate stations you've created. Each aggregate station can " & _
                "reference multiple parameters, measured data stations, and simulated data station" & _
                "s.")
        Me.lstStationsAgg.IntegralHeight = False
        Me.lstStationsAgg.Location = New System.Drawing.Point(3, 86)
        Me.lstStationsAgg.Name = "lstStationsAgg"
        Me.HelpProvider1.SetShowHelp(Me.lstStationsAgg, True)
        Me.lstStationsAgg.Size = New System.Drawing.Size(135, 274)
        Me.lstStationsAgg.TabIndex = 4
        '
        'mnuStaList
        '
        Me.mnuStaList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewSta, Me.mnuNewStaChecked, Me.ToolStripSeparator2, Me.mnuDeleteSta, Me.mnuDeleteStaAll})
        Me.mnuStaList.Name = "ContextMenuStripAggLists"
        Me.mnuStaList.Size = New System.Drawing.Size(179, 98)
        '
        'mnuNewSta
        '
        Me.mnuNewSta.Name = "mnuNewSta"
        Me.mnuNewSta.Size = New System.Drawing.Size(178, 22)
        Me.mnuNewSta.Text = "New..."
        Me.mnuNewSta.ToolTipText = "Prompt for new station name and add to list"
        '
        'mnuNewStaChecked
        '
        Me.mnuNewStaChecked.Name = "mnuNewStaChecked"
        Me.mnuNewStaChecked.Size = New System.Drawing.Size(178, 22)
        Me.mnuNewStaChecked.Text = "New From Checked"
        Me.mnuNewStaChecked.ToolTipText = "Build Station list from checked stations and parameters"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(175, 6)
        '
        'mnuDeleteSta
        '
        Me.mnuDeleteSta.Name = "mnuDeleteSta"
        Me.mnuDeleteSta.Size = New System.Drawing.Size(178, 22)
        Me.mnuDeleteSta.Text = "Delete"
        Me.mnuDeleteSta.ToolTipText = "Delete selected station"
        '
        'mnuDeleteStaAll
        '
        Me.mnuDeleteStaAll.Name = "mnuDeleteStaAll"
        Me.mnuDeleteStaAll.Size = New System.Drawing.Size(178, 22)
        Me.mnuDeleteStaAll.Text = "Delete All"
        Me.mnuDeleteStaAll.ToolTipText = "Delete all stations"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 67)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "&Stations"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(181, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "&Parameters"
        '
        'lstParmsAgg
        '
        Me.lstParmsAgg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstParmsAgg.ContextMenuStrip = Me.mnuParmList
        Me.lstParmsAgg.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.lstParmsAgg, "Each aggregate station has a unique list of aggregate parameters. You can map a si" & _
                "ngle measured and simulated parameter to this at one or more depths (EFDC stores " & _
                "depth results as BMD parameters).")
        Me.lstParmsAgg.IntegralHeight = False
        Me.lstParmsAgg.Location = New System.Drawing.Point(144, 86)
        Me.lstParmsAgg.Name = "lstParmsAgg"
        Me.TableLayoutPanel1.SetRowSpan(Me.lstParmsAgg, 2)
        Me.HelpProvider1.SetShowHelp(Me.lstParmsAgg, True)
        Me.lstParmsAgg.Size = New System.Drawing.Size(135, 309)
        Me.lstParmsAgg.TabIndex = 6
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.LabelLength, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.txtLength, 1, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 366)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(135, 29)
        Me.TableLayoutPanel4.TabIndex = 5
        '
        'LabelLength
        '
        Me.LabelLength.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelLength.AutoSize = True
        Me.LabelLength.Location = New System.Drawing.Point(3, 8)
        Me.LabelLength.Name = "LabelLength"
        Me.LabelLength.Size = New System.Drawing.Size(70, 13)
        Me.LabelLength.TabIndex = 0
        Me.LabelLength.Text = "Cum. &Length:"
        '
        'txtLength
        '
        Me.txtLength.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLength.Enabled = False
        Me.HelpProvider1.SetHelpString(Me.txtLength, "Each aggregate station has its own cumulative length, to be used only for profile " & _
                "plots.")
        Me.txtLength.Location = New System.Drawing.Point(79, 4)
        Me.txtLength.Name = "txtLength"
        Me.HelpProvider1.SetShowHelp(Me.txtLength, True)
        Me.txtLength.Size = New System.Drawing.Size(53, 20)
        Me.txtLength.TabIndex = 1
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.ColumnCount = 4
        Me.TableLayoutPanel1.SetColumnSpan(Me.TableLayoutPanel5, 3)
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel5.Controls.Add(Me.btnDeleteBranch, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btnNewBranch, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label12, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.cboBranch, 1, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(700, 32)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'btnDeleteBranch
        '
        Me.btnDeleteBranch.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.HelpProvider1.SetHelpString(Me.btnDeleteBranch, "Delete the currently selected branch.")
        Me.btnDeleteBranch.Image = My.Resources.Resources.DeleteFolderHS
        Me.btnDeleteBranch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDeleteBranch.Location = New System.Drawing.Point(633, 4)
        Me.btnDeleteBranch.Name = "btnDeleteBranch"
        Me.HelpProvider1.SetShowHelp(Me.btnDeleteBranch, True)
        Me.btnDeleteBranch.Size = New System.Drawing.Size(64, 23)
        Me.btnDeleteBranch.TabIndex = 3
        Me.btnDeleteBranch.Text = "&Delete"
        Me.btnDeleteBranch.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDeleteBranch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDeleteBranch.UseVisualStyleBackColor = True
        '
        'btnNewBranch
        '
        Me.btnNewBranch.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.HelpProvider1.SetHelpString(Me.btnNewBranch, "Create a new branch to which you can assign aggregate stations.")
        Me.btnNewBranch.Image = My.Resources.Resources.NewReportHS
        Me.btnNewBranch.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNewBranch.Location = New System.Drawing.Point(563, 4)
        Me.btnNewBranch.Name = "btnNewBranch"
        Me.HelpProvider1.SetShowHelp(Me.btnNewBranch, True)
        Me.btnNewBranch.Size = New System.Drawing.Size(64, 23)
        Me.btnNewBranch.TabIndex = 2
        Me.btnNewBranch.Text = "&New"
        Me.btnNewBranch.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNewBranch.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "&Branch:"
        '
        'cboBranch
        '
        Me.cboBranch.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBranch.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboBranch, "Select which branch you want to assign the aggregate stations to. Using this featu" & _
                "re will allow you to display longitudinal, depth, and width profiles as well as " & _
                "time series graphs.")
        Me.cboBranch.Location = New System.Drawing.Point(53, 5)
        Me.cboBranch.Name = "cboBranch"
        Me.HelpProvider1.SetShowHelp(Me.cboBranch, True)
        Me.cboBranch.Size = New System.Drawing.Size(504, 21)
        Me.cboBranch.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label13.AutoSize = True
        Me.TableLayoutPanel1.SetColumnSpan(Me.Label13, 2)
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(97, 44)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 13)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Aggregated Data"
        '
        'tabMain
        '
        Me.tabMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabMain.Controls.Add(Me.TabPage1)
        Me.tabMain.Controls.Add(Me.TabPage2)
        Me.tabMain.HotTrack = True
        Me.tabMain.Location = New System.Drawing.Point(285, 41)
        Me.tabMain.Name = "tabMain"
        Me.TableLayoutPanel1.SetRowSpan(Me.tabMain, 6)
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(418, 469)
        Me.tabMain.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.tblMeas)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(410, 443)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Measured Data"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'tblMeas
        '
        Me.tblMeas.ColumnCount = 2
        Me.tblMeas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblMeas.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblMeas.Controls.Add(Me.cboTableMeas, 0, 0)
        Me.tblMeas.Controls.Add(Me.lblStaMeas, 0, 1)
        Me.tblMeas.Controls.Add(Me.lblParmMeas, 1, 1)
        Me.tblMeas.Controls.Add(Me.chkStationsMeas, 0, 2)
        Me.tblMeas.Controls.Add(Me.chkParmsMeas, 1, 2)
        Me.tblMeas.Controls.Add(Me.lnkBuildMeas, 0, 4)
        Me.tblMeas.Controls.Add(Me.grpDepth, 0, 3)
        Me.tblMeas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblMeas.Location = New System.Drawing.Point(3, 3)
        Me.tblMeas.Name = "tblMeas"
        Me.tblMeas.RowCount = 5
        Me.tblMeas.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tblMeas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblMeas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblMeas.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 76.0!))
        Me.tblMeas.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tblMeas.Size = New System.Drawing.Size(404, 437)
        Me.tblMeas.TabIndex = 0
        '
        'cboTableMeas
        '
        Me.cboTableMeas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tblMeas.SetColumnSpan(Me.cboTableMeas, 2)
        Me.cboTableMeas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTableMeas.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboTableMeas, "Select the desired table from which measured data will be extracted. This will nor" & _
                "mally be a WRDB observed data Working table.")
        Me.cboTableMeas.Location = New System.Drawing.Point(3, 3)
        Me.cboTableMeas.Name = "cboTableMeas"
        Me.HelpProvider1.SetShowHelp(Me.cboTableMeas, True)
        Me.cboTableMeas.Size = New System.Drawing.Size(398, 21)
        Me.cboTableMeas.TabIndex = 0
        '
        'lblStaMeas
        '
        Me.lblStaMeas.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblStaMeas.AutoSize = True
        Me.lblStaMeas.Location = New System.Drawing.Point(78, 30)
        Me.lblStaMeas.Name = "lblStaMeas"
        Me.lblStaMeas.Size = New System.Drawing.Size(45, 13)
        Me.lblStaMeas.TabIndex = 1
        Me.lblStaMeas.Text = "Stations"
        '
        'lblParmMeas
        '
        Me.lblParmMeas.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblParmMeas.AutoSize = True
        Me.lblParmMeas.Location = New System.Drawing.Point(273, 30)
        Me.lblParmMeas.Name = "lblParmMeas"
        Me.lblParmMeas.Size = New System.Drawing.Size(60, 13)
        Me.lblParmMeas.TabIndex = 2
        Me.lblParmMeas.Text = "Parameters"
        '
        'chkStationsMeas
        '
        Me.chkStationsMeas.ContextMenuStrip = Me.mnuChkList
        Me.chkStationsMeas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkStationsMeas.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.chkStationsMeas, "Check one or more Station IDs in the selected table which you want to map to the s" & _
                "pecified aggregate station. If you select multiple stations, data from all will " & _
                "be averaged.")
        Me.chkStationsMeas.HorizontalScrollbar = True
        Me.chkStationsMeas.IntegralHeight = False
        Me.chkStationsMeas.Location = New System.Drawing.Point(3, 50)
        Me.chkStationsMeas.Name = "chkStationsMeas"
        Me.HelpProvider1.SetShowHelp(Me.chkStationsMeas, True)
        Me.chkStationsMeas.Size = New System.Drawing.Size(196, 291)
        Me.chkStationsMeas.TabIndex = 3
        '
        'mnuChkList
        '
        Me.mnuChkList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCheckAll, Me.mnuCheckNone})
        Me.mnuChkList.Name = "ContextMenuStaSim"
        Me.mnuChkList.Size = New System.Drawing.Size(140, 48)
        '
        'mnuCheckAll
        '
        Me.mnuCheckAll.Name = "mnuCheckAll"
        Me.mnuCheckAll.Size = New System.Drawing.Size(139, 22)
        Me.mnuCheckAll.Text = "Check All"
        '
        'mnuCheckNone
        '
        Me.mnuCheckNone.Name = "mnuCheckNone"
        Me.mnuCheckNone.Size = New System.Drawing.Size(139, 22)
        Me.mnuCheckNone.Text = "Check None"
        '
        'chkParmsMeas
        '
        Me.chkParmsMeas.ContextMenuStrip = Me.mnuChkList
        Me.chkParmsMeas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chkParmsMeas.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.chkParmsMeas, "Check one PCode in the selected table which you want to map to the specified aggre" & _
                "gate station and parameter.")
        Me.chkParmsMeas.IntegralHeight = False
        Me.chkParmsMeas.Location = New System.Drawing.Point(205, 50)
        Me.chkParmsMeas.Name = "chkParmsMeas"
        Me.tblMeas.SetRowSpan(Me.chkParmsMeas, 2)
        Me.HelpProvider1.SetShowHelp(Me.chkParmsMeas, True)
        Me.chkParmsMeas.Size = New System.Drawing.Size(196, 367)
        Me.chkParmsMeas.TabIndex = 5
        '
        'lnkBuildMeas
        '
        Me.lnkBuildMeas.AutoSize = True
        Me.tblMeas.SetColumnSpan(Me.lnkBuildMeas, 2)
        Me.lnkBuildMeas.Location = New System.Drawing.Point(3, 420)
        Me.lnkBuildMeas.Name = "lnkBuildMeas"
        Me.lnkBuildMeas.Padding = New System.Windows.Forms.Padding(2)
        Me.lnkBuildMeas.Size = New System.Drawing.Size(289, 17)
        Me.lnkBuildMeas.TabIndex = 6
        Me.lnkBuildMeas.TabStop = True
        Me.lnkBuildMeas.Text = "Build Aggregate lists from checked stations and parameters"
        '
        'grpDepth
        '
        Me.grpDepth.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDepth.Controls.Add(Me.TableLayoutPanel7)
        Me.grpDepth.Location = New System.Drawing.Point(3, 347)
        Me.grpDepth.Name = "grpDepth"
        Me.grpDepth.Size = New System.Drawing.Size(196, 70)
        Me.grpDepth.TabIndex = 4
        Me.grpDepth.TabStop = False
        Me.grpDepth.Text = "Range of Depths:"
        '
        'TableLayoutPanel7
        '
        Me.TableLayoutPanel7.ColumnCount = 2
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Controls.Add(Me.Label15, 0, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.Label16, 0, 1)
        Me.TableLayoutPanel7.Controls.Add(Me.txtMinDepth, 1, 0)
        Me.TableLayoutPanel7.Controls.Add(Me.txtMaxDepth, 1, 1)
        Me.TableLayoutPanel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel7.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
        Me.TableLayoutPanel7.RowCount = 2
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel7.Size = New System.Drawing.Size(190, 51)
        Me.TableLayoutPanel7.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 6)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(51, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Mi&nimum:"
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 31)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(54, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Ma&ximum:"
        '
        'txtMinDepth
        '
        Me.txtMinDepth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtMinDepth, resources.GetString("txtMinDepth.HelpString"))
        Me.txtMinDepth.Location = New System.Drawing.Point(63, 3)
        Me.txtMinDepth.Name = "txtMinDepth"
        Me.HelpProvider1.SetShowHelp(Me.txtMinDepth, True)
        Me.txtMinDepth.Size = New System.Drawing.Size(124, 20)
        Me.txtMinDepth.TabIndex = 1
        '
        'txtMaxDepth
        '
        Me.txtMaxDepth.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtMaxDepth, resources.GetString("txtMaxDepth.HelpString"))
        Me.txtMaxDepth.Location = New System.Drawing.Point(63, 28)
        Me.txtMaxDepth.Name = "txtMaxDepth"
        Me.HelpProvider1.SetShowHelp(Me.txtMaxDepth, True)
        Me.txtMaxDepth.Size = New System.Drawing.Size(124, 20)
        Me.txtMaxDepth.TabIndex = 3
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.tblSim)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(410, 443)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Simulated Data"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'tblSim
        '
        Me.tblSim.ColumnCount = 1
        Me.tblSim.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblSim.Controls.Add(Me.tblSimGeneral, 0, 1)
        Me.tblSim.Controls.Add(Me.cboTableSim, 0, 0)
        Me.tblSim.Controls.Add(Me.tabSim, 0, 2)
        Me.tblSim.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblSim.Location = New System.Drawing.Point(3, 3)
        Me.tblSim.Name = "tblSim"
        Me.tblSim.RowCount = 3
        Me.tblSim.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tblSim.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.tblSim.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.tblSim.Size = New System.Drawing.Size(404, 437)
        Me.tblSim.TabIndex = 0
        '
        'tblSimGeneral
        '
        Me.tblSimGeneral.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tblSimGeneral.ColumnCount = 2
        Me.tblSimGeneral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblSimGeneral.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblSimGeneral.Controls.Add(Me.lblStaSim, 0, 0)
        Me.tblSimGeneral.Controls.Add(Me.chkParmsSim, 1, 1)
        Me.tblSimGeneral.Controls.Add(Me.chkStationsSim, 0, 1)
        Me.tblSimGeneral.Controls.Add(Me.lblParmSim, 1, 0)
        Me.tblSimGeneral.Location = New System.Drawing.Point(0, 27)
        Me.tblSimGeneral.Margin = New System.Windows.Forms.Padding(0)
        Me.tblSimGeneral.Name = "tblSimGeneral"
        Me.tblSimGeneral.RowCount = 2
        Me.tblSimGeneral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblSimGeneral.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblSimGeneral.Size = New System.Drawing.Size(404, 123)
        Me.tblSimGeneral.TabIndex = 1
        '
        'lblStaSim
        '
        Me.lblStaSim.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblStaSim.AutoSize = True
        Me.lblStaSim.Location = New System.Drawing.Point(78, 3)
        Me.lblStaSim.Name = "lblStaSim"
        Me.lblStaSim.Size = New System.Drawing.Size(45, 13)
        Me.lblStaSim.TabIndex = 0
        Me.lblStaSim.Text = "S&tations"
        '
        'chkParmsSim
        '
        Me.chkParmsSim.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkParmsSim.ContextMenuStrip = Me.mnuChkList
        Me.chkParmsSim.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.chkParmsSim, "Check one or more PCodes in the selected table which you want to map to the specif" & _
                "ied aggregate station and parameter.")
        Me.chkParmsSim.IntegralHeight = False
        Me.chkParmsSim.Location = New System.Drawing.Point(205, 23)
        Me.chkParmsSim.Name = "chkParmsSim"
        Me.HelpProvider1.SetShowHelp(Me.chkParmsSim, True)
        Me.chkParmsSim.Size = New System.Drawing.Size(196, 97)
        Me.chkParmsSim.TabIndex = 3
        '
        'chkStationsSim
        '
        Me.chkStationsSim.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkStationsSim.ContextMenuStrip = Me.mnuChkList
        Me.chkStationsSim.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.chkStationsSim, "Check one or more Station IDs in the selected table which you want to map to the s" & _
                "pecified aggregate station. If you select multiple stations, data from all will " & _
                "be averaged.")
        Me.chkStationsSim.IntegralHeight = False
        Me.chkStationsSim.Location = New System.Drawing.Point(3, 23)
        Me.chkStationsSim.Name = "chkStationsSim"
        Me.HelpProvider1.SetShowHelp(Me.chkStationsSim, True)
        Me.chkStationsSim.Size = New System.Drawing.Size(196, 97)
        Me.chkStationsSim.TabIndex = 2
        '
        'lblParmSim
        '
        Me.lblParmSim.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblParmSim.AutoSize = True
        Me.lblParmSim.Location = New System.Drawing.Point(273, 3)
        Me.lblParmSim.Name = "lblParmSim"
        Me.lblParmSim.Size = New System.Drawing.Size(60, 13)
        Me.lblParmSim.TabIndex = 1
        Me.lblParmSim.Text = "P&arameters"
        '
        'cboTableSim
        '
        Me.cboTableSim.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTableSim.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTableSim.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboTableSim, "Select the desired table from which simulated data will be extracted. This will no" & _
                "rmally be a BMD binary modeling file created by a water quality model like EFDC." & _
                "")
        Me.cboTableSim.Location = New System.Drawing.Point(3, 3)
        Me.cboTableSim.Name = "cboTableSim"
        Me.HelpProvider1.SetShowHelp(Me.cboTableSim, True)
        Me.cboTableSim.Size = New System.Drawing.Size(398, 21)
        Me.cboTableSim.TabIndex = 0
        '
        'tabSim
        '
        Me.tabSim.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tabSim.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSim.Controls.Add(Me.tpEFDC)
        Me.tabSim.Controls.Add(Me.tpTools)
        Me.tabSim.HotTrack = True
        Me.tabSim.Location = New System.Drawing.Point(0, 150)
        Me.tabSim.Margin = New System.Windows.Forms.Padding(0)
        Me.tabSim.Multiline = True
        Me.tabSim.Name = "tabSim"
        Me.tabSim.SelectedIndex = 0
        Me.tabSim.Size = New System.Drawing.Size(404, 287)
        Me.tabSim.TabIndex = 2
        '
        'tpEFDC
        '
        Me.tpEFDC.Controls.Add(Me.tblSimEFDC)
        Me.tpEFDC.Location = New System.Drawing.Point(4, 4)
        Me.tpEFDC.Name = "tpEFDC"
        Me.tpEFDC.Padding = New System.Windows.Forms.Padding(3)
        Me.tpEFDC.Size = New System.Drawing.Size(396, 260)
        Me.tpEFDC.TabIndex = 0
        Me.tpEFDC.Text = "3-D BMD Model"
        Me.tpEFDC.UseVisualStyleBackColor = True
        '
        'tblSimEFDC
        '
        Me.tblSimEFDC.ColumnCount = 2
        Me.tblSimEFDC.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblSimEFDC.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tblSimEFDC.Controls.Add(Me.chkEFDCParms, 1, 1)
        Me.tblSimEFDC.Controls.Add(Me.Label3, 0, 0)
        Me.tblSimEFDC.Controls.Add(Me.Label5, 1, 0)
        Me.tblSimEFDC.Controls.Add(Me.lblEFDCNum, 0, 2)
        Me.tblSimEFDC.Controls.Add(Me.TableLayoutPanel11, 1, 2)
        Me.tblSimEFDC.Controls.Add(Me.TableLayoutPanel10, 0, 1)
        Me.tblSimEFDC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblSimEFDC.Location = New System.Drawing.Point(3, 3)
        Me.tblSimEFDC.Name = "tblSimEFDC"
        Me.tblSimEFDC.RowCount = 3
        Me.tblSimEFDC.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tblSimEFDC.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tblSimEFDC.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.tblSimEFDC.Size = New System.Drawing.Size(390, 254)
        Me.tblSimEFDC.TabIndex = 0
        '
        'chkEFDCParms
        '
        Me.chkEFDCParms.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkEFDCParms.CheckOnClick = True
        Me.chkEFDCParms.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.chkEFDCParms, "The unique parameters are listed here.")
        Me.chkEFDCParms.IntegralHeight = False
        Me.chkEFDCParms.Location = New System.Drawing.Point(198, 23)
        Me.chkEFDCParms.Name = "chkEFDCParms"
        Me.HelpProvider1.SetShowHelp(Me.chkEFDCParms, True)
        Me.chkEFDCParms.Size = New System.Drawing.Size(189, 202)
        Me.chkEFDCParms.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(58, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Horizontal Cells"
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(262, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "&Parameters"
        '
        'lblEFDCNum
        '
        Me.lblEFDCNum.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblEFDCNum.AutoSize = True
        Me.lblEFDCNum.Location = New System.Drawing.Point(0, 232)
        Me.lblEFDCNum.Margin = New System.Windows.Forms.Padding(0)
        Me.lblEFDCNum.Name = "lblEFDCNum"
        Me.lblEFDCNum.Padding = New System.Windows.Forms.Padding(2)
        Me.lblEFDCNum.Size = New System.Drawing.Size(161, 17)
        Me.lblEFDCNum.TabIndex = 4
        Me.lblEFDCNum.Text = "Selected Cells: 0; Parameters: 0"
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel11.ColumnCount = 2
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.Label8, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.cboEFDCWeightingParm, 1, 0)
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(195, 228)
        Me.TableLayoutPanel11.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 1
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(195, 26)
        Me.TableLayoutPanel11.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(85, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "&Weighting Parm:"
        '
        'cboEFDCWeightingParm
        '
        Me.cboEFDCWeightingParm.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEFDCWeightingParm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEFDCWeightingParm.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboEFDCWeightingParm, "When aggregating multiple cells and times, the value in this variable will be used" & _
                " as a weighing factor.")
        Me.cboEFDCWeightingParm.Location = New System.Drawing.Point(94, 3)
        Me.cboEFDCWeightingParm.Name = "cboEFDCWeightingParm"
        Me.HelpProvider1.SetShowHelp(Me.cboEFDCWeightingParm, True)
        Me.cboEFDCWeightingParm.Size = New System.Drawing.Size(98, 21)
        Me.cboEFDCWeightingParm.TabIndex = 1
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel10.ColumnCount = 2
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel10.Controls.Add(Me.Label6, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.cboEFDCMinI, 0, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.chkEFDCDepth, 0, 5)
        Me.TableLayoutPanel10.Controls.Add(Me.cboEFDCMinJ, 0, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.Label4, 0, 4)
        Me.TableLayoutPanel10.Controls.Add(Me.cboEFDCMaxJ, 1, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.cboEFDCMaxI, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.Label7, 0, 2)
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(0, 20)
        Me.TableLayoutPanel10.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 6
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(195, 208)
        Me.TableLayoutPanel10.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label6.AutoSize = True
        Me.TableLayoutPanel10.SetColumnSpan(Me.Label6, 2)
        Me.Label6.Location = New System.Drawing.Point(50, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Range of &I Values:"
        '
        'cboEFDCMinI
        '
        Me.cboEFDCMinI.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEFDCMinI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEFDCMinI.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboEFDCMinI, "Select from the range of available I and J indices in the EFDC BMD file to refine" & _
                " a rectangle of cells that will be averaged.")
        Me.cboEFDCMinI.Location = New System.Drawing.Point(3, 23)
        Me.cboEFDCMinI.Name = "cboEFDCMinI"
        Me.HelpProvider1.SetShowHelp(Me.cboEFDCMinI, True)
        Me.cboEFDCMinI.Size = New System.Drawing.Size(91, 21)
        Me.cboEFDCMinI.TabIndex = 1
        '
        'chkEFDCDepth
        '
        Me.chkEFDCDepth.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkEFDCDepth.CheckOnClick = True
        Me.TableLayoutPanel10.SetColumnSpan(Me.chkEFDCDepth, 2)
        Me.chkEFDCDepth.ContextMenuStrip = Me.mnuChkList
        Me.chkEFDCDepth.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.chkEFDCDepth, "EFDC stores vertical cells as BMD parameters. To make it easier to select the desi" & _
                "red cells, these are extracted and displayed in this list. If you")
        Me.chkEFDCDepth.IntegralHeight = False
        Me.chkEFDCDepth.Location = New System.Drawing.Point(3, 117)
        Me.chkEFDCDepth.Name = "chkEFDCDepth"
        Me.HelpProvider1.SetShowHelp(Me.chkEFDCDepth, True)
        Me.chkEFDCDepth.Size = New System.Drawing.Size(189, 88)
        Me.chkEFDCDepth.TabIndex = 7
        '
        'cboEFDCMinJ
        '
        Me.cboEFDCMinJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEFDCMinJ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEFDCMinJ.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboEFDCMinJ, "Select from the range of available I and J indices in the EFDC BMD file to refine" & _
                " a rectangle of cells that will be averaged.")
        Me.cboEFDCMinJ.Location = New System.Drawing.Point(3, 70)
        Me.cboEFDCMinJ.Name = "cboEFDCMinJ"
        Me.HelpProvider1.SetShowHelp(Me.cboEFDCMinJ, True)
        Me.cboEFDCMinJ.Size = New System.Drawing.Size(91, 21)
        Me.cboEFDCMinJ.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.AutoSize = True
        Me.TableLayoutPanel10.SetColumnSpan(Me.Label4, 2)
        Me.Label4.Location = New System.Drawing.Point(64, 97)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "&Vertical Cells"
        '
        'cboEFDCMaxJ
        '
        Me.cboEFDCMaxJ.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEFDCMaxJ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEFDCMaxJ.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboEFDCMaxJ, "Select from the range of available I and J indices in the EFDC BMD file to refine" & _
                " a rectangle of cells that will be averaged.")
        Me.cboEFDCMaxJ.Location = New System.Drawing.Point(100, 70)
        Me.cboEFDCMaxJ.Name = "cboEFDCMaxJ"
        Me.HelpProvider1.SetShowHelp(Me.cboEFDCMaxJ, True)
        Me.cboEFDCMaxJ.Size = New System.Drawing.Size(92, 21)
        Me.cboEFDCMaxJ.TabIndex = 5
        '
        'cboEFDCMaxI
        '
        Me.cboEFDCMaxI.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEFDCMaxI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEFDCMaxI.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboEFDCMaxI, "Select from the range of available I and J indices in the EFDC BMD file to refine" & _
                " a rectangle of cells that will be averaged.")
        Me.cboEFDCMaxI.Location = New System.Drawing.Point(100, 23)
        Me.cboEFDCMaxI.Name = "cboEFDCMaxI"
        Me.HelpProvider1.SetShowHelp(Me.cboEFDCMaxI, True)
        Me.cboEFDCMaxI.Size = New System.Drawing.Size(92, 21)
        Me.cboEFDCMaxI.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label7.AutoSize = True
        Me.TableLayoutPanel10.SetColumnSpan(Me.Label7, 2)
        Me.Label7.Location = New System.Drawing.Point(49, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Range of &J Values:"
        '
        'tpTools
        '
        Me.tpTools.Controls.Add(Me.TableLayoutPanel13)
        Me.tpTools.Location = New System.Drawing.Point(4, 4)
        Me.tpTools.Name = "tpTools"
        Me.tpTools.Size = New System.Drawing.Size(396, 260)
        Me.tpTools.TabIndex = 1
        Me.tpTools.Text = "3-D BMD Tools"
        Me.tpTools.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel13
        '
        Me.TableLayoutPanel13.ColumnCount = 1
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel13.Controls.Add(Me.dgEFDC, 0, 0)
        Me.TableLayoutPanel13.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel13.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
        Me.TableLayoutPanel13.RowCount = 2
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 132.0!))
        Me.TableLayoutPanel13.Size = New System.Drawing.Size(396, 257)
        Me.TableLayoutPanel13.TabIndex = 0
        '
        'dgEFDC
        '
        Me.dgEFDC.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgEFDC.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HelpProvider1.SetHelpString(Me.dgEFDC, "This table allows you to specify each dx & dy cell size for all EFDC cells. You wo" & _
                "uld normally paste the values from the EFDC input file.")
        Me.dgEFDC.Location = New System.Drawing.Point(3, 3)
        Me.dgEFDC.Name = "dgEFDC"
        Me.HelpProvider1.SetShowHelp(Me.dgEFDC, True)
        Me.dgEFDC.Size = New System.Drawing.Size(390, 119)
        Me.dgEFDC.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel14)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(390, 126)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Build New Branches"
        '
        'TableLayoutPanel14
        '
        Me.TableLayoutPanel14.ColumnCount = 2
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel14.Controls.Add(Me.lblEfdcIndices, 0, 1)
        Me.TableLayoutPanel14.Controls.Add(Me.btnEfdcBuildBranches, 1, 3)
        Me.TableLayoutPanel14.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel14.Controls.Add(Me.cboEfdcBranchType, 1, 0)
        Me.TableLayoutPanel14.Controls.Add(Me.txtEfdcIndices, 1, 1)
        Me.TableLayoutPanel14.Controls.Add(Me.Label14, 0, 2)
        Me.TableLayoutPanel14.Controls.Add(Me.txtEfdcParmList, 1, 2)
        Me.TableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel14.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
        Me.TableLayoutPanel14.RowCount = 4
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel14.Size = New System.Drawing.Size(384, 107)
        Me.TableLayoutPanel14.TabIndex = 0
        '
        'lblEfdcIndices
        '
        Me.lblEfdcIndices.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblEfdcIndices.AutoSize = True
        Me.lblEfdcIndices.Location = New System.Drawing.Point(3, 33)
        Me.lblEfdcIndices.Name = "lblEfdcIndices"
        Me.lblEfdcIndices.Size = New System.Drawing.Size(74, 13)
        Me.lblEfdcIndices.TabIndex = 2
        Me.lblEfdcIndices.Text = "List of &indices:"
        '
        'btnEfdcBuildBranches
        '
        Me.btnEfdcBuildBranches.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnEfdcBuildBranches, "Click this button to automatically build the new branches according to your speci" & _
                "fications.")
        Me.btnEfdcBuildBranches.Image = My.Resources.Resources.PlayHS
        Me.btnEfdcBuildBranches.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnEfdcBuildBranches.Location = New System.Drawing.Point(242, 82)
        Me.btnEfdcBuildBranches.Name = "btnEfdcBuildBranches"
        Me.HelpProvider1.SetShowHelp(Me.btnEfdcBuildBranches, True)
        Me.btnEfdcBuildBranches.Size = New System.Drawing.Size(139, 23)
        Me.btnEfdcBuildBranches.TabIndex = 6
        Me.btnEfdcBuildBranches.Text = "&Build New Branches"
        Me.btnEfdcBuildBranches.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnEfdcBuildBranches.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnEfdcBuildBranches.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 7)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(130, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "&Type of branches to build:"
        '
        'cboEfdcBranchType
        '
        Me.cboEfdcBranchType.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cboEfdcBranchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEfdcBranchType.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboEfdcBranchType, "Select the type of branches to create. If longitudinal, the indices correspond to" & _
                " j values and all i values will be included in the branch.")
        Me.cboEfdcBranchType.Location = New System.Drawing.Point(139, 3)
        Me.cboEfdcBranchType.Name = "cboEfdcBranchType"
        Me.HelpProvider1.SetShowHelp(Me.cboEfdcBranchType, True)
        Me.cboEfdcBranchType.Size = New System.Drawing.Size(143, 21)
        Me.cboEfdcBranchType.TabIndex = 1
        '
        'txtEfdcIndices
        '
        Me.txtEfdcIndices.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtEfdcIndices, resources.GetString("txtEfdcIndices.HelpString"))
        Me.txtEfdcIndices.Location = New System.Drawing.Point(139, 30)
        Me.txtEfdcIndices.Name = "txtEfdcIndices"
        Me.HelpProvider1.SetShowHelp(Me.txtEfdcIndices, True)
        Me.txtEfdcIndices.Size = New System.Drawing.Size(242, 20)
        Me.txtEfdcIndices.TabIndex = 3
        '
        'Label14
        '
        Me.Label14.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 59)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(93, 13)
        Me.Label14.TabIndex = 4
        Me.Label14.Text = "List of &parameters:"
        '
        'txtEfdcParmList
        '
        Me.txtEfdcParmList.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtEfdcParmList, "Specify the desired aggregate parameters to create as a comma-separated list.")
        Me.txtEfdcParmList.Location = New System.Drawing.Point(139, 56)
        Me.txtEfdcParmList.Name = "txtEfdcParmList"
        Me.HelpProvider1.SetShowHelp(Me.txtEfdcParmList, True)
        Me.txtEfdcParmList.Size = New System.Drawing.Size(242, 20)
        Me.txtEfdcParmList.TabIndex = 5
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.TableLayoutPanel9.ColumnCount = 2
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.btnOK, 0, 0)
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(537, 516)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 1
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(166, 30)
        Me.TableLayoutPanel9.TabIndex = 11
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(88, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnOK.Location = New System.Drawing.Point(5, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox2, 2)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel6)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 430)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(276, 80)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Desired Time Range:"
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 2
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Label9, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Label10, 0, 1)
        Me.TableLayoutPanel6.Controls.Add(Me.dtMinDate, 1, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.dtMaxDate, 1, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(270, 61)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 6)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 13)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Starting &Date:"
        '
        'Label10
        '
        Me.Label10.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "&Ending Date:"
        '
        'dtMinDate
        '
        Me.dtMinDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtMinDate.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtMinDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.HelpProvider1.SetHelpString(Me.dtMinDate, "Select the starting date for comparison of measured and simulated data")
        Me.dtMinDate.Location = New System.Drawing.Point(138, 3)
        Me.dtMinDate.Name = "dtMinDate"
        Me.HelpProvider1.SetShowHelp(Me.dtMinDate, True)
        Me.dtMinDate.Size = New System.Drawing.Size(129, 20)
        Me.dtMinDate.TabIndex = 1
        '
        'dtMaxDate
        '
        Me.dtMaxDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtMaxDate.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.dtMaxDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.HelpProvider1.SetHelpString(Me.dtMaxDate, "Select the ending date for comparison of measured and simulated data")
        Me.dtMaxDate.Location = New System.Drawing.Point(138, 29)
        Me.dtMaxDate.Name = "dtMaxDate"
        Me.HelpProvider1.SetShowHelp(Me.dtMaxDate, True)
        Me.dtMaxDate.Size = New System.Drawing.Size(129, 20)
        Me.dtMaxDate.TabIndex = 3
        '
        'btnStationsAgg
        '
        Me.btnStationsAgg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStationsAgg.AutoSize = True
        Me.btnStationsAgg.ContextMenuStrip = Me.mnuStaList
        Me.btnStationsAgg.Image = My.Resources.Resources.NewDocumentHS
        Me.btnStationsAgg.Location = New System.Drawing.Point(3, 401)
        Me.btnStationsAgg.Name = "btnStationsAgg"
        Me.btnStationsAgg.Size = New System.Drawing.Size(135, 23)
        Me.btnStationsAgg.SplitMenuStrip = Me.mnuStaList
        Me.btnStationsAgg.TabIndex = 12
        Me.btnStationsAgg.Text = "N&ew Station..."
        Me.btnStationsAgg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnStationsAgg.UseVisualStyleBackColor = True
        '
        'btnParmsAgg
        '
        Me.btnParmsAgg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnParmsAgg.AutoSize = True
        Me.btnParmsAgg.ContextMenuStrip = Me.mnuParmList
        Me.btnParmsAgg.Image = My.Resources.Resources.NewDocumentHS
        Me.btnParmsAgg.Location = New System.Drawing.Point(144, 401)
        Me.btnParmsAgg.Name = "btnParmsAgg"
        Me.btnParmsAgg.Size = New System.Drawing.Size(135, 23)
        Me.btnParmsAgg.SplitMenuStrip = Me.mnuParmList
        Me.btnParmsAgg.TabIndex = 12
        Me.btnParmsAgg.Text = "Ne&w Parameter..."
        Me.btnParmsAgg.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnParmsAgg.UseVisualStyleBackColor = True
        '
        'mnuParmList
        '
        Me.mnuParmList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewParm, Me.mnuNewParmAll, Me.ToolStripSeparator1, _
                                                                                Me.mnuAssignParm, Me.ToolStripSeparator3, Me.mnuDeleteParm, _
                                                                                Me.mnuDeleteParmAll})
        Me.mnuParmList.Name = "ContextMenuStripAggLists"
        Me.mnuParmList.Size = New System.Drawing.Size(186, 148)
        '
        'mnuNewParm
        '
        Me.mnuNewParm.Name = "mnuNewParm"
        Me.mnuNewParm.Size = New System.Drawing.Size(185, 22)
        Me.mnuNewParm.Text = "New..."
        Me.mnuNewParm.ToolTipText = "Prompt for new parameter name and add to list"
        '
        'mnuNewParmAll
        '
        Me.mnuNewParmAll.Name = "mnuNewParmAll"
        Me.mnuNewParmAll.Size = New System.Drawing.Size(185, 22)
        Me.mnuNewParmAll.Text = "New (All Stations)..."
        Me.mnuNewParmAll.ToolTipText = "After assigning the desired vertical cells and parameter for this " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "aggregate par" & _
            "ameter, click this item to assign those same values " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for all aggregate stations having the sa" & _
            "me parameter"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(182, 6)
        '
        'mnuAssignParm
        '
        Me.mnuAssignParm.Name = "mnuAssignParm"
        Me.mnuAssignParm.Size = New System.Drawing.Size(185, 22)
        Me.mnuAssignParm.Text = "Assign to All Stations"
        Me.mnuAssignParm.ToolTipText = "Assign current mappings to same parameter for all stations"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(182, 6)
        '
        'mnuDeleteParm
        '
        Me.mnuDeleteParm.Name = "mnuDeleteParm"
        Me.mnuDeleteParm.Size = New System.Drawing.Size(185, 22)
        Me.mnuDeleteParm.Text = "Delete"
        Me.mnuDeleteParm.ToolTipText = "Delete selected parameter"
        '
        'mnuDeleteParmAll
        '
        Me.mnuDeleteParmAll.Name = "mnuDeleteParmAll"
        Me.mnuDeleteParmAll.Size = New System.Drawing.Size(185, 22)
        Me.mnuDeleteParmAll.Text = "Delete (All Stations)"
        Me.mnuDeleteParmAll.ToolTipText = "Delete selected parameter for all stations"
        '
        'frmCalibration
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(716, 559)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(732, 464)
        Me.Name = "frmCalibration"
        Me.Padding = New System.Windows.Forms.Padding(5)
        Me.ShowInTaskbar = False
        Me.Text = "Model Calibration Table Mapping"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.mnuStaList.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.tabMain.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.tblMeas.ResumeLayout(False)
        Me.tblMeas.PerformLayout()
        Me.mnuChkList.ResumeLayout(False)
        Me.grpDepth.ResumeLayout(False)
        Me.TableLayoutPanel7.ResumeLayout(False)
        Me.TableLayoutPanel7.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.tblSim.ResumeLayout(False)
        Me.tblSimGeneral.ResumeLayout(False)
        Me.tblSimGeneral.PerformLayout()
        Me.tabSim.ResumeLayout(False)
        Me.tpEFDC.ResumeLayout(False)
        Me.tblSimEFDC.ResumeLayout(False)
        Me.tblSimEFDC.PerformLayout()
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.tpTools.ResumeLayout(False)
        Me.TableLayoutPanel13.ResumeLayout(False)
        CType(Me.dgEFDC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel14.ResumeLayout(False)
        Me.TableLayoutPanel14.PerformLayout()
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.TableLayoutPanel6.PerformLayout()
        Me.mnuParmList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
