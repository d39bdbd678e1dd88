' Stand-in for clsDataWDM, the reader of HSPF WDM files (compiled into 003): reading WDM files needs a WDM
' library that is not to be had here. clsData.Instantiate reaches it for .WDM files, and Initialize
' reports that the format can't be read on this system.
Public Class clsDataWDM
    Inherits clsData

    Public Overrides Sub Initialize(ByVal _Filename As String)
        MyBase.Initialize(_Filename)
        mDataType = enumDataType.WDM
        Throw New NotSupportedException("HSPF WDM files can't be read here: no WDM library is available on this system (" & _Filename & ").")
    End Sub

    Public Overrides Function PercentComplete() As Double
        Return 0
    End Function
End Class
