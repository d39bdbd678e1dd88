Imports PdfSharp.Fonts

''' <summary>
''' PDFsharp finds no system fonts under Mono: every family is drawn with the DejaVu Sans faces from the
''' Debian font folder (fonts-dejavu-core), picked by bold and italic.
''' </summary>
Friend Class DejaVuFontResolver
    Implements IFontResolver

    Private Const FontFolder As String = "/usr/share/fonts/truetype/dejavu/"

    Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Return New FontResolverInfo("DejaVuSans" & IIf(isBold, "-Bold", "") & IIf(isItalic, IIf(isBold, "Oblique", "-Oblique"), ""))
    End Function

    Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
        Return IO.File.ReadAllBytes(FontFolder & faceName & ".ttf")
    End Function
End Class
