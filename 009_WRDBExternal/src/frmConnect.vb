' Lets the user pick or create a named external database connection, set its provider type,
' server, database and credentials, check that it opens, and manage the table mappings stored
' under it in the WRDB INI file. Connection settings are keyed by connection name, and table
' mappings are stored as "connection:table" keys in the connections section. TestConnection is the
' shared gate that OK, New Table and Edit Table pass before writing settings. It relies on DbType,
' which only the database-type combo's change event sets. The last connection and table names are
' saved to the VB settings store on close and restored on load.
Imports WRDB.DBProviders
Imports WRDB.Project

Public Class frmConnect
  ''' <summary>
  ''' Set only by cboDatabaseType_SelectedIndexChanged, so anything that sets cboDatabaseType.Text
  ''' must let that event run before reading this.
  ''' </summary>
  Dim DbType As clsDB.enumDBType
  ''' <summary>
  ''' Replaced on every TestConnection call; during diagnosis it can point at a server system
  ''' database instead of the named one.
  ''' </summary>
  Dim DB As clsDB
  Dim IniFile As clsWRDBIniFile
  ''' <summary>
  ''' Read only by btnViewSQL_Click, which fills in its connection and table names before building
  ''' SQL.
  ''' </summary>
  Dim ExternalData As clsExternalData

  ''' <summary>
  ''' Leaves IniFile and ExternalData as Nothing.
  ''' </summary>
  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub

  Public Sub New(ByVal WRDBIniFile As clsWRDBIniFile, ByVal ExtData As clsExternalData)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    Me.IniFile = WRDBIniFile
    ExternalData = ExtData
  End Sub

  ''' <summary>
  ''' A selected table mapping and a passing TestConnection are both required before the connection
  ''' is written to the INI file, replacing any entry with the same name.
  ''' </summary>
  Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    Try
      If cboTables.SelectedIndex = -1 Then
        WarningMsg("You must create a table configuration and select it before continuing.")
        Exit Sub
      End If
      ' If the user has switched DB types, make sure to reinitialize the DB object
      If Not TestConnection() Then Exit Sub
      ' Save connection properties to INI file
      IniFile.ConnectionInfo(cboConnectionName.Text) = New clsConnection(cboConnectionName.Text, DbType, txtDataSource.Text, txtDatabaseName.Text, txtUserName.Text, txtPswd.Text)
      ' Setting DialogResult closes a modally shown form and returns OK to the caller.
      Me.DialogResult = Windows.Forms.DialogResult.OK
    Catch ex As DbSqlException
      WarningMsg(ex.Message)
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click
    Try
      ' A name typed but not chosen from the list has SelectedIndex -1, so the test is skipped
      ' silently.
      If cboConnectionName.SelectedIndex = -1 Then Exit Sub
      If TestConnection() Then
        MessageBox.Show("Successfully connected to database.", "Test Connection", MessageBoxButtons.OK, MessageBoxIcon.Information)
      Else
        MessageBox.Show("Unable to connect to database.", "Test Connection", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Returns True when a provider is created and either its own TestConnection passes or the
  ''' provider-specific open below succeeds. On failure it shows a provider-specific warning; all
  ''' messages come from here, so callers only act on the Boolean.
  ''' </summary>
  Private Function TestConnection() As Boolean
    Try
      WriteProgress("Connecting to database...")
      Dim DataSource As String = txtDataSource.Text
      Dim DatabaseName As String = txtDatabaseName.Text
      Select Case DbType
        Case clsDB.enumDBType.Firebird_4
          ' Firebird expects a file in the server root, so a name such as WRDB becomes \WRDB.fdb.
          DatabaseName = String.Format("\{0}.fdb", DatabaseName)
      End Select
      ' --- Check if connection can be made using the provided credentials
      Try
        DB = clsDB.GetDataProvider(DbType, DataSource, DatabaseName, txtUserName.Text, txtPswd.Text, 60)
        ' A Nothing provider returns False with no message.
        If DB Is Nothing Then
          Return False
        End If
      Catch ex As DbSqlException
        ErrorMsg("Unable to connect to database.", ex)
        Return False
      Catch ex As Exception
        ' Any failure other than DbSqlException while creating the provider is reported and
        ' returns False.
        ErrorMsg("Unable to connect to database.", ex)
        Return False
      End Try
      ' --- If not, try to figure out why
      Dim DefaultPort As Integer = 0
      ' Types not listed below keep DefaultPort 0 and an empty AddText.
      Dim AddText As String = ""
      Select Case DbType
        Case clsDB.enumDBType.Firebird_4
          DefaultPort = 3050
          AddText = " The .fdb database file MUST be stored in the root directory of the server."
        Case clsDB.enumDBType.MySQL_4_5
          DefaultPort = 3306
        Case clsDB.enumDBType.Oracle_10g
          DefaultPort = 1521
          AddText = " The owner of all tables MUST be designated as 'WRDB'."
        Case clsDB.enumDBType.SQL_Server_2000
          DefaultPort = 1433
      End Select
      ' Built before the test so each diagnostic branch can append it; AddText already starts with
      ' a space.
      Dim TCPIP_Message As String = String.Format("Note: this provider communicates with the database server using TCP/IP port number {0} by default." & _
                               " You may have to configure your computer (and workgroup's) firewall to allow traffic through this port.{1}", DefaultPort, AddText)
      ' When the provider's own test passes, diagnosis is skipped and control goes straight to
      ' closing the connection.
      If Not DB.TestConnection() Then
        Select Case DB.DatabaseType
          Case clsDB.enumDBType.SQL_Server_2000, clsDB.enumDBType.MySQL_4_5
            ' Reconnecting to the server's system database ("master" or "mysql") separates bad
            ' server or login settings, which fail here, from a wrong database name, which is
            ' checked next.
            DB = clsDB.GetDataProvider(DbType, DataSource, IIf(DB.DatabaseType = clsDB.enumDBType.SQL_Server_2000, "master", "mysql"), txtUserName.Text, txtPswd.Text, 60)
            If DB Is Nothing Then Return False
            ' Check if we can connect to master database
            Try
              DB.OpenConnection()
            Catch ex As DbSqlException
              WarningMsg("Unable to connect to specified data provider database. Please check all connection and security settings." & vbCr & vbCr & _
                         TCPIP_Message & vbCr & vbCr & ex.Message)
              Return False
            End Try
            ' Databases list
            Dim DbsTbl As DataTable = DB.Connection.GetSchema("DATABASES")
            Dim DbExists As Boolean = False
            For Each dbRow As DataRow In DbsTbl.Rows
              ' Compared case-insensitively against the Database_Name column, so "wrdb" matches a
              ' server database named "WRDB".
              If dbRow("Database_Name").ToString.Equals(DatabaseName, StringComparison.OrdinalIgnoreCase) Then
                DbExists = True
                Exit For
              End If
            Next
            DbsTbl.Dispose()
            DbsTbl = Nothing
            DB.Connection.Close()
            ' Check if database name is correct
            If Not DbExists Then
              WarningMsg("The selected database was not found. Please contact your database administrator for assistance.")
              Return False
            End If
            ' Reached when the name exists, so the failure lies in rights or settings; both
            ' outcomes return False.
            WarningMsg("The selected database was found but could not be opened. Please check all connection and security settings.")
            Return False
          ' For Oracle and Firebird, if the open succeeds here, control falls through and the
          ' function returns True.
          Case clsDB.enumDBType.Oracle_10g
            Try
              ' A provider without a connection object returns False with no message.
              If DB.Connection Is Nothing Then
                Return False
              End If
              DB.OpenConnection()
            Catch ex As TypeInitializationException
              WarningMsg("Unable to connect to Oracle because you do not have the necessary Oracle client libraries installed (these are not automatically installed by WRDB)." & _
                         " Please download and install these client libraries before trying to access an Oracle database (or use a different database type)." & _
                         " Note that you must also install Oracle Database Access Components (ODAC) libraries available from www.Oracle.com (search for 'download ODAC').")
              Return False
            Catch ex As DbSqlException
              WarningMsg("Unable to connect to specified data provider database. Please check all connection and security settings." & vbCr & _
                         TCPIP_Message & vbCr & vbCr & ex.Message)
              Return False
            End Try
          Case clsDB.enumDBType.Firebird_4
            Try
              DB.OpenConnection()
            Catch ex As DbSqlException
              ' Note: With a Firebird database, the most likely cause of an error is if you can't connect to the database server other than the default port
              WarningMsg(StringFormat("Either the Firebird server couldn't be accessed or the database '{0}' was not found. Please check all connection and security settings.\n{1}", _
                                      System.IO.Path.GetFileNameWithoutExtension(DB.DatabaseName), TCPIP_Message))
              Return False
            End Try
        End Select
      End If
      ' The system-database fallback always returns above, so DB here is the provider for the
      ' named database.
      DB.Connection.Close() ' Initial connection was opened to provider for initial check - now close it
      ' If we made it this far, return true!
      Return True
    Catch ex As DbSqlException
      WarningMsg(ex.Message)
      Return False
    Catch ex As Exception
      ErrorMsg("", ex)
      Return False
    Finally
      ' Runs on every exit, including the early Returns, so the progress label never stays
      ' visible.
      WriteProgress()
    End Try
  End Function

  Private Sub cboDatabaseType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDatabaseType.SelectedIndexChanged
    Try
      If cboDatabaseType.SelectedIndex = -1 Then Exit Sub
      ' Reverses Load's display conversion: "SQL Server 2000" becomes SQL_Server_2000. Text that
      ' matches no enum name throws and is reported by the Catch.
      DbType = [Enum].Parse(GetType(clsDB.enumDBType), cboDatabaseType.Text.Replace(" ", "_"))
      lblDataSource.Visible = True
      txtDataSource.Visible = True
      btnTest.Visible = True
      If DbType = clsDB.enumDBType.SQL_Server_2000 Then
        chkWindowsSecurity.Visible = True
        ' Checking the box raises chkWindowsSecurity_CheckedChanged, which hides and clears the
        ' user name and password.
        chkWindowsSecurity.Checked = True
      Else
        chkWindowsSecurity.Visible = False
        chkWindowsSecurity.Checked = False
      End If
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub frmConnect_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    ' Save last settings
    SaveSetting("EXTDATA", Me.Name, "LastConnection", cboConnectionName.Text)
    ' Both values are stored under the "EXTDATA" application, in a section named after this form.
    SaveSetting("EXTDATA", Me.Name, "LastTable", cboTables.Text)
  End Sub

  Private Sub frmConnect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      ' Load all connection names
      If Not IniFile.GetConnectionNames Is Nothing Then cboConnectionName.Items.AddRange(IniFile.GetConnectionNames.ToArray)
      ' Only load/show the list of database types currently available for use 
      With cboDatabaseType
        .Items.Clear()
        Dim dbProv As clsDB.enumDBType
        Dim DBName As String
        ' Walks every enum value from 0 through Unknown but offers only the four supported types,
        ' shown with spaces, e.g. MySQL_4_5 as "MySQL 4 5".
        For dbProv = 0 To clsDB.enumDBType.Unknown
          Select Case dbProv
            Case clsDB.enumDBType.SQL_Server_2000, clsDB.enumDBType.Oracle_10g, clsDB.enumDBType.Firebird_4, clsDB.enumDBType.MySQL_4_5
              DBName = dbProv.ToString.Replace("_", " ")
              .Items.Add(DBName)
          End Select
        Next
      End With
      cboDatabaseType.SelectedIndex = -1
      ' Load last connection/table settings
      Dim LastConnection As String = GetSetting("EXTDATA", Me.Name, "LastConnection", "")
      ' Only names still in the INI list are restored; selecting one fires
      ' cboConnectionName_SelectedIndexChanged, which runs FillTables and fills cboTables before
      ' LastTable is checked.
      If cboConnectionName.Items.Contains(LastConnection) Then cboConnectionName.Text = LastConnection
      Dim LastTable As String = GetSetting("EXTDATA", Me.Name, "LastTable", "")
      If cboTables.Items.Contains(LastTable) Then cboTables.Text = LastTable
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    Me.Close()
  End Sub

  Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
    Try
      Dim NewConnection As String = InputBox("Enter the name that will be used to identify the new database connection:", "New Database Connection", "")
      ' Cancel also returns an empty string from InputBox, so it exits here too.
      If NewConnection = "" Then Exit Sub
      ' Items.Contains compares strings exactly, so names that differ only in case count as
      ' different.
      If cboConnectionName.Items.Contains(NewConnection) Then
        WarningMsg(String.Format("The connection name you entered ({0}) already exists; please enter a new name.", NewConnection))
        Exit Sub
      End If
      ' The name exists only in the combo until OK, New Table or Edit Table writes it to the INI
      ' file.
      cboConnectionName.Items.Add(NewConnection)
      cboConnectionName.Text = NewConnection
      cboDatabaseType.SelectedIndex = -1
      txtDataSource.Text = ""
      txtUserName.Text = ""
      txtPswd.Text = ""
      txtDatabaseName.Text = ""
      With cboTables.Items
        .Clear()
        cboTables.SelectedIndex = -1
      End With
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub cboConnectionName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboConnectionName.SelectedIndexChanged
    FillTables()
  End Sub

  Private Sub FillTables(Optional ByVal SelectedTable As String = "")
    Try
      ' 1 when the INI file already holds this connection name, else 0; the If below treats any
      ' nonzero value as True.
      Dim ConnectionProperties As Integer = IIf(IniFile.GetConnectionNames Is Nothing OrElse Not IniFile.GetConnectionNames.Contains(cboConnectionName.Text), 0, 1)
      If ConnectionProperties Then
        ' Grab connection info for this connection and populate the UI fields
        Dim c As clsConnection = IniFile.ConnectionInfo(cboConnectionName.Text)
        ' Setting this text fires the type-change event, which sets DbType and, for SQL Server,
        ' checks Windows security and clears the credential boxes; the lines that follow then fill
        ' them again.
        cboDatabaseType.Text = c.DatabaseType.ToString.Replace("_", " ")
        txtDataSource.Text = c.ServerAddress
        txtDatabaseName.Text = c.DatabaseName
        txtUserName.Text = c.UserName
        txtPswd.Text = c.Password
        c = Nothing
        ' Re-evaluated after the credentials are loaded: a SQL Server connection with a user name
        ' turns Windows security off and shows the boxes again, and an empty user name keeps it
        ' on.
        chkWindowsSecurity.Checked = DbType = clsDB.enumDBType.SQL_Server_2000 AndAlso txtUserName.Text = ""
        ' Grab table mapping list and populate the form fields
        With cboTables.Items
          .Clear()
          .AddRange(IniFile.GetMappingTables(cboConnectionName.Text).ToArray)
          If .Count = 0 Then
            cboTables.SelectedIndex = -1
          Else
            ' Every call in this form omits SelectedTable, so the first mapping is selected
            ' whenever any exist.
            If SelectedTable <> "" AndAlso .Contains(SelectedTable) Then
              cboTables.Text = SelectedTable
            Else
              cboTables.SelectedIndex = 0
            End If
          End If
        End With
      Else
        cboDatabaseType.SelectedIndex = -1
        txtDatabaseName.Text = ""
        txtDataSource.Text = ""
        txtUserName.Text = ""
        txtPswd.Text = ""
        cboTables.SelectedIndex = -1
      End If
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
    Try
      ' With OrElse, the confirmation is only asked when a connection is selected.
      If cboConnectionName.SelectedIndex = -1 OrElse WarningMsg("Are you sure you want to delete all database and table mapping information for this connection?") <> DialogResult.OK Then Exit Sub
      ' Delete the connection values
      IniFile.DeleteKey(clsWRDBIniFile.enumSection.eConnectionsSection, cboConnectionName.Text)
      ' Delete the mapping table values
      For Each MapTbl As String In IniFile.GetMappingTables(cboConnectionName.Text)
        ' Mapping keys use the same "connection:table" form that btnDeleteTable_Click deletes.
        IniFile.DeleteKey(clsWRDBIniFile.enumSection.eConnectionsSection, cboConnectionName.Text & ":" & MapTbl)
      Next
      'Delete item from UI (the rest of the values will be cleared in the SelectedIndexChanged event
      cboConnectionName.Items.Remove(cboConnectionName.Text)
      cboConnectionName.SelectedIndex = IIf(cboConnectionName.Items.Count = 0, -1, 0)
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  ''' <summary>
  ''' Serves both buttons: btnNewTable passes an empty table name to start a new mapping,
  ''' btnEditTable passes the selected one.
  ''' </summary>
  Private Sub btnNewTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewTable.Click, btnEditTable.Click
    Try
      If Not TestConnection() Then Exit Sub
      ' Need to be able to save the database connection info in the INI file in order to map the tables in the new connection essentially as would be done in a separate process - otherwise the external provider will be inaccessible
      IniFile.ConnectionInfo(cboConnectionName.Text) = New clsConnection(cboConnectionName.Text, DbType, txtDataSource.Text, txtDatabaseName.Text, txtUserName.Text, txtPswd.Text)
      ' Now show the new table field-mapping form
      Dim Form As New frmTableMapping(IniFile, cboConnectionName.Text, IIf(sender Is btnNewTable, "", cboTables.Text))
      Form.chkPermanent.Visible = False
      Form.ShowDialog(Me)
      ' FillTables selects the first mapping, so the next line then re-selects the table the
      ' mapping form reports.
      FillTables()
      cboTables.Text = Form.TableConnectionName
      Form.Dispose()
      Form = Nothing
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub btnDeleteTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteTable.Click
    Try
      If cboTables.SelectedIndex = -1 Then Exit Sub
      ' Removes only this mapping's key; FillTables then reloads the list and selects the first
      ' remaining mapping.
      IniFile.DeleteKey(clsWRDBIniFile.enumSection.eConnectionsSection, cboConnectionName.Text & ":" & cboTables.Text)
      FillTables()
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub

  Private Sub chkWindowsSecurity_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWindowsSecurity.CheckedChanged
    lblUserName.Visible = Not chkWindowsSecurity.Checked
    txtUserName.Visible = Not chkWindowsSecurity.Checked
    lblPswd.Visible = Not chkWindowsSecurity.Checked
    txtPswd.Visible = Not chkWindowsSecurity.Checked
    ' Clearing the credentials means a saved SQL Server connection with an empty user name is read
    ' back as Windows security in FillTables.
    If chkWindowsSecurity.Checked Then
      txtUserName.Text = ""
      txtPswd.Text = ""
    End If
  End Sub

  ''' <summary>
  ''' An empty status hides the label; TestConnection calls it without an argument in its Finally
  ''' block.
  ''' </summary>
  Private Sub WriteProgress(Optional ByVal StatusText As String = "")
    If StatusText = "" Then
      lblProgress.Visible = False
    Else
      lblProgress.Text = StatusText
      lblProgress.Visible = True
    End If
  End Sub

  Private Sub btnViewSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewSQL.Click
    Try
      With ExternalData
        ' Connection names will be required for creating the SQL string
        .ConnectionName = cboConnectionName.Text
        .TableConnectionName = cboTables.Text
        ' Or evaluates both sides, which is harmless here since both are plain property reads.
        If .ConnectionName = "" Or .TableConnectionName = "" Then
          WarningMsg("You must select a valid connection and table.")
          Exit Sub
        End If
        Dim WRDBPrefix As String = IIf(Not .CreatePermanent, clsProject.DataPrefix, "")
        ' Non-permanent tables get clsProject.DataPrefix in front, so connection Conn1 and table
        ' T1 give DataPrefix & "Conn1_T1".
        Dim WRDBTableName As String = WRDBPrefix & .ConnectionName & "_" & .TableConnectionName
        ' Copy SQL string to clipboard
        My.Computer.Clipboard.SetText(.BuildSQL(.GetDB, WRDBTableName))
        ' BuildSQL is called a second time; the clipboard gets the raw text and the message box
        ' shows the FormatSQL version.
        MessageBox.Show(StringFormat(FormatSQL(.BuildSQL(.GetDB, WRDBTableName)) & "\n\n(Has been placed on clipboard)"), _
                        "SQL String", MessageBoxButtons.OK, MessageBoxIcon.Information)
      End With
    Catch ex As Exception
      ErrorMsg("", ex)
    End Try
  End Sub
End Class
