' Stand-in for ArcObjects geoprocessing (ESRI.ArcGIS.Geoprocessor and the managed tool classes of
' DataManagementTools, ConversionTools and SpatialAnalystTools): the geoprocessor runs the tools the
' parts build, on paths ("C:\x\Grid\Name", "C:\x\p.mdb\Name", "C:\x\Shapes\a.shp") or on names in
' the "workspace" environment. The late-bound GPDispatch gives Dissolve_management.

Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.SpatialAnalyst

Namespace ESRI.ArcGIS.DataManagementTools

    Public Class AddField
        Public Property field_is_nullable As Object
        Public Property field_length As Object
        Public Property field_name As Object
        Public Property field_type As Object
        Public Property in_table As Object
    End Class

    Public Class BuildRasterAttributeTable
        Public Property in_raster As Object
    End Class

    Public Class CopyRaster
        Public Property in_raster As Object
        Public Property out_rasterdataset As Object
    End Class

    Public Class Delete
        Public Property in_data As Object
    End Class

End Namespace

Namespace ESRI.ArcGIS.ConversionTools

    Public Class FeatureClassToFeatureClass
        Public Property in_features As Object
        Public Property out_name As Object
        Public Property out_path As Object
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geoprocessing

    Public Interface IGeoProcessor2
        Sub Execute(Optional ByVal name As Object = Nothing, Optional ByVal valueArray As Object = Nothing, Optional ByVal trackCancel As Object = Nothing)
        Property OverwriteOutput() As Object
    End Interface

    ''' <summary>The scripting geoprocessor (CreateObject("esriGeoprocessing.GPDispatch.1")).</summary>
    <System.Runtime.InteropServices.ProgId("esriGeoprocessing.GPDispatch.1")>
    Public Class GPDispatch
        ''' <summary>One feature per value of dissolveField (the union of their shapes) in outFeatureClass (x.mdb\name or folder\name.shp).</summary>
        Public Sub Dissolve_management(ByVal inFeatures As Object, ByVal outFeatureClass As String, ByVal dissolveField As String)
            Dim pFC As IFeatureClass
            If TypeOf inFeatures Is String Then
                pFC = RasterFeatures.OpenFeatureClassAt(CStr(inFeatures))
            Else
                pFC = CType(inFeatures, IFeatureClass)
            End If
            RasterFeatures.Dissolve(pFC, outFeatureClass, dissolveField)
        End Sub
    End Class

End Namespace

Namespace ESRI.ArcGIS.Geoprocessor

    ''' <summary>Runs the tool objects; an error in a tool is raised to the caller.</summary>
    Public Class Geoprocessor
        Private ReadOnly m_Env As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private m_Count As Integer

        ''' <summary>
        ''' Neither this property nor OverwriteOutput is read anywhere in this stub, so neither
        ''' changes what Execute does. In the real geoprocessor, AddOutputsToMap adds tool outputs
        ''' to the map, and OverwriteOutput set to False makes a tool fail when its output already
        ''' exists.
        ''' </summary>
        Public Property AddOutputsToMap As Boolean
        Public Property OverwriteOutput As Boolean

        Public Sub SetEnvironmentValue(ByVal environmentName As String, ByVal value As Object)
            m_Env(environmentName) = value
        End Sub

        ''' <summary>Runs the tool with the parameters set on it.</summary>
        Public Function Execute(ByVal process As Object, ByVal trackCancel As Object) As Object
            ' The trackCancel argument is never read, so a running tool cannot be cancelled
            ' through it as it can with the real Geoprocessor.
            If TypeOf process Is SpatialAnalystTools.ExtractByAttributes Then
                Dim t As SpatialAnalystTools.ExtractByAttributes = CType(process, SpatialAnalystTools.ExtractByAttributes)
                Dim g As GridData = RasterOf(t.in_raster)
                Dim values As New HashSet(Of Double)
                For Each v As Double In g.Values
                    If Not Double.IsNaN(v) Then values.Add(v)
                Next
                Dim keep As HashSet(Of Double) = RasterStore.ValuesWhere(values, CStr(t.where_clause))
                Dim out As GridData = g.EmptyCopy(g.IsInteger)
                For r As Integer = 0 To g.NRows - 1
                    For c As Integer = 0 To g.NCols - 1
                        If keep.Contains(g.Values(r, c)) Then out.Values(r, c) = g.Values(r, c)
                    Next
                Next
                If t.out_raster Is Nothing OrElse CStr(t.out_raster) = "" Then t.out_raster = NewOutputName("Extract")
                SaveRaster(out, t.out_raster)
            ElseIf TypeOf process Is SpatialAnalystTools.StreamLink Then
                Dim t As SpatialAnalystTools.StreamLink = CType(process, SpatialAnalystTools.StreamLink)
                SaveRaster(RasterCompute.StreamLink(RasterOf(t.in_stream_raster), RasterOf(t.in_flow_direction_raster)), t.out_raster)
            ElseIf TypeOf process Is SpatialAnalystTools.Plus Then
                Dim t As SpatialAnalystTools.Plus = CType(process, SpatialAnalystTools.Plus)
                Dim pOp As IMathSupportOp = New RasterMathSupportOp
                Dim pResult As Object = pOp.Plus(RasterOrNumber(t.in_raster_or_constant1), RasterOrNumber(t.in_raster_or_constant2))
                SaveRaster(RasterStore.GridOf(pResult), t.out_raster)
            ElseIf TypeOf process Is SpatialAnalystTools.StreamToFeature Then
                Dim t As SpatialAnalystTools.StreamToFeature = CType(process, SpatialAnalystTools.StreamToFeature)
                ' The tool's simplify property is not passed on, so it has no effect here, unlike
                ' in the real Stream to Feature tool.
                RasterFeatures.StreamToFeature(RasterOf(t.in_stream_raster), RasterOf(t.in_flow_direction_raster), FullPath(t.out_polyline_features))
            ElseIf TypeOf process Is DataManagementTools.AddField Then
                Dim t As DataManagementTools.AddField = CType(process, DataManagementTools.AddField)
                ' field_is_nullable is not passed on, so the tool's nullable setting is ignored
                ' here, unlike in the real Add Field tool.
                Dim pField As IField = RasterFeatures.NewField(CStr(t.field_name), FieldTypeOf(CStr(t.field_type)), CInt(If(t.field_length, 0)))
                RasterFeatures.OpenFeatureClassAt(FullPath(t.in_table)).AddField(pField)
            ElseIf TypeOf process Is DataManagementTools.BuildRasterAttributeTable Then
                ' The value attribute table is built from the cells whenever it is asked for: the raster only has to be there.
                RasterOf(CType(process, DataManagementTools.BuildRasterAttributeTable).in_raster)
            ElseIf TypeOf process Is DataManagementTools.Delete Then
                DeleteData(FullPath(CType(process, DataManagementTools.Delete).in_data))
            ElseIf TypeOf process Is DataManagementTools.CopyRaster Then
                Dim t As DataManagementTools.CopyRaster = CType(process, DataManagementTools.CopyRaster)
                SaveRaster(RasterOf(t.in_raster), t.out_rasterdataset)
            ElseIf TypeOf process Is ConversionTools.FeatureClassToFeatureClass Then
                Dim t As ConversionTools.FeatureClassToFeatureClass = CType(process, ConversionTools.FeatureClassToFeatureClass)
                Dim pSource As IFeatureClass
                If TypeOf t.in_features Is String Then
                    pSource = RasterFeatures.OpenFeatureClassAt(FullPath(t.in_features))
                Else
                    pSource = CType(t.in_features, IFeatureClass)
                End If
                RasterFeatures.CopyFeatures(pSource, FullPath(t.out_path), CStr(t.out_name))
            Else
                ' Only the tool classes tested above can run; any other tool object throws
                ' NotSupportedException, whereas the real Geoprocessor runs any geoprocessing tool
                ' it is given.
                Throw New NotSupportedException("The tool " & process.GetType().Name & " is not available.")
            End If
            ' Always returns Nothing, whereas the real Geoprocessor.Execute returns a result
            ' object (IGeoProcessorResult) from which callers can read messages and outputs.
            Return Nothing
        End Function

        ''' <summary>A path, or a name in the "workspace" environment.</summary>
        Private Function FullPath(ByVal o As Object) As String
            Dim s As String = CStr(o)
            If s.Contains(":") OrElse s.StartsWith("\") OrElse s.StartsWith("/") OrElse Not m_Env.ContainsKey("workspace") Then Return s
            Return CStr(m_Env("workspace")).TrimEnd("\"c, "/"c) & "\" & s
        End Function

        ''' <summary>A name for an output in the workspace that no grid has yet.</summary>
        Private Function NewOutputName(ByVal sPrefix As String) As String
            Dim sDir As String = CStr(m_Env("workspace")).TrimEnd("\"c, "/"c)
            Do
                m_Count += 1
            Loop While RasterStore.ExistsInFolder(sDir, sPrefix & m_Count)
            Return sDir & "\" & sPrefix & m_Count
        End Function

        Private Function RasterOf(ByVal o As Object) As GridData
            If TypeOf o Is String Then Return RasterStore.OpenPath(FullPath(o)).Grid
            Return RasterStore.GridOf(o)
        End Function

        Private Function RasterOrNumber(ByVal o As Object) As Object
            If RasterAnalysis.IsConstant(o) Then Return o
            If TypeOf o Is String AndAlso IsNumeric(o) Then Return CDbl(o)
            Return RasterOf(o)
        End Function

        ''' <summary>Writes g at a path (a folder or .mdb and a name).</summary>
        Private Sub SaveRaster(ByVal g As GridData, ByVal o As Object)
            Dim sDir As String = "", sName As String = ""
            RasterFeatures.SplitPath(FullPath(o), sDir, sName)
            RasterStore.SaveGrid(g, sName, sDir)
        End Sub

        ''' <summary>Deletes the raster, or else the feature class, at a path.</summary>
        Private Sub DeleteData(ByVal sPath As String)
            Dim sDir As String = "", sName As String = ""
            RasterFeatures.SplitPath(sPath, sDir, sName)
            If RasterStore.IsMdbPath(sDir) Then
                If RasterStore.NamesInMdb(sDir).Exists(Function(n) String.Equals(n, sName, StringComparison.OrdinalIgnoreCase)) Then
                    RasterStore.DeleteFromMdb(sDir, sName)
                    Return
                End If
            ElseIf RasterStore.ExistsInFolder(sDir, sName) Then
                RasterStore.DeleteGridFile(RasterStore.FileOf(sDir, sName))
                Return
            End If
            CType(RasterFeatures.OpenFeatureClassAt(sPath), IDataset).Delete()
        End Sub

        Private Function FieldTypeOf(ByVal sType As String) As esriFieldType
            ' Any type string not matched here, including a misspelled one, becomes a text field,
            ' whereas the real Add Field tool rejects a field_type outside its list.
            Select Case sType.ToUpperInvariant()
                Case "SHORT" : Return esriFieldType.esriFieldTypeSmallInteger
                Case "LONG", "INTEGER" : Return esriFieldType.esriFieldTypeInteger
                Case "FLOAT" : Return esriFieldType.esriFieldTypeSingle
                Case "DOUBLE" : Return esriFieldType.esriFieldTypeDouble
                Case "DATE" : Return esriFieldType.esriFieldTypeDate
                Case Else : Return esriFieldType.esriFieldTypeString
            End Select
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.SpatialAnalystTools

    Public Class ExtractByAttributes
        Public Property in_raster As Object
        Public Property out_raster As Object
        Public Property where_clause As Object
    End Class

    Public Class Plus
        Public Property in_raster_or_constant1 As Object
        Public Property in_raster_or_constant2 As Object
        Public Property out_raster As Object
    End Class

    Public Class StreamLink
        Public Property in_flow_direction_raster As Object
        Public Property in_stream_raster As Object
        Public Property out_raster As Object
    End Class

    Public Class StreamToFeature
        Public Property in_flow_direction_raster As Object
        Public Property in_stream_raster As Object
        Public Property out_polyline_features As Object
        Public Property simplify As Object
    End Class

End Namespace
