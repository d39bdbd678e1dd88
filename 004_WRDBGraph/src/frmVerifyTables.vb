' Shows a grid of tables and files, one row each, and lets the user pick a replacement for any row
' through its last column. A click there opens frmSelectTable and rewrites the row's cells from
' the chosen table. Column 8 holds a found flag that the OK handler reads to decide whether to
' warn before closing. The caller learns the outcome from DialogResult.
#Region "Imports"
Imports WRDB.Graph.modGraph
Imports WRDB.Graph.modCommon
#End Region
Public Class frmVerifyTables
    ''' <summary>
    ''' Any row whose column 8 flag is False counts as missing. If the user answers Cancel to the
    ''' warning, the dialog stays open so rows can be reselected.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim bMissing As Boolean = False
        For Each r As DataGridViewRow In dgTables.Rows
            If CBool(Not r.Cells(8).Value) Then bMissing = True
        Next
        If bMissing AndAlso WarningMsg("One or more files or tables were missing and were not reselected. Do you want to continue anyway?\n\n\t\b Click 'OK' to ignore these files or tables and drop all associated series\n\t\b Click 'Cancel' to return to the dialog and reselect the files or tables") = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes with Cancel so the caller can ignore any edits made in the grid.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dgTables_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgTables.CellClick
        With dgTables
            ' Reacts only to the last column and ignores header clicks, which have RowIndex -1.
            If e.ColumnIndex = .ColumnCount - 1 And e.RowIndex <> -1 Then
                'Determine table type
                Dim TableType As clsTable.enumTableType = .Item(0, e.RowIndex).Value
                Dim Project As String = .Item(1, e.RowIndex).Value
                Dim DSNFile As String = .Item(2, e.RowIndex).Value
                Dim DPath As String = .Item(3, e.RowIndex).Value
                Dim TFile As String = .Item(4, e.RowIndex).Value
                Dim TName As String = .Item(5, e.RowIndex).Value
                ' The row's current data source seeds the selection dialog as its starting
                ' database.
                Dim dlgTable As New frmSelectTable(DSNFile, ExpertMode)
                dlgTable.Text = "Select New Table or File"
                dlgTable.InitialDatabaseFile = DSNFile
                Dim newTable As clsTable
                If dlgTable.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                    ' Only the first selected table is used, even if several were picked.
                    newTable = dlgTable.SelectedTables(0)
                Else : dlgTable.Dispose() : Exit Sub
                End If
                dlgTable.Dispose()
                dlgTable = Nothing
                ' Columns 0 to 5 are overwritten, and column 1 is cleared.
                .Item(0, e.RowIndex).Value = newTable.TableType
                .Item(1, e.RowIndex).Value = ""
                .Item(2, e.RowIndex).Value = newTable.DataSource
                .Item(3, e.RowIndex).Value = newTable.TableName
                ' Converted databases show the original file name, e.g. an OriginalDBName of
                ' C:\data\x.mdb gives x.mdb.
                .Item(4, e.RowIndex).Value = IIf(newTable.IsConvertedDB, IO.Path.GetFileName(newTable.OriginalDBName), newTable.TableFile)
                .Item(5, e.RowIndex).Value = newTable.ProjectName
                'Update the table info columns
                Select Case newTable.TableType
                    Case Is = clsTable.enumTableType.MDB, clsTable.enumTableType.DSN
                        .Item(6, e.RowIndex).Value = newTable.ProjectName
                        .Item(7, e.RowIndex).Value = newTable.TableName
                        .Item(8, e.RowIndex).Value = True
                    Case Is = clsTable.enumTableType.DBF
                        .Item(6, e.RowIndex).Value = IIf(newTable.IsConvertedDB, IO.Path.GetDirectoryName(newTable.OriginalDBName), newTable.DataSource)
                        ' Copies the folder into column 2 so both columns show the same location.
                        .Item(2, e.RowIndex).Value = .Item(6, e.RowIndex).Value
                        .Item(7, e.RowIndex).Value = IIf(newTable.IsConvertedDB, IO.Path.GetFileName(newTable.OriginalDBName), newTable.TableFile)
                        ' Joins DataSource and TableFile directly, so DataSource must already end
                        ' with a path separator.
                        .Item(8, e.RowIndex).Value = My.Computer.FileSystem.FileExists(newTable.DataSource & newTable.TableFile)
                    Case Is = clsTable.enumTableType.TXT
                        .Item(6, e.RowIndex).Value = newTable.DataSource
                        .Item(7, e.RowIndex).Value = newTable.TableFile
                        .Item(8, e.RowIndex).Value = My.Computer.FileSystem.FileExists(newTable.DataSource & newTable.TableFile)
                        ' Replaces the previous line's result, so the flag reports whether
                        ' DataSource itself exists as a file.
                        .Item(8, e.RowIndex).Value = My.Computer.FileSystem.FileExists(newTable.DataSource)
                    Case Is = clsTable.enumTableType.Excel
                        .Item(6, e.RowIndex).Value = newTable.DataSource
                        .Item(7, e.RowIndex).Value = "(All Files)"
                        ' Excel rows point at a folder, so the folder's existence is tested.
                        .Item(8, e.RowIndex).Value = My.Computer.FileSystem.DirectoryExists(newTable.DataSource)
                    Case Is = clsTable.enumTableType.NCDC
                        ' Splits DataSource, e.g. C:\met\a.dat becomes C:\met and a.dat.
                        .Item(6, e.RowIndex).Value = IO.Path.GetDirectoryName(newTable.DataSource)
                        .Item(7, e.RowIndex).Value = IO.Path.GetFileName(newTable.DataSource)
                        .Item(8, e.RowIndex).Value = My.Computer.FileSystem.FileExists(newTable.DataSource)
                End Select
            End If
        End With

    End Sub

End Class
