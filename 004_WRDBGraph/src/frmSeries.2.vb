Option Explicit On
Option Strict On
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports MapWinGIS
Imports WRDB.Project
Imports WRDB.Data
Imports WRDB.Providers
Imports WRDB.Controls
Imports WRDB.Calculations
Imports ZedGraph
Imports WindowsExplorer


Partial Public Class frmSeries
    Inherits System.Windows.Forms.Form
#Region "Designer"

#End Region

End Class
