' Print preview dialog whose right-click menu ends the dialog with a different DialogResult for
' each choice, leaving the caller to act on it: OK after Print or Quick Print, Abort for Create
' PDF, Cancel for Close, and Retry after a confirmed page setup. The print and page setup dialogs
' work on printDoc, which is a new empty document when none is passed. Zoom, auto-zoom and window
' placement are read from settings under REGAPP in the constructor. SavePosition writes them back
' when the form closes.
Imports System.Drawing.Printing

Public Class MyPrintPreviewDialog : Inherits PrintPreviewDialog
    Const REGAPP As String = "WRDBDGV"
    Private printDoc As PrintDocument = Nothing

    Public Sub New(ByRef _PrintDoc As PrintDocument)
        InitializeComponent()
        If _PrintDoc Is Nothing Then
            printDoc = New PrintDocument
        Else
            printDoc = _PrintDoc
        End If

        Me.Document = _PrintDoc

        Dim cMnu As New ContextMenuStrip
        ' All five menu items share one handler, which tells them apart by their text, so renaming
        ' a menu item needs a matching change in mnuPreview_Click.
        Dim click As New EventHandler(AddressOf mnuPreview_Click)
        Dim mnuPrint As ToolStripMenuItem = _
            New ToolStripMenuItem("&Print...", My.Resources.PrintHS, click, Keys.Control Or Keys.P)
        mnuPrint.ToolTipText = "Show printer dialog box and then print"

        Dim mnuQuickPrint As ToolStripMenuItem = _
            New ToolStripMenuItem("&Quick Print", My.Resources.NavForward, click)
        mnuQuickPrint.ToolTipText = "Immediately send to current printer"

        Dim mnuPDF As ToolStripMenuItem = _
            New ToolStripMenuItem("&Create PDF", My.Resources.PDF, click)
        mnuPDF.ToolTipText = "Create PDF file and display"

        Dim mnuPageSetup As ToolStripMenuItem = _
            New ToolStripMenuItem("Page &Setup...", My.Resources.PrintSetupHS, click)
        mnuPageSetup.ToolTipText = "Display printer and page setup dialog"

        Dim mnuClose As ToolStripMenuItem = _
            New ToolStripMenuItem("&Close", My.Resources.DeleteHS, click)
        mnuClose.ToolTipText = "Close this print preview form (or can press ESC key)"

        cMnu.Items.AddRange(New ToolStripItem() {mnuPrint, mnuQuickPrint, mnuPDF, _
                        New ToolStripSeparator, mnuPageSetup, mnuClose})
        Me.ContextMenuStrip = cMnu

        ' other stuff
        AddHandler Me.KeyPress, AddressOf PreviewKeyPress
        ' KeyPreview lets the form see key presses before the preview control does, so Escape
        ' closes the dialog wherever focus is.
        Me.KeyPreview = True
        AddHandler Me.Closed, AddressOf SavePosition
        Me.Text = "Print Preview"

        ' GetSetting returns the stored value or else the default, which is 1 for Zoom and True
        ' for AutoZoom.
        Me.PrintPreviewControl.Zoom = GetSetting(REGAPP, "PrintPreview", "Zoom", 1)
        Me.PrintPreviewControl.AutoZoom = GetSetting(REGAPP, "PrintPreview", "AutoZoom", True)

        Dim pt As New ToolTip
        pt.SetToolTip(Me.PrintPreviewControl, "Right-click for options...")
        ' ---------------------------------------------------

        ' keep same window pos and size
        Me.StartPosition = FormStartPosition.Manual
        GetWindowPos(REGAPP, "", Left, Top, Width, Height, Me.WindowState)
    End Sub

    Private Sub SavePosition(ByVal sender As Object, ByVal e As System.EventArgs)
        SaveWindowPos(REGAPP, "", Me.Left, Me.Top, Me.Width, Me.Height, Me.WindowState)
        SaveSetting(REGAPP, "PrintPreview", "Zoom", Me.PrintPreviewControl.Zoom)
        SaveSetting(REGAPP, "PrintPreview", "AutoZoom", Me.PrintPreviewControl.AutoZoom)
    End Sub

    Public Sub mnuPreview_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Strips the ellipsis and the ampersand, so "&Print..." becomes "Print" and "Page
        ' &Setup..." becomes "Page Setup".
        Dim sCmd As String = CType(sender, ToolStripMenuItem).Text.Replace("...", "").Replace("&", "")

        Select Case sCmd
            Case "Print"
                Dim dlg As New PrintDialog
                dlg.Document = printDoc
                dlg.AllowSelection = True
                dlg.AllowSomePages = True
                dlg.AllowCurrentPage = True
                dlg.AllowPrintToFile = False

                ' The choices made here are stored in printDoc's printer settings; cancelling
                ' leaves the preview open.
                If dlg.ShowDialog() = DialogResult.OK Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                End If

            Case "Quick Print"
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()

            Case "Page Setup"
                ' No Close call is needed when the form is shown modally, because setting
                ' DialogResult ends a modal dialog; a cancelled setup leaves the preview open.
                If PageSetup() Then _
                    Me.DialogResult = System.Windows.Forms.DialogResult.Retry

            Case "Create PDF"
                Me.DialogResult = Windows.Forms.DialogResult.Abort
                Me.Close()

            Case "Close"
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Me.Close()
        End Select
    End Sub

    Private Sub PreviewKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If e.KeyChar = Chr(Keys.Escape) Then Me.Close()
    End Sub

    Friend Function PageSetup() As Boolean
        Dim PageSetupDlg As New PageSetupDialog
        With PageSetupDlg
            ' Paper size and source are hidden. Accepted settings go to printDoc, and only OK
            ' returns True.
            .AllowPaper = False
            .Document = printDoc
            Return (.ShowDialog() = System.Windows.Forms.DialogResult.OK)
        End With
    End Function
End Class
