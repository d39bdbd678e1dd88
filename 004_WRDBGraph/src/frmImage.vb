''' <summary>
''' Dialog that gathers options for sending graphs to an image: a clipboard metafile, a clipboard
''' bitmap or a graphic file, with optional resizing by resolution, width and height, an all-graphs
''' switch and a layout choice. Load fills the format list, restores earlier choices from the
''' WRDBGRAPH/SendToImage settings, then builds the layout list. OK writes the same keys back before
''' closing with DialogResult.OK, so the next opening starts from them. Picking the page setup entry
''' in the layout list opens frmLayout and rebuilds the list afterwards.
''' </summary>
Public Class frmImage

    ''' <summary>
    ''' Values follow the order of the cboFormat items added in Load, since the saved Format setting
    ''' is the SelectedIndex.
    ''' </summary>
    Public Enum enumFormat
        Metafile = 0
        Bitmap = 1
        File = 2
    End Enum

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' save current settings
        SaveSetting("WRDBGRAPH", "SendToImage", "Format", cboFormat.SelectedIndex)
        SaveSetting("WRDBGRAPH", "SendToImage", "Resize", chkResize.Checked)
        SaveSetting("WRDBGRAPH", "SendToImage", "Resolution", txtResolution.Text)
        SaveSetting("WRDBGRAPH", "SendToImage", "Width", txtWidth.Text)
        SaveSetting("WRDBGRAPH", "SendToImage", "Height", txtHeight.Text)
        SaveSetting("WRDBGRAPH", "SendToImage", "AllGraphs", chkAllGraphs.Checked)

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmClipboard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        With cboFormat.Items
            .Add("Clipboard (Metafile)")
            .Add("Clipboard (Bitmap)")
            .Add("Graphic File (will prompt for filename)")
        End With

        ' retrieve saved values         
        cboFormat.SelectedIndex = GetSetting("WRDBGRAPH", "SendToImage", "Format", 0)
        chkResize.Checked = GetSetting("WRDBGRAPH", "SendToImage", "Resize", False)
        txtResolution.Text = GetSetting("WRDBGRAPH", "SendToImage", "Resolution", 300)
        txtWidth.Text = GetSetting("WRDBGRAPH", "SendToImage", "Width", 6.5)
        txtHeight.Text = GetSetting("WRDBGRAPH", "SendToImage", "Height", 4.0)
        ' When ApplyToAllTabs is true the box is checked whatever was saved.
        chkAllGraphs.Checked = ApplyToAllTabs Or GetSetting("WRDBGRAPH", "SendToImage", "AllGraphs", False)

        FillLayoutList()

    End Sub

    Private Sub FillLayoutList()

        With cboLayout
            .Items.Clear()
            ' The two parenthesized entries sit at indexes 0 and 1, ahead of the layout names.
            .Items.Add("(Single image per graph)")
            .Items.Add("(Display Page Setup dialog)")
            For Each L As String In Layouts.Keys
                .Items.Add(L)
            Next
            If .Items.Contains(GraphForm.ActiveLayoutName) Then
                .Text = GraphForm.ActiveLayoutName
            Else
                .SelectedIndex = 0
            End If

        End With

    End Sub

    Private Sub txtWidth_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtWidth.Validating, txtResolution.Validating
        ' Val yields 0 for non-numeric text such as "abc", so that also cancels and keeps focus in
        ' the box.
        If Val(CType(sender, TextBox).Text) = 0 Then
            WarningMsg("You must enter a non-zero numeric value for the " & IIf(sender Is txtWidth, "width", "resolution") & ".")
            e.Cancel = True
        End If
    End Sub

    Private Sub chkResize_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkResize.CheckedChanged
        grpResize.Enabled = chkResize.Checked
    End Sub

    Private Sub cboLayout_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLayout.SelectedIndexChanged

        ' The page setup entry is recognised by its text prefix, as added in FillLayoutList.
        If cboLayout.Text.StartsWith("(Display") Then

            Dim f As New frmLayout
            f.DefaultLayoutName = GraphForm.ActiveLayoutName
            f.chkHide.Visible = True
            f.grpOrientation.Enabled = False
            f.txtBottom.Enabled = False
            f.txtLeft.Enabled = False
            f.txtRight.Enabled = False
            f.txtTop.Enabled = False

            f.ShowDialog(Me)
            ' The layout last shown in frmLayout becomes the selection here.
            cboLayout.Text = f.cboLayout.Text       ' force default layout to be active layout
            f.Dispose()
            f = Nothing

            ' Rebuilding lists any layouts saved in frmLayout. Its own index change lands on a
            ' name or on index 0, neither starting with "(Display", so the dialog does not reopen.
            FillLayoutList()

        End If

    End Sub
End Class
