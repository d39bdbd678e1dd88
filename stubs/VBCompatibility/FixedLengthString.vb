' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString (the VB6 compatibility library is
' not in Mono): a string that always holds exactly its length, padded with spaces or cut, as 003's DSS
' reader passes it to the HEC-DSS library.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class FixedLengthString
        Private mLength As Integer
        Private mValue As String

        Public Sub New(ByVal MaxChars As Integer)
            mLength = MaxChars
            mValue = New String(" "c, MaxChars)
        End Sub

        Public Property Value() As String
            Get
                Return mValue
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = ""
                If value.Length >= mLength Then mValue = value.Substring(0, mLength) Else mValue = value.PadRight(mLength)
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return mValue
        End Function
    End Class
End Namespace
