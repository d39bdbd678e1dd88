<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalibrationMgr
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalibrationMgr))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.cboTimeAgg = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDataSource = New System.Windows.Forms.Label()
        Me.txtTblMeasured = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtTblSimulated = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.cboCalibrationName = New System.Windows.Forms.ComboBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtNumBranches = New System.Windows.Forms.TextBox()
        Me.grpSeries = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkAutoPrefix = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.txtSuffixMeas = New System.Windows.Forms.TextBox()
        Me.txtSuffixSim = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnStats = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboPercentiles = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpSeries.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel5)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox1.Size = New System.Drawing.Size(563, 397)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Model Calibration Datasets"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.cboTimeAgg, 1, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label9, 0, 4)
        Me.TableLayoutPanel5.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.lblDataSource, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.txtTblMeasured, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.lblUserName, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.txtTblSimulated, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.TableLayoutPanel1, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Label1, 0, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.txtNumBranches, 1, 3)
        Me.TableLayoutPanel5.Controls.Add(Me.grpSeries, 0, 6)
        Me.TableLayoutPanel5.Controls.Add(Me.btnStats, 1, 7)
        Me.TableLayoutPanel5.Controls.Add(Me.Label7, 0, 5)
        Me.TableLayoutPanel5.Controls.Add(Me.cboPercentiles, 1, 5)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(6, 19)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 8
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(548, 373)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'cboTimeAgg
        '
        Me.cboTimeAgg.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTimeAgg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTimeAgg.Enabled = False
        Me.cboTimeAgg.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboTimeAgg, resources.GetString("cboTimeAgg.HelpString"))
        Me.cboTimeAgg.Location = New System.Drawing.Point(166, 148)
        Me.cboTimeAgg.Name = "cboTimeAgg"
        Me.HelpProvider1.SetShowHelp(Me.cboTimeAgg, True)
        Me.cboTimeAgg.Size = New System.Drawing.Size(379, 21)
        Me.cboTimeAgg.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(126, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "&Time Aggregation Period:"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(130, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "&Calibration Dataset Name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDataSource
        '
        Me.lblDataSource.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDataSource.AutoSize = True
        Me.lblDataSource.Location = New System.Drawing.Point(3, 73)
        Me.lblDataSource.Name = "lblDataSource"
        Me.lblDataSource.Size = New System.Drawing.Size(113, 13)
        Me.lblDataSource.TabIndex = 2
        Me.lblDataSource.Text = "Measured Data Table:"
        Me.lblDataSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTblMeasured
        '
        Me.txtTblMeasured.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTblMeasured.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtTblMeasured.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtTblMeasured.Location = New System.Drawing.Point(166, 70)
        Me.txtTblMeasured.Name = "txtTblMeasured"
        Me.txtTblMeasured.ReadOnly = True
        Me.txtTblMeasured.Size = New System.Drawing.Size(379, 20)
        Me.txtTblMeasured.TabIndex = 3
        '
        'lblUserName
        '
        Me.lblUserName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(3, 99)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(112, 13)
        Me.lblUserName.TabIndex = 4
        Me.lblUserName.Text = "Simulated Data Table:"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTblSimulated
        '
        Me.txtTblSimulated.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTblSimulated.Location = New System.Drawing.Point(166, 96)
        Me.txtTblSimulated.Name = "txtTblSimulated"
        Me.txtTblSimulated.ReadOnly = True
        Me.txtTblSimulated.Size = New System.Drawing.Size(379, 20)
        Me.txtTblSimulated.TabIndex = 5
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnDelete, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cboCalibrationName, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnNew, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnEdit, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(166, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(379, 61)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.btnDelete.Enabled = False
        Me.HelpProvider1.SetHelpString(Me.btnDelete, "Delete the selected calibration dataset. This action cannot be undone.")
        Me.btnDelete.Image = My.Resources.Resources.DeleteFolderHS
        Me.btnDelete.Location = New System.Drawing.Point(310, 14)
        Me.btnDelete.Name = "btnDelete"
        Me.HelpProvider1.SetShowHelp(Me.btnDelete, True)
        Me.btnDelete.Size = New System.Drawing.Size(66, 33)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "D&elete"
        Me.btnDelete.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cboCalibrationName
        '
        Me.cboCalibrationName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboCalibrationName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCalibrationName.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboCalibrationName, "Select the desired calibration dataset from this list.")
        Me.cboCalibrationName.Location = New System.Drawing.Point(3, 20)
        Me.cboCalibrationName.Name = "cboCalibrationName"
        Me.HelpProvider1.SetShowHelp(Me.cboCalibrationName, True)
        Me.cboCalibrationName.Size = New System.Drawing.Size(157, 21)
        Me.cboCalibrationName.Sorted = True
        Me.cboCalibrationName.TabIndex = 0
        '
        'btnNew
        '
        Me.btnNew.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnNew, "Click this button to be prompted to enter the name of a new calibration dataset " & _
        "which you can then edit.")
        Me.btnNew.Image = My.Resources.Resources.NewReportHS
        Me.btnNew.Location = New System.Drawing.Point(238, 14)
        Me.btnNew.Name = "btnNew"
        Me.HelpProvider1.SetShowHelp(Me.btnNew, True)
        Me.btnNew.Size = New System.Drawing.Size(66, 33)
        Me.btnNew.TabIndex = 2
        Me.btnNew.Text = "&New..."
        Me.btnNew.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnNew.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnEdit.Enabled = False
        Me.HelpProvider1.SetHelpString(Me.btnEdit, "Edit the selected calibration dataset.")
        Me.btnEdit.Image = My.Resources.Resources.CommentHS
        Me.btnEdit.Location = New System.Drawing.Point(166, 14)
        Me.btnEdit.Name = "btnEdit"
        Me.HelpProvider1.SetShowHelp(Me.btnEdit, True)
        Me.btnEdit.Size = New System.Drawing.Size(66, 33)
        Me.btnEdit.TabIndex = 1
        Me.btnEdit.Text = "&Edit..."
        Me.btnEdit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "No. of Branches:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNumBranches
        '
        Me.txtNumBranches.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtNumBranches.Location = New System.Drawing.Point(166, 122)
        Me.txtNumBranches.Name = "txtNumBranches"
        Me.txtNumBranches.ReadOnly = True
        Me.txtNumBranches.Size = New System.Drawing.Size(122, 20)
        Me.txtNumBranches.TabIndex = 7
        '
        'grpSeries
        '
        Me.grpSeries.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel5.SetColumnSpan(Me.grpSeries, 2)
        Me.grpSeries.Controls.Add(Me.TableLayoutPanel2)
        Me.grpSeries.Location = New System.Drawing.Point(3, 202)
        Me.grpSeries.Name = "grpSeries"
        Me.grpSeries.Size = New System.Drawing.Size(542, 134)
        Me.grpSeries.TabIndex = 12
        Me.grpSeries.TabStop = False
        Me.grpSeries.Text = "Series Labeling:"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.chkAutoPrefix, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label5, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label6, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtPrefix, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.txtSuffixMeas, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtSuffixSim, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 3)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(7, 20)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(529, 108)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'chkAutoPrefix
        '
        Me.chkAutoPrefix.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.chkAutoPrefix.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.chkAutoPrefix, 2)
        Me.HelpProvider1.SetHelpString(Me.chkAutoPrefix, "If checked, new series added using this calibration dataset will be assigned a st" & _
        "ation name using the normal rules (e.g., new time series names will look like ""D" & _
        "O at CR00123"")")
        Me.chkAutoPrefix.Location = New System.Drawing.Point(3, 3)
        Me.chkAutoPrefix.Name = "chkAutoPrefix"
        Me.HelpProvider1.SetShowHelp(Me.chkAutoPrefix, True)
        Me.chkAutoPrefix.Size = New System.Drawing.Size(308, 17)
        Me.chkAutoPrefix.TabIndex = 0
        Me.chkAutoPrefix.Text = "&Apply automatically generated prefixes for new series names"
        Me.chkAutoPrefix.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 29)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Series Name &Prefix:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 55)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(97, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "&Measured Suffixes:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtPrefix
        '
        Me.txtPrefix.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPrefix.Location = New System.Drawing.Point(108, 26)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(418, 20)
        Me.txtPrefix.TabIndex = 2
        '
        'txtSuffixMeas
        '
        Me.txtSuffixMeas.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtSuffixMeas, "Each calibration series consists of two legend entries; enter the desired suffix " & _
        "to be appended to the series name in the legend.")
        Me.txtSuffixMeas.Location = New System.Drawing.Point(108, 52)
        Me.txtSuffixMeas.Name = "txtSuffixMeas"
        Me.HelpProvider1.SetShowHelp(Me.txtSuffixMeas, True)
        Me.txtSuffixMeas.Size = New System.Drawing.Size(418, 20)
        Me.txtSuffixMeas.TabIndex = 4
        '
        'txtSuffixSim
        '
        Me.txtSuffixSim.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtSuffixSim, "Each calibration series consists of two legend entries; enter the desired suffix " & _
        "to be appended to the series name in the legend.")
        Me.txtSuffixSim.Location = New System.Drawing.Point(108, 78)
        Me.txtSuffixSim.Name = "txtSuffixSim"
        Me.HelpProvider1.SetShowHelp(Me.txtSuffixSim, True)
        Me.txtSuffixSim.Size = New System.Drawing.Size(418, 20)
        Me.txtSuffixSim.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "&Simulated Suffixes:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnStats
        '
        Me.btnStats.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnStats, "Click this button to display a form containing the full calibration statistics re" & _
        "port.")
        Me.btnStats.Image = My.Resources.Resources.Book_openHS
        Me.btnStats.Location = New System.Drawing.Point(360, 342)
        Me.btnStats.Name = "btnStats"
        Me.HelpProvider1.SetShowHelp(Me.btnStats, True)
        Me.btnStats.Size = New System.Drawing.Size(185, 28)
        Me.btnStats.TabIndex = 13
        Me.btnStats.Text = "&Display Calibration Statistics..."
        Me.btnStats.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnStats.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 179)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(157, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Preferred &Reporting Percentiles:"
        '
        'cboPercentiles
        '
        Me.cboPercentiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboPercentiles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPercentiles.Enabled = False
        Me.cboPercentiles.FormattingEnabled = True
        Me.cboPercentiles.Location = New System.Drawing.Point(166, 175)
        Me.cboPercentiles.Name = "cboPercentiles"
        Me.cboPercentiles.Size = New System.Drawing.Size(379, 21)
        Me.cboPercentiles.TabIndex = 11
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btnClose, 2, 0)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(12, 410)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(563, 33)
        Me.TableLayoutPanel3.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.Location = New System.Drawing.Point(486, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 28)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmCalibrationMgr
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(587, 455)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCalibrationMgr"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage Calibration Datasets"
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpSeries.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDataSource As System.Windows.Forms.Label
    Friend WithEvents txtTblMeasured As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtTblSimulated As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cboCalibrationName As System.Windows.Forms.ComboBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumBranches As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents cboTimeAgg As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents grpSeries As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents chkAutoPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPrefix As System.Windows.Forms.TextBox
    Friend WithEvents txtSuffixMeas As System.Windows.Forms.TextBox
    Friend WithEvents txtSuffixSim As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnStats As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboPercentiles As System.Windows.Forms.ComboBox
End Class
