''' <summary>
''' Lets the user choose among the places a moved file was found (modGIS.FindFile fills and reads the controls).
''' </summary>
Public Class frmFindFile
End Class
