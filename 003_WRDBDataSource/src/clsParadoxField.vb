' Describes one column of a Paradox table by name, type and byte width; the constructor fixes the
' width for each known type except pType, which takes the caller's size, and throws for any other
' type.
Imports atcUtility
Imports atcData

Friend Class clsParadoxField
    Friend fName As String
    Friend fType As enumFieldType
    Friend fSize As Integer
    Friend Sub New(ByVal _fName As String, ByVal _fType As enumFieldType, Optional ByVal _fSize As Integer = 0)
        fName = _fName
        fType = _fType

        Select Case fType
            ' Only this case reads _fSize, so leaving that argument out gives a width of 0.
            Case enumFieldType.pType
                fSize = _fSize
            Case enumFieldType.pTypeDate
                fSize = 8
            Case enumFieldType.pTypeNumber
                fSize = 8
            Case enumFieldType.pTypeLogical
                fSize = 1
            Case enumFieldType.pTypeLong
                fSize = 4
            Case enumFieldType.pTypeShort
                fSize = 2
            Case Else
                Throw New ApplicationException("Invalid file type has been passed to clsParadoxField!")
        End Select
    End Sub
End Class
