' Holds print layout settings: a pane grid of up to MaxRows by MaxCols, orientation, margins, and
' a list of pane-content grids. Each clsPaneContents stores one series type per cell, starting as
' "None".
Option Strict On
Option Explicit On

Imports System.Drawing.Printing

Public Class clsLayout

    'Const
    Friend Const MaxRows As Integer = 3
    Friend Const MaxCols As Integer = 2

    'Properties
    Friend Property Name As String
    Friend Property NumRows As Integer = MaxRows
    Friend Property NumCols As Integer = MaxCols
    Friend Property AutoAssign As Boolean = False
    Friend Property Landscape As Boolean = False
    Friend Property Margins As Margins
    Friend Property RowColMargin As Double = 0.1
    Friend Property DrawBorders As Boolean = True
    Friend Property PageContents As New List(Of clsPaneContents)

    Public Sub New(ByVal Name As String)
        Me.Name = Name
        PageContents.Add(New clsPaneContents)
        ' Margins counts in hundredths of an inch, so 50 on each side is half an inch.
        Margins = New Margins(50, 50, 50, 50)
    End Sub

End Class

Public Class clsPaneContents
#Region "Properties"
    ''' <summary>
    ''' Types of series to be displayed in the pane
    ''' </summary>
    Private arPaneContents(1, 2) As String

#End Region

#Region "Constructor"
    Public Sub New()
        For x As Integer = 0 To 2
            For y As Integer = 0 To 1
                arPaneContents(y, x) = "None"
            Next
        Next
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Default property, so callers write contents(col, row). An index past 1 or 2 throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Default Public Property Item(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer) As String
        Get
            Return arPaneContents(ColumnIndex, RowIndex)
        End Get
        Set(ByVal value As String)
            arPaneContents(ColumnIndex, RowIndex) = value
        End Set
    End Property
#End Region


End Class
