Imports System.IO

Namespace Global.WRDB.IniFile

    ''' <summary>
    ''' Reads and writes a Windows-style .ini file ([Section] headers, Key=Value lines, ; comments).
    ''' The whole file is held as its lines, so comments and order survive a Save. Section and key
    ''' names match without regard to case. Line breaks inside values are stored as &amp;#13; and &amp;#10;.
    ''' </summary>
    Public Class clsIniFile

        Private Lines As New List(Of String)
        Private _FileName As String
        Private CanSave As Boolean

        ''' <param name="FileName">File to read (if it exists) and to write on Save</param>
        ''' <param name="CanSave">False opens the file read-only (Save then writes nothing)</param>
        Public Sub New(ByVal FileName As String, ByVal CanSave As Boolean)
            _FileName = FileName
            Me.CanSave = CanSave
            If File.Exists(FileName) Then Lines.AddRange(File.ReadAllLines(FileName))
        End Sub

        Public ReadOnly Property FileName() As String
            Get
                Return _FileName
            End Get
        End Property

        Public Function GetKeyText(ByVal Section As String, ByVal Key As String, Optional ByVal DefaultValue As Object = "") As String
            Dim i As Integer = FindKey(Section, Key)
            If i = -1 Then Return CStr(Project.modWRDBProject.TestNull(DefaultValue, ""))
            Dim s As String = Lines(i)
            Return s.Substring(s.IndexOf("=") + 1).Replace("&#13;", vbCr).Replace("&#10;", vbLf)
        End Function

        ''' <summary>Writes Key=Value in Section (both made if missing); an empty Value takes DefaultValue.</summary>
        Public Sub SetKeyText(ByVal Section As String, ByVal Key As String, ByVal Value As Object, Optional ByVal DefaultValue As Object = "")
            Dim s As String = CStr(Project.modWRDBProject.TestNull(Value, Project.modWRDBProject.TestNull(DefaultValue, "")))
            s = Key & "=" & s.Replace(vbCr, "&#13;").Replace(vbLf, "&#10;")
            Dim i As Integer = FindKey(Section, Key)
            If i <> -1 Then
                Lines(i) = s
            Else
                Dim sec As Integer = FindSection(Section)
                If sec = -1 Then
                    Lines.Add("[" & Section & "]")
                    Lines.Add(s)
                Else
                    ' After the section's last key (blank and comment lines before the next header stay with it)
                    i = SectionEnd(sec)
                    Do While i > sec + 1 AndAlso (Lines(i - 1).Trim = "" OrElse Lines(i - 1).TrimStart.StartsWith(";"))
                        i -= 1
                    Loop
                    Lines.Insert(i, s)
                End If
            End If
        End Sub

        Public Sub DeleteKey(ByVal Section As String, ByVal Key As String)
            Dim i As Integer = FindKey(Section, Key)
            If i <> -1 Then Lines.RemoveAt(i)
        End Sub

        ''' <summary>Puts a comment line naming the section above its header (making the section if missing).</summary>
        Public Sub CommentSection(ByVal Section As String)
            Dim sec As Integer = FindSection(Section)
            If sec = -1 Then
                Lines.Add("[" & Section & "]")
                sec = Lines.Count - 1
            End If
            If sec = 0 OrElse Lines(sec - 1) <> "; " & Section Then Lines.Insert(sec, "; " & Section)
        End Sub

        Public Function GetSectionNames() As List(Of String)
            Dim lst As New List(Of String)
            For Each s As String In Lines
                s = s.Trim
                If s.StartsWith("[") AndAlso s.EndsWith("]") Then lst.Add(s.Substring(1, s.Length - 2))
            Next
            Return lst
        End Function

        Public Function GetKeyNames(ByVal Section As String) As List(Of String)
            Dim lst As New List(Of String)
            Dim sec As Integer = FindSection(Section)
            If sec = -1 Then Return lst
            For i As Integer = sec + 1 To SectionEnd(sec) - 1
                If IsKeyLine(Lines(i)) Then lst.Add(Lines(i).Substring(0, Lines(i).IndexOf("=")).Trim)
            Next
            Return lst
        End Function

        Public Sub Save()
            If Not CanSave Then Exit Sub
            Dim dir As String = Path.GetDirectoryName(_FileName)
            If dir <> "" AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            File.WriteAllLines(_FileName, Lines.ToArray)
        End Sub

        Private Function FindSection(ByVal Section As String) As Integer
            For i As Integer = 0 To Lines.Count - 1
                If String.Equals(Lines(i).Trim, "[" & Section & "]", StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Private Function SectionEnd(ByVal SectionLine As Integer) As Integer
            For i As Integer = SectionLine + 1 To Lines.Count - 1
                If Lines(i).TrimStart.StartsWith("[") Then Return i
            Next
            Return Lines.Count
        End Function

        Private Shared Function IsKeyLine(ByVal s As String) As Boolean
            Return Not s.TrimStart.StartsWith(";") AndAlso s.Contains("=")
        End Function

        Private Function FindKey(ByVal Section As String, ByVal Key As String) As Integer
            Dim sec As Integer = FindSection(Section)
            If sec = -1 Then Return -1
            For i As Integer = sec + 1 To SectionEnd(sec) - 1
                If IsKeyLine(Lines(i)) AndAlso String.Equals(Lines(i).Substring(0, Lines(i).IndexOf("=")).Trim, Key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

    End Class

End Namespace
