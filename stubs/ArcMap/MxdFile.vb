' The stand-in of ArcMap (the start): the .mxd file, a small XML of the map's spatial reference, its
' layers (name and data source) and each extension's saved values.

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster

Public Module MxdFile

    ''' <summary>Writes the map's spatial reference and layers and, for each extension with
    ''' IPersistVariant, its ID and the values its Save wrote.</summary>
    Public Sub Write(ByVal path As String, ByVal doc As ArcMapDocument, ByVal extensions As List(Of Object))
        Dim root As New XElement("mxd")
        Dim map As New XElement("map", New XAttribute("name", CStr(doc.Map.Name)))
        If doc.Map.SpatialReference IsNot Nothing Then map.Add(New XAttribute("prj", GeometryConvert.PrjOf(CType(doc.Map.SpatialReference, ISpatialReference))))
        For Each layer As Object In doc.Map.LayerList
            map.Add(LayerElement(layer))
        Next
        root.Add(map)
        For Each ext As Object In extensions
            Dim pv As IPersistVariant = TryCast(ext, IPersistVariant)
            If pv Is Nothing Then Continue For
            Dim stream As New VariantStream
            Dim id As String
            Try
                id = CStr(pv.ID.Value)
                pv.Save(stream)
            Catch ex As Exception
                Parts.ShowError(ex)
                Continue For
            End Try
            ' An extension that wrote nothing keeps nothing in the document, so its Load isn't called.
            If stream.Values.Count = 0 Then Continue For
            Dim e As New XElement("extension", New XAttribute("id", id))
            For Each v As Object In stream.Values
                If v Is Nothing Then
                    e.Add(New XElement("value", New XAttribute("type", "Nothing")))
                Else
                    ' An enum is kept as its number, as a variant holds it.
                    If TypeOf v Is [Enum] Then v = Convert.ChangeType(v, Type.GetTypeCode(v.GetType()))
                    e.Add(New XElement("value", New XAttribute("type", Type.GetTypeCode(v.GetType()).ToString()), Convert.ToString(v, CultureInfo.InvariantCulture)))
                End If
            Next
            root.Add(e)
        Next
        root.Save(path)
    End Sub

    ''' <summary>Reads the layers into the document (as named layers) and gives back each
    ''' extension's values by its ID (any case).</summary>
    Public Function Read(ByVal path As String, ByVal doc As ArcMapDocument) As Dictionary(Of String, VariantStream)
        Dim root As XElement = XElement.Load(path, LoadOptions.PreserveWhitespace)
        doc.Clear()
        Dim map As XElement = root.Element("map")
        If map IsNot Nothing Then
            doc.Map.Name = CStr(map.Attribute("name"))
            If map.Attribute("prj") IsNot Nothing Then doc.Map.SpatialReference = GeometryConvert.SpatialReferenceFromPrj(CStr(map.Attribute("prj")))
            For Each layer As XElement In map.Elements("layer")
                doc.Map.LayerList.Add(LayerOf(layer))
            Next
        End If
        Dim streams As New Dictionary(Of String, VariantStream)(StringComparer.OrdinalIgnoreCase)
        For Each e As XElement In root.Elements("extension")
            Dim stream As New VariantStream
            For Each v As XElement In e.Elements("value")
                Dim type As String = CStr(v.Attribute("type"))
                If type = "Nothing" Then
                    stream.Write(Nothing)
                ElseIf type = "DBNull" Then
                    stream.Write(DBNull.Value)
                Else
                    Dim code As TypeCode = CType([Enum].Parse(GetType(TypeCode), type), TypeCode)
                    stream.Write(Convert.ChangeType(v.Value, code, CultureInfo.InvariantCulture))
                End If
            Next
            streams(CStr(e.Attribute("id"))) = stream
        Next
        Return streams
    End Function

    ''' <summary>A layer: its name and, for a feature or raster layer with a dataset, its kind, its
    ''' workspace's path and its dataset's name.</summary>
    Private Function LayerElement(ByVal layer As Object) As XElement
        Dim e As New XElement("layer", New XAttribute("name", Map.LayerName(layer)))
        Dim kind As String = ""
        If TypeOf layer Is FeatureLayer Then kind = "feature"
        If TypeOf layer Is RasterLayer Then kind = "raster"
        If kind = "" Then Return e
        Try
            Dim name As IDatasetName = TryCast(CType(layer, IDataLayer2).DataSourceName, IDatasetName)
            If name Is Nothing Then Return e
            e.Add(New XAttribute("kind", kind), New XAttribute("workspace", name.WorkspaceName.PathName), New XAttribute("dataset", name.Name))
        Catch ex As Exception
        End Try
        Return e
    End Function

    ''' <summary>The layer of an element, its data opened again; a layer whose data can't be opened
    ''' keeps only its name.</summary>
    Private Function LayerOf(ByVal e As XElement) As Object
        Dim name As String = CStr(e.Attribute("name"))
        Dim kind As String = CStr(e.Attribute("kind"))
        Try
            Dim workspace As String = CStr(e.Attribute("workspace"))
            Dim dataset As String = CStr(e.Attribute("dataset"))
            Dim bMdb As Boolean = workspace IsNot Nothing AndAlso workspace.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase)
            If kind = "feature" Then
                Dim factory As IWorkspaceFactory = If(bMdb, CType(New AccessWorkspaceFactory, IWorkspaceFactory), New ShapefileWorkspaceFactory)
                Dim layer As New FeatureLayer
                layer.FeatureClass = CType(factory.OpenFromFile(workspace, 0), IFeatureWorkspace).OpenFeatureClass(dataset)
                layer.Name = name
                Return layer
            ElseIf kind = "raster" Then
                Dim rds As Object
                If bMdb Then
                    rds = CType(CType(New AccessWorkspaceFactory, IWorkspaceFactory).OpenFromFile(workspace, 0), IRasterWorkspaceEx).OpenRasterDataset(dataset)
                Else
                    rds = CType(CType(New RasterWorkspaceFactory, IWorkspaceFactory).OpenFromFile(workspace, 0), IRasterWorkspace).OpenRasterDataset(dataset)
                End If
                Dim layer As New RasterLayer
                layer.CreateFromDataset(rds)
                layer.Name = name
                Return layer
            End If
        Catch ex As Exception
        End Try
        Return New ArcMapNamedLayer(name)
    End Function

End Module
