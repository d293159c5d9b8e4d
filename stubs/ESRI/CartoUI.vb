' Stand-in for ArcObjects (ESRI.ArcGIS.CartoUI): the renderer property page a layer names.

Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.CartoUI

    Public Interface IRendererPropertyPage
        ReadOnly Property ClassID() As Object
    End Interface

    ''' <summary>The unique value renderer's property page: only its class ID.</summary>
    Public Class UniqueValuePropertyPage
        Implements IRendererPropertyPage
        Public ReadOnly Property ClassID() As Object Implements IRendererPropertyPage.ClassID
            Get
                Dim pUID As New UID
                pUID.Value = "esriCartoUI.UniqueValuePropertyPage"
                Return pUID
            End Get
        End Property
    End Class

End Namespace
