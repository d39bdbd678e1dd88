Option Explicit On
Option Strict On            'To catch As New

Imports System
Imports WRDB.Database
Imports WRDB.Projects
Imports WRDB.Filters
Imports WRDB.Core
Imports WRDB.Exceptions
Imports IniFile.IniFile

''' <summary>
''' Friend keeps REGAPP visible only inside this assembly, hidden from outside callers.
''' </summary>
Friend Module modExternalData

    ' The Registry key under the company name where these settings are persisted
    Friend Const REGAPP As String = "EXTDATA"

End Module
