' Stand-in for ArcObjects (ESRI.ArcGIS.GeoAnalyst): the raster analysis environment and the
' conversion, math, maker and surface operators. Every operator is also its environment
' (IRasterAnalysisEnvironment); results are temporary rasters held in memory.

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst

Namespace ESRI.ArcGIS.GeoAnalyst

    ''' <summary>
    ''' Imitates the GeoAnalyst raster operators on grids held in memory. Each operator class
    ''' inherits RasterAnalysis, which keeps cell size, extent, snap raster, mask, output workspace
    ''' and spatial reference; a new instance copies the shared default set by
    ''' SetAsNewDefaultEnvironment, and RestoreToPreviousDefaultEnvironment pops a stack of earlier
    ''' defaults. An operation calls MakeFrame to lay out the output grid from its inputs and
    ''' settings, InputOn to put each input on that grid, and Result to apply the mask and wrap the
    ''' grid as a temporary raster. CellWise chains these three steps for cell-by-cell arithmetic,
    ''' and a RasterDescriptor input has the cells outside its where-clause selection set to NoData
    ''' before use.
    ''' </summary>
    Public Enum esriGeoAnalysisStatisticsEnum
        esriGeoAnalysisStatsMaximum = 0
        esriGeoAnalysisStatsMinority = 1
    End Enum

    Public Enum esriGeoAnalysisSlopeEnum
        esriGeoAnalysisSlopePercentrise = 0
    End Enum

    Public Enum esriRasterEnvSettingEnum
        esriRasterEnvIntersectionOf = 0
        esriRasterEnvMinOf = 1
        esriRasterEnvValue = 2
    End Enum

    Public Interface IConversionOp
        Function RasterDataToLineFeatureData(ByVal geoDataset As Object, ByVal outWorkspace As Object, ByVal outName As String, Optional ByVal zeroAsBackground As Object = Nothing, Optional ByVal weedOutput As Object = Nothing, Optional ByVal minDangle As Object = Nothing) As IGeoDataset
        Function RasterDataToPointFeatureData(ByVal geoDataset As Object, ByVal outWorkspace As Object, ByVal outName As String) As IGeoDataset
        Function RasterDataToPolygonFeatureData(ByVal geoDataset As Object, ByVal outWorkspace As Object, ByVal outName As String, Optional ByVal weedOutput As Object = Nothing) As IGeoDataset
        Function ToRasterDataset(ByVal geoDataset As Object, ByVal format As String, ByVal outWorkspace As Object, ByVal outName As String) As IRasterDataset
    End Interface

    Public Interface IRasterAnalysisEnvironment
        Property DefaultOutputRasterPrefix() As String
        Property DefaultOutputVectorPrefix() As String
        Sub GetCellSize(ByRef envType As esriRasterEnvSettingEnum, ByRef cellSize As Object)
        Sub GetExtent(ByRef envType As esriRasterEnvSettingEnum, ByRef extent As Object)
        Property Mask() As Object
        Property OutSpatialReference() As ISpatialReference
        Property OutWorkspace() As IWorkspace
        Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal cellSizeProvider As Object = Nothing)
        Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal extentProvider As Object = Nothing, Optional ByVal snapRasterData As Object = Nothing)
        Property VerifyType() As Object
        Sub RestoreToPreviousDefaultEnvironment()
        Sub SetAsNewDefaultEnvironment()
        Sub Reset()
    End Interface

    Public Interface IFeatureClassDescriptor
        Sub Create(ByVal featureClass As Object, ByVal queryFilter As IQueryFilter, ByVal fieldName As String)
    End Interface

    Public Interface IMathSupportOp
        Function Divide(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset
        Function Float(ByVal geoDataset As Object) As IGeoDataset
        Function Int(ByVal geoDataset As Object) As IGeoDataset
        Function Minus(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset
        Function Plus(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset
        Function Times(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset
    End Interface

    Public Interface IRasterConvertHelper
        Function ToRaster1(ByVal inputFeatures As Object, ByVal format As String, ByVal environment As IRasterAnalysisEnvironment) As IGeoDataset
    End Interface

    Public Interface IRasterDescriptor
        Sub Create(ByVal raster As Object, ByVal queryFilter As IQueryFilter, ByVal fieldName As String)
    End Interface

    Public Interface IRasterMakerOp
        Function MakeConstant(ByVal constantValue As Double, ByVal bInteger As Boolean) As IGeoDataset
    End Interface

    Public Interface ISurfaceOp
        Function Slope(ByVal geoDataset As Object, ByVal slopeType As esriGeoAnalysisSlopeEnum, Optional ByVal zFactor As Object = Nothing) As IGeoDataset
    End Interface

    ''' <summary>
    ''' The raster analysis environment (cell size, extent, mask, output workspace and spatial
    ''' reference), and the base of every operator. An output has the cells of the first raster input,
    ''' over the intersection of the inputs' extents, unless the environment sets a cell size or extent;
    ''' other inputs are sampled at its cell centres.
    ''' </summary>
    Public Class RasterAnalysis
        Implements IRasterAnalysisEnvironment, stdole.IUnknown

        Private Shared s_Default As RasterAnalysis
        Private Shared ReadOnly s_Previous As New Stack(Of RasterAnalysis)

        Private m_CellSizeType As esriRasterEnvSettingEnum = esriRasterEnvSettingEnum.esriRasterEnvIntersectionOf
        Private m_bCellSizeSet As Boolean
        Private m_CellSize As Object
        Private m_ExtentType As esriRasterEnvSettingEnum
        Private m_bExtentSet As Boolean
        Private m_Extent As Object
        Private m_Snap As Object
        Private m_Mask As Object
        Private m_OutWorkspace As IWorkspace
        Private m_OutSR As ISpatialReference

        ''' <summary>A new environment starts from the default one (SetAsNewDefaultEnvironment).</summary>
        Public Sub New()
            If s_Default IsNot Nothing Then CopyFrom(s_Default)
        End Sub

        Private Sub CopyFrom(ByVal e As RasterAnalysis)
            m_CellSizeType = e.m_CellSizeType
            m_bCellSizeSet = e.m_bCellSizeSet
            m_CellSize = e.m_CellSize
            m_ExtentType = e.m_ExtentType
            m_bExtentSet = e.m_bExtentSet
            m_Extent = e.m_Extent
            m_Snap = e.m_Snap
            m_Mask = e.m_Mask
            m_OutWorkspace = e.m_OutWorkspace
            m_OutSR = e.m_OutSR
        End Sub

        Public Property DefaultOutputRasterPrefix() As String = "" Implements IRasterAnalysisEnvironment.DefaultOutputRasterPrefix
        Public Property DefaultOutputVectorPrefix() As String = "" Implements IRasterAnalysisEnvironment.DefaultOutputVectorPrefix
        Public Property VerifyType() As Object Implements IRasterAnalysisEnvironment.VerifyType

        Public Sub GetCellSize(ByRef envType As esriRasterEnvSettingEnum, ByRef cellSize As Object) Implements IRasterAnalysisEnvironment.GetCellSize
            envType = m_CellSizeType
            cellSize = m_CellSize
        End Sub

        Public Sub GetExtent(ByRef envType As esriRasterEnvSettingEnum, ByRef extent As Object) Implements IRasterAnalysisEnvironment.GetExtent
            envType = m_ExtentType
            extent = m_Extent
        End Sub

        Public Property Mask() As Object Implements IRasterAnalysisEnvironment.Mask
            Get
                Return m_Mask
            End Get
            Set(ByVal value As Object)
                m_Mask = value
            End Set
        End Property

        Public Property OutSpatialReference() As ISpatialReference Implements IRasterAnalysisEnvironment.OutSpatialReference
            Get
                Return m_OutSR
            End Get
            Set(ByVal value As ISpatialReference)
                m_OutSR = value
            End Set
        End Property

        Public Property OutWorkspace() As IWorkspace Implements IRasterAnalysisEnvironment.OutWorkspace
            Get
                Return m_OutWorkspace
            End Get
            Set(ByVal value As IWorkspace)
                m_OutWorkspace = value
            End Set
        End Property

        ''' <summary>The output cell size: a number or a raster's (esriRasterEnvValue), or the smallest of the inputs' (esriRasterEnvMinOf).</summary>
        Public Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal cellSizeProvider As Object = Nothing) Implements IRasterAnalysisEnvironment.SetCellSize
            m_CellSizeType = envType
            m_CellSize = cellSizeProvider
            m_bCellSizeSet = True
        End Sub

        ''' <summary>The output extent: an envelope, raster or feature class (esriRasterEnvValue or esriRasterEnvIntersectionOf), aligned to the cells of snapRasterData when given.</summary>
        Public Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, Optional ByVal extentProvider As Object = Nothing, Optional ByVal snapRasterData As Object = Nothing) Implements IRasterAnalysisEnvironment.SetExtent
            m_ExtentType = envType
            m_Extent = If(TypeOf extentProvider Is Reflection.Missing, Nothing, extentProvider)
            m_Snap = If(TypeOf snapRasterData Is Reflection.Missing, Nothing, snapRasterData)
            m_bExtentSet = True
        End Sub

        Public Sub SetAsNewDefaultEnvironment() Implements IRasterAnalysisEnvironment.SetAsNewDefaultEnvironment
            s_Previous.Push(s_Default)
            s_Default = New RasterAnalysis
            s_Default.CopyFrom(Me)
        End Sub

        ''' <summary>Back to the settings of a new environment with no default set.</summary>
        Public Sub Reset() Implements IRasterAnalysisEnvironment.Reset
            CopyFrom(New RasterAnalysis(True))
        End Sub

        Private Sub New(ByVal bBlank As Boolean)
        End Sub

        Public Sub RestoreToPreviousDefaultEnvironment() Implements IRasterAnalysisEnvironment.RestoreToPreviousDefaultEnvironment
            s_Default = If(s_Previous.Count > 0, s_Previous.Pop(), Nothing)
        End Sub

        ''' <summary>True for a number given where a raster may stand.</summary>
        Friend Shared Function IsConstant(ByVal o As Object) As Boolean
            Return o IsNot Nothing AndAlso (TypeOf o Is Double OrElse TypeOf o Is Single OrElse TypeOf o Is Integer OrElse TypeOf o Is Short OrElse TypeOf o Is Long OrElse TypeOf o Is Decimal OrElse TypeOf o Is Byte)
        End Function

        ''' <summary>The cells of a raster input (raster, dataset, descriptor, path).</summary>
        Friend Shared Function RasterGridOf(ByVal o As Object) As GridData
            If TypeOf o Is RasterDescriptor Then Return CType(o, RasterDescriptor).SelectedCells()
            Return RasterStore.GridOf(o)
        End Function

        ''' <summary>{xmin, ymin, xmax, ymax} of an envelope, raster or feature input.</summary>
        Private Shared Function ExtentOf(ByVal o As Object) As Double()
            If TypeOf o Is IEnvelope Then
                Dim e As IEnvelope = CType(o, IEnvelope)
                Return New Double() {e.XMin, e.YMin, e.XMax, e.YMax}
            End If
            If RasterFeatures.IsFeatureInput(o) Then Return RasterFeatures.FeatureExtent(o)
            Dim g As GridData = RasterGridOf(o)
            Return New Double() {g.XLL, g.YLL, g.XMax, g.YMax}
        End Function

        ''' <summary>The empty output grid for the inputs (rasters, feature inputs, numbers) under this environment.</summary>
        Friend Function MakeFrame(ByVal ParamArray inputs As Object()) As GridData
            Dim grids As New List(Of GridData)
            Dim ext As Double() = Nothing
            Dim sPrj As String = ""
            For Each o As Object In inputs
                If o Is Nothing OrElse IsConstant(o) Then Continue For
                Dim e As Double()
                If RasterFeatures.IsFeatureInput(o) Then
                    e = RasterFeatures.FeatureExtent(o)
                    If sPrj = "" Then sPrj = RasterFeatures.FeaturePrj(o)
                Else
                    Dim g As GridData = RasterGridOf(o)
                    grids.Add(g)
                    e = New Double() {g.XLL, g.YLL, g.XMax, g.YMax}
                    If sPrj = "" Then sPrj = g.Prj
                End If
                If ext Is Nothing Then
                    ext = e
                Else
                    ext = New Double() {Math.Max(ext(0), e(0)), Math.Max(ext(1), e(1)), Math.Min(ext(2), e(2)), Math.Min(ext(3), e(3))}
                End If
            Next
            If m_bExtentSet AndAlso m_Extent IsNot Nothing Then ext = ExtentOf(m_Extent)
            If ext Is Nothing Then Throw New ArgumentException("No raster input and no extent for the output.")
            Dim first As GridData = If(grids.Count > 0, grids(0), Nothing)
            Dim cs As Double = If(first Is Nothing, 0, first.CellSize)
            If m_bCellSizeSet Then
                If m_CellSizeType = esriRasterEnvSettingEnum.esriRasterEnvValue AndAlso m_CellSize IsNot Nothing Then
                    cs = If(IsConstant(m_CellSize), CDbl(m_CellSize), RasterGridOf(m_CellSize).CellSize)
                ElseIf m_CellSizeType = esriRasterEnvSettingEnum.esriRasterEnvMinOf AndAlso grids.Count > 0 Then
                    For Each g As GridData In grids
                        cs = Math.Min(cs, g.CellSize)
                    Next
                End If
            End If
            ' With no raster input and no cell size setting, the cell size is the shorter side of
            ' the extent divided by 250, as in Spatial Analyst, but this stub never lets it fall
            ' below 1: an extent 100 wide and 50 high gets cells of 1 here, not 0.2.
            If cs <= 0 Then cs = Math.Max(Math.Min(ext(2) - ext(0), ext(3) - ext(1)) / 250, 1)
            Dim snap As GridData = first
            If m_Snap IsNot Nothing AndAlso Not IsConstant(m_Snap) Then snap = RasterGridOf(m_Snap)
            Dim x0 As Double = ext(0), y0 As Double = ext(1), x1 As Double = ext(2), y1 As Double = ext(3)
            If snap IsNot Nothing Then
                x0 = snap.XLL + Math.Floor((ext(0) - snap.XLL) / cs + 0.000001) * cs
                y0 = snap.YLL + Math.Floor((ext(1) - snap.YLL) / cs + 0.000001) * cs
                x1 = snap.XLL + Math.Ceiling((ext(2) - snap.XLL) / cs - 0.000001) * cs
                y1 = snap.YLL + Math.Ceiling((ext(3) - snap.YLL) / cs - 0.000001) * cs
            End If
            Dim frame As New GridData(Math.Max(1, CInt(Math.Round((x1 - x0) / cs))), Math.Max(1, CInt(Math.Round((y1 - y0) / cs))), x0, y0, cs)
            frame.Prj = If(m_OutSR IsNot Nothing, GeometryConvert.PrjOf(m_OutSR), sPrj)
            If frame.Prj = "" AndAlso first IsNot Nothing Then frame.Prj = first.Prj
            Return frame
        End Function

        ''' <summary>An input on the cells of frame: a raster sampled, features burnt in, a number spread over all cells.</summary>
        Friend Function InputOn(ByVal o As Object, ByVal frame As GridData) As GridData
            If IsConstant(o) Then
                Dim g As GridData = frame.EmptyCopy(CDbl(o) = Math.Round(CDbl(o)) AndAlso Not TypeOf o Is Double AndAlso Not TypeOf o Is Single)
                For r As Integer = 0 To g.NRows - 1
                    For c As Integer = 0 To g.NCols - 1
                        g.Values(r, c) = CDbl(o)
                    Next
                Next
                Return g
            End If
            If RasterFeatures.IsFeatureInput(o) Then Return RasterFeatures.Rasterize(o, frame)
            Return RasterCompute.OnFrame(RasterGridOf(o), frame)
        End Function

        ''' <summary>The result raster of grid g: the environment's mask applied, held as a temporary dataset of the output workspace.</summary>
        Friend Function Result(ByVal g As GridData) As Raster
            If m_Mask IsNot Nothing Then
                Dim m As GridData = InputOn(m_Mask, g)
                For r As Integer = 0 To g.NRows - 1
                    For c As Integer = 0 To g.NCols - 1
                        If Double.IsNaN(m.Values(r, c)) Then g.Values(r, c) = Double.NaN
                    Next
                Next
            End If
            Return CType(RasterDataset.Temporary(g, m_OutWorkspace).CreateDefaultRaster(), Raster)
        End Function

        ''' <summary>A cell-by-cell operation: f gets the inputs' cell values (NaN for NoData) and gives the output's (NaN for NoData).</summary>
        Friend Function CellWise(ByVal inputs As Object(), ByVal bInteger As Boolean, ByVal f As Func(Of Double(), Double)) As Raster
            Dim frame As GridData = MakeFrame(inputs)
            Dim grids(inputs.Length - 1) As GridData
            For k As Integer = 0 To inputs.Length - 1
                grids(k) = InputOn(inputs(k), frame)
            Next
            Dim out As GridData = frame.EmptyCopy(bInteger)
            Dim vals(inputs.Length - 1) As Double
            For r As Integer = 0 To frame.NRows - 1
                For c As Integer = 0 To frame.NCols - 1
                    For k As Integer = 0 To inputs.Length - 1
                        vals(k) = grids(k).Values(r, c)
                    Next
                    Dim v As Double = f(vals)
                    If bInteger AndAlso Not Double.IsNaN(v) Then v = Math.Truncate(v)
                    out.Values(r, c) = v
                Next
            Next
            Return Result(out)
        End Function

        ''' <summary>True when every raster input holds whole numbers (numbers count by their own type).</summary>
        Friend Shared Function AllInteger(ByVal ParamArray inputs As Object()) As Boolean
            For Each o As Object In inputs
                If IsConstant(o) Then
                    If TypeOf o Is Double OrElse TypeOf o Is Single OrElse TypeOf o Is Decimal Then Return False
                ElseIf Not RasterFeatures.IsFeatureInput(o) AndAlso Not RasterGridOf(o).IsInteger Then
                    Return False
                End If
            Next
            Return True
        End Function
    End Class

    Public Class RasterAnalysisClass
        Inherits RasterAnalysis
    End Class

    ''' <summary>Feature and raster conversion.</summary>
    Public Class RasterConversionOp
        Inherits RasterAnalysis
        Implements IConversionOp

        ''' <summary>One polyline feature class: a line per value joining its neighbouring cells.</summary>
        Public Function RasterDataToLineFeatureData(ByVal geoDataset As Object, ByVal outWorkspace As Object, ByVal outName As String, Optional ByVal zeroAsBackground As Object = Nothing, Optional ByVal weedOutput As Object = Nothing, Optional ByVal minDangle As Object = Nothing) As IGeoDataset Implements IConversionOp.RasterDataToLineFeatureData
            ' weedOutput and minDangle are never read here, unlike ArcObjects, where they control
            ' generalizing the lines and dropping short dangles.
            Dim g As GridData = RasterGridOf(geoDataset)
            If CBool(If(zeroAsBackground, False)) Then
                g = g.Clone()
                For r As Integer = 0 To g.NRows - 1
                    For c As Integer = 0 To g.NCols - 1
                        If g.Values(r, c) = 0 Then g.Values(r, c) = Double.NaN
                    Next
                Next
            End If
            Return CType(RasterFeatures.ToLines(g, outWorkspace, outName), IGeoDataset)
        End Function

        ''' <summary>A point feature class: a point at the centre of each cell with data.</summary>
        Public Function RasterDataToPointFeatureData(ByVal geoDataset As Object, ByVal outWorkspace As Object, ByVal outName As String) As IGeoDataset Implements IConversionOp.RasterDataToPointFeatureData
            Return CType(RasterFeatures.ToPoints(RasterGridOf(geoDataset), outWorkspace, outName), IGeoDataset)
        End Function

        ''' <summary>A polygon feature class (ID, GRIDCODE): one feature per value, the union of its cells.</summary>
        Public Function RasterDataToPolygonFeatureData(ByVal geoDataset As Object, ByVal outWorkspace As Object, ByVal outName As String, Optional ByVal weedOutput As Object = Nothing) As IGeoDataset Implements IConversionOp.RasterDataToPolygonFeatureData
            ' weedOutput is never read here, unlike ArcObjects, where it controls generalizing the
            ' polygon outlines.
            Return CType(RasterFeatures.ToPolygons(RasterGridOf(geoDataset), outWorkspace, outName), IGeoDataset)
        End Function

        ''' <summary>A raster (features burnt in under this environment, or a raster copied) saved as outName in outWorkspace.</summary>
        Public Function ToRasterDataset(ByVal geoDataset As Object, ByVal format As String, ByVal outWorkspace As Object, ByVal outName As String) As IRasterDataset Implements IConversionOp.ToRasterDataset
            ' format is never read here, unlike ArcObjects, which writes the dataset in the named
            ' format (such as GRID or TIFF).
            Dim frame As GridData = MakeFrame(geoDataset)
            Dim g As GridData = Result(InputOn(geoDataset, frame)).Grid
            Return RasterStore.SaveGrid(g, outName, outWorkspace)
        End Function
    End Class

    Public Class FeatureClassDescriptor
        Implements IFeatureClassDescriptor, IGeoDataset
        Friend m_FeatureClass As IFeatureClass
        Friend m_Filter As IQueryFilter
        Friend m_Field As String = ""

        ''' <summary>The features of featureClass that pass queryFilter, with their values taken from fieldName.</summary>
        Public Sub Create(ByVal featureClass As Object, ByVal queryFilter As IQueryFilter, ByVal fieldName As String) Implements IFeatureClassDescriptor.Create
            m_FeatureClass = CType(featureClass, IFeatureClass)
            m_Filter = queryFilter
            m_Field = If(fieldName, "")
        End Sub

        ''' <summary>The feature class's extent and spatial reference.</summary>
        Public ReadOnly Property Extent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(m_FeatureClass, IGeoDataset).Extent
            End Get
        End Property
        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(m_FeatureClass, IGeoDataset).SpatialReference
            End Get
        End Property
    End Class

    Public Class FeatureClassDescriptorClass
        Inherits FeatureClassDescriptor
    End Class

    ''' <summary>The cells of a raster whose attribute row passes a where clause on a field (Value).</summary>
    Public Class RasterDescriptor
        Implements IRasterDescriptor
        Private m_Raster As Object
        Private m_Filter As IQueryFilter
        Private m_Field As String = "Value"

        Public Sub Create(ByVal raster As Object, ByVal queryFilter As IQueryFilter, ByVal fieldName As String) Implements IRasterDescriptor.Create
            m_Raster = raster
            m_Filter = queryFilter
            If fieldName <> "" Then m_Field = fieldName
        End Sub

        ''' <summary>The raster's cells with those outside the selection set to NoData.</summary>
        Friend Function SelectedCells() As GridData
            Dim g As GridData = RasterStore.GridOf(m_Raster).Clone()
            If m_Filter Is Nothing OrElse m_Filter.WhereClause = "" Then Return g
            Dim values As New HashSet(Of Double)
            For Each v As Double In g.Values
                If Not Double.IsNaN(v) Then values.Add(v)
            Next
            Dim keep As HashSet(Of Double) = RasterStore.ValuesWhere(values, m_Filter.WhereClause, m_Field)
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    If Not keep.Contains(g.Values(r, c)) Then g.Values(r, c) = Double.NaN
                Next
            Next
            Return g
        End Function
    End Class

    Public Class RasterConvertHelper
        Implements IRasterConvertHelper

        ''' <summary>Features (a feature class or descriptor) or a raster turned into a raster under the given environment.</summary>
        Public Function ToRaster1(ByVal inputFeatures As Object, ByVal format As String, ByVal environment As IRasterAnalysisEnvironment) As IGeoDataset Implements IRasterConvertHelper.ToRaster1
            ' format is never read here, unlike ArcObjects, where it names the output raster
            ' format.
            Dim pEnv As RasterAnalysis = If(TryCast(environment, RasterAnalysis), New RasterAnalysis)
            Dim frame As GridData = pEnv.MakeFrame(inputFeatures)
            Return pEnv.Result(pEnv.InputOn(inputFeatures, frame))
        End Function
    End Class

    Public Class RasterConvertHelperClass
        Inherits RasterConvertHelper
    End Class

    Public Class RasterMakerOp
        Inherits RasterAnalysis
        Implements IRasterMakerOp

        ''' <summary>A raster of one value over the environment's extent and cell size.</summary>
        Public Function MakeConstant(ByVal constantValue As Double, ByVal bInteger As Boolean) As IGeoDataset Implements IRasterMakerOp.MakeConstant
            Dim g As GridData = MakeFrame().EmptyCopy(bInteger)
            Dim v As Double = If(bInteger, Math.Truncate(constantValue), constantValue)
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    g.Values(r, c) = v
                Next
            Next
            Return Result(g)
        End Function
    End Class

    ''' <summary>Arithmetic of rasters and numbers, cell by cell (NoData in, NoData out; division by 0 gives NoData).</summary>
    Public Class RasterMathSupportOp
        Inherits RasterAnalysis
        Implements IMathSupportOp

        Public Function Divide(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset Implements IMathSupportOp.Divide
            Return CellWise(New Object() {geoDataset1, geoDataset2}, False, Function(v) If(v(1) = 0, Double.NaN, v(0) / v(1)))
        End Function

        Public Function Float(ByVal geoDataset As Object) As IGeoDataset Implements IMathSupportOp.Float
            Return CellWise(New Object() {geoDataset}, False, Function(v) v(0))
        End Function

        Public Function Int(ByVal geoDataset As Object) As IGeoDataset Implements IMathSupportOp.Int
            Return CellWise(New Object() {geoDataset}, True, Function(v) v(0))
        End Function

        Public Function Minus(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset Implements IMathSupportOp.Minus
            Return CellWise(New Object() {geoDataset1, geoDataset2}, AllInteger(geoDataset1, geoDataset2), Function(v) v(0) - v(1))
        End Function

        Public Function Plus(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset Implements IMathSupportOp.Plus
            Return CellWise(New Object() {geoDataset1, geoDataset2}, AllInteger(geoDataset1, geoDataset2), Function(v) v(0) + v(1))
        End Function

        Public Function Times(ByVal geoDataset1 As Object, ByVal geoDataset2 As Object) As IGeoDataset Implements IMathSupportOp.Times
            Return CellWise(New Object() {geoDataset1, geoDataset2}, AllInteger(geoDataset1, geoDataset2), Function(v) v(0) * v(1))
        End Function
    End Class

    Public Class RasterMathSupportOpClass
        Inherits RasterMathSupportOp
    End Class

    Public Class RasterSurfaceOp
        Inherits RasterAnalysis
        Implements ISurfaceOp

        ''' <summary>Slope in percent rise, elevations multiplied by zFactor (1 when not given).</summary>
        Public Function Slope(ByVal geoDataset As Object, ByVal slopeType As esriGeoAnalysisSlopeEnum, Optional ByVal zFactor As Object = Nothing) As IGeoDataset Implements ISurfaceOp.Slope
            ' slopeType is never read, so the result is percent rise for any value passed;
            ' ArcObjects also offers slope in degrees.
            Dim frame As GridData = MakeFrame(geoDataset)
            Dim z As Double = If(zFactor Is Nothing OrElse TypeOf zFactor Is Reflection.Missing, 1.0, CDbl(zFactor))
            Return Result(RasterCompute.Slope(InputOn(geoDataset, frame), False, z))
        End Function
    End Class

End Namespace
