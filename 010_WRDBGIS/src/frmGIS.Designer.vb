<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGIS
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileLoad As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLayer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLayerRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLayerUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLayerDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLayerTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents lstLayers As System.Windows.Forms.CheckedListBox
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents Map As DotSpatial.Controls.Map

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem("&File")
        Me.mnuFileAdd = New System.Windows.Forms.ToolStripMenuItem("&Add Layer...")
        Me.mnuFileLoad = New System.Windows.Forms.ToolStripMenuItem("&Load Layer Settings")
        Me.mnuFileSave = New System.Windows.Forms.ToolStripMenuItem("&Save Layer Settings")
        Me.mnuFileClose = New System.Windows.Forms.ToolStripMenuItem("&Close")
        Me.mnuLayer = New System.Windows.Forms.ToolStripMenuItem("&Layer")
        Me.mnuLayerRemove = New System.Windows.Forms.ToolStripMenuItem("&Remove")
        Me.mnuLayerUp = New System.Windows.Forms.ToolStripMenuItem("Move &Up")
        Me.mnuLayerDown = New System.Windows.Forms.ToolStripMenuItem("Move &Down")
        Me.mnuLayerTop = New System.Windows.Forms.ToolStripMenuItem("Move to &Top")
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem("&Help")
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.lstLayers = New System.Windows.Forms.CheckedListBox
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.Map = New DotSpatial.Controls.Map
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileAdd, Me.mnuFileLoad, Me.mnuFileSave, Me.mnuFileClose})
        Me.mnuLayer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLayerRemove, Me.mnuLayerUp, Me.mnuLayerDown, Me.mnuLayerTop})
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuLayer, Me.mnuHelp})
        '
        'SplitContainer1: layers and properties on the left, the map on the right
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Size = New System.Drawing.Size(900, 576)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.SplitterDistance = 260
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Map)
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer2.Size = New System.Drawing.Size(260, 576)
        Me.SplitContainer2.SplitterDistance = 200
        Me.SplitContainer2.Panel1.Controls.Add(Me.lstLayers)
        Me.SplitContainer2.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.lstLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLayers.IntegralHeight = False
        Me.PropertyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid1.ToolbarVisible = False
        Me.Map.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'frmGIS
        '
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WRDB GIS"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
