' Stand-in for ArcObjects raster/vector conversion: features burnt into cells and cells turned into
' features, through the feature workspaces (IFeatureWorkspace) and NetTopologySuite.

Imports System.IO
Imports NG = NetTopologySuite.Geometries
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst

Namespace ESRI.ArcGIS.GeoAnalyst

    ''' <summary>
    ''' Converts between feature classes and GridData cell grids by way of NetTopologySuite
    ''' geometries. Going from features to cells, a feature cursor is read into (geometry, value)
    ''' pairs, and those pairs feed the extent, the .prj lookup and the burning of values into a
    ''' copy of a frame grid. Going from cells to features, cells are grouped by their rounded
    ''' value, or traced down the flow directions. The results are then written out through
    ''' CreateFeatureClass followed by AddFeature, in a shapefile folder or a .mdb workspace picked
    ''' from the path. Any feature class of the same name is deleted first, and its delete error is
    ''' ignored.
    ''' </summary>
    Friend Module RasterFeatures

        ''' <summary>True for a feature class or a feature class descriptor.</summary>
        Friend Function IsFeatureInput(ByVal o As Object) As Boolean
            Return TypeOf o Is IFeatureClass OrElse TypeOf o Is FeatureClassDescriptor
        End Function

        ''' <summary>The features of a feature class or descriptor as (geometry, value) pairs; the value is the descriptor's field or the ObjectID.</summary>
        Private Function FeatureValues(ByVal o As Object) As List(Of KeyValuePair(Of NG.Geometry, Object))
            Dim pFC As IFeatureClass, pFilter As IQueryFilter = Nothing, sField As String = ""
            If TypeOf o Is FeatureClassDescriptor Then
                Dim pDesc As FeatureClassDescriptor = CType(o, FeatureClassDescriptor)
                pFC = pDesc.m_FeatureClass
                pFilter = pDesc.m_Filter
                sField = pDesc.m_Field
            Else
                pFC = CType(o, IFeatureClass)
            End If
            Dim idx As Integer = If(sField = "", -1, pFC.FindField(sField))
            Dim items As New List(Of KeyValuePair(Of NG.Geometry, Object))
            Dim pCursor As IFeatureCursor = pFC.Search(pFilter, False)
            Dim pFeat As IFeature = pCursor.NextFeature
            Do While pFeat IsNot Nothing
                Dim g As NG.Geometry = GeometryConvert.ToNts(pFeat.Shape)
                If g IsNot Nothing AndAlso Not g.IsEmpty Then items.Add(New KeyValuePair(Of NG.Geometry, Object)(g, If(idx >= 0, pFeat.Value(idx), CObj(pFeat.OID))))
                pFeat = pCursor.NextFeature
            Loop
            Return items
        End Function

        ''' <summary>{xmin, ymin, xmax, ymax} of the features.</summary>
        Friend Function FeatureExtent(ByVal o As Object) As Double()
            Dim e As New NG.Envelope()
            For Each kv As KeyValuePair(Of NG.Geometry, Object) In FeatureValues(o)
                e.ExpandToInclude(kv.Key.EnvelopeInternal)
            Next
            If e.IsNull Then Return New Double() {0, 0, 0, 0}
            Return New Double() {e.MinX, e.MinY, e.MaxX, e.MaxY}
        End Function

        ''' <summary>The spatial reference (as .prj text) of a feature class or descriptor.</summary>
        Friend Function FeaturePrj(ByVal o As Object) As String
            Dim pFC As Object = If(TypeOf o Is FeatureClassDescriptor, CType(o, FeatureClassDescriptor).m_FeatureClass, o)
            If Not TypeOf pFC Is IGeoDataset Then Return ""
            Return GeometryConvert.PrjOf(CType(CType(pFC, IGeoDataset).SpatialReference, ISpatialReference))
        End Function

        ''' <summary>
        ''' The features burnt into the cells of frame: a polygon fills the cells whose centre it holds,
        ''' a line the cells it crosses, a point its cell.
        ''' </summary>
        Friend Function Rasterize(ByVal o As Object, ByVal frame As GridData) As GridData
            Dim out As GridData = frame.EmptyCopy(True)
            Dim cs As Double = frame.CellSize
            For Each kv As KeyValuePair(Of NG.Geometry, Object) In FeatureValues(o)
                Dim g As NG.Geometry = kv.Key
                Dim v As Double = If(kv.Value Is Nothing OrElse IsDBNull(kv.Value), Double.NaN, CDbl(kv.Value))
                If v <> Math.Round(v) Then out.IsInteger = False
                If TypeOf g Is NG.IPolygonal Then
                    Dim loc As New NetTopologySuite.Algorithm.Locate.IndexedPointInAreaLocator(g)
                    Dim e As NG.Envelope = g.EnvelopeInternal
                    For r As Integer = Math.Max(0, frame.RowOf(e.MaxY)) To Math.Min(frame.NRows - 1, frame.RowOf(e.MinY))
                        For c As Integer = Math.Max(0, frame.ColOf(e.MinX)) To Math.Min(frame.NCols - 1, frame.ColOf(e.MaxX))
                            If loc.Locate(New NG.Coordinate(frame.XOf(c), frame.YOf(r))) <> NG.Location.Exterior Then out.Values(r, c) = v
                        Next
                    Next
                ElseIf TypeOf g Is NG.ILineal Then
                    For i As Integer = 0 To g.NumGeometries - 1
                        Dim coords As NG.Coordinate() = g.GetGeometryN(i).Coordinates
                        For k As Integer = 0 To coords.Length - 2
                            Dim n As Integer = Math.Max(1, CInt(Math.Ceiling(coords(k).Distance(coords(k + 1)) / (cs / 4))))
                            For t As Integer = 0 To n
                                Dim x As Double = coords(k).X + (coords(k + 1).X - coords(k).X) * t / n
                                Dim y As Double = coords(k).Y + (coords(k + 1).Y - coords(k).Y) * t / n
                                If frame.Inside(frame.RowOf(y), frame.ColOf(x)) Then out.Values(frame.RowOf(y), frame.ColOf(x)) = v
                            Next
                        Next
                    Next
                Else
                    For Each p As NG.Coordinate In g.Coordinates
                        If frame.Inside(frame.RowOf(p.Y), frame.ColOf(p.X)) Then out.Values(frame.RowOf(p.Y), frame.ColOf(p.X)) = v
                    Next
                End If
            Next
            Return out
        End Function

        ''' <summary>The feature workspace of a folder (shapefiles) or a personal geodatabase (.mdb).</summary>
        Friend Function OpenFeatureWorkspace(ByVal sPath As String) As IFeatureWorkspace
            Dim pFactory As IWorkspaceFactory
            If RasterStore.IsMdbPath(sPath) Then
                pFactory = New DataSourcesGDB.AccessWorkspaceFactory
            Else
                pFactory = New DataSourcesFile.ShapefileWorkspaceFactory
            End If
            Return CType(pFactory.OpenFromFile(sPath.TrimEnd("\"c, "/"c), 0), IFeatureWorkspace)
        End Function

        ''' <summary>Splits a path into its folder (or .mdb) and its last name.</summary>
        Friend Sub SplitPath(ByVal sPath As String, ByRef sDir As String, ByRef sName As String)
            sPath = sPath.TrimEnd("\"c, "/"c)
            Dim i As Integer = sPath.LastIndexOfAny(New Char() {"\"c, "/"c})
            sDir = sPath.Substring(0, Math.Max(i, 0))
            sName = sPath.Substring(i + 1)
        End Sub

        ''' <summary>The feature class at a path: folder\name(.shp) or x.mdb\name.</summary>
        Friend Function OpenFeatureClassAt(ByVal sPath As String) As IFeatureClass
            Dim sDir As String = "", sName As String = ""
            SplitPath(sPath, sDir, sName)
            Return OpenFeatureWorkspace(sDir).OpenFeatureClass(ShapeName(sName))
        End Function

        Private Function ShapeName(ByVal sName As String) As String
            If sName.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then Return sName.Substring(0, sName.Length - 4)
            Return sName
        End Function

        ''' <summary>
        ''' A new feature class sName (replacing one of that name) in pWorkspace (a feature workspace
        ''' or a path) with an ObjectID, a Shape of the given type and the given fields.
        ''' </summary>
        Friend Function CreateFeatureClass(ByVal pWorkspace As Object, ByVal sName As String, ByVal eType As esriGeometryType, ByVal sPrj As String, ByVal pExtraFields As List(Of IField)) As IFeatureClass
            Dim pFWS As IFeatureWorkspace
            Dim sPath As String
            If TypeOf pWorkspace Is String Then
                sPath = CStr(pWorkspace)
                pFWS = OpenFeatureWorkspace(sPath)
            Else
                pFWS = CType(pWorkspace, IFeatureWorkspace)
                sPath = CType(pWorkspace, IWorkspace).PathName
            End If
            sName = ShapeName(sName)
            Try
                CType(pFWS.OpenFeatureClass(sName), IDataset).Delete()
            Catch
            End Try
            Dim pFields As New Fields
            Dim pOID As New Field
            pOID.Name = If(RasterStore.IsMdbPath(sPath), "OBJECTID", "FID")
            pOID.Type = esriFieldType.esriFieldTypeOID
            pFields.AddField(pOID)
            Dim pGeomDef As IGeometryDefEdit = New GeometryDef
            pGeomDef.GeometryType = eType
            pGeomDef.SpatialReference = GeometryConvert.SpatialReferenceFromPrj(sPrj)
            Dim pShape As New Field
            pShape.Name = "Shape"
            pShape.Type = esriFieldType.esriFieldTypeGeometry
            pShape.GeometryDef = pGeomDef
            pFields.AddField(pShape)
            For Each pField As IField In pExtraFields
                pFields.AddField(pField)
            Next
            Return pFWS.CreateFeatureClass(sName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        End Function

        ''' <summary>A field of the given name and type (length for text).</summary>
        Friend Function NewField(ByVal sName As String, ByVal eType As esriFieldType, Optional ByVal iLength As Integer = 0) As IField
            Dim pField As New Field
            pField.Name = sName
            pField.Type = eType
            pField.Length = iLength
            Return pField
        End Function

        ''' <summary>Stores one feature: its shape and values by field name.</summary>
        Friend Sub AddFeature(ByVal pFC As IFeatureClass, ByVal g As NG.Geometry, ByVal sPrj As String, ByVal ParamArray nameValues As Object())
            Dim pFeat As IFeature = pFC.CreateFeature()
            pFeat.Shape = GeometryConvert.FromNts(g, GeometryConvert.SpatialReferenceFromPrj(sPrj))
            For i As Integer = 0 To nameValues.Length - 2 Step 2
                pFeat.Value(pFC.FindField(CStr(nameValues(i)))) = nameValues(i + 1)
            Next
            pFeat.Store()
        End Sub

        ''' <summary>One polygon per value: the union of its cells' squares.</summary>
        Friend Function ToPolygons(ByVal g As GridData, ByVal pWorkspace As Object, ByVal sName As String) As IFeatureClass
            ' In ArcGIS, raster-to-polygon conversion gives one polygon for each connected region
            ' of equal cells. Here every cell whose rounded value matches is merged into a single
            ' feature, so separate regions that share a value become one multipart polygon.
            Dim pFC As IFeatureClass = CreateFeatureClass(pWorkspace, sName, esriGeometryType.esriGeometryPolygon, g.Prj, _
                New List(Of IField) From {NewField("ID", esriFieldType.esriFieldTypeInteger), NewField("GRIDCODE", esriFieldType.esriFieldTypeInteger)})
            Dim pieces As New SortedDictionary(Of Long, List(Of NG.Geometry))
            For r As Integer = 0 To g.NRows - 1
                Dim c As Integer = 0
                While c < g.NCols
                    Dim v As Double = g.Values(r, c)
                    If Double.IsNaN(v) Then
                        c += 1
                        Continue While
                    End If
                    Dim c1 As Integer = c
                    While c1 + 1 < g.NCols AndAlso g.Values(r, c1 + 1) = v
                        c1 += 1
                    End While
                    Dim k As Long = CLng(Math.Round(v))
                    If Not pieces.ContainsKey(k) Then pieces(k) = New List(Of NG.Geometry)
                    Dim x0 As Double = g.XLL + c * g.CellSize, x1 As Double = g.XLL + (c1 + 1) * g.CellSize
                    Dim y1 As Double = g.YMax - r * g.CellSize, y0 As Double = y1 - g.CellSize
                    pieces(k).Add(GeometryConvert.Factory.ToGeometry(New NG.Envelope(x0, x1, y0, y1)))
                    c = c1 + 1
                End While
            Next
            Dim id As Integer = 0
            For Each kv As KeyValuePair(Of Long, List(Of NG.Geometry)) In pieces
                id += 1
                AddFeature(pFC, NetTopologySuite.Operation.Union.UnaryUnionOp.Union(kv.Value), g.Prj, "ID", id, "GRIDCODE", CInt(kv.Key))
            Next
            Return pFC
        End Function

        ''' <summary>One polyline per value, joining the centres of its neighbouring cells.</summary>
        Friend Function ToLines(ByVal g As GridData, ByVal pWorkspace As Object, ByVal sName As String) As IFeatureClass
            ' ArcGIS raster-to-polyline output also carries FROM_NODE and TO_NODE fields. This
            ' stub writes only ARCID and GRID_CODE, and it emits one merged multiline per rounded
            ' value rather than one arc per line segment.
            Dim pFC As IFeatureClass = CreateFeatureClass(pWorkspace, sName, esriGeometryType.esriGeometryPolyline, g.Prj, _
                New List(Of IField) From {NewField("ARCID", esriFieldType.esriFieldTypeInteger), NewField("GRID_CODE", esriFieldType.esriFieldTypeInteger)})
            Dim lines As New SortedDictionary(Of Long, List(Of NG.Geometry))
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    Dim v As Double = g.Values(r, c)
                    If Double.IsNaN(v) Then Continue For
                    Dim k As Long = CLng(Math.Round(v))
                    If Not lines.ContainsKey(k) Then lines(k) = New List(Of NG.Geometry)
                    For Each d As Integer In New Integer() {0, 1, 2, 3}
                        Dim rn As Integer = r + RasterCompute.DirDr(d), cn As Integer = c + RasterCompute.DirDc(d)
                        If g.Inside(rn, cn) AndAlso g.Values(rn, cn) = v Then
                            lines(k).Add(GeometryConvert.Factory.CreateLineString(New NG.Coordinate() {New NG.Coordinate(g.XOf(c), g.YOf(r)), New NG.Coordinate(g.XOf(cn), g.YOf(rn))}))
                        End If
                    Next
                Next
            Next
            Dim id As Integer = 0
            For Each kv As KeyValuePair(Of Long, List(Of NG.Geometry)) In lines
                If kv.Value.Count = 0 Then Continue For
                id += 1
                Dim merger As New NetTopologySuite.Operation.Linemerge.LineMerger()
                merger.Add(kv.Value)
                Dim merged As New List(Of NG.LineString)
                For Each l As NG.Geometry In merger.GetMergedLineStrings()
                    merged.Add(CType(l, NG.LineString))
                Next
                AddFeature(pFC, GeometryConvert.Factory.CreateMultiLineString(merged.ToArray()), g.Prj, "ARCID", id, "GRID_CODE", CInt(kv.Key))
            Next
            Return pFC
        End Function

        ''' <summary>One point per cell with data, at its centre.</summary>
        Friend Function ToPoints(ByVal g As GridData, ByVal pWorkspace As Object, ByVal sName As String) As IFeatureClass
            Dim pFC As IFeatureClass = CreateFeatureClass(pWorkspace, sName, esriGeometryType.esriGeometryPoint, g.Prj, _
                New List(Of IField) From {NewField("POINTID", esriFieldType.esriFieldTypeInteger), NewField("GRID_CODE", esriFieldType.esriFieldTypeDouble)})
            Dim id As Integer = 0
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    If Double.IsNaN(g.Values(r, c)) Then Continue For
                    id += 1
                    AddFeature(pFC, GeometryConvert.Factory.CreatePoint(New NG.Coordinate(g.XOf(c), g.YOf(r))), g.Prj, "POINTID", id, "GRID_CODE", g.Values(r, c))
                Next
            Next
            Return pFC
        End Function

        ''' <summary>
        ''' Stream to feature: one polyline per head cell (a stream cell that no cell of the same value
        ''' flows into: one per stream link), from it down the flow directions to the first cell of
        ''' another value; ARCID, GRID_CODE (the cell value), FROM_NODE and TO_NODE (a line's TO_NODE
        ''' is the FROM_NODE of the line whose head it flows into).
        ''' </summary>
        Friend Function StreamToFeature(ByVal stream As GridData, ByVal fdIn As GridData, ByVal sPath As String) As IFeatureClass
            Dim fd As GridData = RasterCompute.OnFrame(fdIn, stream)
            Dim sDir As String = "", sName As String = ""
            SplitPath(sPath, sDir, sName)
            Dim pFC As IFeatureClass = CreateFeatureClass(sDir, sName, esriGeometryType.esriGeometryPolyline, stream.Prj, _
                New List(Of IField) From {NewField("ARCID", esriFieldType.esriFieldTypeInteger), NewField("GRID_CODE", esriFieldType.esriFieldTypeInteger), _
                                          NewField("FROM_NODE", esriFieldType.esriFieldTypeInteger), NewField("TO_NODE", esriFieldType.esriFieldTypeInteger)})
            Dim nC As Integer = stream.NCols, nR As Integer = stream.NRows
            Dim hasUpstream(nR * nC - 1) As Boolean
            For i As Integer = 0 To nR * nC - 1
                If Double.IsNaN(stream.Values(i \ nC, i Mod nC)) OrElse Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then Continue For
                Dim j As Integer = RasterCompute.NextIndex(fd, i \ nC, i Mod nC)
                If j >= 0 AndAlso stream.Values(j \ nC, j Mod nC) = stream.Values(i \ nC, i Mod nC) Then hasUpstream(j) = True
            Next
            ' The head cells, by value and then row by row.
            Dim heads As New List(Of Integer)
            For i As Integer = 0 To nR * nC - 1
                If Double.IsNaN(stream.Values(i \ nC, i Mod nC)) OrElse hasUpstream(i) OrElse Double.IsNaN(fd.Values(i \ nC, i Mod nC)) Then Continue For
                heads.Add(i)
            Next
            heads = heads.OrderBy(Function(i) CLng(Math.Round(stream.Values(i \ nC, i Mod nC)))).ThenBy(Function(i) i).ToList()
            Dim coords As New List(Of List(Of NG.Coordinate))
            Dim below As New List(Of Integer)
            For Each head As Integer In heads
                Dim k As Long = CLng(Math.Round(stream.Values(head \ nC, head Mod nC)))
                Dim pts As New List(Of NG.Coordinate)
                Dim cur As Integer = head, nSteps As Integer = 0, nBelow As Integer = -1
                pts.Add(New NG.Coordinate(stream.XOf(cur Mod nC), stream.YOf(cur \ nC)))
                Do
                    Dim nxt As Integer = RasterCompute.NextIndex(fd, cur \ nC, cur Mod nC)
                    nSteps += 1
                    If nxt < 0 OrElse Double.IsNaN(stream.Values(nxt \ nC, nxt Mod nC)) OrElse nSteps > nR * nC Then Exit Do
                    pts.Add(New NG.Coordinate(stream.XOf(nxt Mod nC), stream.YOf(nxt \ nC)))
                    If CLng(Math.Round(stream.Values(nxt \ nC, nxt Mod nC))) <> k Then
                        nBelow = nxt
                        Exit Do
                    End If
                    cur = nxt
                Loop
                If pts.Count = 1 Then pts.Add(pts(0).Copy())
                coords.Add(pts)
                below.Add(nBelow)
            Next
            For n As Integer = 0 To heads.Count - 1
                Dim toNode As Integer = heads.Count + n + 1
                If below(n) >= 0 Then
                    ' The line whose head it flows into, else the first line of that cell's value.
                    Dim vBelow As Double = stream.Values(below(n) \ nC, below(n) Mod nC)
                    Dim m As Integer = heads.IndexOf(below(n))
                    If m < 0 Then m = heads.FindIndex(Function(h) stream.Values(h \ nC, h Mod nC) = vBelow)
                    If m >= 0 Then toNode = m + 1
                End If
                AddFeature(pFC, GeometryConvert.Factory.CreateLineString(coords(n).ToArray()), stream.Prj, _
                           "ARCID", n + 1, "GRID_CODE", CInt(Math.Round(stream.Values(heads(n) \ nC, heads(n) Mod nC))), "FROM_NODE", n + 1, "TO_NODE", toNode)
            Next
            Return pFC
        End Function

        ''' <summary>Copies the features (shape and same-named fields) of pSource into a new feature class sName of the workspace at sOutPath.</summary>
        Friend Function CopyFeatures(ByVal pSource As IFeatureClass, ByVal sOutPath As String, ByVal sName As String) As IFeatureClass
            Dim pExtra As New List(Of IField)
            Dim pSrcFields As IFields = pSource.Fields
            For i As Integer = 0 To pSrcFields.FieldCount - 1
                Dim f As IField = pSrcFields.Field(i)
                If f.Type = esriFieldType.esriFieldTypeOID OrElse f.Type = esriFieldType.esriFieldTypeGeometry Then Continue For
                pExtra.Add(NewField(f.Name, f.Type, f.Length))
            Next
            Dim sPrj As String = FeaturePrj(pSource)
            Dim pOut As IFeatureClass = CreateFeatureClass(sOutPath, sName, pSource.ShapeType, sPrj, pExtra)
            Dim pCursor As IFeatureCursor = pSource.Search(Nothing, False)
            Dim pFeat As IFeature = pCursor.NextFeature
            Do While pFeat IsNot Nothing
                Dim pNew As IFeature = pOut.CreateFeature()
                pNew.Shape = pFeat.ShapeCopy
                For Each f As IField In pExtra
                    pNew.Value(pOut.FindField(f.Name)) = pFeat.Value(pSource.FindField(f.Name))
                Next
                pNew.Store()
                pFeat = pCursor.NextFeature
            Loop
            Return pOut
        End Function

        ''' <summary>Dissolve: one feature per value of sField, its shape the union of the shapes holding that value.</summary>
        Friend Function Dissolve(ByVal pSource As IFeatureClass, ByVal sOutPath As String, ByVal sField As String) As IFeatureClass
            Dim idx As Integer = pSource.FindField(sField)
            Dim pSrcField As IField = pSource.Fields.Field(idx)
            Dim groups As New SortedDictionary(Of String, List(Of NG.Geometry))
            Dim keyValues As New Dictionary(Of String, Object)
            Dim pCursor As IFeatureCursor = pSource.Search(Nothing, False)
            Dim pFeat As IFeature = pCursor.NextFeature
            Do While pFeat IsNot Nothing
                Dim v As Object = pFeat.Value(idx)
                Dim sKey As String = If(v Is Nothing OrElse IsDBNull(v), "", Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                If Not groups.ContainsKey(sKey) Then
                    groups(sKey) = New List(Of NG.Geometry)
                    keyValues(sKey) = v
                End If
                Dim g As NG.Geometry = GeometryConvert.ToNts(pFeat.Shape)
                If g IsNot Nothing Then groups(sKey).Add(g)
                pFeat = pCursor.NextFeature
            Loop
            Dim sDir As String = "", sName As String = ""
            SplitPath(sOutPath, sDir, sName)
            Dim sPrj As String = FeaturePrj(pSource)
            Dim pOut As IFeatureClass = CreateFeatureClass(sDir, sName, pSource.ShapeType, sPrj, New List(Of IField) From {NewField(pSrcField.Name, pSrcField.Type, pSrcField.Length)})
            For Each kv As KeyValuePair(Of String, List(Of NG.Geometry)) In groups
                AddFeature(pOut, NetTopologySuite.Operation.Union.UnaryUnionOp.Union(kv.Value), sPrj, pSrcField.Name, keyValues(kv.Key))
            Next
            Return pOut
        End Function

    End Module

End Namespace
