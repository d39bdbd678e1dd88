' Offers a property grid a drop-down of axis scale types and turns the chosen text back into a
' clsAxis.enumScaleType value. The offered list depends on two values read on every call:
' clsGraphTab.CurrentAxisType, which selects the X-axis branch or the other branch, and
' _GraphType. Both must be set before the grid asks for the list. GetStandardValuesSupported
' enables the drop-down, and CanConvertFrom with ConvertFrom parse the selected name back into an
' enum value.
Imports System.ComponentModel
Imports System.Globalization

#Region "Class for AxisType Converter "
Friend Class ConvAxisType
    Inherits StringConverter
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Dim ScaleList As New List(Of clsAxis.enumScaleType)
        ' On the X axis, Box_Whisker offers the three date scales, the curve types offer Linear or
        ' Log, and Prob_Plot offers only Probability.
        If clsGraphTab.CurrentAxisType = enumAxisType.XAxis Then
            Select Case _GraphType
                Case enumGraphType.Box_Whisker
                    ScaleList.Add(clsAxis.enumScaleType.Date)
                    ScaleList.Add(clsAxis.enumScaleType.Date_Adaptive)
                    ScaleList.Add(clsAxis.enumScaleType.Date_Julian)
                Case enumGraphType.Duration_Curve, enumGraphType.Exceedance_Curve
                    ScaleList.Add(clsAxis.enumScaleType.Linear)
                    ScaleList.Add(clsAxis.enumScaleType.Log)
                Case enumGraphType.Histogram, enumGraphType.Double_Mass_Curve, enumGraphType.Bar_Chart
                    ScaleList.Add(clsAxis.enumScaleType.Linear)
                Case enumGraphType.Prob_Plot
                    ScaleList.Add(clsAxis.enumScaleType.Probability)
                Case enumGraphType.XY_Plot
                    ScaleList.Add(clsAxis.enumScaleType.Linear)
            End Select
        Else
            ' On other axes, a Duration_Curve offers only Linear, while its X axis offers Linear
            ' and Log. A graph type missing from both Select blocks yields an empty list.
            Select Case _GraphType
                Case enumGraphType.Box_Whisker, enumGraphType.Histogram, enumGraphType.Double_Mass_Curve, enumGraphType.Exceedance_Curve, enumGraphType.Prob_Plot, enumGraphType.XY_Plot
                    ScaleList.Add(clsAxis.enumScaleType.Linear)
                    ScaleList.Add(clsAxis.enumScaleType.Log)
                Case enumGraphType.Duration_Curve, enumGraphType.Bar_Chart
                    ScaleList.Add(clsAxis.enumScaleType.Linear)
            End Select
        End If
        Return New System.ComponentModel.TypeConverter.StandardValuesCollection(ScaleList)
    End Function
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' GetStandardValuesExclusive is not overridden, so the grid shows the list but still
        ' accepts typed text.
        Return True
    End Function
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal sourceType As System.Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, culture As CultureInfo, ByVal value As Object) As Object
        If value.GetType() Is GetType(String) Then
            ' Enum.Parse needs an exact member name, so "Log" gives enumScaleType.Log, and an
            ' unknown name throws ArgumentException.
            Return CType([Enum].Parse(GetType(clsAxis.enumScaleType), CType(value, String)), clsAxis.enumScaleType)
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function
End Class
#End Region
