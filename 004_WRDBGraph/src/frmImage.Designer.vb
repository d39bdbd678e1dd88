<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImage))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtWidth = New System.Windows.Forms.TextBox
        Me.cboFormat = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtResolution = New System.Windows.Forms.TextBox
        Me.chkResize = New System.Windows.Forms.CheckBox
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.chkAllGraphs = New System.Windows.Forms.CheckBox
        Me.cboLayout = New System.Windows.Forms.ComboBox
        Me.grpResize = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpResize.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btnOK, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnCancel, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(295, 385)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnOK.Location = New System.Drawing.Point(3, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(76, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(429, 154)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(260, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "&Width of location where image will be pasted (inches):"
        '
        'txtWidth
        '
        Me.txtWidth.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtWidth, resources.GetString("txtWidth.HelpString"))
        Me.txtWidth.Location = New System.Drawing.Point(286, 46)
        Me.txtWidth.Name = "txtWidth"
        Me.HelpProvider1.SetShowHelp(Me.txtWidth, True)
        Me.txtWidth.Size = New System.Drawing.Size(137, 20)
        Me.txtWidth.TabIndex = 3
        Me.txtWidth.WordWrap = False
        '
        'cboFormat
        '
        Me.cboFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormat.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboFormat, resources.GetString("cboFormat.HelpString"))
        Me.cboFormat.Location = New System.Drawing.Point(89, 350)
        Me.cboFormat.Name = "cboFormat"
        Me.HelpProvider1.SetShowHelp(Me.cboFormat, True)
        Me.cboFormat.Size = New System.Drawing.Size(352, 21)
        Me.cboFormat.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 353)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "&Image format:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(196, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "&Destination image resolution (dots/inch):"
        '
        'txtResolution
        '
        Me.txtResolution.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtResolution, "Enter the resolution where the image will ultimately be rendered. For example, if y" & _
                "ou intend to print the image, set this to 300 or 600 dpi; if intended for screen" & _
                " display, set to 72 or 96.")
        Me.txtResolution.Location = New System.Drawing.Point(286, 20)
        Me.txtResolution.Name = "txtResolution"
        Me.HelpProvider1.SetShowHelp(Me.txtResolution, True)
        Me.txtResolution.Size = New System.Drawing.Size(137, 20)
        Me.txtResolution.TabIndex = 1
        Me.txtResolution.WordWrap = False
        '
        'chkResize
        '
        Me.chkResize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkResize.AutoSize = True
        Me.HelpProvider1.SetHelpString(Me.chkResize, resources.GetString("chkResize.HelpString"))
        Me.chkResize.Location = New System.Drawing.Point(12, 169)
        Me.chkResize.Name = "chkResize"
        Me.HelpProvider1.SetShowHelp(Me.chkResize, True)
        Me.chkResize.Size = New System.Drawing.Size(268, 17)
        Me.chkResize.TabIndex = 1
        Me.chkResize.Text = "&Resize image to create high-quality, scaled graphic."
        Me.chkResize.UseVisualStyleBackColor = True
        '
        'txtHeight
        '
        Me.txtHeight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpString(Me.txtHeight, resources.GetString("txtHeight.HelpString"))
        Me.txtHeight.Location = New System.Drawing.Point(286, 72)
        Me.txtHeight.Name = "txtHeight"
        Me.HelpProvider1.SetShowHelp(Me.txtHeight, True)
        Me.txtHeight.Size = New System.Drawing.Size(137, 20)
        Me.txtHeight.TabIndex = 5
        Me.txtHeight.WordWrap = False
        '
        'chkAllGraphs
        '
        Me.chkAllGraphs.AutoSize = True
        Me.HelpProvider1.SetHelpString(Me.chkAllGraphs, "If checked, multiple images will be created, one for each tab. This is initially c" & _
                "hecked if ""Select All"" was checked prior to opening this form.")
        Me.chkAllGraphs.Location = New System.Drawing.Point(12, 327)
        Me.chkAllGraphs.Name = "chkAllGraphs"
        Me.HelpProvider1.SetShowHelp(Me.chkAllGraphs, True)
        Me.chkAllGraphs.Size = New System.Drawing.Size(175, 17)
        Me.chkAllGraphs.TabIndex = 3
        Me.chkAllGraphs.Text = "Create image(s) using &all graphs"
        Me.chkAllGraphs.UseVisualStyleBackColor = True
        '
        'cboLayout
        '
        Me.cboLayout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboLayout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLayout.FormattingEnabled = True
        Me.HelpProvider1.SetHelpString(Me.cboLayout, "Just like printing, you can use the Page Setup form to define and select the page " & _
                "layout to use when creating the image. This will allow you to create a single ima" & _
                "ge that contains multiple graphs.")
        Me.cboLayout.Items.AddRange(New Object() {"Clipboard Metafile", "Clipboard Bitmap", "Graphic File (will prompt for filename)"})
        Me.cboLayout.Location = New System.Drawing.Point(286, 98)
        Me.cboLayout.Name = "cboLayout"
        Me.HelpProvider1.SetShowHelp(Me.cboLayout, True)
        Me.cboLayout.Size = New System.Drawing.Size(137, 21)
        Me.cboLayout.TabIndex = 7
        '
        'grpResize
        '
        Me.grpResize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpResize.Controls.Add(Me.txtHeight)
        Me.grpResize.Controls.Add(Me.Label6)
        Me.grpResize.Controls.Add(Me.cboLayout)
        Me.grpResize.Controls.Add(Me.Label5)
        Me.grpResize.Controls.Add(Me.txtResolution)
        Me.grpResize.Controls.Add(Me.txtWidth)
        Me.grpResize.Controls.Add(Me.Label2)
        Me.grpResize.Controls.Add(Me.Label4)
        Me.grpResize.Enabled = False
        Me.grpResize.Location = New System.Drawing.Point(12, 192)
        Me.grpResize.Name = "grpResize"
        Me.grpResize.Size = New System.Drawing.Size(429, 129)
        Me.grpResize.TabIndex = 2
        Me.grpResize.TabStop = False
        Me.grpResize.Text = "Image Resize Settings"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 101)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(245, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "&Page layout for single or multiple graphs per image:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(263, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "&Height of location where image will be pasted (inches):"
        '
        'frmImage
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(453, 426)
        Me.Controls.Add(Me.chkAllGraphs)
        Me.Controls.Add(Me.grpResize)
        Me.Controls.Add(Me.chkResize)
        Me.Controls.Add(Me.cboFormat)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Send Image To"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpResize.ResumeLayout(False)
        Me.grpResize.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents cboFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtResolution As System.Windows.Forms.TextBox
    Friend WithEvents chkResize As System.Windows.Forms.CheckBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents grpResize As System.Windows.Forms.GroupBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cboLayout As System.Windows.Forms.ComboBox
    Friend WithEvents chkAllGraphs As System.Windows.Forms.CheckBox
End Class
