' Stand-in for ArcObjects (ESRI.ArcGIS.DataSourcesRaster): rasters, raster datasets, bands, pixel
' blocks and the folder raster workspace. The cells live in memory (GridData, see RasterStore.vb).

Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.DataSourcesRaster

    Public Interface IRasterBand
        ReadOnly Property AttributeTable() As ITable
        Sub HasTable(ByRef bHasTable As Boolean)
        ReadOnly Property RasterDataset() As IRasterDataset
        ReadOnly Property Statistics() As IRasterStatistics
    End Interface

    Public Interface IRasterBandCollection
        Function Item(ByVal index As Integer) As IRasterBand
        ReadOnly Property Count() As Integer
        Sub AppendBands(ByVal bands As Object)
        Function SaveAs(ByVal name As String, ByVal workspace As Object, ByVal format As String) As IDataset
    End Interface

    Public Interface IRasterProps
        ReadOnly Property Extent() As IEnvelope
        ReadOnly Property IsInteger() As Boolean
        ReadOnly Property Height() As Integer
        ReadOnly Property MeanCellSize() As IPnt
        ReadOnly Property PixelType() As rstPixelType
        ReadOnly Property Width() As Integer
        ReadOnly Property NoDataValue() As Object
        ReadOnly Property SpatialReference() As ISpatialReference
    End Interface

    Public Interface IRasterStatistics
        ReadOnly Property Maximum() As Double
        ReadOnly Property Mean() As Double
        ReadOnly Property Minimum() As Double
        ReadOnly Property StandardDeviation() As Double
    End Interface

    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal name As String) As IRasterDataset
    End Interface

    Public Interface IRasterWorkspace2
        Function OpenRasterDataset(ByVal name As String) As IRasterDataset
    End Interface

    Public Interface IRawPixels
        Function CreatePixelBlock(ByVal size As IPnt) As IPixelBlock
        Sub Read(ByVal tlc As IPnt, ByVal block As IPixelBlock)
        Sub Write(ByVal tlc As IPnt, ByVal block As IPixelBlock)
        Function AcquireCache() As Object
        Sub ReturnCache(ByVal cache As Object)
    End Interface

    Public Interface ITemporaryDataset
        Function MakePermanentAs(ByVal name As String, ByVal workspace As Object, ByVal format As String) As IDataset
    End Interface

    Public Interface IPixelBlock3
        Function GetVal(ByVal plane As Integer, ByVal x As Integer, ByVal y As Integer) As Object
    End Interface

    Public Interface IPixelBlockCursor
        Sub InitByRawPixels(ByVal rawPixels As IRawPixels, ByVal blockWidth As Integer, ByVal blockHeight As Integer)
        Function NextBlock(ByRef left As Integer, ByRef top As Integer, ByRef width As Integer, ByRef height As Integer) As IPixelBlock
    End Interface

    Public Interface IRaster2
    End Interface

    Public Interface IRasterDataset3
    End Interface

    Public Class DblPnt
        Implements IPnt
        Public Property X() As Double Implements IPnt.X
        Public Property Y() As Double Implements IPnt.Y
        Public Sub SetCoords(ByVal dX As Double, ByVal dY As Double) Implements IPnt.SetCoords
            X = dX
            Y = dY
        End Sub
    End Class

    ''' <summary>A raster: the cells of a dataset or the result of an operation.</summary>
    Public Class Raster
        Implements IRaster, IRaster2, IRasterProps, IRasterBandCollection, IGeoDataset, ISaveAs

        Friend m_Grid As GridData
        Friend m_Source As RasterDataset
        Private m_SR As ISpatialReference

        Public Sub New()
        End Sub

        Friend Sub New(ByVal g As GridData, ByVal pSource As RasterDataset)
            m_Grid = g
            m_Source = pSource
        End Sub

        ''' <summary>The cells (a raster of a dataset shares the dataset's cells).</summary>
        Friend Overridable ReadOnly Property Grid() As GridData
            Get
                If m_Grid Is Nothing AndAlso m_Source IsNot Nothing Then m_Grid = m_Source.Grid
                Return m_Grid
            End Get
        End Property

        ''' <summary>The dataset behind the raster: a temporary one for the result of an operation.</summary>
        Friend ReadOnly Property Dataset() As RasterDataset
            Get
                If m_Source Is Nothing Then m_Source = RasterDataset.Temporary(Grid, Nothing)
                Return m_Source
            End Get
        End Property

        Public Function Item(ByVal index As Integer) As IRasterBand Implements IRasterBandCollection.Item
            ' index is ignored, and every call gives a new band over the same single grid;
            ' ArcObjects returns the band at that position.
            Return New RasterBand(Me)
        End Function

        ''' <summary>Bands of other datasets, kept for a merge (RasterGeometryProc.Merge).</summary>
        Friend ReadOnly AppendedBands As New List(Of Object)

        Public Sub AppendBands(ByVal bands As Object) Implements IRasterBandCollection.AppendBands
            ' Count stays 1 and Item never returns these bands, unlike ArcObjects, where appended
            ' bands join the collection and raise Count.
            AppendedBands.Add(bands)
        End Sub

        ''' <summary>Kept as a setting: cells are read at the nearest cell.</summary>
        Public Property ResampleMethod() As rstResamplingTypes Implements IRaster.ResampleMethod

        Private ReadOnly Property IGeoDataset_Extent() As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(Me, IRasterProps).Extent
            End Get
        End Property

        Public ReadOnly Property Count() As Integer Implements IRasterBandCollection.Count
            Get
                Return 1
            End Get
        End Property

        ''' <summary>Writes the cells as grid name in a folder raster workspace or a personal geodatabase (format is not looked at).</summary>
        Public Function SaveAs(ByVal name As String, ByVal workspace As Object, ByVal format As String) As IDataset Implements ISaveAs.SaveAs, IRasterBandCollection.SaveAs
            Return RasterStore.SaveGrid(Grid, name, workspace)
        End Function

        Public ReadOnly Property Extent() As IEnvelope Implements IRasterProps.Extent
            Get
                Dim g As GridData = Grid
                Dim pEnv As IEnvelope = New Envelope
                pEnv.PutCoords(g.XLL, g.YLL, g.XMax, g.YMax)
                Return pEnv
            End Get
        End Property

        Public ReadOnly Property IsInteger() As Boolean Implements IRasterProps.IsInteger
            Get
                Return CType(Me, IRasterProps).PixelType <> rstPixelType.PT_FLOAT AndAlso CType(Me, IRasterProps).PixelType <> rstPixelType.PT_DOUBLE
            End Get
        End Property

        Public ReadOnly Property Height() As Integer Implements IRasterProps.Height
            Get
                Return Grid.NRows
            End Get
        End Property

        Public ReadOnly Property Width() As Integer Implements IRasterProps.Width
            Get
                Return Grid.NCols
            End Get
        End Property

        Public ReadOnly Property MeanCellSize() As IPnt Implements IRasterProps.MeanCellSize
            Get
                Dim pPnt As New DblPnt
                pPnt.SetCoords(Grid.CellSize, Grid.CellSize)
                Return pPnt
            End Get
        End Property

        Public ReadOnly Property PixelType() As rstPixelType Implements IRasterProps.PixelType
            Get
                ' Only PT_LONG or PT_FLOAT is reported, whatever was stored; ArcObjects reports
                ' the dataset's own type, such as PT_UCHAR, PT_SHORT or PT_DOUBLE.
                Return If(Grid.IsInteger, rstPixelType.PT_LONG, rstPixelType.PT_FLOAT)
            End Get
        End Property

        ''' <summary>The NoData value, of the type the pixel blocks hold (Integer or Single).</summary>
        Public ReadOnly Property NoDataValue() As Object Implements IRasterProps.NoDataValue
            Get
                Return Grid.BoxedNoData()
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IRasterProps.SpatialReference
            Get
                If m_SR Is Nothing Then m_SR = GeometryConvert.SpatialReferenceFromPrj(Grid.Prj)
                Return m_SR
            End Get
        End Property

        Private ReadOnly Property IGeoDataset_SpatialReference() As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return SpatialReference
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A grid kept in a folder (workspace path = the folder) or in a personal geodatabase (workspace
    ''' path = the .mdb), or a temporary one held in memory (the result of an operation). A dataset is
    ''' also its own default raster.
    ''' </summary>
    Public Class RasterDataset
        Inherits Raster
        Implements IRasterDataset, IRasterDataset3, IDataset, ITemporaryDataset

        Friend m_sWorkspacePath As String
        Friend m_sName As String
        Friend m_bMdb As Boolean
        Friend m_bTemporary As Boolean
        Private Shared s_Count As Integer

        Friend Sub New(ByVal sWorkspacePath As String, ByVal sName As String, ByVal bMdb As Boolean)
            m_sWorkspacePath = sWorkspacePath.TrimEnd("\"c, "/"c)
            m_sName = sName
            m_bMdb = bMdb
            m_Source = Me
        End Sub

        ''' <summary>A temporary dataset holding g, named in the workspace pWorkspace (or the system's temporary folder).</summary>
        Friend Shared Function Temporary(ByVal g As GridData, ByVal pWorkspace As Object) As RasterDataset
            Dim sPath As String = IO.Path.GetTempPath()
            If TypeOf pWorkspace Is IWorkspace Then sPath = CType(pWorkspace, IWorkspace).PathName
            s_Count += 1
            Dim pDS As New RasterDataset(sPath, "g_tmp" & s_Count, False)
            pDS.m_bTemporary = True
            pDS.m_Grid = g
            RasterStore.RegisterTemporary(pDS)
            Return pDS
        End Function

        Friend Overrides ReadOnly Property Grid() As GridData
            Get
                If m_Grid Is Nothing Then
                    If m_bMdb Then
                        m_Grid = RasterStore.GridFromMdb(m_sWorkspacePath, m_sName)
                    Else
                        m_Grid = RasterStore.ReadGridFile(RasterStore.FileOf(m_sWorkspacePath, m_sName))
                    End If
                End If
                Return m_Grid
            End Get
        End Property

        Public ReadOnly Property CanCopy() As Boolean Implements IRasterDataset.CanCopy
            Get
                Return True
            End Get
        End Property

        Public Function Copy(ByVal name As String, ByVal workspace As Object) As IDataset Implements IRasterDataset.Copy
            Return RasterStore.SaveGrid(Grid, name, workspace)
        End Function

        Public Function CreateDefaultRaster() As IRaster Implements IRasterDataset.CreateDefaultRaster
            Return New Raster(Grid, Me)
        End Function

        ''' <summary>The full path: folder\name or geodatabase.mdb\name.</summary>
        Public ReadOnly Property CompleteName() As String Implements IRasterDataset.CompleteName
            Get
                Return m_sWorkspacePath & "\" & m_sName
            End Get
        End Property

        Public Function MakePermanentAs(ByVal name As String, ByVal workspace As Object, ByVal format As String) As IDataset Implements ITemporaryDataset.MakePermanentAs
            Return RasterStore.SaveGrid(Grid, name, workspace)
        End Function

        Public ReadOnly Property BrowseName() As String Implements IDataset.BrowseName
            Get
                Return m_sName
            End Get
        End Property

        Public ReadOnly Property CanDelete() As Boolean Implements IDataset.CanDelete
            Get
                Return True
            End Get
        End Property

        ''' <summary>Removes the grid from its folder or geodatabase (a temporary one has nothing stored).</summary>
        Public Sub Delete() Implements IDataset.Delete
            If m_bTemporary Then Return
            If m_bMdb Then
                RasterStore.DeleteFromMdb(m_sWorkspacePath, m_sName)
            Else
                RasterStore.DeleteGridFile(RasterStore.FileOf(m_sWorkspacePath, m_sName))
            End If
        End Sub

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Dim pName As New RasterDatasetName
                pName.Name = m_sName
                Dim pWSName As New WorkspaceName
                pWSName.PathName = m_sWorkspacePath
                pWSName.WorkspaceFactoryProgID = If(m_bMdb, "esriDataSourcesGDB.AccessWorkspaceFactory", "esriDataSourcesRaster.RasterWorkspaceFactory")
                pName.WorkspaceName = pWSName
                Return pName
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IDataset.Name
            Get
                Return m_sName
            End Get
        End Property

        Public ReadOnly Property Type() As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTRasterDataset
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return RasterStore.OpenWorkspace(m_sWorkspacePath)
            End Get
        End Property

        ''' <summary>Gives the stored grid a new name.</summary>
        Public Sub Rename(ByVal name As String) Implements IDataset.Rename
            Dim g As GridData = Grid
            Delete()
            m_sName = name
            If Not m_bTemporary Then RasterStore.SaveGrid(g, m_sName, RasterStore.OpenWorkspace(m_sWorkspacePath))
        End Sub
    End Class

    ''' <summary>The name of a raster dataset: its name and its workspace's name.</summary>
    Public Class RasterDatasetName
        Implements IDatasetName, IName
        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName
        Public ReadOnly Property NameString() As Object Implements IName.NameString
            Get
                Return WorkspaceName.PathName & "\" & Name
            End Get
        End Property
        Public Function Open() As Object Implements IName.Open
            Return RasterStore.OpenPath(CStr(NameString))
        End Function
        Public ReadOnly Property Category() As String Implements IDatasetName.Category
            Get
                Return "Raster Dataset"
            End Get
        End Property
    End Class

    ''' <summary>The one band of a raster: its cells, statistics and value attribute table.</summary>
    Public Class RasterBand
        Implements IRasterBand, IRasterProps, IRawPixels

        Friend ReadOnly Owner As Raster

        Friend Sub New(ByVal pOwner As Raster)
            Owner = pOwner
        End Sub

        ''' <summary>The value attribute table (ObjectID, Value, Count) of an integer grid, built from its cells; Nothing for a floating point grid.</summary>
        Public ReadOnly Property AttributeTable() As ITable Implements IRasterBand.AttributeTable
            Get
                If Not Owner.Grid.IsInteger Then Return Nothing
                Return RasterStore.AttributeTableOf(Owner.Grid)
            End Get
        End Property

        Public Sub HasTable(ByRef bHasTable As Boolean) Implements IRasterBand.HasTable
            ' True for every integer grid, because AttributeTable builds the table from the cells
            ' on demand; ArcObjects gives True only when a value attribute table actually exists.
            bHasTable = Owner.Grid.IsInteger
        End Sub

        Public ReadOnly Property RasterDataset() As IRasterDataset Implements IRasterBand.RasterDataset
            Get
                Return Owner.Dataset
            End Get
        End Property

        Public ReadOnly Property Statistics() As IRasterStatistics Implements IRasterBand.Statistics
            Get
                Return New RasterStatistics(Owner.Grid)
            End Get
        End Property

        Private ReadOnly Property Props() As IRasterProps
            Get
                Return Owner
            End Get
        End Property

        Public ReadOnly Property Extent() As IEnvelope Implements IRasterProps.Extent
            Get
                Return Props.Extent
            End Get
        End Property

        Public ReadOnly Property IsInteger() As Boolean Implements IRasterProps.IsInteger
            Get
                Return CType(Me, IRasterProps).PixelType <> rstPixelType.PT_FLOAT AndAlso CType(Me, IRasterProps).PixelType <> rstPixelType.PT_DOUBLE
            End Get
        End Property

        Public ReadOnly Property Height() As Integer Implements IRasterProps.Height
            Get
                Return Props.Height
            End Get
        End Property

        Public ReadOnly Property MeanCellSize() As IPnt Implements IRasterProps.MeanCellSize
            Get
                Return Props.MeanCellSize
            End Get
        End Property

        Public ReadOnly Property PixelType() As rstPixelType Implements IRasterProps.PixelType
            Get
                Return Props.PixelType
            End Get
        End Property

        Public ReadOnly Property Width() As Integer Implements IRasterProps.Width
            Get
                Return Props.Width
            End Get
        End Property

        Public ReadOnly Property NoDataValue() As Object Implements IRasterProps.NoDataValue
            Get
                Return Props.NoDataValue
            End Get
        End Property

        Public ReadOnly Property SpatialReference() As ISpatialReference Implements IRasterProps.SpatialReference
            Get
                Return Props.SpatialReference
            End Get
        End Property

        ''' <summary>A block of size.X columns by size.Y rows (its storage is cut to the grid's size; cells beyond read as NoData).</summary>
        Public Function CreatePixelBlock(ByVal size As IPnt) As IPixelBlock Implements IRawPixels.CreatePixelBlock
            Dim g As GridData = Owner.Grid
            Return New PixelBlock(Math.Min(CInt(size.X), g.NCols), Math.Min(CInt(size.Y), g.NRows), g)
        End Function

        ''' <summary>Copies the cells from column tlc.X, row tlc.Y on into the block (NoData outside the grid).</summary>
        Public Sub Read(ByVal tlc As IPnt, ByVal block As IPixelBlock) Implements IRawPixels.Read
            CType(block, PixelBlock).ReadFrom(Owner.Grid, CInt(tlc.X), CInt(tlc.Y))
        End Sub

        ''' <summary>Copies the block's cells into the grid from column tlc.X, row tlc.Y on (the raster in memory changes).</summary>
        Public Sub Write(ByVal tlc As IPnt, ByVal block As IPixelBlock) Implements IRawPixels.Write
            CType(block, PixelBlock).WriteTo(Owner.Grid, CInt(tlc.X), CInt(tlc.Y))
        End Sub

        Public Function AcquireCache() As Object Implements IRawPixels.AcquireCache
            ' No cache is made: Nothing is returned and ReturnCache does nothing, whereas
            ' ArcObjects hands out a raster cache that is later passed back.
            Return Nothing
        End Function

        Public Sub ReturnCache(ByVal cache As Object) Implements IRawPixels.ReturnCache
        End Sub
    End Class

    ''' <summary>Cells of a band in an array indexed (column, row): Integer for integer grids, Single otherwise.</summary>
    Public Class PixelBlock
        Implements IPixelBlock, IPixelBlock3

        Private m_Values As System.Array
        Private ReadOnly m_NoData As Object

        Friend Sub New(ByVal nCols As Integer, ByVal nRows As Integer, ByVal g As GridData)
            If g.IsInteger Then
                m_Values = New Integer(nCols - 1, nRows - 1) {}
            Else
                m_Values = New Single(nCols - 1, nRows - 1) {}
            End If
            m_NoData = g.BoxedNoData()
        End Sub

        Friend Sub ReadFrom(ByVal g As GridData, ByVal x0 As Integer, ByVal y0 As Integer)
            Dim nCols As Integer = m_Values.GetLength(0), nRows As Integer = m_Values.GetLength(1)
            Dim ints As Integer(,) = TryCast(m_Values, Integer(,))
            Dim sngs As Single(,) = TryCast(m_Values, Single(,))
            For i As Integer = 0 To nCols - 1
                For j As Integer = 0 To nRows - 1
                    Dim v As Double = Double.NaN
                    If g.Inside(y0 + j, x0 + i) Then v = g.Values(y0 + j, x0 + i)
                    If Double.IsNaN(v) Then v = g.NoData
                    If ints IsNot Nothing Then
                        ints(i, j) = CInt(Math.Round(v))
                    ElseIf sngs IsNot Nothing Then
                        sngs(i, j) = CSng(v)
                    Else
                        m_Values.SetValue(v, i, j)
                    End If
                Next
            Next
        End Sub

        Friend Sub WriteTo(ByVal g As GridData, ByVal x0 As Integer, ByVal y0 As Integer)
            For i As Integer = 0 To m_Values.GetLength(0) - 1
                For j As Integer = 0 To m_Values.GetLength(1) - 1
                    If g.Inside(y0 + j, x0 + i) Then
                        Dim v As Double = Convert.ToDouble(m_Values.GetValue(i, j))
                        g.Values(y0 + j, x0 + i) = If(v = g.NoData, Double.NaN, v)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' plane is ignored by the getter and the setter, and by GetVal, so the one array serves
        ''' every plane; ArcObjects keeps one array per band.
        ''' </summary>
        Public Property SafeArray(ByVal plane As Integer) As Object Implements IPixelBlock.SafeArray
            Get
                Return m_Values
            End Get
            Set(ByVal value As Object)
                m_Values = CType(value, System.Array)
            End Set
        End Property

        Public Function GetVal(ByVal plane As Integer, ByVal x As Integer, ByVal y As Integer) As Object Implements IPixelBlock.GetVal, IPixelBlock3.GetVal
            If x < 0 OrElse y < 0 OrElse x >= m_Values.GetLength(0) OrElse y >= m_Values.GetLength(1) Then Return m_NoData
            Return m_Values.GetValue(x, y)
        End Function
    End Class

    ''' <summary>Walks a band block by block, left to right, then top to bottom.</summary>
    Public Class PixelBlockCursor
        Implements IPixelBlockCursor

        Private m_Band As RasterBand
        Private m_BlockWidth, m_BlockHeight, m_Left, m_Top As Integer

        Public Sub InitByRawPixels(ByVal rawPixels As IRawPixels, ByVal blockWidth As Integer, ByVal blockHeight As Integer) Implements IPixelBlockCursor.InitByRawPixels
            m_Band = CType(rawPixels, RasterBand)
            m_BlockWidth = blockWidth
            m_BlockHeight = blockHeight
            m_Left = 0
            m_Top = 0
        End Sub

        ''' <summary>The next block (Nothing after the last), with its position and size.</summary>
        Public Function NextBlock(ByRef left As Integer, ByRef top As Integer, ByRef width As Integer, ByRef height As Integer) As IPixelBlock Implements IPixelBlockCursor.NextBlock
            Dim g As GridData = m_Band.Owner.Grid
            If m_Top >= g.NRows Then Return Nothing
            left = m_Left
            top = m_Top
            width = Math.Min(m_BlockWidth, g.NCols - left)
            height = Math.Min(m_BlockHeight, g.NRows - top)
            Dim pBlock As New PixelBlock(width, height, g)
            pBlock.ReadFrom(g, left, top)
            m_Left += m_BlockWidth
            If m_Left >= g.NCols Then
                m_Left = 0
                m_Top += m_BlockHeight
            End If
            Return pBlock
        End Function
    End Class

    ''' <summary>Minimum, maximum, mean and standard deviation of the cells that hold data.</summary>
    Public Class RasterStatistics
        Implements IRasterStatistics

        Private ReadOnly m_Min, m_Max, m_Mean, m_Std As Double

        Friend Sub New(ByVal g As GridData)
            Dim n As Long = 0, sum As Double = 0, sumSq As Double = 0
            m_Min = Double.MaxValue
            m_Max = Double.MinValue
            For Each v As Double In g.Values
                If Double.IsNaN(v) Then Continue For
                n += 1
                sum += v
                sumSq += v * v
                If v < m_Min Then m_Min = v
                If v > m_Max Then m_Max = v
            Next
            If n = 0 Then
                m_Min = 0
                m_Max = 0
                Return
            End If
            m_Mean = sum / n
            m_Std = Math.Sqrt(Math.Max(0, sumSq / n - m_Mean * m_Mean))
        End Sub

        Public ReadOnly Property Maximum() As Double Implements IRasterStatistics.Maximum
            Get
                Return m_Max
            End Get
        End Property

        Public ReadOnly Property Mean() As Double Implements IRasterStatistics.Mean
            Get
                Return m_Mean
            End Get
        End Property

        Public ReadOnly Property Minimum() As Double Implements IRasterStatistics.Minimum
            Get
                Return m_Min
            End Get
        End Property

        Public ReadOnly Property StandardDeviation() As Double Implements IRasterStatistics.StandardDeviation
            Get
                Return m_Std
            End Get
        End Property
    End Class

    ''' <summary>A folder of grids. PathName ends with a backslash, as the code joins names to it directly.</summary>
    Public Class RasterWorkspace
        Implements IWorkspace, IRasterWorkspace, IRasterWorkspace2

        Friend ReadOnly m_sPath As String

        Friend Sub New(ByVal sPath As String)
            m_sPath = sPath.TrimEnd("\"c, "/"c)
        End Sub

        ''' <summary>The names of the datasets of a type.</summary>
        Public Function DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Return New EnumDatasetName(CType(Me, IWorkspace).Datasets(datasetType))
        End Function

        Public ReadOnly Property PathName() As String Implements IWorkspace.PathName
            Get
                Return m_sPath & "\"
            End Get
        End Property

        ''' <summary>The grids of the folder (for esriDTRasterDataset and esriDTAny).</summary>
        Public Function Datasets(ByVal datasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Dim items As New List(Of IDataset)
            If datasetType = esriDatasetType.esriDTRasterDataset OrElse datasetType = esriDatasetType.esriDTAny Then
                For Each sName As String In RasterStore.NamesInFolder(m_sPath)
                    items.Add(New RasterDataset(m_sPath, sName, False))
                Next
            End If
            Return New EnumDataset(items)
        End Function

        Public Function ConnectionProperties() As IPropertySet Implements IWorkspace.ConnectionProperties
            Dim pPropSet As IPropertySet = New PropertySet
            pPropSet.SetProperty("DATABASE", m_sPath)
            Return pPropSet
        End Function

        ''' <summary>The grid name of the folder; an error when there is none.</summary>
        Public Function OpenRasterDataset(ByVal name As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset, IRasterWorkspace2.OpenRasterDataset
            ' A missing grid raises FileNotFoundException, whereas ArcObjects reports the failure
            ' as a COMException, so code that catches only that exception will miss this one.
            If Not RasterStore.ExistsInFolder(m_sPath, name) Then Throw New FileNotFoundException("The raster dataset " & name & " was not found in " & m_sPath)
            Return New RasterDataset(m_sPath, name, False)
        End Function
    End Class

    <System.Runtime.InteropServices.ProgId("esriDataSourcesRaster.RasterWorkspaceFactory")>
    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory

        ''' <summary>A workspace's connection properties from its path (DATABASE).</summary>
        Public Function ReadConnectionPropertiesFromFile(ByVal fileName As String) As IPropertySet Implements IWorkspaceFactory.ReadConnectionPropertiesFromFile
            Dim pPropertySet As IPropertySet = New PropertySet
            pPropertySet.SetProperty("DATABASE", fileName)
            Return pPropertySet
        End Function

        Public Function IsWorkspace(ByVal fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Return Directory.Exists(RasterStore.LocalPath(fileName))
        End Function

        Public Function Open(ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Return OpenFromFile(CStr(CType(connectionProperties, IPropertySet).GetProperty("DATABASE")), hWnd)
        End Function

        ''' <summary>The folder fileName as a raster workspace (an empty path names the current folder, as
        ''' a relative path does); an error when the folder does not exist.</summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If String.IsNullOrEmpty(fileName) Then fileName = Directory.GetCurrentDirectory()
            ' As in OpenRasterDataset, the failure is a .NET exception rather than the
            ' COMException ArcObjects would raise.
            If Not IsWorkspace(fileName) Then Throw New DirectoryNotFoundException("Not a raster workspace: " & fileName)
            Return New RasterWorkspace(fileName)
        End Function

        ''' <summary>Creates the folder parentDirectory\name.</summary>
        Public Function Create(ByVal parentDirectory As String, ByVal name As String, ByVal connectionProperties As Object, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Directory.CreateDirectory(IO.Path.Combine(RasterStore.LocalPath(parentDirectory), name))
            Dim pName As New WorkspaceName
            pName.PathName = parentDirectory.TrimEnd("\"c, "/"c) & "\" & name
            pName.WorkspaceFactoryProgID = "esriDataSourcesRaster.RasterWorkspaceFactory"
            Return pName
        End Function
    End Class

    Public Class RasterWorkspaceFactoryClass
        Inherits RasterWorkspaceFactory
    End Class

End Namespace
