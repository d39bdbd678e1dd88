' Adds two menu handlers to the graph form: one opens the external-database connection manager and
' one opens a GIS window. The external handler first shows an explanatory message, then builds a
' clsExternalData from a new ini-file object with no project, and shows its connection manager
' with this form as owner. The ini file is saved in a Finally block, so settings are written even
' when the dialog throws. The GIS window is shown modelessly, owned by this form.
Imports System.Data.SqlClient
Imports WRDB.Database
Imports WRDB.Data
Imports WRDB.Graph.modGraph
Imports WRDB.Graph.modGraphSetup
Imports ZedGraph
Imports WRDB.Tables
Imports WRDB.Project
Imports WRDB.Events
Imports MapWinGIS
Imports WRDB.Regions

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    Friend Structure structSeriesLists
        Dim TableName As String
        Dim Branches() As String
        Dim Stations() As String
        Dim PCodes() As String
        Dim Dates() As String
    End Structure


    Private Sub mnuFileOpenExternal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuFileOpenExternal.Click
        Dim inifile As New WRDB.Project.clsWRDBIniFile
        Try
            frmInfoMsg.ShowInfoMsg("Open External Database",
                                  "This tool is used to manage connections to non-WRDB databases for the " &
                                  "purpose of graphing the data. To create this connection, you must " &
                                  "know the database type, location, name, and username and password. " &
                                  "This is only available for client-server databases like SQL Server, " &
                                  "Oracle, Firebird, and MySQL." & vbLf & vbLf &
                                  "After configuring the connection to the database, you can create a new " &
                                  "or edit an existing table mapping using the Field Mapping Form to map " &
                                  "fields in the external database table to standard WRDB fields." & vbLf & vbLf &
                                  "Note that data from the external database are imported to a temporary " &
                                  "table for graphing and the source data will not be altered in any way.")

            Dim prj As WRDB.Project.clsProject = Nothing
            Dim ext As New WRDB.External.clsExternalData(inifile, prj)
            ext.ShowManageConnections(Me, "")
            ext = Nothing
        Catch ex As Exception
            ' Errors are reported through ErrorMsg rather than passed up, so a failing connection
            ' dialog leaves the graph form running.
            ErrorMsg("", ex)
        Finally
            inifile.Save()
        End Try

    End Sub

    Private Sub mnuToolsGIS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsGIS.Click
        Dim gis As New frmGIS("", True)
        gis.Show(Me)
        ' Clearing the local variable does not close the window; as an owned modeless form it
        ' stays open until the user closes it or its owner closes.
        gis = Nothing
    End Sub

End Class
