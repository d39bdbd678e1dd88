' Defines waterML 1.0 controlled vocabularies as enums that XmlSerializer maps to and from XML
' text. Members whose schema text contains spaces or a slash carry an XmlEnumAttribute giving the
' exact string, and the rest serialize as their own names. Reading matches that text exactly, so
' "SurfaceWater" in place of "Surface Water" fails rather than mapping to Unknown.
Namespace NwisDv

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")> _
    Public Enum generalCategoryEnum
        ''' <summary>
        ''' Serializing WaterQuality writes "Water Quality", and reading "Water Quality" yields
        ''' WaterQuality, whose integer value is 0 as the first member.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Water Quality")> WaterQuality
        Climate
        Hydrology
        Geology
        Biota
        Unknown
    End Enum

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")> _
    Public Enum sampleMediumEnum
        ''' <summary>
        ''' Both water media need the attribute because their XML text has a space; Sediment through
        ''' Unknown match their own names, so "Soil" reads as Soil.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Surface Water")> SurfaceWater
        <System.Xml.Serialization.XmlEnumAttribute("Ground Water")> GroundWater
        Sediment
        Soil
        Air
        Tissue
        Precipitation
        Unknown
    End Enum

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")> _
    Public Enum valueTypeEnum
        <System.Xml.Serialization.XmlEnumAttribute("Field Observation")> FieldObservation
        Sample
        <System.Xml.Serialization.XmlEnumAttribute("Model Simulation Result")> ModelSimulationResult
        <System.Xml.Serialization.XmlEnumAttribute("Derived Value")> DerivedValue
        Unknown
    End Enum

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")> _
    Public Enum dataTypeEnum
        Continuous
        Instantaneous
        Cumulative
        Incremental
        Average
        Maximum
        Minimum
        <System.Xml.Serialization.XmlEnumAttribute("Constant Over Interval")> ConstantOverInterval
        Categorical
        ''' <summary>
        ''' The mapped text ends with a space, so only "Best Easy Systematic Estimator " with that
        ''' trailing space reads back as this member.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Best Easy Systematic Estimator ")> BestEasySystematicEstimator
        Unknown
        ''' <summary>
        ''' Declaration order sets the integer values: Unknown is 10 and Variance is 11. Inserting
        ''' or moving a member shifts any value stored as an integer, while the XML text stays the
        ''' same.
        ''' </summary>
        Variance
    End Enum

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")> _
    Public Enum unitsTypeEnum
        Angle
        Area
        Dimensionless
        Energy
        <System.Xml.Serialization.XmlEnumAttribute("Energy Flux")> EnergyFlux
        Flow
        Force
        Frequency
        Length
        Light
        Mass
        Permeability
        Power
        <System.Xml.Serialization.XmlEnumAttribute("Pressure/Stress")> PressureStress
        Resolution
        Scale
        Temperature
        Time
        Velocity
        Volume
    End Enum

    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.cuahsi.org/waterML/1.0/")> _
    Public Enum qualityControlLevelEnum
        ''' <summary>
        ''' Each mapped string capitalises only its first word, as in "Quality controlled data", and
        ''' matching is case-sensitive, so "Quality Controlled Data" is not accepted.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("Raw data")> Rawdata
        <System.Xml.Serialization.XmlEnumAttribute("Quality controlled data")> Qualitycontrolleddata
        <System.Xml.Serialization.XmlEnumAttribute("Derived products")> Derivedproducts
        <System.Xml.Serialization.XmlEnumAttribute("Interpreted products")> Interpretedproducts
        <System.Xml.Serialization.XmlEnumAttribute("Knowledge products")> Knowledgeproducts
        Unknown
    End Enum

End Namespace
