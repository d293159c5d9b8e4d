Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports OleDb

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Save and Load Project Functions"
    ''' <summary>
    ''' Creates one map point per subbasin when strType is "User", otherwise one per feature of the
    ''' strStream class. Any error inside the loop is shown as a message, and points stored before
    ''' it stay in the map point class.
    ''' </summary>
    Private Sub AddPntSrcsToAll(ByVal strStream As String, ByVal strType As String)

        ' The output geodatabase is opened as a personal (Access) geodatabase.
        Dim pWSF As IWorkspaceFactory = New AccessWorkspaceFactoryClass
        Dim pWS As IFeatureWorkspace = pWSF.OpenFromFile(mSWGlobal.m_wsnOutGDB, 0)
        Dim pFL As IFeatureLayer = m_pWSDFL
        Dim pFC As IFeatureClass = pFL.FeatureClass
        Dim pSrc As IFeatureClass = pWS.OpenFeatureClass(strStream)
        Dim pMP As IFeatureClass = m_pMPFL.FeatureClass
        Dim pGeoSec As IGeometryCollection
        Dim pFeat As IFeature
        Dim pPoint As IPoint
        Dim pPoints As IPointCollection
        Dim pLine As IPolyline
        Dim pArea As IArea
        Dim pFCur As IFeatureCursor = Nothing

        Try
            ' Check for Type of Point Sources Selected
            If strType = "User" Then
                ' Iterate through Watershed Areas
                pFCur = pFC.Search(Nothing, False)
                ' A non-recycling cursor gives a separate feature object on each call.
                Dim pF As IFeature = pFCur.NextFeature()
                While Not pF Is Nothing
                    pArea = pF.Shape

                    pPoint = New PointClass  'Create a point.

                    ' A label point lies inside the polygon, even where the centroid of a concave
                    ' subbasin would fall outside it.
                    pArea.QueryLabelPoint(pPoint)
                    Dim pPointZAware = DirectCast(pPoint, IZAware)

                    If pPointZAware.ZAware Then
                        'Make pPoint non Z aware 
                        pPointZAware.DropZs()
                        pPointZAware.ZAware = False
                    End If
                    pFeat = pMP.CreateFeature()

                    'we must have geometry params set to the points feature class or we 
                    'won't be able to check shapes into the geodatabase
                    pFeat.Shape = pPoint

                    Dim pPntGeog As IPoint
                    ' The projection is done on a copy, so the stored shape keeps projected
                    ' coordinates.
                    pPntGeog = pFeat.ShapeCopy 'Project a copy of the new feature's shape to geographic coordinates
                    pPntGeog.Project(m_pGCS)
                    'MapPoint Subbasin ID
                    pFeat.Value(2) = pFeat.Value(0)

                    'MapPoint name
                    pFeat.Value(3) = pF.Value(3)

                    'MapPoint default_values
                    pFeat.Value(4) = pPoint.X
                    pFeat.Value(5) = pPoint.Y
                    ' Latitude (Y) goes into field 6, before longitude (X) in field 7.
                    pFeat.Value(6) = pPntGeog.Y
                    pFeat.Value(7) = pPntGeog.X
                    'MapPoint Type
                    pFeat.Value(10) = "P"

                    ' Each point is committed on its own, so a failure midway keeps the points
                    ' already written.
                    pFeat.Store() 'Ensure to call Store, it commits changes to the db
                    pF = pFCur.NextFeature()
                End While
            Else

                ' The name for a stream point comes from field 4 of the stream feature, not field
                ' 3 as for subbasins.
                pFC = pSrc

                ' Iterate through Streams
                pFCur = pFC.Search(Nothing, False)
                Dim pF As IFeature = pFCur.NextFeature()
                While Not pF Is Nothing
                    pLine = pF.Shape

                    pPoint = New PointClass  'Create a point.
                    pPoints = pLine
                    pGeoSec = pLine

                    ' The distance is in map units, not a ratio, because asRatio is False. For
                    ' example, a 2000 m stream puts its point 200 m from its start.
                    pLine.QueryPoint(esriSegmentExtension.esriExtendTangents, pLine.Length * 0.1, False, pPoint)
                    Dim pPointZAware = DirectCast(pPoint, IZAware)

                    If pPointZAware.ZAware Then
                        'Make pPoint non Z aware 
                        pPointZAware.DropZs()
                        pPointZAware.ZAware = False
                    End If
                    pFeat = pMP.CreateFeature()

                    'we must have geometry params set to the points feature class or we 
                    'won't be able to check shapes into the geodatabase
                    pFeat.Shape = pPoint

                    Dim pPntGeog As IPoint
                    pPntGeog = pFeat.ShapeCopy 'Project a copy of the new feature's shape to geographic coordinates
                    pPntGeog.Project(m_pGCS)
                    'MapPoint Subbasin ID
                    pFeat.Value(2) = pFeat.Value(0)

                    'MapPoint name
                    pFeat.Value(3) = pF.Value(4)

                    'MapPoint default_values
                    pFeat.Value(4) = pPoint.X
                    pFeat.Value(5) = pPoint.Y
                    pFeat.Value(6) = pPntGeog.Y
                    pFeat.Value(7) = pPntGeog.X
                    'MapPoint Type
                    pFeat.Value(10) = "P"

                    pFeat.Store() 'Ensure to call Store, it commits changes to the db
                    pF = pFCur.NextFeature()
                End While
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        Finally
            If Not pFCur Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCur)
        End Try
    End Sub
#End Region

End Class
