' Designer half of a calibration form that declares its controls and releases them on disposal.
' Controls declared WithEvents can have their events bound by Handles clauses in the other half of
' this partial class. One editor grid is held privately without WithEvents, and a constant holds a
' depth-mode label.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCalibration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base class disposal run even if disposing the component container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects are
            ' left alone; components stays Nothing when no container-owned component was ever
            ' created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base disposal runs last, so the container's components are released before the
            ' form's own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents on each of these fields lets an event handler declared with a Handles clause
    ''' attach to whichever control is currently assigned.
    ''' </summary>
    Friend WithEvents btnEfdcBuildBranches As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel14 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblEfdcIndices As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboEfdcBranchType As System.Windows.Forms.ComboBox
    Friend WithEvents txtEfdcIndices As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents txtEfdcParmList As System.Windows.Forms.TextBox
    Friend WithEvents tblSimEFDC As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel9 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents dtMinDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtMaxDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpDepth As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel7 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' The depth bounds are plain TextBoxes, so any code reading them must parse the text as a
    ''' number itself.
    ''' </summary>
    Friend WithEvents txtMinDepth As System.Windows.Forms.TextBox
    Friend WithEvents txtMaxDepth As System.Windows.Forms.TextBox
    Friend WithEvents mnuParmList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNewParm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewParmAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteParm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteParmAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNewStaChecked As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuDeleteStaAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnStationsAgg As InstantUpdate.Controls.SplitButton
    Friend WithEvents btnParmsAgg As InstantUpdate.Controls.SplitButton
    Friend WithEvents mnuAssignParm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator

    ''' <summary>
    ''' Because this field lacks WithEvents, Handles clauses cannot bind to its events, so any
    ''' handler must be attached with AddHandler.
    ''' </summary>
    Private dgvEFDC As WRDB.Controls.DGVEditor

    ' identifies the type of simulation model

    Private Const DEPTH_AVERAGED As String = "Depth-Independent"

End Class
