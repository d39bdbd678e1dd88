Imports Microsoft.Win32

''' <summary>
''' Most-recently-used file list shown as the drop-down items of a menu item and kept in the
''' registry (values File1..FileN under the given key of HKEY_CURRENT_USER). Clicking an entry
''' calls the handler with its position and file name.
''' </summary>
Friend Class clsMruStripMenu

    ''' <summary>
    ''' Receives the clicked entry's 0-based position in the list and its full file name.
    ''' </summary>
    Friend Delegate Sub ClickedHandler(ByVal number As Integer, ByVal filename As String)

    Private ReadOnly _Menu As ToolStripMenuItem
    Private ReadOnly _Clicked As ClickedHandler
    Private ReadOnly _RegKey As String
    Private ReadOnly _MaxEntries As Integer
    ''' <summary>
    ''' Most recent first; position 0 is saved as File1.
    ''' </summary>
    Private ReadOnly _Files As New List(Of String)

    ''' <summary>Longest text shown for a path; longer paths are shortened in the middle with "..."</summary>
    Friend Property MaxShortenPathLength As Integer = 48

    Friend Sub New(ByVal RecentFileMenuItem As ToolStripMenuItem, ByVal Clicked As ClickedHandler, ByVal RegistryKeyName As String, ByVal MaxEntries As Integer)
        _Menu = RecentFileMenuItem
        _Clicked = Clicked
        _RegKey = RegistryKeyName
        _MaxEntries = MaxEntries
    End Sub

    Friend ReadOnly Property NumEntries As Integer
        Get
            Return _Files.Count
        End Get
    End Property

    Friend Function GetFileAt(ByVal Index As Integer) As String
        Return _Files(Index)
    End Function

    ''' <summary>Puts the file first in the list (moving it if it is there already)</summary>
    Friend Sub AddFile(ByVal FileName As String)
        ' Matching ignores case, so the same path typed differently is moved rather than listed
        ' twice.
        Dim i As Integer = _Files.FindIndex(Function(f) String.Equals(f, FileName, StringComparison.OrdinalIgnoreCase))
        If i >= 0 Then _Files.RemoveAt(i)
        _Files.Insert(0, FileName)
        ' Trims the oldest entries beyond the limit, e.g. with 4 entries allowed a fifth file
        ' drops the last one.
        If _Files.Count > _MaxEntries Then _Files.RemoveRange(_MaxEntries, _Files.Count - _MaxEntries)
        RefreshMenu()
    End Sub

    Friend Sub RemoveFile(ByVal Index As Integer)
        _Files.RemoveAt(Index)
        RefreshMenu()
    End Sub

    Friend Sub RemoveAll()
        _Files.Clear()
        RefreshMenu()
    End Sub

    Friend Sub LoadFromRegistry()
        _Files.Clear()
        ' A missing key leaves the list empty; empty values are skipped, so gaps in File1..FileN
        ' close up.
        Using Key As RegistryKey = Registry.CurrentUser.OpenSubKey(_RegKey)
            If Key IsNot Nothing Then
                For i As Integer = 1 To _MaxEntries
                    Dim f As String = CStr(Key.GetValue("File" & i, ""))
                    If f <> "" Then _Files.Add(f)
                Next
            End If
        End Using
        RefreshMenu()
    End Sub

    Friend Sub SaveToRegistry()
        ' Deleting first removes stale higher-numbered values left over when the list has shrunk.
        ClearRegistry()
        Using Key As RegistryKey = Registry.CurrentUser.CreateSubKey(_RegKey)
            For i As Integer = 0 To _Files.Count - 1
                Key.SetValue("File" & (i + 1), _Files(i))
            Next
        End Using
    End Sub

    Friend Sub ClearRegistry()
        ' Passing False means a missing key is not an error.
        Registry.CurrentUser.DeleteSubKey(_RegKey, False)
    End Sub

    Private Sub RefreshMenu()
        _Menu.DropDownItems.Clear()
        For i As Integer = 0 To _Files.Count - 1
            ' The "&" makes the position number the item's access key; the tooltip shows the full
            ' path.
            Dim Item As New ToolStripMenuItem(String.Format("&{0} {1}", i + 1, ShortenPath(_Files(i))))
            Item.Tag = i
            Item.ToolTipText = _Files(i)
            AddHandler Item.Click, Sub(sender As Object, e As EventArgs)
                                       ' The index comes from the item's Tag, and the file name is
                                       ' read from the list at click time.
                                       Dim n As Integer = CInt(CType(sender, ToolStripItem).Tag)
                                       _Clicked(n, _Files(n))
                                   End Sub
            _Menu.DropDownItems.Add(Item)
        Next
        ' The parent item is disabled when there is nothing to show.
        _Menu.Enabled = _Files.Count > 0
    End Sub

    Private Function ShortenPath(ByVal FileName As String) As String
        ' Limits below 8 are ignored and the full name is returned.
        If FileName.Length <= MaxShortenPathLength OrElse MaxShortenPathLength < 8 Then Return FileName
        Dim Half As Integer = (MaxShortenPathLength - 3) \ 2
        ' Keeps the start and end around "...": with 48, Half = 22 and the tail takes 48 - 3 - 22
        ' = 23 characters, 48 in all.
        Return FileName.Substring(0, Half) & "..." & FileName.Substring(FileName.Length - (MaxShortenPathLength - 3 - Half))
    End Function

End Class
