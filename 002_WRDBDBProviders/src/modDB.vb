Imports System.ComponentModel
Imports System.Data.OleDb
Imports FirebirdSql.Data.FirebirdClient
Imports System.Text
Imports MySql.Data.MySqlClient

Friend Module modDB
    Friend Const REGAPP As String = "WRDB" 'Application Name to used in registry entries for DBServer information

    ''' <summary>
    ''' This is the system temp folder plus "\WRDB".
    ''' </summary>
    Friend TempPath As String = String.Format("{0}\" & REGAPP, My.Computer.FileSystem.SpecialDirectories.Temp)

#Region "Functions"

    Friend Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal path As String, ByVal shortname As StringBuilder, ByVal maxlen As Integer) As Integer


    'Tests to see if an object is null/dbnull or nothing
    'if so then it returns the default value
    Friend Function TestNull(ByVal Value As Object, ByVal DefaultValue As Object) As Object
        ' An empty string counts as null, so "" also returns DefaultValue.
        If IsDBNull(Value) OrElse IsNothing(Value) OrElse (TypeOf (Value) Is String AndAlso Value = "") Then
            Return DefaultValue
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Items are trimmed and joined with commas. Leading empty items are dropped and later ones are
    ''' kept, e.g. {"", " a", "", "b "} gives "a,,b".
    ''' </summary>
    Friend Function ArrayToCSV(ByVal ar() As String) As String
        Dim s As String = ""
        For Each i As String In ar
            s &= If(s = "", "", ",") & i.Trim
        Next
        Return s
    End Function

    Friend Function ArrayToCSV(ByVal List As List(Of String)) As String
        Return ArrayToCSV(List.ToArray)
    End Function

    Friend Function FormatSQL(ByVal Sql As String) As String
        ' Only uppercase keywords with single spaces on both sides match. VB does not process
        ' escapes, so "\n" inserts a backslash and an n.
        Return Sql.Replace(" FROM ", "\n  FROM ").Replace(" WHERE ", "\n  WHERE ").Replace(" AND ", "\n    AND ").Replace(" ORDER ", "\n  ORDER " _
            ).Replace(" GROUP ", "\n  GROUP ").Replace(" LEFT OUTER JOIN ", "\n  LEFT OUTER JOIN ").Replace(" UNION ", "\nUNION\n")
    End Function

    Friend Function MyDateTimeFormat() As String
        Dim format As Globalization.DateTimeFormatInfo = My.Application.Culture.DateTimeFormat
        ' The time is appended in 24-hour form, e.g. "03/07/2024 14:05" under en-US.
        Return MyDateFormat() & " HH:mm"

    End Function

    Friend Function MyDateFormat() As String
        Dim format As Globalization.DateTimeFormatInfo = My.Application.Culture.DateTimeFormat
        ' en-US is forced to MM/dd/yyyy with leading zeros; other cultures use their own short
        ' date pattern.
        Return IIf(My.Application.Culture.Name = "en-US", _
                        "MM/dd/yyyy", format.ShortDatePattern)
    End Function

#End Region

End Module
