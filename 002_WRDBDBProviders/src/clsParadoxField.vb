''' <summary>
''' Describes one field of a Paradox table by its name, field type and byte size, where the
''' constructor picks the size from the type.
''' </summary>
Friend Class clsParadoxField
    Friend fName As String
    Friend fType As enumFieldType
    Friend fSize As Integer

    Friend Sub New(ByVal _fName As String, ByVal _fType As enumFieldType, Optional ByVal _fSize As Integer = 0)
        fName = _fName
        fType = _fType
        Select Case fType
            Case enumFieldType.pxfAlpha
                ' Only alpha fields take the caller's size, which defaults to 0 when omitted.
                fSize = _fSize
            Case enumFieldType.pxfTimestamp
                fSize = 8
            Case enumFieldType.pxfNumber
                fSize = 8
            Case enumFieldType.pxfLogical
                fSize = 1
            Case enumFieldType.pxfLong
                fSize = 4
            Case enumFieldType.pxfShort
                fSize = 2
            ' Any other type throws, so construction fails and no field is built.
            Case Else
                Throw New ApplicationException("Invalid file type has been passed to clsParadoxField!")
        End Select
    End Sub
End Class
