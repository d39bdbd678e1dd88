<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTableMapping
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTableMapping))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnViewTable = New System.Windows.Forms.Button()
        Me.dgFields = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpMapping = New System.Windows.Forms.TabPage()
        Me.lblFields = New System.Windows.Forms.Label()
        Me.tpStations = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.lstStations = New System.Windows.Forms.CheckedListBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CheckAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncheckAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblStations = New System.Windows.Forms.Label()
        Me.txtStations = New System.Windows.Forms.TextBox()
        Me.btnSelectAllStations = New System.Windows.Forms.Button()
        Me.btnSelectNoneStations = New System.Windows.Forms.Button()
        Me.btnRefreshStations = New System.Windows.Forms.Button()
        Me.tpPCodes = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSelectNonePCodes = New System.Windows.Forms.Button()
        Me.lstPCodes = New System.Windows.Forms.CheckedListBox()
        Me.lblPCodes = New System.Windows.Forms.Label()
        Me.btnSelectAllPCodes = New System.Windows.Forms.Button()
        Me.txtPCodes = New System.Windows.Forms.TextBox()
        Me.btnRefreshPCodes = New System.Windows.Forms.Button()
        Me.tpDates = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.btnSelectAllDates = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtMinDate = New System.Windows.Forms.DateTimePicker()
        Me.dtMaxDate = New System.Windows.Forms.DateTimePicker()
        Me.cboTableName = New System.Windows.Forms.ComboBox()
        Me.lblTableName = New System.Windows.Forms.Label()
        Me.chkPermanent = New System.Windows.Forms.CheckBox()
        Me.chkBypassMapping = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgFields, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpMapping.SuspendLayout()
        Me.tpStations.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tpPCodes.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.tpDates.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblProgress, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnOK, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnViewTable, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 351)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(496, 29)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(84, 8)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(57, 13)
        Me.lblProgress.TabIndex = 2
        Me.lblProgress.Text = "Progress..."
        Me.lblProgress.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(353, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(426, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        '
        'btnViewTable
        '
        Me.btnViewTable.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnViewTable.Location = New System.Drawing.Point(3, 3)
        Me.btnViewTable.Name = "btnViewTable"
        Me.btnViewTable.Size = New System.Drawing.Size(75, 23)
        Me.btnViewTable.TabIndex = 0
        Me.btnViewTable.Text = "&View Table"
        Me.btnViewTable.UseVisualStyleBackColor = True
        Me.btnViewTable.Visible = False
        '
        'dgFields
        '
        Me.dgFields.AllowUserToAddRows = False
        Me.dgFields.AllowUserToDeleteRows = False
        Me.dgFields.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpString(Me.dgFields, resources.GetString("dgFields.HelpString"))
        Me.dgFields.Location = New System.Drawing.Point(3, 22)
        Me.dgFields.Name = "dgFields"
        Me.HelpProvider1.SetShowHelp(Me.dgFields, True)
        Me.dgFields.Size = New System.Drawing.Size(475, 202)
        Me.dgFields.TabIndex = 1
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.cboTableName, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblTableName, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.chkPermanent, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.chkBypassMapping, 0, 2)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(13, 13)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(495, 332)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'TabControl1
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.TabControl1, 2)
        Me.TabControl1.Controls.Add(Me.tpMapping)
        Me.TabControl1.Controls.Add(Me.tpStations)
        Me.TabControl1.Controls.Add(Me.tpPCodes)
        Me.TabControl1.Controls.Add(Me.tpDates)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 30)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(489, 253)
        Me.TabControl1.TabIndex = 2
        '
        'tpMapping
        '
        Me.tpMapping.BackColor = System.Drawing.Color.White
        Me.tpMapping.Controls.Add(Me.dgFields)
        Me.tpMapping.Controls.Add(Me.lblFields)
        Me.tpMapping.Location = New System.Drawing.Point(4, 22)
        Me.tpMapping.Name = "tpMapping"
        Me.tpMapping.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMapping.Size = New System.Drawing.Size(481, 227)
        Me.tpMapping.TabIndex = 0
        Me.tpMapping.Text = "Column Mapping"
        '
        'lblFields
        '
        Me.lblFields.AutoSize = True
        Me.lblFields.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFields.Location = New System.Drawing.Point(3, 3)
        Me.lblFields.Margin = New System.Windows.Forms.Padding(3)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Padding = New System.Windows.Forms.Padding(3)
        Me.lblFields.Size = New System.Drawing.Size(182, 19)
        Me.lblFields.TabIndex = 0
        Me.lblFields.Text = "&Map Data Columns to WRDB Fields:"
        '
        'tpStations
        '
        Me.tpStations.Controls.Add(Me.TableLayoutPanel4)
        Me.tpStations.Location = New System.Drawing.Point(4, 22)
        Me.tpStations.Name = "tpStations"
        Me.tpStations.Padding = New System.Windows.Forms.Padding(3)
        Me.tpStations.Size = New System.Drawing.Size(481, 227)
        Me.tpStations.TabIndex = 1
        Me.tpStations.Text = "Station Selection"
        Me.tpStations.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.lstStations, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.lblStations, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.txtStations, 1, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.btnSelectAllStations, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.btnSelectNoneStations, 1, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.btnRefreshStations, 2, 1)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 3
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(475, 221)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'lstStations
        '
        Me.lstStations.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstStations.CheckOnClick = True
        Me.TableLayoutPanel4.SetColumnSpan(Me.lstStations, 3)
        Me.lstStations.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstStations.FormattingEnabled = True
        Me.lstStations.IntegralHeight = False
        Me.lstStations.Location = New System.Drawing.Point(3, 3)
        Me.lstStations.Name = "lstStations"
        Me.lstStations.Size = New System.Drawing.Size(469, 159)
        Me.lstStations.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckAllToolStripMenuItem, Me.UncheckAllToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(138, 48)
        '
        'CheckAllToolStripMenuItem
        '
        Me.CheckAllToolStripMenuItem.Name = "CheckAllToolStripMenuItem"
        Me.CheckAllToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.CheckAllToolStripMenuItem.Text = "&Check All"
        '
        'UncheckAllToolStripMenuItem
        '
        Me.UncheckAllToolStripMenuItem.Name = "UncheckAllToolStripMenuItem"
        Me.UncheckAllToolStripMenuItem.Size = New System.Drawing.Size(137, 22)
        Me.UncheckAllToolStripMenuItem.Text = "&Uncheck All"
        '
        'lblStations
        '
        Me.lblStations.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStations.AutoSize = True
        Me.lblStations.Location = New System.Drawing.Point(3, 201)
        Me.lblStations.Name = "lblStations"
        Me.lblStations.Size = New System.Drawing.Size(105, 13)
        Me.lblStations.TabIndex = 4
        Me.lblStations.Text = "Assigned &Station ID:"
        '
        'txtStations
        '
        Me.txtStations.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStations.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TableLayoutPanel4.SetColumnSpan(Me.txtStations, 2)
        Me.txtStations.Location = New System.Drawing.Point(114, 197)
        Me.txtStations.Name = "txtStations"
        Me.txtStations.Size = New System.Drawing.Size(358, 21)
        Me.txtStations.TabIndex = 5
        '
        'btnSelectAllStations
        '
        Me.btnSelectAllStations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAllStations.Location = New System.Drawing.Point(3, 168)
        Me.btnSelectAllStations.Name = "btnSelectAllStations"
        Me.btnSelectAllStations.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAllStations.TabIndex = 1
        Me.btnSelectAllStations.Text = "Select &All"
        Me.btnSelectAllStations.UseVisualStyleBackColor = True
        '
        'btnSelectNoneStations
        '
        Me.btnSelectNoneStations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectNoneStations.Location = New System.Drawing.Point(114, 168)
        Me.btnSelectNoneStations.Name = "btnSelectNoneStations"
        Me.btnSelectNoneStations.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectNoneStations.TabIndex = 2
        Me.btnSelectNoneStations.Text = "Select &None"
        Me.btnSelectNoneStations.UseVisualStyleBackColor = True
        '
        'btnRefreshStations
        '
        Me.btnRefreshStations.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnRefreshStations, "The list above is cached by WRDB to speed processing. Click this button to refresh" & _
                " the list and cache if the source table has changed.")
        Me.btnRefreshStations.Location = New System.Drawing.Point(397, 168)
        Me.btnRefreshStations.Name = "btnRefreshStations"
        Me.HelpProvider1.SetShowHelp(Me.btnRefreshStations, True)
        Me.btnRefreshStations.Size = New System.Drawing.Size(75, 23)
        Me.btnRefreshStations.TabIndex = 3
        Me.btnRefreshStations.Text = "&Refresh List"
        Me.btnRefreshStations.UseVisualStyleBackColor = True
        '
        'tpPCodes
        '
        Me.tpPCodes.Controls.Add(Me.TableLayoutPanel5)
        Me.tpPCodes.Location = New System.Drawing.Point(4, 22)
        Me.tpPCodes.Name = "tpPCodes"
        Me.tpPCodes.Padding = New System.Windows.Forms.Padding(3)
        Me.tpPCodes.Size = New System.Drawing.Size(481, 227)
        Me.tpPCodes.TabIndex = 2
        Me.tpPCodes.Text = "Parameter Selection"
        Me.tpPCodes.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.btnSelectNonePCodes, 1, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.lstPCodes, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.lblPCodes, 0, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.btnSelectAllPCodes, 0, 1)
        Me.TableLayoutPanel5.Controls.Add(Me.txtPCodes, 1, 2)
        Me.TableLayoutPanel5.Controls.Add(Me.btnRefreshPCodes, 2, 1)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 3
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(475, 221)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'btnSelectNonePCodes
        '
        Me.btnSelectNonePCodes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectNonePCodes.Location = New System.Drawing.Point(97, 168)
        Me.btnSelectNonePCodes.Name = "btnSelectNonePCodes"
        Me.btnSelectNonePCodes.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectNonePCodes.TabIndex = 2
        Me.btnSelectNonePCodes.Text = "Select &None"
        Me.btnSelectNonePCodes.UseVisualStyleBackColor = True
        '
        'lstPCodes
        '
        Me.lstPCodes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstPCodes.CheckOnClick = True
        Me.TableLayoutPanel5.SetColumnSpan(Me.lstPCodes, 3)
        Me.lstPCodes.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lstPCodes.FormattingEnabled = True
        Me.lstPCodes.IntegralHeight = False
        Me.lstPCodes.Location = New System.Drawing.Point(3, 3)
        Me.lstPCodes.Name = "lstPCodes"
        Me.lstPCodes.Size = New System.Drawing.Size(469, 159)
        Me.lstPCodes.TabIndex = 0
        '
        'lblPCodes
        '
        Me.lblPCodes.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblPCodes.AutoSize = True
        Me.lblPCodes.Location = New System.Drawing.Point(3, 201)
        Me.lblPCodes.Name = "lblPCodes"
        Me.lblPCodes.Size = New System.Drawing.Size(88, 13)
        Me.lblPCodes.TabIndex = 4
        Me.lblPCodes.Text = "Assigned &PCode:"
        '
        'btnSelectAllPCodes
        '
        Me.btnSelectAllPCodes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAllPCodes.Location = New System.Drawing.Point(3, 168)
        Me.btnSelectAllPCodes.Name = "btnSelectAllPCodes"
        Me.btnSelectAllPCodes.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAllPCodes.TabIndex = 1
        Me.btnSelectAllPCodes.Text = "Select &All"
        Me.btnSelectAllPCodes.UseVisualStyleBackColor = True
        '
        'txtPCodes
        '
        Me.txtPCodes.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPCodes.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.TableLayoutPanel5.SetColumnSpan(Me.txtPCodes, 2)
        Me.txtPCodes.Location = New System.Drawing.Point(97, 197)
        Me.txtPCodes.Name = "txtPCodes"
        Me.txtPCodes.Size = New System.Drawing.Size(375, 21)
        Me.txtPCodes.TabIndex = 5
        '
        'btnRefreshPCodes
        '
        Me.btnRefreshPCodes.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.HelpProvider1.SetHelpString(Me.btnRefreshPCodes, "The list above is cached by WRDB to speed processing. Click this button to refresh" & _
                " the list and cache if the source table has changed.")
        Me.btnRefreshPCodes.Location = New System.Drawing.Point(397, 168)
        Me.btnRefreshPCodes.Name = "btnRefreshPCodes"
        Me.HelpProvider1.SetShowHelp(Me.btnRefreshPCodes, True)
        Me.btnRefreshPCodes.Size = New System.Drawing.Size(75, 23)
        Me.btnRefreshPCodes.TabIndex = 3
        Me.btnRefreshPCodes.Text = "&Refresh List"
        Me.btnRefreshPCodes.UseVisualStyleBackColor = True
        '
        'tpDates
        '
        Me.tpDates.Controls.Add(Me.TableLayoutPanel3)
        Me.tpDates.Location = New System.Drawing.Point(4, 22)
        Me.tpDates.Name = "tpDates"
        Me.tpDates.Size = New System.Drawing.Size(481, 227)
        Me.tpDates.TabIndex = 3
        Me.tpDates.Text = "Date Range"
        Me.tpDates.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.btnSelectAllDates, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label2, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.dtMinDate, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.dtMaxDate, 1, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 4
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(481, 227)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'btnSelectAllDates
        '
        Me.btnSelectAllDates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAllDates.Location = New System.Drawing.Point(3, 201)
        Me.btnSelectAllDates.Name = "btnSelectAllDates"
        Me.btnSelectAllDates.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAllDates.TabIndex = 4
        Me.btnSelectAllDates.Text = "Select &All"
        Me.btnSelectAllDates.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "&First Date:"
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&Last Date:"
        '
        'dtMinDate
        '
        Me.dtMinDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtMinDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtMinDate.Location = New System.Drawing.Point(84, 89)
        Me.dtMinDate.Name = "dtMinDate"
        Me.dtMinDate.Size = New System.Drawing.Size(394, 21)
        Me.dtMinDate.TabIndex = 1
        '
        'dtMaxDate
        '
        Me.dtMaxDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dtMaxDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtMaxDate.Location = New System.Drawing.Point(84, 116)
        Me.dtMaxDate.Name = "dtMaxDate"
        Me.dtMaxDate.Size = New System.Drawing.Size(394, 21)
        Me.dtMaxDate.TabIndex = 3
        '
        'cboTableName
        '
        Me.cboTableName.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTableName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTableName.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboTableName, resources.GetString("cboTableName.HelpString"))
        Me.cboTableName.Location = New System.Drawing.Point(188, 3)
        Me.cboTableName.MaxDropDownItems = 16
        Me.cboTableName.Name = "cboTableName"
        Me.HelpProvider1.SetShowHelp(Me.cboTableName, True)
        Me.cboTableName.Size = New System.Drawing.Size(304, 21)
        Me.cboTableName.Sorted = True
        Me.cboTableName.TabIndex = 1
        Me.cboTableName.Visible = False
        '
        'lblTableName
        '
        Me.lblTableName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTableName.AutoSize = True
        Me.lblTableName.Location = New System.Drawing.Point(3, 7)
        Me.lblTableName.Name = "lblTableName"
        Me.lblTableName.Size = New System.Drawing.Size(179, 13)
        Me.lblTableName.TabIndex = 0
        Me.lblTableName.Text = "&Select Table, View, Tab, or Dataset:"
        Me.lblTableName.Visible = False
        '
        'chkPermanent
        '
        Me.chkPermanent.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.chkPermanent, 2)
        Me.HelpProvider1.SetHelpString(Me.chkPermanent, resources.GetString("chkPermanent.HelpString"))
        Me.chkPermanent.Location = New System.Drawing.Point(3, 312)
        Me.chkPermanent.Name = "chkPermanent"
        Me.HelpProvider1.SetShowHelp(Me.chkPermanent, True)
        Me.chkPermanent.Size = New System.Drawing.Size(221, 17)
        Me.chkPermanent.TabIndex = 4
        Me.chkPermanent.Text = "Create &Permanent WRDB Working Table"
        Me.chkPermanent.UseVisualStyleBackColor = True
        '
        'chkBypassMapping
        '
        Me.chkBypassMapping.AutoSize = True
        Me.TableLayoutPanel2.SetColumnSpan(Me.chkBypassMapping, 2)
        Me.HelpProvider1.SetHelpString(Me.chkBypassMapping, resources.GetString("chkBypassMapping.HelpString"))
        Me.chkBypassMapping.Location = New System.Drawing.Point(3, 289)
        Me.chkBypassMapping.Name = "chkBypassMapping"
        Me.HelpProvider1.SetShowHelp(Me.chkBypassMapping, True)
        Me.chkBypassMapping.Size = New System.Drawing.Size(287, 17)
        Me.chkBypassMapping.TabIndex = 3
        Me.chkBypassMapping.Text = "&Bypass Field Mapping and Use as Native WRDB Table"
        Me.chkBypassMapping.UseVisualStyleBackColor = True
        '
        'frmTableMapping
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(520, 392)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTableMapping"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Open Data File"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.dgFields, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.tpMapping.ResumeLayout(False)
        Me.tpMapping.PerformLayout()
        Me.tpStations.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.tpPCodes.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.tpDates.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dgFields As System.Windows.Forms.DataGridView
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents cboTableName As System.Windows.Forms.ComboBox
    Friend WithEvents lblTableName As System.Windows.Forms.Label
    Friend WithEvents chkPermanent As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpMapping As System.Windows.Forms.TabPage
    Friend WithEvents tpStations As System.Windows.Forms.TabPage
    Friend WithEvents lstStations As System.Windows.Forms.CheckedListBox
    Friend WithEvents tpPCodes As System.Windows.Forms.TabPage
    Friend WithEvents lstPCodes As System.Windows.Forms.CheckedListBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CheckAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncheckAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSelectNoneStations As System.Windows.Forms.Button
    Friend WithEvents btnSelectAllStations As System.Windows.Forms.Button
    Friend WithEvents btnSelectNonePCodes As System.Windows.Forms.Button
    Friend WithEvents btnSelectAllPCodes As System.Windows.Forms.Button
    Friend WithEvents tpDates As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dtMinDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtMaxDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStations As System.Windows.Forms.Label
    Friend WithEvents txtStations As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblPCodes As System.Windows.Forms.Label
    Friend WithEvents txtPCodes As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectAllDates As System.Windows.Forms.Button
    Friend WithEvents btnRefreshStations As System.Windows.Forms.Button
    Friend WithEvents btnRefreshPCodes As System.Windows.Forms.Button
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents chkBypassMapping As System.Windows.Forms.CheckBox
    Friend WithEvents btnViewTable As System.Windows.Forms.Button
End Class
