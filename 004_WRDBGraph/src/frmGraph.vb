' Holds the graph window's form-level state: flags that track loading, building and unsaved
' changes, fixed ascending tables of preset range values, an animation timer, and a print document
' with page counters. The constructor builds the controls through InitializeComponent, and Dispose
' releases the designer's component container before the base form is torn down.
Imports WRDB.Utilities
Imports WRDB.Project
Imports WRDB.Data
Imports WRDB.Graph.clsUtilities
Imports System.Drawing.Printing

Partial Public Class frmGraph
    Inherits System.Windows.Forms.Form

    '-----------------Class Level Declarations----------------
    Private FormIsLoaded As Boolean = False
    Public LoadLast As Boolean = False
    Public LoadFile As String = ""
    Public FormCaption As String = "WRDB Graph 5.0"

    'Ranges for resolution and data and animation
    Private RMRange() As Double = {0.1, 0.5, 1, _
                                        2, 5, 10, _
                                        25, 50, 75, _
                                        100, 150, 250, 500}

    ''' <summary>
    ''' In VB the / operator always returns Double, so 1 / 6 and 1 / 2 keep their fractions instead
    ''' of truncating to 0.
    ''' </summary>
    Private TimeRange() As Double = {1 / 6, 1 / 2, 1, _
                                            3, 7, 14, _
                                            30, 60, 90, _
                                           180, 365, 730, _
                                          1095, 1825, 3650, _
                                          7300, 10950, 14600, _
                                          18250, 27375, 36500}
    ''' <summary>
    ''' Like the other range tables this runs in ascending order, here from 0 up to 52000000.
    ''' </summary>
    Private TimeWindow() As Double = {0, 1, 5, _
                                             15, 30, 60, _
                                             120, 360, 720, _
                                             1440, 4320, 10080, _
                                             20160, 43200, 129600, _
                                             259200, 525600, 52000000}

    Private LoadingSettings As Boolean = False

    ''' <summary>
    ''' Created with New, so it starts as an empty list rather than Nothing.
    ''' </summary>
    Friend _OpenTables As New List(Of clsTable)
    Friend _IsModified As Boolean = False
    Private _IsLoadCancelled As Boolean = False
    Private _IsBuildCancelled As Boolean = False

    'Timer
    Private WithEvents AnimTimer As New Timer

    'Printing
    Friend WithEvents PrintDoc As New PrintDocument

    ''' <summary>
    ''' The three page counters all start at 0 until printing sets them.
    ''' </summary>
    Friend CurrentPageNum As Integer = 0
    Friend MinPageNum As Integer = 0
    Friend MaxPageNum As Integer = 0
    Friend ActiveLayoutName As String = "Default"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            ' components stays Nothing when the designer added no components, which is why it is
            ' checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
