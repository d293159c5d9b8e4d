' Stand-in for ArcObjects: merging grids (ESRI.ArcGIS.DataSourcesRaster RasterGeometryProc.Merge
' of the bands appended to a Raster), dataset names of a workspace (ESRI.ArcGIS.Geodatabase) and
' the name factory (ESRI.ArcGIS.esriSystem).

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRasterGeometryProc
        Function Merge(ByVal name As String, ByVal workspace As IWorkspace, ByVal format As String, ByVal cellSize As Double, ByVal spatialReference As ISpatialReference, ByVal raster As IRaster) As IRasterDataset
    End Interface

    ''' <summary>Merge writes one grid covering all the rasters appended to raster, at cellSize (the
    ''' first raster's when 0); where they overlap the first one appended wins.</summary>
    Public Class RasterGeometryProc
        Implements IRasterGeometryProc
        ''' <summary>
        ''' format and spatialReference are ignored here: the output is saved the way
        ''' RasterStore.SaveGrid keeps grids and takes the first grid's projection, unlike
        ''' ArcObjects, which writes the named format in the given spatial reference.
        ''' </summary>
        Public Function Merge(ByVal name As String, ByVal workspace As IWorkspace, ByVal format As String, ByVal cellSize As Double, ByVal spatialReference As ISpatialReference, ByVal raster As IRaster) As IRasterDataset Implements IRasterGeometryProc.Merge
            Dim grids As New List(Of GridData)
            For Each pBands As Object In CType(raster, Raster).AppendedBands
                grids.Add(RasterStore.GridOf(pBands))
            Next
            If grids.Count = 0 Then Throw New ArgumentException("No rasters to merge.")
            Dim cs As Double = If(cellSize > 0, cellSize, grids(0).CellSize)
            Dim x0 As Double = grids(0).XLL, y0 As Double = grids(0).YLL, x1 As Double = grids(0).XMax, y1 As Double = grids(0).YMax
            Dim bInteger As Boolean = True
            For Each g As GridData In grids
                x0 = Math.Min(x0, g.XLL) : y0 = Math.Min(y0, g.YLL) : x1 = Math.Max(x1, g.XMax) : y1 = Math.Max(y1, g.YMax)
                bInteger = bInteger AndAlso g.IsInteger
            Next
            Dim frame As New GridData(Math.Max(1, CInt(Math.Ceiling((x1 - x0) / cs - 0.000001))), Math.Max(1, CInt(Math.Ceiling((y1 - y0) / cs - 0.000001))), x0, y0, cs)
            frame.Prj = grids(0).Prj
            Dim out As GridData = frame.EmptyCopy(bInteger)
            For r As Integer = 0 To out.NRows - 1
                For c As Integer = 0 To out.NCols - 1
                    Dim v As Double = Double.NaN
                    For Each g As GridData In grids
                        v = g.ValueAt(out.XOf(c), out.YOf(r))
                        If Not Double.IsNaN(v) Then Exit For
                    Next
                    out.Values(r, c) = v
                Next
            Next
            Return RasterStore.SaveGrid(out, name, workspace)
        End Function
    End Class

    Public Class RasterGeometryProcClass
        Inherits RasterGeometryProc
    End Class

    Public Class RasterClass
        Inherits Raster
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geodatabase

    Public Interface IEnumDatasetName
        Function [Next]() As IDatasetName
        Sub Reset()
    End Interface

    ''' <summary>The names of the datasets of an enumeration.</summary>
    Public Class EnumDatasetName
        Implements IEnumDatasetName
        Private ReadOnly m_Datasets As IEnumDataset
        Public Sub New(ByVal pDatasets As IEnumDataset)
            m_Datasets = pDatasets
        End Sub
        Public Function [Next]() As IDatasetName Implements IEnumDatasetName.Next
            Dim pDataset As IDataset = m_Datasets.Next
            If pDataset Is Nothing Then Return Nothing
            Return CType(pDataset.FullName, IDatasetName)
        End Function
        Public Sub Reset() Implements IEnumDatasetName.Reset
            m_Datasets.Reset()
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.esriSystem

    ''' <summary>
    ''' No members in this stub, unlike the ArcObjects interface, which creates and finds names from
    ''' strings.
    ''' </summary>
    Public Interface INameFactory
    End Interface

    Public Class NameFactory
        Implements INameFactory
    End Class

End Namespace
