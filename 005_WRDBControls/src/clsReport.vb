' Builds a printable report from an ordered list of sections, such as grids, text blocks and
' vertical spaces, and renders it either through a PrintDocument (printer or preview) or onto
' PDFsharp pages saved as a PDF file. Each section follows one cycle: SetupPrint picks its
' content, MeasurePrintArea fills rowHeights once on page 1, and PrintRow draws one row and
' advances a shared vertical position. PrintPage paginates by drawing header sections, then body
' rows while they fit above the footer area, then footer sections. The sendToPDF flag, set only
' during PDF export, steers every measure, font, brush, pen and format helper to its XGraphics or
' GDI+ branch, which is why graphics objects travel as Object.
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Pdf.IO

Public Class clsReport

	''' <summary>
	''' Read by the grid section's SetupPrint to choose rows and columns; SetupPrint copies it from
	''' the printer settings, and SetupPDF forces AllPages.
	''' </summary>
	Friend printRange As System.Drawing.Printing.PrintRange
	Private printDoc As PrintDocument = Nothing
	''' <summary>
	''' Pages numbered outside fromPage..toPage are laid out but not drawn; toPage is
	''' Integer.MaxValue unless the printer settings ask for SomePages.
	''' </summary>
	Private fromPage As Integer = 0
	Private toPage As Integer = -1
	''' <summary>
	''' Page size and the usable width between the side margins, in the units of the active target:
	''' printer page units, or PDF points during export.
	''' </summary>
	Private pageHeight As Integer = 0
	Private pageWidth As Integer = 0
	Private printWidth As Integer = 0

	''' <summary>
	''' CurrentPage counts pages from 1 within a run; CurrentSection indexes sectionList at the body
	''' section now being paginated.
	''' </summary>
	Private CurrentPage As Integer = 0
	Private CurrentSection As Integer = 0

	''' <summary>
	''' True only while PrintReportToPDF draws its pages; every helper checks it to pick XGraphics
	''' or GDI+ objects.
	''' </summary>
	Private sendToPDF As Boolean = False
	''' <summary>
	''' Set on each printed page when running on Mono and not previewing; GetFont then enlarges
	''' fonts to match the page transform.
	''' </summary>
	Private monoPrinter As Boolean = False

	''' <summary>
	''' Sections are printed in the order they were added.
	''' </summary>
	Private sectionList As New List(Of clsSection)

	Private m_PrintMargins As Margins

	''' <summary>
	''' None marks a body section that flows across pages; Header and Footer sections are redrawn in
	''' full on every page, above and below the body.
	''' </summary>
	Enum enumRepeatAllPages
		None
		Header
		Footer
	End Enum

	''' <summary>
	''' Common state of a section: PrintPage reads RowCount, rowHeights and LastRowPrinted to decide
	''' what fits, and SectionHeight to reserve room for repeated headers and footers.
	''' </summary>
	Private MustInherit Class clsSection
		Protected rpt As clsReport

		Friend SectionHeight As Single
		Friend SectionWidth As Single
		''' <summary>
		''' Index of the last row drawn or skipped; -1 means no row yet, so PrintRow increments it
		''' before use.
		''' </summary>
		Friend LastRowPrinted As Integer
		Friend RowCount As Integer
		Friend RepeatAllPages As enumRepeatAllPages
		Friend rowHeights As New List(Of Single)

		'MUST BE IMPLEMENTED IN ALL CLASSES
		Friend MustOverride Sub SetupPrint()
		Friend MustOverride Sub MeasurePrintArea(ByVal g As Object)
		Friend MustOverride Sub PrintRow(ByVal g As Object, ByRef pos As Single)

		Public Sub New(ByRef _rpt As clsReport)
			rpt = _rpt
		End Sub
	End Class

	''' <summary>
	''' Prints a DataGridView as a table, with column headers repeated at the top of each page the
	''' grid reaches, optional row headers, and optional scaling of columns to the page width.
	''' </summary>
	Private Class clsSectionDataGridView
		Inherits clsSection

		Private dgv As DataGridView = Nothing
		Private RowsToPrint As Collections.IList
		Private ColsToPrint As Collections.IList
		Private RowHeaderWidth As Single = 0
		Private colheaderheight As Single = 0
		Private coltotalwidth As Single = 0
		Private colWidths As List(Of Single)
		''' <summary>
		''' Widths by position in ColsToPrint; AddDataGridView stores each given value times 100,
		''' and a zero keeps the measured width.
		''' </summary>
		Friend colWidthOverrides As New List(Of Single)

		Private m_ProportionalColumns As Boolean = False
		Private m_AllowWordWrap As Boolean = False
		Private m_FontSizeMult As Single = 1
		Private m_AutoReduceFont As Boolean = False
		''' <summary>
		''' Page on which column headers were last drawn; PrintRow compares it with CurrentPage to
		''' redraw them once per page.
		''' </summary>
		Private HeaderPage As Integer = -1

		Public Sub New(ByRef _rpt As clsReport, ByRef _dgv As DataGridView)
			MyBase.New(_rpt)
			dgv = _dgv
		End Sub

		Public Property ProportionalColumns() As Boolean
			Get
				Return m_ProportionalColumns
			End Get
			Set(ByVal value As Boolean)
				m_ProportionalColumns = value
			End Set
		End Property
		Public Property AllowWordWrap() As Boolean
			Get
				Return m_AllowWordWrap
			End Get
			Set(ByVal value As Boolean)
				m_AllowWordWrap = value
			End Set
		End Property
		Public Property AutoReduceFont() As Boolean
			Get
				Return m_AutoReduceFont
			End Get
			Set(ByVal value As Boolean)
				m_AutoReduceFont = value
			End Set
		End Property

		''' <summary>
		''' A cell whose Tag is the string "Overflow" is an overflow cell: its text does not widen
		''' its column when measuring, and at print time it gets a background as wide as its text.
		''' </summary>
		Default Public Property IsOverflowCell(ByVal columnIndex As Integer, ByVal rowIndex As Integer) As Boolean
			Get
				Return dgv(columnIndex, rowIndex).Tag = "Overflow"
			End Get
			Set(ByVal value As Boolean)
				' Setting false clears the Tag rather than storing another value.
				dgv(columnIndex, rowIndex).Tag = IIf(value, "Overflow", Nothing)
			End Set
		End Property

		'MUST BE IMPLEMENTED IN ALL CLASSES
		Friend Overrides Sub SetupPrint()
			'What data is going to be printed?
			If rpt.printRange = System.Drawing.Printing.PrintRange.Selection Then
				' With selected rows, those rows print with every visible column.
				If 0 <> dgv.SelectedRows.Count Then
					RowsToPrint = dgv.SelectedRows
					ColsToPrint = New List(Of Object)(dgv.Columns.Count)
					For Each col As DataGridViewColumn In dgv.Columns
						If col.Visible Then ColsToPrint.Add(col)
					Next
				ElseIf 0 <> dgv.SelectedColumns.Count Then
					RowsToPrint = dgv.Rows
					ColsToPrint = dgv.SelectedColumns
				Else
					' With scattered selected cells, the rows and columns touched are collected in
					' SortedLists keyed by index, so each prints once and in grid order: cells at
					' (row 5, col 2), (row 1, col 2) and (row 5, col 0) give rows 1 and 5 and
					' columns 0 and 2.
					Dim r, c As Integer
					Dim rl As New SortedList(dgv.SelectedCells.Count)
					Dim cl As New SortedList(dgv.SelectedCells.Count)
					For Each cell As DataGridViewCell In dgv.SelectedCells
						c = cell.ColumnIndex
						r = cell.RowIndex
						If rl.Contains(r) = False Then rl.Add(r, dgv.Rows(r))
						If cl.Contains(c) = False Then cl.Add(c, dgv.Columns(c))
					Next

					RowsToPrint = New List(Of Object)(rl.Count)
					For Each obj As Object In rl.Values
						RowsToPrint.Add(obj)
					Next
					ColsToPrint = New List(Of Object)(cl.Count)
					For Each obj As Object In cl.Values
						ColsToPrint.Add(obj)
					Next
				End If
			ElseIf rpt.printRange = System.Drawing.Printing.PrintRange.CurrentPage Then
				'Add only the rows displayed on the screen
				RowsToPrint = New List(Of Object)(dgv.DisplayedRowCount(True))
				ColsToPrint = New List(Of Object)(dgv.Columns.Count)
				Dim r As DataGridViewRow
				' DisplayedRowCount(True) also counts a partly shown last row, so it is included.
				For i As Integer = dgv.FirstDisplayedScrollingRowIndex To dgv.FirstDisplayedScrollingRowIndex + dgv.DisplayedRowCount(True) - 1
					r = dgv.Rows(i)
					If r.Visible Then RowsToPrint.Add(r)
				Next

				ColsToPrint = New List(Of Object)(dgv.Columns.Count)
				For Each col As DataGridViewColumn In dgv.Columns
					If col.Visible Then ColsToPrint.Add(col)
				Next
			Else
				'All rows and columns
				RowsToPrint = New List(Of Object)(dgv.Rows.Count)
				For Each r As DataGridViewRow In dgv.Rows
					If r.Visible Then RowsToPrint.Add(r)
				Next
				ColsToPrint = New List(Of Object)(dgv.Columns.Count)
				For Each col As DataGridViewColumn In dgv.Columns
					If col.Visible Then ColsToPrint.Add(col)
				Next
			End If

			' Resetting both makes the next PrintRow start at row 0 and draw column headers on its
			' first page.
			LastRowPrinted = -1
			HeaderPage = -1
		End Sub

		''' <summary>
		''' Measures every column width and row height for the chosen rows and columns, rerunning
		''' the measurement with a smaller font when proportional columns with auto-reduce are on
		''' and the table is wider than printWidth.
		''' </summary>
		Friend Overrides Sub MeasurePrintArea(ByVal g As Object)
			' Cells are looked up by column name later on, so unnamed columns get a name such as
			' "Col3".
			For i As Integer = 0 To dgv.ColumnCount - 1
				With dgv.Columns(i)
					If .Name = "" Then
						.Name = "Col" & i
					End If
				End With
			Next

			m_FontSizeMult = 1
			' The loop runs again only through Continue Do; Exit Do ends it once the widths fit or
			' no reduction is requested.
			Do
				Dim f, hf As Font
				Dim wscale As Single
				Dim col As DataGridViewColumn
				Dim row As DataGridViewRow
				Dim cwv As Integer = 0

				rowHeights = New List(Of Single)(RowsToPrint.Count)
				colWidths = New List(Of Single)(ColsToPrint.Count)

				hf = dgv.ColumnHeadersDefaultCellStyle.Font
				If hf Is Nothing Then hf = dgv.DefaultCellStyle.Font
				hf = ScaledFont(hf)

				'Find the column widths.
				For i As Integer = 0 To ColsToPrint.Count - 1
					col = CType(ColsToPrint(i), DataGridViewColumn)
					cwv = 0

					Dim cellvalues As String() = col.HeaderText.Replace(vbCrLf, vbCr).Split(vbCr)
					For Each cellvalue As String In cellvalues
						cwv = Max(New Single() {cwv, rpt.MeasureString(g, cellvalue, hf).Width})
					Next

					colWidths.Add(cwv * 1.05)

					'Get the column header height
					colheaderheight = Max(New Single() {colheaderheight, rpt.MeasureString(g, col.HeaderText.Replace(vbCrLf, vbCr).Split(vbCr)(0), hf).Height * col.HeaderText.Replace(vbCrLf, vbCr).Split(vbCr).Length})
				Next

				wscale = Me.colheaderheight

				'Find the row heights.
				f = dgv.DefaultCellStyle.Font
				' Each row's height is the tallest of its cells, where a cell counts as its
				' measured height times its number of CR-separated lines.
				For i As Integer = 0 To RowsToPrint.Count - 1
					row = CType(RowsToPrint(i), DataGridViewRow)
					Dim height As Integer
					rowHeights.Add(0)

					If dgv.RowHeadersVisible Then
						Dim rhs As SizeF = rpt.MeasureString(g, row.HeaderCell.EditedFormattedValue.ToString(), hf)
						RowHeaderWidth = IIf(RowHeaderWidth < rhs.Width, rhs.Width, RowHeaderWidth)
					End If

					For j As Integer = 0 To ColsToPrint.Count - 1
						col = CType(ColsToPrint(j), DataGridViewColumn)

						f = row.Cells(col.Name).InheritedStyle.Font
						f = ScaledFont(f)

						' The two extra characters pad the measured width, leaving a gap between
						' neighbouring cell texts.
						Dim ms As SizeF = rpt.MeasureString(g, row.Cells(col.Name).EditedFormattedValue.ToString & "XX", f)

						' Overflow cells do not widen their column, so their text may run past the
						' column edge.
						If Not Me.IsOverflowCell(col.Index, row.Index) Then
							colWidths(j) = IIf(colWidths(j) < ms.Width, ms.Width, colWidths(j))
						End If

						height = row.Cells(col.Name).EditedFormattedValue.ToString.Split(vbCr).Length
						rowHeights(i) = IIf(rowHeights(i) < (ms.Height * height), ms.Height * height, rowHeights(i))
					Next
				Next

				' Overrides apply by position in ColsToPrint, not by grid column index.
				For i As Integer = 0 To colWidthOverrides.Count - 1
					If colWidthOverrides(i) <> 0 Then colWidths(i) = colWidthOverrides(i)
				Next

				Me.coltotalwidth = RowHeaderWidth
				For Each cw As Single In colWidths
					coltotalwidth += cw
				Next

				' Every width, the row header included, is scaled by printWidth / total so the
				' table exactly fills the print width; widths 300 and 500 with a print width of
				' 680 give a factor of 0.85 and widths 255 and 425. Narrow tables are widened as
				' well.
				If Me.m_ProportionalColumns Then
					Dim pct As Single
					pct = rpt.printWidth / coltotalwidth
					' Instead of shrinking columns, the font is cut to 90 percent and everything
					' is measured again: 1.0, then 0.9, then 0.81, until the factor reaches 1.
					If m_AutoReduceFont And pct < 1 Then
						m_FontSizeMult *= 0.9
						Continue Do
					End If

					Me.RowHeaderWidth = Me.RowHeaderWidth * pct
					For i As Integer = 0 To colWidths.Count - 1
						colWidths(i) = colWidths(i) * pct
					Next
					coltotalwidth = rpt.printWidth
				End If

				' With word wrap, each row grows to the wrapped height of every cell at its final
				' column width.
				If Me.m_AllowWordWrap Then
					For i As Integer = 0 To RowsToPrint.Count - 1
						For j As Integer = 0 To ColsToPrint.Count - 1
							row = CType(RowsToPrint(i), DataGridViewRow)
							col = CType(ColsToPrint(j), DataGridViewColumn)
							f = row.Cells(col.Name).InheritedStyle.Font

							rowHeights(i) = Max(New Single() {rowHeights(i), rpt.MeasureStringHeight(g, row.Cells(col.Name).EditedFormattedValue.ToString(), f, Me.colWidths(j))})
						Next
					Next
				End If

				' RowCount is set only here, so PrintPage sees no rows for this grid until it has
				' been measured.
				RowCount = rowHeights.Count
				Exit Do
			Loop
		End Sub

		''' <summary>
		''' Draws the header band starting after the row header column and moves pos down by its
		''' height; the PDF branch fills and outlines the band, while the printer branch only fills
		''' it.
		''' </summary>
		Private Sub PrintColumnHeaders(ByVal g As Object, ByRef pos As Single)
			Dim fg As Color = IIf(Not dgv.ColumnHeadersDefaultCellStyle.ForeColor.IsEmpty, dgv.ColumnHeadersDefaultCellStyle.ForeColor, dgv.DefaultCellStyle.ForeColor)
			Dim bg As Color = IIf(Not dgv.ColumnHeadersDefaultCellStyle.BackColor.IsEmpty, dgv.ColumnHeadersDefaultCellStyle.BackColor, dgv.DefaultCellStyle.BackColor)
			Dim hf As Font = IIf(Not dgv.ColumnHeadersDefaultCellStyle.Font Is Nothing, dgv.ColumnHeadersDefaultCellStyle.Font, dgv.DefaultCellStyle.Font)
			hf = ScaledFont(hf)

			Dim colLeft As Single = rpt.m_PrintMargins.Left + RowHeaderWidth


			Dim rect1 As New RectangleF(colLeft, pos, coltotalwidth - RowHeaderWidth, colheaderheight)
			Dim fgBrush As New SolidBrush(fg)
			Dim bgBrush As New SolidBrush(bg)
			Dim myPen As New Pen(dgv.GridColor, 1)

			If rpt.sendToPDF Then
				Dim g1 As XGraphics = g
				g1.DrawRectangle(rpt.GetBrush(bgBrush), rpt.GetRect(rect1))
				g1.DrawRectangle(rpt.GetPen(myPen), rpt.GetRect(rect1))
				g1 = Nothing
			Else
				Dim g1 As Graphics = g
				g1.FillRectangle(bgBrush, rect1)
				g1 = Nothing
			End If

			For i As Integer = 0 To ColsToPrint.Count - 1
				Dim col As DataGridViewColumn = ColsToPrint(i)
				Dim rect As New RectangleF(colLeft, pos, colWidths(i), colheaderheight)
				Dim format As Object
				format = rpt.ManageStringFormat(col.HeaderCell.InheritedStyle.Alignment, False)

				' Multi-line headers are drawn one line at a time, each moved down by the measured
				' height of the line before it.
				For Each txt As String In col.HeaderText.Replace(vbCrLf, vbCr).Split(vbCr)
					g.DrawString(txt, rpt.GetFont(hf), rpt.GetBrush(fgBrush), rpt.GetRect(rect), format)
					rect.Offset(0, rpt.MeasureString(g, txt, hf, format).Height)
				Next

				' Each column header gets its own outline unless the grid hides header borders.
				If dgv.ColumnHeadersBorderStyle <> DataGridViewHeaderBorderStyle.None Then
					If rpt.sendToPDF Then
						CType(g, XGraphics).DrawRectangle(rpt.GetPen(myPen), colLeft, pos, colWidths(i), colheaderheight)
					Else
						CType(g, Graphics).DrawRectangle(myPen, colLeft, pos, colWidths(i), colheaderheight)
					End If
				End If
				colLeft += colWidths(i)
			Next

			pos += colheaderheight
		End Sub

		''' <summary>
		''' Draws the next row, preceded by the column headers when this is the first row on the
		''' current page, then advances pos by the row height taken from rowHeights.
		''' </summary>
		Friend Overrides Sub PrintRow(ByVal g As Object, ByRef pos As Single)
			Dim fg As Color
			Dim bg As Color
			Dim colLeft As Single = rpt.m_PrintMargins.Left
			Dim col As DataGridViewColumn
			Dim format As Object
			Dim rowbrush As Object
			Dim cellbrush As Object
			Dim gridPen As Pen
			Dim rowRect As RectangleF
			LastRowPrinted += 1
			' The column headings start the grid on each page.
			If rpt.CurrentPage <> HeaderPage Then
				HeaderPage = rpt.CurrentPage
				PrintColumnHeaders(g, pos)
			End If

			Dim r As DataGridViewRow = CType(RowsToPrint(LastRowPrinted), DataGridViewRow)

			' Row colours fall back to the grid's default style when the row sets none; rowbrush
			' carries the text colour and cellbrush the background.
			fg = IIf(Not r.DefaultCellStyle.ForeColor.IsEmpty, r.DefaultCellStyle.ForeColor, dgv.DefaultCellStyle.ForeColor)
			bg = IIf(Not r.DefaultCellStyle.BackColor.IsEmpty, r.DefaultCellStyle.BackColor, dgv.DefaultCellStyle.BackColor)

			rowRect = New RectangleF(colLeft, pos, coltotalwidth, rowHeights(LastRowPrinted))

			If rpt.sendToPDF Then
				rowbrush = rpt.GetBrush(New SolidBrush(fg))
				cellbrush = rpt.GetBrush(New SolidBrush(bg))
			Else
				rowbrush = New SolidBrush(fg)
				cellbrush = New SolidBrush(bg)
			End If

			gridPen = New Pen(dgv.GridColor, 1)

			' The whole row band is filled with the background first, so the borders and text
			' drawn after it stay on top.
			If rpt.sendToPDF Then
				Dim g1 As XGraphics = g
				g1.DrawRectangle(cellbrush, rpt.GetRect(rowRect))
				g1.DrawRectangle(rpt.GetPen(gridPen), rpt.GetRect(rowRect))
				g1 = Nothing
			Else
				Dim g1 As Graphics = g
				g1.FillRectangle(cellbrush, rowRect)
				g1 = Nothing
			End If

			If dgv.RowHeadersVisible Then
				format = rpt.ManageStringFormat(dgv.RowHeadersDefaultCellStyle.Alignment, False)

				Dim rect2 As New RectangleF(colLeft, pos, RowHeaderWidth, rowHeights(LastRowPrinted))
				Dim rowhf As Object = rpt.GetFont(r.HeaderCell.InheritedStyle.Font)
				g.DrawString(r.HeaderCell.EditedFormattedValue.ToString(), rowhf, rowbrush, rpt.GetRect(rect2), format)

				If dgv.RowHeadersBorderStyle <> DataGridViewHeaderBorderStyle.None Then
					If rpt.sendToPDF Then
						CType(g, XGraphics).DrawRectangle(rpt.GetPen(gridPen), colLeft, pos, RowHeaderWidth, rowHeights(LastRowPrinted))
					Else
						CType(g, Graphics).DrawRectangle(gridPen, colLeft, pos, RowHeaderWidth, rowHeights(LastRowPrinted))
					End If
				End If

				colLeft += RowHeaderWidth
			End If

			Dim xpos As Single = colLeft
			For i As Integer = 0 To ColsToPrint.Count - 1
				' Cell borders are skipped for the whole row when the row's cell in column 0 is
				' marked as overflow.
				If dgv.CellBorderStyle <> DataGridViewCellBorderStyle.None And Not Me.IsOverflowCell(0, r.Index) Then
					If rpt.sendToPDF Then
						CType(g, XGraphics).DrawRectangle(rpt.GetPen(gridPen), xpos, pos, colWidths(i), rowHeights(LastRowPrinted))
					Else
						CType(g, Graphics).DrawRectangle(gridPen, xpos, pos, colWidths(i), rowHeights(LastRowPrinted))
					End If
				End If
				xpos += colWidths(i)
			Next

			For i As Integer = 0 To ColsToPrint.Count - 1
				col = CType(ColsToPrint(i), DataGridViewColumn)
				Dim cellRect As New RectangleF(colLeft, pos, colWidths(i), rowHeights(LastRowPrinted))
				Dim c As DataGridViewCell = r.Cells(col.Index)

				format = rpt.ManageStringFormat(c.InheritedStyle.Alignment, False)

				Dim fillRect As New RectangleF(colLeft, pos, colWidths(i), rowHeights(LastRowPrinted))
				Dim f As Font = c.InheritedStyle.Font
				f = ScaledFont(f)
				Dim cellvalue As String = c.EditedFormattedValue.ToString()
				Dim drawValue As Boolean = Me.IsOverflowCell(col.Index, r.Index)

				' For an overflow cell the text rectangle gets zero width, and the background is
				' drawn as wide as the measured text, offset by the pen width.
				If drawValue Then
					cellRect.Width = 0
					Dim sf As SizeF = rpt.MeasureString(g, cellvalue, f, format)
					fillRect.Width = sf.Width
					fillRect.Offset(gridPen.Width, gridPen.Width)
					If rpt.sendToPDF Then
						Dim g1 As XGraphics = g
						g1.DrawRectangle(cellbrush, rpt.GetRect(fillRect))
					Else
						CType(g, Graphics).FillRectangle(cellbrush, fillRect)
					End If
				End If

				' Lines of a multi-line value are drawn one under another, each stepped down by
				' its measured height.
				If Not (r.Cells(col.Index).EditedFormattedValue Is Nothing) Then
					For Each txt As String In cellvalue.Replace(vbCrLf, vbCr).Split(vbCr)
						g.DrawString(txt, rpt.GetFont(f), rowbrush, rpt.GetRect(cellRect), format)
						cellRect.Offset(0, rpt.MeasureString(g, txt, f, format).Height)
					Next
				End If

				colLeft += colWidths(i)
			Next

			pos += rowHeights(LastRowPrinted)
		End Sub

		''' <summary>
		''' Applies the font multiplier from MeasurePrintArea; at 1 or for a null font the same
		''' object comes back, otherwise a new font such as 10 pt × 0.81 = 8.1 pt.
		''' </summary>
		Private Function ScaledFont(ByVal OrigFont As Font) As Font
			If m_FontSizeMult = 1 Or OrigFont Is Nothing Then Return OrigFont
			With OrigFont
				Return New Font(.FontFamily, .Size * m_FontSizeMult, .Style)
			End With
		End Function
	End Class

	''' <summary>
	''' Prints the lines of a TextBox, one row per line, usable as a body section or as a repeated
	''' header or footer.
	''' </summary>
	Private Class clsSectionTextBox
		Inherits clsSection

		Private txt As TextBox
		Private rows As String()

		Public Sub New(ByRef _rpt As clsReport, ByRef _txt As TextBox, ByVal _repeat As enumRepeatAllPages)
			MyBase.New(_rpt)
			txt = _txt
			RepeatAllPages = _repeat
		End Sub

		Friend Overrides Sub SetupPrint()
			' CRLF is reduced to CR before splitting, so Windows and bare-CR line endings both
			' give one row per line.
			rows = txt.Text.Replace(vbCrLf, vbCr).Split(vbCr)
			RowCount = rows.Length
			LastRowPrinted = -1
		End Sub
		''' <summary>
		''' SectionHeight is the sum of the line heights, which PrintPage reserves at the top or
		''' bottom of each page when the section repeats.
		''' </summary>
		Friend Overrides Sub MeasurePrintArea(ByVal g As Object)
			Dim rowheight As Single

			SectionHeight = 0
			For Each row As String In rows
				rowheight = rpt.MeasureString(g, row, txt.Font).Height
				rowHeights.Add(rowheight)
				SectionHeight += rowheight
			Next

			SectionWidth = rpt.printWidth
		End Sub
		Friend Overrides Sub PrintRow(ByVal g As Object, ByRef pos As Single)
			LastRowPrinted += 1

			Dim rect As RectangleF
			Dim format As Object = rpt.ManageStringFormat(txt.TextAlign, True)

			' An empty line is measured as "X", so blank lines still take one line of height.
			Dim sf As SizeF = rpt.MeasureString(g, IIf(rows(LastRowPrinted) <> "", rows(LastRowPrinted), "X"), txt.Font, format)
			rect = New RectangleF(rpt.m_PrintMargins.Left, pos, rpt.printWidth, sf.Height)

			Dim parts As String()
			' A line split by tabs prints each part across the full width: for example
			' "Report\tPage %p\t%d" on page 3 puts "Report" at the left, "Page 3" centred and the
			' time stamp at the right.
			parts = rows(LastRowPrinted).Split(vbTab)
			If parts.Length = 1 Then
				If Not String.IsNullOrEmpty(parts(0)) Then
					g.DrawString(parts(0), rpt.GetFont(txt.Font), rpt.GetBrush(New SolidBrush(txt.ForeColor)), rpt.GetRect(rect), format)
				End If
			Else
				For i As Integer = 0 To parts.Length - 1
					'Replace %p with the page number and %d with the printing date.
					parts(i) = parts(i).Replace("%p", rpt.CurrentPage).Replace("%d", Now.ToString("MM/dd/yy HH:mm"))
					'First part left aligned, second centered, third right aligned.
					Dim sformat As StringAlignment = Choose(i + 1, StringAlignment.Near, StringAlignment.Center, StringAlignment.Far)
					format = rpt.ManageStringFormat(sformat, False)
					If Not String.IsNullOrEmpty(parts(i)) Then
						g.DrawString(parts(i), rpt.GetFont(txt.Font), rpt.GetBrush(New SolidBrush(txt.ForeColor)), rpt.GetRect(rect), format)
					End If
				Next
			End If

			pos += rect.Height
		End Sub
	End Class

	Private Class clsSectionBitmap
		Inherits clsSection

		Private bm As Bitmap

		Public Sub New(ByRef _rpt As clsReport, ByVal _bm As Bitmap)
			MyBase.New(_rpt)
			bm = _bm
		End Sub

		Friend Overrides Sub SetupPrint()
		End Sub
		Friend Overrides Sub MeasurePrintArea(ByVal g As Object)
		End Sub
		Friend Overrides Sub PrintRow(ByVal g As Object, ByRef pos As Single)
		End Sub
	End Class

	''' <summary>
	''' Adds vertical blank space as a single row.
	''' </summary>
	Private Class clsSectionSpace
		Inherits clsSection

		Private space As Single

		Public Sub New(ByRef _rpt As clsReport, ByVal _space As Single)
			MyBase.New(_rpt)
			space = _space
		End Sub

		Friend Overrides Sub MeasurePrintArea(ByVal g As Object)
			rowHeights.Add(space)
			SectionHeight = space
			SectionWidth = rpt.printWidth
		End Sub

		Friend Overrides Sub PrintRow(ByVal g As Object, ByRef pos As Single)
			LastRowPrinted += 1
			' Printing moves pos by space × 100, so AddSpace(0.5) advances 50 units.
			pos += space * 100
		End Sub

		Friend Overrides Sub SetupPrint()
			' One row, so PrintPage prints it without a fit test.
			RowCount = 1
			LastRowPrinted = -1
		End Sub
	End Class

	Public Sub AddTextbox(ByVal Textbox As TextBox, ByVal Repeat As enumRepeatAllPages)
		sectionList.Add(New clsSectionTextBox(Me, Textbox, Repeat))
	End Sub

	''' <summary>
	''' The literal two-character sequences backslash-n and backslash-t in Text become a line break
	''' and a tab, so one string can hold several lines and left, centre and right parts.
	''' </summary>
	Public Sub AddTextbox(ByVal Text As String, ByVal Font As Font, ByVal ForeColor As Color, ByVal Alignment As HorizontalAlignment, ByVal Repeat As enumRepeatAllPages)
		Dim txt As New TextBox
		With txt
			.Text = Text.Replace("\" & "n", vbCr).Replace("\" & "t", vbTab)
			.Font = Font
			.ForeColor = ForeColor
			.TextAlign = Alignment
		End With
		AddTextbox(txt, Repeat)
	End Sub

	Public Sub AddTextbox(ByVal Text As String, ByVal FontSize As Single)
		'Default formatting for header in a page
		AddTextbox(Text, _
			New Font("Tahoma", FontSize, FontStyle.Bold, GraphicsUnit.Point), _
			Color.Black, _
			HorizontalAlignment.Center, _
			enumRepeatAllPages.None)
	End Sub

	Public Sub AddDataGridView(ByVal Dgv As DataGridView)
		sectionList.Add(New clsSectionDataGridView(Me, Dgv))
	End Sub

	''' <summary>
	''' Each column width override is multiplied by 100 as it is stored; 1.5 becomes 150, and 0
	''' leaves that column at its measured width.
	''' </summary>
	Public Sub AddDataGridView(ByRef Dgv As DataGridView, ByVal ProportionalColumns As Boolean, ByVal AutoReduceFont As Boolean, ByVal AllowWordWrap As Boolean, Optional ByVal ColumnWidthOverrides() As Single = Nothing)
		Dim section As New clsSectionDataGridView(Me, Dgv)
		With section
			.ProportionalColumns = ProportionalColumns
			.AutoReduceFont = AutoReduceFont
			.AllowWordWrap = AllowWordWrap
			If ColumnWidthOverrides IsNot Nothing Then
				For Each i As Single In ColumnWidthOverrides
					.colWidthOverrides.Add(i * 100)
				Next
			End If
		End With
		sectionList.Add(section)
	End Sub

	Public Sub AddSpace(ByVal VerticalSpace As Single)
		sectionList.Add(New clsSectionSpace(Me, VerticalSpace))
	End Sub


	Dim m_ForceLandscape As Boolean = False
	''' <summary>
	''' When set, SetupPrint turns the document to landscape and SetupPDF turns each PDF page to
	''' landscape.
	''' </summary>
	Public Property ForceLandscape() As Boolean
		Get
			Return m_ForceLandscape
		End Get
		Set(ByVal value As Boolean)
			m_ForceLandscape = value
		End Set
	End Property


	Public Sub New(ByRef _PrintDoc As PrintDocument)
		MyBase.New()
		Initialize(_PrintDoc)
	End Sub

	''' <summary>
	''' A report built this way has no PrintDocument until Initialize is called.
	''' </summary>
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' A null document is replaced by a new one; margins start at 60 left and right and 40 top and
	''' bottom.
	''' </summary>
	Public Sub Initialize(ByRef _PrintDoc As PrintDocument)
		If _PrintDoc Is Nothing Then
			printDoc = New PrintDocument
		Else
			printDoc = _PrintDoc
		End If
		m_PrintMargins = New Margins(60, 60, 40, 40)
	End Sub


	''' <summary>
	''' Shows either a preview dialog or a print dialog, then prints on OK or exports to PDF on
	''' Abort; the PrintPage handler is attached only for the duration of the call, so repeated
	''' calls do not stack handlers.
	''' </summary>
	Public Sub PrintReport(Optional ByVal Preview As Boolean = False)
		AddHandler printDoc.PrintPage, AddressOf printDoc_PrintPage

		Dim dr As DialogResult
		If Preview Then
			Dim pv As New MyPrintPreviewDialog(printDoc)
			pv.Document = printDoc
			' A Retry result from the preview dialog reruns setup and shows the preview again, so
			' each preview pass starts from page 1 with fresh state.
			Do
				SetupPrint()
				dr = pv.ShowDialog
			Loop While dr = Windows.Forms.DialogResult.Retry
			pv.Dispose()
		Else
			Dim pv As New PrintDialog
			pv.Document = printDoc
			' The margins go into the document's page settings before the dialog, because
			' SetupPrint reads them back from there.
			printDoc.DefaultPageSettings.Margins = m_PrintMargins
			pv.AllowSelection = True
			pv.AllowSomePages = True
			pv.AllowCurrentPage = True
			pv.AllowPrintToFile = False
			dr = pv.ShowDialog
		End If

		If dr = Windows.Forms.DialogResult.OK Then
			SetupPrint()
			' The preview leaves its own print controller on the document; print to the printer.
			If Preview Then printDoc.PrintController = New StandardPrintController
			printDoc.Print()
		ElseIf dr = Windows.Forms.DialogResult.Abort Then
			PrintReportToPDF(True)
		End If

		RemoveHandler printDoc.PrintPage, AddressOf printDoc_PrintPage
	End Sub

	''' <summary>
	''' Asks for a file name, optionally appends to an existing PDF, lays out every page onto
	''' Letter-sized PDFsharp pages, saves, and opens the file afterwards.
	''' </summary>
	Public Sub PrintReportToPDF(Optional ByVal Preview As Boolean = False)
		Dim fd As New SaveFileDialog
		With fd
			.AddExtension = True
			.DefaultExt = "PDF"
			.Filter = "PDF File (*.pdf)|*.pdf"
			.OverwritePrompt = False
			.SupportMultiDottedExtensions = False
			.Title = "Save to PDF"

			If .ShowDialog() = Windows.Forms.DialogResult.OK Then
				'PDF uses points (1/72 inch); margins are in hundredths of an inch. A copy is scaled,
				'so the document's own margins stay as they are.
				m_PrintMargins = CType(m_PrintMargins.Clone, Margins)
				Dim mgns As Margins = m_PrintMargins
				With mgns
					.Left *= 0.72
					.Right *= 0.72
					.Top *= 0.72
					.Bottom *= 0.72
				End With
				Dim AppendPDF As Boolean = False
				If My.Computer.FileSystem.FileExists(.FileName) Then
					' Yes deletes the file and starts a new one, No opens it for modification and
					' appends pages, and Cancel leaves without writing.
					Select Case MessageBox.Show(String.Format( _
					"The file '{0}' already exists. Do you want to overwrite it?\n\nSelect 'Yes' to overwrite, 'No' to append to the existing file.".Replace("\n", vbCr), .FileName), _
					"Warning", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
						Case vbYes
							My.Computer.FileSystem.DeleteFile(.FileName)
							AppendPDF = False
						Case vbNo
							AppendPDF = True
						Case vbCancel
							Exit Sub
					End Select
				End If

				Dim TempFileName As String = My.Computer.FileSystem.GetTempFileName
				Dim y As PdfDocument
				If AppendPDF Then
					y = PdfReader.Open(.FileName, PdfDocumentOpenMode.Modify)
				Else
					y = New PdfDocument(.FileName)
				End If
				Dim cont As Boolean = True
				' Until the pages are drawn, every measure, format and font call goes through the
				' XGraphics branches.
				If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso PdfSharp.Fonts.GlobalFontSettings.FontResolver Is Nothing Then PdfSharp.Fonts.GlobalFontSettings.FontResolver = New DejaVuFontResolver
				Me.sendToPDF = True
				' Sections are set up here rather than through SetupPrint, since printer settings
				' play no part in PDF output.
				For Each s As clsSection In sectionList
					s.SetupPrint()
				Next

				' Each pass adds one page; PrintPage clears cont after the last body row, ending
				' the loop.
				While cont
					Dim pg As PdfPage = y.AddPage
					pg.Orientation = CType(IIf(printDoc.PrinterSettings.DefaultPageSettings.Landscape, PageOrientation.Landscape, PageOrientation.Portrait), PageOrientation)

					SetupPDF(y, pg)

					Dim x As XGraphics = XGraphics.FromPdfPage(pg)
					PrintPage(x, cont)
				End While
				' Cleared straight after drawing, so later printing goes through the GDI+ branches
				' again.
				Me.sendToPDF = False

				' When appending, the changed document is saved under the file name with ".pdf"
				' replaced by "new.pdf"; a failure reports the error and leaves, while Finally
				' still disposes the document.
				Try
					If AppendPDF Then
						y.Save(.FileName.Replace(".pdf", "new.pdf"))
						y.Close()
					Else
						y.Close()
					End If
				Catch ex As Exception
					MessageBox.Show("Unable to save PDF file; it is likely already open by another user.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Error)
					.Dispose()
					Exit Sub
				Finally
					y.Dispose()
					y = Nothing
				End Try

				If Preview Then
					OpenFile(.FileName)
				End If
			End If

			' An empty file name is what remains after the save dialog is cancelled, and then
			' nothing is opened.
			If .FileName <> "" Then OpenFile(.FileName)
			.Dispose()
		End With
	End Sub

	''' <summary>
	''' Resets the layout for a printer run: page size with width and height swapped for landscape,
	''' margins and print width from the document, the page range, each section's content, and the
	''' page and section counters.
	''' </summary>
	Private Sub SetupPrint()
		If m_ForceLandscape Then printDoc.DefaultPageSettings.Landscape = True

		If printDoc.DefaultPageSettings.Landscape Then
			pageHeight = printDoc.DefaultPageSettings.PaperSize.Width
			pageWidth = printDoc.DefaultPageSettings.PaperSize.Height
		Else
			pageHeight = printDoc.DefaultPageSettings.PaperSize.Height
			pageWidth = printDoc.DefaultPageSettings.PaperSize.Width
		End If

		m_PrintMargins = printDoc.DefaultPageSettings.Margins
		' With Letter at 850 × 1100 and margins 60 and 60, the print width is 850 − 60 − 60 = 730
		' in portrait.
		printWidth = pageWidth - m_PrintMargins.Left - m_PrintMargins.Right

		printRange = printDoc.PrinterSettings.PrintRange
		' Outside SomePages every page is drawn: from 0 to Integer.MaxValue.
		If System.Drawing.Printing.PrintRange.SomePages = printRange Then
			fromPage = printDoc.PrinterSettings.FromPage
			toPage = printDoc.PrinterSettings.ToPage
		Else
			fromPage = 0
			toPage = Integer.MaxValue
		End If

		For Each sec As clsSection In sectionList
			sec.SetupPrint()
		Next

		CurrentSection = 0
		CurrentPage = 0
	End Sub

	''' <summary>
	''' Sets the page to Letter size and derives the page dimensions and print width in points from
	''' it; in portrait that is 612 − 43 − 43 = 526 with the scaled default margins.
	''' </summary>
	Private Sub SetupPDF(ByVal pdf As PdfDocument, ByVal pdfPage As PdfPage)
		If m_ForceLandscape Then pdfPage.Orientation = PageOrientation.Landscape

		pdfPage.Size = PdfSharp.PageSize.Letter

		If pdfPage.Orientation = PageOrientation.Landscape Then
			' A landscape page is rotated, and its height is used as the page width.
			pdfPage.Rotate = 90
			pageWidth = pdfPage.Height.Point
			pageHeight = pdfPage.Width.Point
			printWidth = pageWidth - m_PrintMargins.Left - m_PrintMargins.Right
		Else
			pdfPage.Rotate = 0
			pageWidth = pdfPage.Width.Point
			pageHeight = pdfPage.Height.Point
			printWidth = pageWidth - m_PrintMargins.Left - m_PrintMargins.Right
		End If

		printRange = System.Drawing.Printing.PrintRange.AllPages
		fromPage = 0
		toPage = Integer.MaxValue
	End Sub

	''' <summary>
	''' Builds an XStringFormat or a GDI+ StringFormat for the active target; only the GDI+ format
	''' gets word trimming and, when wordwrap is false, NoWrap.
	''' </summary>
	Private Function ManageStringFormat(ByVal alignment As System.Drawing.StringAlignment, ByVal wordwrap As Boolean) As Object
		Dim format As Object

		If sendToPDF Then
			format = New XStringFormat
		Else
			format = New StringFormat
			format.Trimming = StringTrimming.Word
		End If

		format.Alignment = alignment
		If Not wordwrap AndAlso Not sendToPDF Then format.formatflags = StringFormatFlags.NoWrap
		Return format
	End Function

	''' <summary>
	''' Maps the grid alignment by the name of its enum value: any name containing "Center", "Right"
	''' or "Left" gives centre, far or near, which covers the top, middle and bottom variants alike.
	''' </summary>
	Private Function ManageStringFormat(ByVal alignment As System.Windows.Forms.DataGridViewContentAlignment, ByVal wordwrap As Boolean) As Object
		Dim format As Object

		If sendToPDF Then
			format = New XStringFormat
		Else
			format = New StringFormat
			format.Trimming = StringTrimming.Word
		End If

		If CType(alignment, Object).ToString.Contains("Center") Then
			format.Alignment = StringAlignment.Center
		ElseIf CType(alignment, Object).ToString.Contains("Right") Then
			format.Alignment = StringAlignment.Far
		ElseIf CType(alignment, Object).ToString.Contains("Left") Then
			format.Alignment = StringAlignment.Near
		End If

		If wordwrap AndAlso Not sendToPDF Then
			format.FormatFlags = StringFormatFlags.NoWrap
		End If

		Return format
	End Function

	''' <summary>
	''' Maps a TextBox alignment to a string alignment the same way, by the enum value's name.
	''' </summary>
	Private Function ManageStringFormat(ByVal alignment As System.Windows.Forms.HorizontalAlignment, ByVal wordwrap As Boolean) As Object
		Dim format As Object

		If sendToPDF Then
			format = New XStringFormat
		Else
			format = New StringFormat
			format.Trimming = StringTrimming.Word
		End If

		If CType(alignment, Object).ToString.Contains("Center") Then
			format.Alignment = StringAlignment.Center
		ElseIf CType(alignment, Object).ToString.Contains("Right") Then
			format.Alignment = StringAlignment.Far
		ElseIf CType(alignment, Object).ToString.Contains("Left") Then
			format.Alignment = StringAlignment.Near
		End If

		If Not wordwrap AndAlso Not sendToPDF Then
			format.FormatFlags = StringFormatFlags.NoWrap
		End If

		Return format
	End Function

	''' <summary>
	''' On the printer branch the layout width is limited to printWidth, so long text is measured as
	''' wrapped and returns the height of all its lines.
	''' </summary>
	Private Function MeasureString(ByVal g As Object, ByVal Text As String, ByVal Font As Font, ByVal Format As Object) As SizeF
		If sendToPDF Then
			Return ToSizeF(CType(g, XGraphics).MeasureString(Text, CType(GetFont(Font), XFont), CType(Format, XStringFormat)))
		Else
			Return CType(g, Graphics).MeasureString(Text, CType(GetFont(Font), Font), printWidth, CType(Format, StringFormat))
		End If
	End Function

	''' <summary>
	''' Measures with a near-aligned, wrapping format, the form used for column widths, row heights
	''' and text section lines.
	''' </summary>
	Private Function MeasureString(ByVal g As Object, ByVal Text As String, ByVal Font As Font) As SizeF
		If sendToPDF Then
			Return ToSizeF(CType(g, XGraphics).MeasureString(Text, CType(GetFont(Font), XFont), CType(ManageStringFormat(StringAlignment.Near, True), XStringFormat)))
		Else
			Return CType(g, Graphics).MeasureString(Text, CType(GetFont(Font), Font), printWidth, CType(ManageStringFormat(StringAlignment.Near, True), StringFormat))
		End If
	End Function


	''' <summary>
	''' The printer branch wraps at the given width; the PDF branch measures without a width, giving
	''' the unwrapped size.
	''' </summary>
	Private Function MeasureStringHeight(ByVal g As Object, ByVal Text As String, ByVal Font As Font, ByVal PrintWidth As Integer) As Single
		If sendToPDF Then
			Return ToSizeF(CType(g, XGraphics).MeasureString(Text, CType(GetFont(Font), XFont))).Height
		Else
			Return CType(g, Graphics).MeasureString(Text, CType(GetFont(Font), Font), PrintWidth).Height
		End If
	End Function


	Private Sub printDoc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
		' Mono's printer graphics place text at its coordinates read as points, while shapes and clips
		' are in hundredths of an inch: text drawn in a rectangle lands outside it and is clipped away.
		' There the page is drawn in points scaled to hundredths of an inch, with fonts enlarged to match.
		monoPrinter = Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not printDoc.PrintController.IsPreview
		' 0.72 maps 100 units to 72 points, so layout values kept in hundredths of an inch stay
		' where they were meant on the page.
		If monoPrinter Then
			e.Graphics.PageUnit = GraphicsUnit.Point
			e.Graphics.Transform = New Drawing2D.Matrix(0.72F, 0, 0, 0.72F, 0, 0)
		End If
		' Pages before the range are laid out undrawn on the same sheet, so no blank sheet comes out for them.
		Do
			PrintPage(e.Graphics, e.HasMorePages)
		Loop While e.HasMorePages AndAlso CurrentPage < fromPage
	End Sub

	''' <summary>
	''' Lays out one page on the given graphics and sets HasMorePages; a page outside the range is
	''' laid out without drawing, so the row position and the section state still advance.
	''' </summary>
	Private Sub PrintPage(ByRef graphics As Object, ByRef HasMorePages As Boolean)
		' Header and footer heights are summed afresh when page 1 is measured and are kept for the
		' later pages through Static.
		Static SectionsHeaderHeight As Single
		Static SectionsFooterHeight As Single
		Dim pos As Single
		Dim pv As Boolean = False
		Dim sec As clsSection

		CurrentPage += 1
		' pv decides whether this page is drawn or only counted.
		If CurrentPage >= fromPage AndAlso CurrentPage <= toPage Then pv = True

		' Every section is measured on page 1 with the real graphics object, and the body starts
		' at the first section that does not repeat.
		If CurrentPage = 1 Then
			SectionsHeaderHeight = 0
			SectionsFooterHeight = 0
			For Each s As clsSection In sectionList
				s.MeasurePrintArea(graphics)

				If s.RepeatAllPages = enumRepeatAllPages.Header Then
					SectionsHeaderHeight += s.SectionHeight
				End If
				If s.RepeatAllPages = enumRepeatAllPages.Footer Then
					SectionsFooterHeight += s.SectionHeight
				End If
			Next

			For i As Integer = 0 To sectionList.Count - 1
				If sectionList(i).RepeatAllPages = enumRepeatAllPages.None Then
					CurrentSection = i
					Exit For
				End If
			Next
		End If

		' Headers start SectionsHeaderHeight above the top margin, so with a top margin of 40 and
		' headers 30 high they run from 10 to 40 and the body begins at 40.
		pos = m_PrintMargins.Top - SectionsHeaderHeight
		For i As Integer = 0 To sectionList.Count - 1
			sec = sectionList(i)
			If sec.RepeatAllPages = enumRepeatAllPages.Header Then
				' Repeated sections are reset every page so all of their rows print again.
				sec.LastRowPrinted = -1
				While sec.LastRowPrinted < sec.RowCount - 1
					If pv Then
						sec.PrintRow(graphics, pos)
					Else
						sec.LastRowPrinted += 1
						pos += sec.rowHeights(sec.LastRowPrinted)
					End If
				End While
			End If
		Next
		sec = Nothing

		' Stays True unless the last body row is reached or the page passes toPage.
		HasMorePages = True
		Dim sect As clsSection = sectionList(CurrentSection)
		' A section of one row or less always prints without a fit test. Otherwise the next row
		' must end above the footer area and bottom margin, or be the first on its page.
		Dim pageTop As Single = pos
		Do While sect.RowCount <= 1 OrElse pos + sect.rowHeights(sect.LastRowPrinted + 1) < pageHeight - SectionsFooterHeight - m_PrintMargins.Bottom OrElse pos = pageTop

			If sect.RowCount = 0 Then
				' A section with no rows (a grid with none) prints nothing and hands on to the next.
			ElseIf pv Then
				sect.PrintRow(graphics, pos)
			Else
				sect.LastRowPrinted += 1
				pos += sect.rowHeights(sect.LastRowPrinted)
			End If

			' When the section is exhausted, the remaining body sections are counted; if there are
			' none, or the page is past toPage, the page ends as the last one.
			If sect.LastRowPrinted >= sect.RowCount - 1 Then
				Dim r As Integer = 0
				For j As Integer = CurrentSection + 1 To sectionList.Count - 1
					If sectionList(j).RepeatAllPages = enumRepeatAllPages.None Then r += 1
				Next
				If r = 0 OrElse CurrentPage > toPage Then
					HasMorePages = False
					Exit Do
				End If

				'Move to the next document section.
				sect.LastRowPrinted = -1
				CurrentSection += 1
				sect = sectionList(CurrentSection)
				sect.LastRowPrinted = -1
			End If

		Loop

		' Footers start at the bottom margin and run into it: with 1100 and 40 they begin at 1060.
		pos = pageHeight - m_PrintMargins.Bottom
		For i As Integer = 0 To sectionList.Count - 1
			sec = sectionList(i)
			If sec.RepeatAllPages = enumRepeatAllPages.Footer Then
				sec.LastRowPrinted = -1
				While sec.LastRowPrinted < sec.RowCount - 1
					If CurrentPage >= fromPage And CurrentPage <= toPage Then
						sec.PrintRow(graphics, pos)
					Else
						sec.LastRowPrinted += 1
						pos += sec.rowHeights(sec.LastRowPrinted)
					End If
				End While
			End If
		Next
		sec = Nothing
		' Printing stops at toPage even when body rows remain.
		If CurrentPage >= toPage Then HasMorePages = False

		If Not HasMorePages Then
			' After the last page the layout is reset, so a later preview pass or printout starts
			' again from page 1.
			SetupPrint()
		End If
	End Sub

	''' <summary>
	''' Returns an XFont for PDF, or for the Mono printer a font enlarged by 0.75 / 0.72, so 10 pt
	''' becomes about 10.42 pt; otherwise the font is returned unchanged.
	''' </summary>
	Private Function GetFont(ByVal Font As Font) As Object
		If sendToPDF Then
			Return New XFont(Font.Name, Font.Size, Font.Style)
		ElseIf monoPrinter Then
			' Enlarged for the 0.72 transform, and scaled by 72/96: Mono's printer draws text at 96/72 of its point size
			Return New Font(Font.FontFamily, Font.Size * 0.75F / 0.72F, Font.Style)
		Else
			Return Font
		End If
	End Function

	' PDFsharp's core build takes no GDI+ brushes, pens or rectangles: the PDF branch gets X versions.
	Private Function GetBrush(ByVal Brush As Object) As Object
		' Only solid brushes are converted; any other brush is passed through as it is.
		If sendToPDF AndAlso TypeOf Brush Is SolidBrush Then Return New XSolidBrush(XColor.FromArgb(CType(Brush, SolidBrush).Color.ToArgb))
		Return Brush
	End Function

	Private Function GetPen(ByVal Pen As Pen) As Object
		If sendToPDF Then Return New XPen(XColor.FromArgb(Pen.Color.ToArgb), Pen.Width)
		Return Pen
	End Function

	Private Function GetRect(ByVal Rect As RectangleF) As Object
		If sendToPDF Then Return New XRect(Rect.X, Rect.Y, Rect.Width, Rect.Height)
		Return Rect
	End Function

	' Mono starts no program for a document: there the desktop's file opener (xdg-open) is asked.
	Private Shared Sub OpenFile(ByVal FileName As String)
		' The file name is quoted so a path containing spaces reaches xdg-open as a single
		' argument.
		If Type.GetType("Mono.Runtime") Is Nothing Then Process.Start(FileName) Else Process.Start("xdg-open", """" & FileName & """")
	End Sub

	Private Shared Function ToSizeF(ByVal Size As XSize) As SizeF
		Return New SizeF(Size.Width, Size.Height)
	End Function

End Class
