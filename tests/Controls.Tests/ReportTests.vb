Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.RegularExpressions
Imports WRDB.Controls
Imports Xunit

Public Class ReportTests

    ' Stands in for the desktop's file opener (xdg-open): notes which files the program asked to open.
    Private Shared Function FakeOpener() As String
        Dim dir As String = Path.Combine(Path.GetTempPath, "wrdbopen_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Dim script As String = Path.Combine(dir, "xdg-open")
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & dir & "/opened.txt""" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", dir & ":" & Environment.GetEnvironmentVariable("PATH"))
        Return Path.Combine(dir, "opened.txt")
    End Function

    Private Shared Function Run(ByVal exe As String, ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim out As String = p.StandardOutput.ReadToEnd
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
        Return out
    End Function

    ' A click on the grid's context-menu item as the mouse makes it (Mono's PerformClick raises no ItemClicked).
    Private Shared Sub Menu(ByVal dgv As DataGridView, ByVal name As String)
        Dim itm As ToolStripItem = dgv.ContextMenuStrip.Items(name)
        GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(itm.Owner, New Object() {New ToolStripItemClickedEventArgs(itm)})
    End Sub

    ''' <summary>
    ''' The grid's Print (the preview), answered once the preview shows a page with its menu item (1 "Quick Print",
    ''' 2 "Create PDF") and then the further steps; gives the number of pages drawn.
    ''' </summary>
    Private Shared Function PrintFromPreview(ByVal item As Integer, ByVal ParamArray more As Func(Of Form, Boolean)()) As Integer
        Using frm As New Form, dgv As New DataGridView With {.Dock = DockStyle.Fill}, doc As New PrintDocument
            frm.Controls.Add(dgv)
            frm.Show()
            Dim ed As New DGVEditor(dgv, New Font("DejaVu Sans", 8), DGVEditor.enumReportScaling.None, doc)
            ed.SetHeadings("Station~Result", True, 3)
            dgv(0, 0).Value = "Preview station"
            Dim pages As Integer = 0
            AddHandler doc.PrintPage, Sub(s, e) pages += 1
            Dim click As Func(Of Form, Boolean) =
                Function(f)
                    If Not TypeOf f Is MyPrintPreviewDialog OrElse pages = 0 Then Return False
                    f.ContextMenuStrip.Items(item).PerformClick()
                    Return True
                End Function
            Using d As New DialogDriver({click}.Concat(more).ToArray)
                Menu(dgv, "Print")
                Assert.Empty(d.Messages)
                Assert.True(d.Done)
            End Using
            Return pages
        End Using
    End Function

    <Fact>
    Public Sub PrintPreviewCreatesPdf()
        Dim opened As String = FakeOpener()
        Dim pdf As String = Path.Combine(Path.GetTempPath, "wrdbprev_" & Guid.NewGuid.ToString("N") & ".pdf")
        Assert.Equal(1, PrintFromPreview(2, DialogDriver.SaveAs(pdf)))
        Assert.Contains("Preview station", Run("pdftotext", pdf & " -"))
        Assert.True(WaitFor(Function() File.Exists(opened), 5))
        Assert.Equal(pdf, File.ReadAllLines(opened).First)
    End Sub

    ''' <summary>Quick Print in the preview sends the job to the default (cups-pdf) printer, which writes it as a PDF to ~/PDF.</summary>
    <Fact>
    Public Sub QuickPrintFromPreviewReachesPrinter()
        Dim before As String() = PrintedFiles()
        PrintFromPreview(1)
        Dim printed As String = NewPrinted(before)
        Assert.Contains("Preview station", Run("pdftotext", printed & " -"))
        ' The text prints at its own size, as in the preview: "Preview" in DejaVu Sans 8 pt is 8 x 3.932 em = 31.5 pt wide
        Dim word As Match = Regex.Match(Run("pdftotext", "-bbox " & printed & " -"), "xMin=""([\d.]+)"" yMin=""[\d.]+"" xMax=""([\d.]+)""[^>]*>Preview<")
        Assert.InRange(Double.Parse(word.Groups(2).Value, Globalization.CultureInfo.InvariantCulture) - Double.Parse(word.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), 30.0, 33.0)
    End Sub

    Private Shared Function PrintedFiles() As String()
        Dim outDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Return If(Directory.Exists(outDir), Directory.GetFiles(outDir, "*.pdf"), New String() {})
    End Function

    ' The file the default (cups-pdf) printer wrote to ~/PDF that is not among before, once it is complete.
    Private Shared Function NewPrinted(ByVal before As String()) As String
        Dim printed As Func(Of String) = Function() PrintedFiles.FirstOrDefault(Function(pdf) Not before.Contains(pdf) AndAlso File.ReadAllText(pdf).TrimEnd.EndsWith("%%EOF"))
        Assert.True(WaitFor(Function() printed() IsNot Nothing, 30))
        Return printed()
    End Function

    ' The print dialog: with page, print that page alone; else all; then OK.
    Private Shared Function PrintDialogOk(Optional ByVal page As String = Nothing) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim ctl As List(Of Control) = DialogDriver.AllControls(f).ToList
                   Dim range As RadioButton = ctl.OfType(Of RadioButton).FirstOrDefault(Function(b) b.Text = "Pa&ges")
                   If range Is Nothing Then Return False
                   If page IsNot Nothing Then
                       range.Checked = True
                       For Each fromTo As TextBox In ctl.OfType(Of TextBox).Where(Function(t) t.GetType Is GetType(TextBox))
                           fromTo.Text = page
                       Next
                   End If
                   ctl.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub PageRangePrintsOnlyItsPages()
        Dim before As String() = PrintedFiles()
        Using frm As New Form, dgv As New DataGridView With {.Dock = DockStyle.Fill}, doc As New PrintDocument
            frm.Controls.Add(dgv)
            frm.Show()
            dgv.Columns.Add("Station", "Station")
            For r As Integer = 1 To 300
                dgv.Rows.Add("ST" & r)
            Next
            Dim rpt As New clsReport(doc)
            rpt.AddDataGridView(dgv)
            Using d As New DialogDriver(PrintDialogOk("2"))
                rpt.PrintReport()
                Assert.Empty(d.Messages)
                Assert.True(d.Done)
            End Using
        End Using
        ' One sheet, with the second page's rows
        Dim printed As String = NewPrinted(before)
        Assert.Matches("Pages: +1\n", Run("pdfinfo", printed))
        Dim txt As String = Run("pdftotext", printed & " -")
        Assert.Matches("\bST\d+\b", txt)
        Assert.DoesNotMatch("\bST1\b|\bST300\b", txt)
    End Sub

    <Fact>
    Public Sub GridsWithNoRowsAndWrapBesideHiddenColumnPrint()
        Using frm As New Form, empty As New DataGridView With {.AllowUserToAddRows = False}, dgv As New DataGridView With {.AllowUserToAddRows = False}, doc As New PrintDocument
            frm.Controls.Add(empty)
            frm.Controls.Add(dgv)
            frm.Show()
            empty.Columns.Add("Station", "Station")
            ' A long note in a hidden column, first in the grid
            dgv.Columns.Add("Notes", "Notes")
            dgv.Columns(0).Visible = False
            dgv.Columns.Add("Station", "Station")
            For r As Integer = 1 To 20
                dgv.Rows.Add(String.Join(" ", Enumerable.Repeat("note", 20)), "ST" & r)
            Next
            ' and a row taller than a page
            dgv.Rows.Add("", String.Join(vbCr, Enumerable.Repeat("tall", 100)))
            doc.PrintController = New PreviewPrintController
            Dim rpt As New clsReport(doc)
            rpt.AddDataGridView(empty)
            rpt.AddDataGridView(dgv, False, False, True)
            Dim pages As Integer = 0
            AddHandler doc.PrintPage, Sub(s, e) pages += 1
            Using d As New DialogDriver(PrintDialogOk())
                rpt.PrintReport()
                Assert.Empty(d.Messages)
                Assert.True(d.Done)
            End Using
            ' The rows are as tall as the shown cells: all on one page, and the tall row on a page of its own
            Assert.Equal(2, pages)
        End Using
    End Sub

    ' The report's own PDF export, its file dialog answered with pdf.
    Private Shared Sub ExportPdf(ByVal rpt As clsReport, ByVal pdf As String)
        Using d As New DialogDriver(DialogDriver.SaveAs(pdf))
            rpt.PrintReportToPDF()
            Assert.Empty(d.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PdfOfSameReportAgainThenPreview()
        FakeOpener()
        Using frm As New Form, dgv As New DataGridView With {.Dock = DockStyle.Fill}, doc As New PrintDocument
            frm.Controls.Add(dgv)
            frm.Show()
            dgv.Columns.Add("Station", "Station")
            dgv.Rows.Add("ST1")
            ' The report's own margins on the document too, so both exports lay out the same page
            doc.DefaultPageSettings.Margins = New Margins(60, 60, 40, 40)
            Dim rpt As New clsReport(doc)
            rpt.AddTextbox("Heading", New Font("DejaVu Sans", 10), Color.Black, HorizontalAlignment.Left, clsReport.enumRepeatAllPages.Header)
            rpt.AddDataGridView(dgv)
            Dim tops As New List(Of String)
            For i As Integer = 1 To 2
                Dim pdf As String = Path.Combine(Path.GetTempPath, "wrdbhead_" & Guid.NewGuid.ToString("N") & ".pdf")
                ExportPdf(rpt, pdf)
                tops.Add(Regex.Match(Run("pdftotext", "-bbox " & pdf & " -"), "yMin=""([\d.]+)""[^>]*>Heading<").Groups(1).Value)
            Next
            Assert.NotEmpty(tops(0))
            Assert.Equal(tops(0), tops(1))
            ' The document's margins (hundredths of an inch) are as they were
            Assert.Equal(New Margins(60, 60, 40, 40), doc.DefaultPageSettings.Margins)

            ' The same report previews after its PDF
            Dim pages As Integer = 0
            AddHandler doc.PrintPage, Sub(s, e) pages += 1
            Dim close As Func(Of Form, Boolean) =
                Function(f)
                    If Not TypeOf f Is MyPrintPreviewDialog OrElse pages = 0 Then Return False
                    f.DialogResult = DialogResult.Cancel
                    Return True
                End Function
            Using d As New DialogDriver(close)
                rpt.PrintReport(True)
                Assert.Empty(d.Messages)
                Assert.True(d.Done)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GridToPdf()
        Dim opened As String = FakeOpener()
        Dim pdf As String = Path.Combine(Path.GetTempPath, "wrdbgrid_" & Guid.NewGuid.ToString("N") & ".pdf")
        Using frm As New Form, dgv As New DataGridView With {.Dock = DockStyle.Fill}, doc As New PrintDocument
            frm.Controls.Add(dgv)
            frm.Show()
            Dim ed As New DGVEditor(dgv, Nothing, DGVEditor.enumReportScaling.Stretched, doc)
            ed.SetHeadings("Station~Result", True, 80)
            For r As Integer = 0 To 79
                dgv(0, r).Value = "Station " & r
                dgv(1, r).Value = r * 1.5
            Next
            Using d As New DialogDriver(DialogDriver.SaveAs(pdf))
                Menu(dgv, "PDF")
                Assert.Empty(d.Messages)
                Assert.True(d.Done)
            End Using
        End Using
        Assert.True(File.Exists(pdf))
        Assert.True(WaitFor(Function() File.Exists(opened), 5))
        Assert.Equal(pdf, File.ReadAllLines(opened).First)
        Dim txt As String = Run("pdftotext", "-layout " & pdf & " -")
        Assert.Contains("Station 79", txt)
        Assert.Equal(2, Regex.Matches(txt, "Station +Result").Count)
        Assert.Contains("Page 2", txt)
        Run("pdftoppm", "-r 40 -png -f 1 -l 1 " & pdf & " " & pdf)
    End Sub
End Class
