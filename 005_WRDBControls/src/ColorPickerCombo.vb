''' <summary>
''' Owner-drawn drop-down list of the named colors that System.Drawing.Color exposes as public
''' static properties, each shown as a swatch filled with the color and labelled with its name. The
''' constructor fills the list with names taken from SortedColors, which uses the nested comparer to
''' order them. OnDrawItem turns each stored name back into a Color with Color.FromName and passes
''' it to DrawColorItem. SortedColors and DrawColorItem are Friend and Shared, so other code in the
''' assembly can reuse the same ordering and swatch drawing without an instance.
''' </summary>
Public Class ColorPickerCombo
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
        ' In the designer the constructor stops here, so the control keeps its default draw mode
        ' and style and has an empty list.
        If modCommon.IsDesignMode(Me) Then Exit Sub

        Me.DrawMode = DrawMode.OwnerDrawFixed
        Me.Sorted = False
        Me.DropDownStyle = ComboBoxStyle.DropDownList

        ' Items hold color names as strings, not Color values, and OnDrawItem relies on this when
        ' it calls Color.FromName.
        Me.Items.Clear()
        For Each c As Color In SortedColors()
            Me.Items.Add(c.Name)
        Next
    End Sub

#Region "Sort colors by Hue, Saturation, then Brightness"
    ''' <summary>
    ''' Puts Transparent ahead of every other color, then orders by ascending hue, then saturation,
    ''' then ARGB value; for example Red (hue 0) sorts before Blue (hue 240), and Black (hue 0,
    ''' saturation 0) sorts before Red.
    ''' </summary>
    Private Class HSB_ColorComparer
        Implements IComparer(Of Color)

        Public Overloads Function Compare(ByVal c1 As Color, ByVal c2 As Color) As Integer _
            Implements IComparer(Of Color).Compare

            If c1 = Color.Transparent Then Return If(c2 = Color.Transparent, 0, -1)
            If c2 = Color.Transparent Then Return 1
            If c1.GetHue() > c2.GetHue() Then Return 1
            If c1.GetHue() < c2.GetHue() Then Return -1
            If c1.GetSaturation() > c2.GetSaturation() Then Return 1
            If c1.GetSaturation() < c2.GetSaturation() Then Return -1
            If c1.ToArgb() > c2.ToArgb() Then Return 1
            If c1.ToArgb() < c2.ToArgb() Then Return -1
            Return 0
        End Function
    End Class

    Friend Shared Function SortedColors() As List(Of Color)
        Dim ColorList As New List(Of Color)
        Dim ColorType As Type = GetType(Color)

        ' Get Colors
        For Each pinfo As Reflection.PropertyInfo In ColorType.GetProperties(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public)
            ' Keeping only Color-typed properties yields the named colors, Transparent included;
            ' GetValue ignores its target for a static property.
            If pinfo.PropertyType.Equals(ColorType) Then
                ColorList.Add(pinfo.GetValue(ColorType, Nothing))
            End If
        Next

        ' Sort Colors
        Dim hsbComparer As New HSB_ColorComparer()
        ColorList.Sort(hsbComparer)
        Return ColorList
    End Function
#End Region

    ''' <summary>
    ''' Hidden from the property grid and from designer serialization, so the list built in the
    ''' constructor is not written into form code; the setter ignores assignments.
    ''' </summary>
    <System.ComponentModel.Browsable(False), _
    System.ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), _
    ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Items() As Object
        Get
            Return MyBase.Items
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
        MyBase.OnDrawItem(e)

        ' Part of the list
        If e.Index = -1 Then Exit Sub

        ' Insets the swatch by one pixel on each side, so bounds of (0,0,100,16) give a rectangle
        ' at (1,1) that is 98 by 14.
        Dim r As New Rectangle(e.Bounds.X + 1, e.Bounds.Y + 1, e.Bounds.Width - 2, e.Bounds.Height - 2)
        Dim itemColor As Color = Color.FromName(Me.Items(e.Index))
        DrawColorItem(e.Graphics, r, itemColor, Me.Font)
    End Sub

    Friend Shared Sub DrawColorItem(ByVal g As Graphics, ByVal Rect As Rectangle, ByVal ItemColor As Color, ByVal ItemFont As Font)
        Dim sf As StringFormat
        sf = New StringFormat
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center

        Using fillBrush As New SolidBrush(ItemColor)
            g.FillRectangle(fillBrush, Rect)
        End Using
        g.DrawRectangle(Pens.Black, Rect)

        ' Text is black by default; a name starting with any listed prefix gets white text for
        ' contrast, so DarkOrange matches Dark and is labelled in white while LightBlue stays
        ' black.
        Dim b As Brush = Brushes.Black
        For Each sColor As String In New String() { _
                "Black", _
                "Blue", _
                "Brown", _
                "Crimson", _
                "Dark", _
                "Deep", _
                "Dim", _
                "Dodger", _
                "Forest", _
                "Fuchsia", _
                "Gray", _
                "Green", _
                "Indigo", _
                "Magenta", _
                "Maroon", _
                "Medium", _
                "Midnight", _
                "Navy", _
                "Olive", _
                "Orange", _
                "Purple", _
                "Red", _
                "Rosy", _
                "Royal", _
                "SeaGreen", _
                "Sienna", _
                "Slate", _
                "Steel", _
                "Teal"}

            If ItemColor.Name.StartsWith(sColor) Then
                b = Brushes.White
                Exit For
            End If
        Next sColor
        g.DrawString(ItemColor.Name, ItemFont, b, Rect, sf)

        sf.Dispose()
    End Sub

End Class
