' Stand-in for ArcObjects (ESRI.ArcGIS.Display): only the types and members the parts use.

Namespace ESRI.ArcGIS.Display

    Public Class CancelTrackerClass
    End Class

    Public Class RandomColorRamp
    End Class

    Public Class SimpleMarkerSymbol
    End Class

    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
    End Enum

    Public Interface IColor
    End Interface

    Public Interface IEnumColors
        ReadOnly Property [Next]() As Object
        Sub Reset()
    End Interface

    Public Interface IRandomColorRamp
        ReadOnly Property Colors() As Object
        Sub CreateRamp(Optional ByVal p1 As Object = Nothing)
        Property EndHue() As Object
        Property MaxSaturation() As Object
        Property MaxValue() As Object
        Property MinSaturation() As Object
        Property MinValue() As Object
        Property Seed() As Object
        Property Size() As Object
        Property StartHue() As Object
        Property UseSeed() As Object
    End Interface

    Public Interface ISimpleMarkerSymbol
        Property Color() As Object
        Property Outline() As Object
        Property OutlineSize() As Object
        Property Size() As Object
        Property Style() As Object
        Property XOffset() As Object
        Property YOffset() As Object
    End Interface

End Namespace
