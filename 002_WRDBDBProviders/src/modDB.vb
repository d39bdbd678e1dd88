' Holds module-level helpers shared by the provider classes: a temp folder path under the
' application name, a Windows short-path declaration, and joining of string lists with commas.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports FirebirdSql.Data.FirebirdClient
Imports System.Text
Imports MySql.Data.MySqlClient

Friend Module modDB
    Friend Const REGAPP As String = "WRDB" 'Application Name to used in registry entries for DBServer information

    Friend TempPath As String = String.Format("{0}\" & REGAPP, My.Computer.FileSystem.SpecialDirectories.Temp)

#Region "Functions"

    Friend Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal path As String, ByVal shortname As StringBuilder, ByVal maxlen As Integer) As Integer


    Friend Function ArrayToCSV(ByVal ar() As String) As String
        Dim s As String = ""
        For Each i As String In ar
            ' Items are trimmed and joined with commas, e.g. " a" and "b " give a,b. Leading items
            ' that trim to empty add no comma.
            s &= If(s = "", "", ",") & i.Trim
        Next
        Return s
    End Function

    Friend Function ArrayToCSV(ByVal List As List(Of String)) As String
        Return ArrayToCSV(List.ToArray)
    End Function

#End Region

End Module
