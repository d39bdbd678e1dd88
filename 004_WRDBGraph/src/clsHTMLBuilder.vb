Namespace Global.HTMLBuilder

    ''' <summary>
    ''' Builds a small HTML document (headings, paragraphs and tables) in one font size; used for
    ''' the calibration statistics reports that are shown, printed and rendered into layouts.
    ''' </summary>
    Public Class clsHTMLBuilder

        ''' <summary>HTML font sizes 1 (smallest) to 7; 3 is the browser's normal size</summary>
        Public Enum enumFontSize
            _1 = 1
            _2 = 2
            _3 = 3
            _4 = 4
            _5 = 5
            _6 = 6
            _7 = 7
            xTiny = _1
            Normal = _3
        End Enum

        Private ReadOnly _Body As New System.Text.StringBuilder
        Private ReadOnly _FontSize As enumFontSize

        Public Sub New(Optional ByVal FontSize As enumFontSize = enumFontSize.Normal)
            _FontSize = FontSize
        End Sub

        Public Shared Function Encode(ByVal Text As String) As String
            Return System.Net.WebUtility.HtmlEncode(Text)
        End Function

        Public Sub AppendHeading(ByVal Text As String)
            _Body.AppendFormat("<p><b>{0}</b></p>", Encode(Text)).AppendLine()
        End Sub

        Public Sub AppendParagraph(ByVal Text As String)
            _Body.AppendFormat("<p>{0}</p>", Encode(Text)).AppendLine()
        End Sub

        ''' <summary>A bordered table: one header row, then the rows (each an array of cells)</summary>
        Public Sub AppendTable(ByVal Headings() As String, ByVal Rows As List(Of String()))
            _Body.AppendLine("<table border=""1"" cellspacing=""0"" cellpadding=""2"">")
            _Body.Append("<tr>")
            For Each h As String In Headings
                _Body.AppendFormat("<th>{0}</th>", Encode(h))
            Next
            _Body.AppendLine("</tr>")
            For Each Row As String() In Rows
                _Body.Append("<tr>")
                For i As Integer = 0 To Row.Length - 1
                    _Body.AppendFormat(If(i = 0, "<td>{0}</td>", "<td align=""right"">{0}</td>"), Encode(Row(i)))
                Next
                _Body.AppendLine("</tr>")
            Next
            _Body.AppendLine("</table>")
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("<html><body><font face=""Arial"" size=""{0}"">{1}</font></body></html>", CInt(_FontSize), _Body.ToString)
        End Function

    End Class

End Namespace
