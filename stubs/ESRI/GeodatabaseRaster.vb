' Stand-in for ArcObjects (ESRI.ArcGIS.Geodatabase): the raster interfaces of the namespace.

Namespace ESRI.ArcGIS.Geodatabase

    Public Enum rstPixelType
        PT_UCHAR = 0
        PT_CHAR = 1
        PT_FLOAT = 2
        PT_DOUBLE = 3
        PT_LONG = 4
    End Enum

    ''' <summary>A block of cells read from or written to a raster band; the safe array is indexed (column, row).</summary>
    Public Interface IPixelBlock
        Property SafeArray(ByVal plane As Integer) As Object
        Function GetVal(ByVal plane As Integer, ByVal x As Integer, ByVal y As Integer) As Object
    End Interface

    ''' <summary>A pair of numbers: a cell position or a block size.</summary>
    Public Interface IPnt
        Sub SetCoords(ByVal x As Double, ByVal y As Double)
        Property X() As Double
        Property Y() As Double
    End Interface

    Public Interface IRaster
        Property ResampleMethod() As rstResamplingTypes
    End Interface

    Public Enum rstResamplingTypes
        RSP_NearestNeighbor = 0
        RSP_BilinearInterpolation = 1
        RSP_CubicConvolution = 2
        RSP_Majority = 3
    End Enum

    Public Interface IRasterDataset
        ReadOnly Property CanCopy() As Boolean
        Function Copy(ByVal name As String, ByVal workspace As Object) As IDataset
        Function CreateDefaultRaster() As IRaster
        ReadOnly Property CompleteName() As String
    End Interface

    Public Interface IRasterCursor
    End Interface

    Public Interface IRasterWorkspaceEx
        Function OpenRasterDataset(Optional ByVal name As Object = Nothing) As Object
    End Interface

    Public Interface ISaveAs
        Function SaveAs(ByVal name As String, ByVal workspace As Object, ByVal format As String) As IDataset
    End Interface

End Namespace
