' Stand-ins for the Access COM libraries ADOX, JRO and ADODB (Windows COM, not to be had here).
' Only the members clsDBAccess calls; each reports that the library is not available here.

Namespace ADODB
    Public Class Connection
        Public Sub Open(ByVal ConnectionString As String)
            Throw New NotSupportedException("ADODB (Windows COM) is not available on this machine.")
        End Sub
        Public Sub Close()
        End Sub
    End Class
End Namespace

Namespace ADOX
    Public Class Table
        Public Property Name As String
    End Class

    Public Class Catalog
        Public Property ActiveConnection As Object
        Public ReadOnly Property Tables(ByVal Name As String) As Table
            Get
                Throw New NotSupportedException("ADOX (Windows COM) is not available on this machine.")
            End Get
        End Property
        Public Function Create(ByVal ConnectionString As String) As Object
            Throw New NotSupportedException("ADOX (Windows COM) is not available on this machine.")
        End Function
    End Class
End Namespace

Namespace JRO
    Public Class JetEngine
        Public Sub CompactDatabase(ByVal SourceConnection As String, ByVal DestConnection As String)
            Throw New NotSupportedException("JRO (Windows COM) is not available on this machine.")
        End Sub
    End Class
End Namespace
