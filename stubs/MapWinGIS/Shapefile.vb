' Stand-in for MapWinGIS.Shapefile (part of a COM map library that can't be had here). The graph
' program only shows a shapefile's attribute table (frmTable.SetShapeFile, which nothing calls), so
' this is that table: one row per shape, one column per field.
Public Class Shapefile

    Public ReadOnly Property Attributes As New DataTable

    Public ReadOnly Property NumFields As Integer
        Get
            Return Attributes.Columns.Count
        End Get
    End Property

    Public ReadOnly Property NumShapes As Integer
        Get
            Return Attributes.Rows.Count
        End Get
    End Property

    Public ReadOnly Property Field(ByVal FieldIndex As Integer) As Field
        Get
            Return New Field(Attributes.Columns(FieldIndex).ColumnName)
        End Get
    End Property

    Public ReadOnly Property CellValue(ByVal FieldIndex As Integer, ByVal ShapeIndex As Integer) As Object
        Get
            Return Attributes.Rows(ShapeIndex)(FieldIndex)
        End Get
    End Property

End Class

Public Class Field

    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub

    Public Property Name As String

End Class
