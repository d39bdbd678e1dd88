<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindFile
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents optOrig As System.Windows.Forms.RadioButton
    Friend WithEvents optRel As System.Windows.Forms.RadioButton
    Friend WithEvents optLocal As System.Windows.Forms.RadioButton
    Friend WithEvents txtOrig As System.Windows.Forms.TextBox
    Friend WithEvents txtRel As System.Windows.Forms.TextBox
    Friend WithEvents txtLocal As System.Windows.Forms.TextBox
    Friend WithEvents chkDontDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lblPrompt = New System.Windows.Forms.Label With {.Text = "The file was found in more than one place; select the one to use:", .Location = New System.Drawing.Point(12, 9), .AutoSize = True}
        Me.optOrig = New System.Windows.Forms.RadioButton With {.Text = "Original", .Location = New System.Drawing.Point(12, 35), .Width = 90}
        Me.optRel = New System.Windows.Forms.RadioButton With {.Text = "Relative", .Location = New System.Drawing.Point(12, 65), .Width = 90}
        Me.optLocal = New System.Windows.Forms.RadioButton With {.Text = "Local", .Location = New System.Drawing.Point(12, 95), .Width = 90}
        Me.txtOrig = New System.Windows.Forms.TextBox With {.ReadOnly = True, .Location = New System.Drawing.Point(105, 35), .Width = 380}
        Me.txtRel = New System.Windows.Forms.TextBox With {.ReadOnly = True, .Location = New System.Drawing.Point(105, 65), .Width = 380}
        Me.txtLocal = New System.Windows.Forms.TextBox With {.ReadOnly = True, .Location = New System.Drawing.Point(105, 95), .Width = 380}
        Me.chkDontDisplay = New System.Windows.Forms.CheckBox With {.Text = "Don't display this window again", .Location = New System.Drawing.Point(12, 130), .AutoSize = True}
        Me.btnOK = New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK, .Location = New System.Drawing.Point(329, 160)}
        Me.btnCancel = New System.Windows.Forms.Button With {.Text = "Cancel", .DialogResult = System.Windows.Forms.DialogResult.Cancel, .Location = New System.Drawing.Point(410, 160)}
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        '
        'frmFindFile
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(500, 195)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblPrompt, Me.optOrig, Me.optRel, Me.optLocal, Me.txtOrig, Me.txtRel, Me.txtLocal, Me.chkDontDisplay, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find File"
    End Sub
End Class
