Imports System.IO

''' <summary>
''' Picks one or more data tables inside a database file (Access, Excel, SQLite, Firebird, SQL Server
''' CE); on OK each is opened as a clsTable (CreateDatabaseTable) and returned in SelectedTables.
''' </summary>
Public Class frmSelectTable

    Friend SelectedTables As New List(Of clsTable)
    Friend InitialDatabaseFile As String = ""
    Private _ExpertMode As Boolean

    Private Const FileFilter As String = "All Database Files|*.mdb;*.xls*;*.sdb;*.fdb;*.sdf" & _
        "|Access Database Files (*.mdb)|*.mdb|Excel Spreadsheet Files (*.xls*)|*.xls*|Sqlite Database Files (*.sdb)|*.sdb" & _
        "|Firebird Database Files (*.fdb)|*.fdb|SQL Server CE Files (*.sdf)|*.sdf"

    ''' <summary>
    ''' FileName is the database file to list; any other value (empty, or an open-type name) lets the
    ''' user browse for one.
    ''' </summary>
    Public Sub New(ByVal FileName As String, ByVal ExpertMode As Boolean)
        InitializeComponent()
        InitialDatabaseFile = FileName
        _ExpertMode = ExpertMode
    End Sub

    Private Sub frmSelectTable_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If InitialDatabaseFile <> "" AndAlso My.Computer.FileSystem.FileExists(InitialDatabaseFile) Then
            FillTables(InitialDatabaseFile)
        Else
            btnBrowse.PerformClick()
        End If
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Using fd As New OpenFileDialog
            fd.CheckFileExists = True
            fd.Filter = FileFilter
            fd.InitialDirectory = GetSetting("WRDBGRAPH", "General", "LastOpenDir", "")
            fd.Title = "Select Database File"
            If fd.ShowDialog(Me) = DialogResult.OK Then
                SaveSetting("WRDBGRAPH", "General", "LastOpenDir", Path.GetDirectoryName(fd.FileName))
                FillTables(fd.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Lists the tables of the database file through its data provider.
    ''' </summary>
    Private Sub FillTables(ByVal FileName As String)
        Try
            txtFile.Text = FileName
            lstTables.Items.Clear()
            Dim DBType As WRDB.DBProviders.clsDB.enumDBType
            Select Case Path.GetExtension(FileName).ToUpper
                Case ".MDB" : DBType = WRDB.DBProviders.clsDB.enumDBType.Access
                Case ".XLS", ".XLSX", ".XLSM" : DBType = WRDB.DBProviders.clsDB.enumDBType.Excel
                Case ".SDB" : DBType = WRDB.DBProviders.clsDB.enumDBType.SQLite
                Case ".FDB" : DBType = WRDB.DBProviders.clsDB.enumDBType.Firebird
                Case ".SDF" : DBType = WRDB.DBProviders.clsDB.enumDBType.SQL_Server_CE
                Case Else
                    WarningMsg("The file {0} is not a supported database file.", FileName)
                    Exit Sub
            End Select
            Dim DB As WRDB.DBProviders.clsDB = WRDB.DBProviders.clsDB.GetDataProvider(DBType, FileName)
            Dim Tables As List(Of String) = DB.GetTableList()
            If Tables IsNot Nothing Then
                For Each t As String In Tables
                    lstTables.Items.Add(t)
                Next
            End If
            If lstTables.Items.Count = 1 Then lstTables.SelectedIndex = 0
        Catch ex As Exception
            ErrorMsg("Unable to read the list of tables from " & FileName, ex)
        End Try
    End Sub

    Private Sub lstTables_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTables.DoubleClick
        If lstTables.SelectedItems.Count > 0 Then btnOK.PerformClick()
    End Sub

    ''' <summary>
    ''' Opens each selected table; the dialog closes with OK when at least one could be opened.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SelectedTables.Clear()
        For Each TableName As String In lstTables.SelectedItems
            Dim Table As New clsTable(GroupFileName, _ExpertMode)
            Dim FileName As String = txtFile.Text
            If Table.CreateDatabaseTable(FileName, TableName) Then SelectedTables.Add(Table)
        Next
        If SelectedTables.Count > 0 Then Me.DialogResult = DialogResult.OK
    End Sub

End Class
