Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Module mGenGrid

    ''' <summary>
    ''' Prompts the user through the grid build and returns the new class, or Nothing when no
    ''' envelope is given or any step fails.
    ''' </summary>
    Public Function GenerateGridUI(ByRef pApp As IApplication, ByRef pEnv As IEnvelope, ByRef lRows As Integer, ByRef lCols As Integer, ByRef pSpRef As ISpatialReference, ByRef sOutWorkspacePath As String, ByRef sOutGridName As String) As IFeatureClass
        On Error GoTo ErrHandler
        'Purpose : Generate Grid on the screen interactively
        'Inputs  : pApp -Application
        '          pEnv - extent
        '          lRows - number of rows
        '          lCols - number of columns
        '          pSpRef - Spatial Reference
        'Returns : The grid feature class, Nothing on failure.

        Dim pMxDoc As IMxDocument


        'Get application objects
        pMxDoc = pApp.Document
        If pEnv Is Nothing Then
            MsgBox("You must draw & select a rectangle graphic first")
            Exit Function
        End If
        ' The unique name is written back through the ByRef argument, so the caller sees the name
        ' the class was actually created under.
        sOutGridName = ws_uniqueFilename(sOutWorkspacePath, sOutGridName, "")
        GenerateGridUI = GenerateGrid(pApp, pSpRef, sOutWorkspacePath, sOutGridName, pEnv, lRows, lCols)

        Exit Function
ErrHandler:
        MsgBox("GenerateGridUI error : " & Err.Source & "," & Err.Description)

    End Function
    ''' <summary>
    ''' Builds lRows by lCols equal cells covering pEnv in the personal geodatabase at strWorkPath.
    ''' Any error shows a message and returns Nothing.
    ''' </summary>
    Public Function GenerateGrid(ByRef pApp As IApplication, ByRef pSpatRef As ISpatialReference, ByRef strWorkPath As String, _
                          ByRef strName As String, ByRef pEnv As IEnvelope, _
                          ByRef lRows As Integer, ByRef lCols As Integer) As IFeatureClass
        On Error GoTo ErrHandler

        'Purpose : Generate Grid  for a given envelope and rows & columns.
        'Inputs  : pApp - Application object
        '          pEnv - Envelope
        '          lRows - number of rows
        '          lCols - number of columns
        'Returns : The grid feature class, Nothing on failure.
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap

        Dim pRec As IRecord
        Dim irow As Integer
        Dim icol As Integer
        Dim dx As Double
        Dim dy As Double
        Dim pPolyShpFC As IFeatureClass
        Dim pNewEnv As IEnvelope
        Dim pFBuf As IFeatureBuffer
        Dim pFCur As IFeatureCursor
        Dim pWrkSpace As IWorkspace

        Dim pWSFact As IWorkspaceFactory
        Dim pFeatWrkSpace As IFeatureWorkspace

        'Get application objects
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap

        pWSFact = New AccessWorkspaceFactoryClass
        pWrkSpace = pWSFact.OpenFromFile(strWorkPath, 0)

        pFeatWrkSpace = pWrkSpace

        'Create the PolyShapefile first with OID, Shape
        pPolyShpFC = CreateGRIDFeatureClass(pApp, pSpatRef, pEnv, pWrkSpace, strName, esriGeometryType.esriGeometryPolygon)

        'Open an insert cursor on the new feature class
        pFCur = pPolyShpFC.Insert(True)
        'Create the feature buffer
        pFBuf = pPolyShpFC.CreateFeatureBuffer
        'Create the grid of polygons
        dx = pEnv.Width / lCols
        ' With zero rows or columns the division yields infinity but the matching loop never runs,
        ' so the class is created with no cells.
        dy = pEnv.Height / lRows
        'Create new extent for each grid cell.
        pNewEnv = New Envelope
        For irow = 0 To lRows - 1
            For icol = 0 To lCols - 1
                With pNewEnv
                    .XMin = pEnv.XMin + icol * dx
                    ' Rows count upward from the bottom edge. For example, with Y from 0 to 100
                    ' and 4 rows, dy is 25, and irow 0 gives YMax 25 and YMin 0.
                    .YMax = pEnv.YMax - (lRows - 1 - irow) * dy
                    .XMax = .XMin + dx
                    .YMin = .YMax - dy
                End With

                'Set the new shape, OID automatically inserted.
                pFBuf.Shape = Env2Polygon(pNewEnv)
                'put attributes
                pFBuf.Value(pFCur.FindField("Row")) = irow + 1
                pFBuf.Value(pFCur.FindField("Col")) = icol + 1
                ' This fits the 16-character Name field only while the row and column numbers
                ' total at most 13 digits, e.g. "R120_C45" is 8 characters.
                pFBuf.Value(pFCur.FindField("Name")) = "R" & irow + 1 & "_C" & icol + 1
                'Create the record
                pFCur.InsertFeature(pFBuf)
            Next
        Next

        'Clean-up
        pFCur.Flush()
        If System.Runtime.InteropServices.Marshal.IsComObject(pFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCur)

        ' Returning here keeps the normal path out of the error handler below.
        Return pPolyShpFC

        'Got an error, so don't create a GRID and Exit Sub.
ErrHandler:
        MsgBox("GenerateGrid error : " & Err.Source & "," & Err.Description)
        If Not pFCur Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pFCur) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFCur)

    End Function

    Private Function Env2Polygon(ByRef pEnv As IEnvelope) As IPolygon
        'Purpose: Convert an Envelope to an equivalent Polygon
        'Inputs: pEnv - the envelope
        'Returns: The equivalent polygon
        Dim pPoly As IGeometryCollection
        pPoly = New Polygon
        pPoly.AddGeometry(Env2Ring(pEnv))
        Env2Polygon = pPoly
    End Function
    ''' <summary>
    ''' The corners are visited left-bottom, left-top, right-top, right-bottom, which is the
    ''' clockwise order ArcObjects expects for an outer ring.
    ''' </summary>
    Private Function Env2Ring(ByRef pEnv As IEnvelope) As IRing
        'Purpose: Convert an Envelope to an equivalent Ring
        'Inputs: pEnv - the envelope
        'Returns: The equivalent ring
        Dim pRing As ISegmentCollection

        pRing = New Ring
        With pEnv
            pRing.AddSegment(MakeSegment(.XMin, .YMin, .XMin, .YMax))

            pRing.AddSegment(MakeSegment(.XMin, .YMax, .XMax, .YMax))

            pRing.AddSegment(MakeSegment(.XMax, .YMax, .XMax, .YMin))

            pRing.AddSegment(MakeSegment(.XMax, .YMin, .XMin, .YMin))

        End With
        Env2Ring = pRing

    End Function

    Private Function MakeSegment(ByRef X1 As Double, ByRef Y1 As Double, ByRef X2 As Double, ByRef Y2 As Double) As ISegment
        'Purpose: Make a two point line segment given x and y's of both points
        'Inputs: X1 - x of first point
        '        Y1 - y Of first point
        '        X2 - x of second point
        '        Y2 - y of second point
        'Returns: The equivalent segment

        Dim pSeg As ILine
        pSeg = New Line
        pSeg.PutCoords(MakePoint(X1, Y1), MakePoint(X2, Y2))
        MakeSegment = pSeg
    End Function

    Private Function MakePoint(ByRef X As Double, ByRef Y As Double) As IPoint
        'Purpose: Make a construction point object given x and y
        'Inputs: X - the x value
        '        Y - the y value
        'Returns: The equivalent construction point
        Dim pPt As IPoint
        pPt = New Point
        pPt.PutCoords(X, Y)
        MakePoint = pPt

    End Function

    ''' <summary>
    ''' Opens its own Access workspace from the path and creates a simple feature class with the
    ''' given fields. It returns Nothing after showing a message on error.
    ''' </summary>
    Private Function CreateFC(ByRef strWorkPath As String, ByRef strName As String, ByRef pFlds As IFields) As IFeatureClass
        On Error GoTo ErrHandler
        Dim pUID As UID
        Dim pFC As IFeatureClass
        Dim pWrkSpace As IWorkspace

        Dim pWSFact As IWorkspaceFactory
        Dim pFeatWrkSpace As IFeatureWorkspace
        pWSFact = New AccessWorkspaceFactoryClass
        pWrkSpace = pWSFact.OpenFromFile(strWorkPath, 0)

        pFeatWrkSpace = pWrkSpace

        pUID = New UID
        pUID.Value = "esriGeoDatabase.Feature"


        pFC = pFeatWrkSpace.CreateFeatureClass(strName, pFlds, pUID, Nothing, _
                                                esriFeatureType.esriFTSimple, _
                                                   "Shape", "")
        Return pFC

ErrHandler:
        MsgBox("CreateFC error : " & Err.Source & "," & Err.Description)

    End Function

    ''' <summary>
    ''' This has no error handler, so a failure here goes to the handler of the calling routine.
    ''' </summary>
    Public Function CreateGRIDFeatureClass(ByRef pApp As IApplication, ByRef pSpatRef As ISpatialReference, ByRef pEnv As IEnvelope, _
                            ByRef pFeatureWorkspace As IFeatureWorkspace, ByRef className As String, ByRef geomType As esriGeometryType _
                            ) As IFeatureClass
        'Purpose: Create the grid feature class with its fields
        'Inputs: pApp - application
        '         pSpatRef - spatial reference object
        '         pEnv - envelope
        '         pFeatureWorkSpace - feature workspace
        '         className - name of the feature class
        '         geomType - geometry type, ie Polygon

        Dim pFeatureClass As IFeatureClass
        Dim pSpatialReference As ISpatialReference
        Dim pFieldsEdit As IFieldsEdit
        Dim pFieldEdit As IFieldEdit
        Dim pGeometryDefEdit As IGeometryDefEdit
        Dim pAvgNumPoints As Integer

        pSpatialReference = pSpatRef
        ' pSpatialReference is the caller's own object, so the caller's reference also gets this
        ' domain. The domain is exactly the envelope, and the grid cells never extend past it.
        pSpatialReference.SetDomain(pEnv.XMin, pEnv.XMax, pEnv.YMin, pEnv.YMax)

        pFieldsEdit = New Fields
        ' The count must match the five Field(0) to Field(4) assignments below.
        pFieldsEdit.FieldCount = 5


        pFieldEdit = New Field
        With pFieldEdit
            .Name = "OID"
            .Type = esriFieldType.esriFieldTypeOID
            .AliasName = "Object ID"
            .IsNullable = False
        End With
        pFieldsEdit.Field(0) = pFieldEdit

        ' Geometry types not listed below keep an average of 1 point.
        pAvgNumPoints = 1
        Select Case geomType
            Case esriGeometryType.esriGeometryPoint
                pAvgNumPoints = 1
            Case esriGeometryType.esriGeometryPolyline
                pAvgNumPoints = 2
            Case esriGeometryType.esriGeometryPolygon
                pAvgNumPoints = 4
        End Select

        pGeometryDefEdit = New GeometryDef
        With pGeometryDefEdit
            .AvgNumPoints = pAvgNumPoints
            .GeometryType = geomType
            .GridCount = 1
            ' The grid size is in the units of the spatial reference.
            .GridSize(0) = 100
            .HasM = False
            .HasZ = False
            .SpatialReference = pSpatialReference
        End With

        pFieldEdit = New Field
        With pFieldEdit
            .Name = "Shape"
            .Type = esriFieldType.esriFieldTypeGeometry
            .IsNullable = True
            .Editable = True
            .AliasName = "Shape"
            .GeometryDef = pGeometryDefEdit
        End With
        pFieldsEdit.Field(1) = pFieldEdit
        pFieldEdit = New Field
        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
        pFieldEdit.Name = "Row"
        pFieldsEdit.Field(2) = pFieldEdit
        pFieldEdit = New Field
        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
        pFieldEdit.Name = "Col"
        pFieldsEdit.Field(3) = pFieldEdit
        pFieldEdit = New Field
        pFieldEdit.Type = esriFieldType.esriFieldTypeString
        pFieldEdit.Length = 16
        pFieldEdit.Name = "Name"
        pFieldsEdit.Field(4) = pFieldEdit

        pFeatureClass = pFeatureWorkspace.CreateFeatureClass(className, pFieldsEdit, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        CreateGRIDFeatureClass = pFeatureClass

    End Function


    ''' <summary>
    ''' The spatial reference comes from the first map layer, which must be a feature layer. An
    ''' empty map or another layer type goes to the handler. The layer's own spatial reference gets
    ''' the envelope as its domain.
    ''' </summary>
    Private Function MakeFields(ByRef pMap As IMap, ByRef pEnv As IEnvelope) As IFields
        On Error GoTo ErrHandler
        Dim pFlds As IFields
        Dim pFldsEdit As IFieldsEdit
        Dim pFLyr As IFeatureLayer
        Dim pGeoDataset As IGeoDataset
        Dim pSpRef As ISpatialReference
        Dim pFieldEdit As IFieldEdit
        Dim pGeoDefEdit As IGeometryDefEdit


        pFldsEdit = New Fields
        pFieldEdit = New Field

        pFLyr = pMap.Layer(0)
        pGeoDataset = pFLyr
        pSpRef = pGeoDataset.SpatialReference
        pSpRef.SetDomain(pEnv.XMin, pEnv.XMax, pEnv.YMin, pEnv.YMax)
        pGeoDefEdit = New GeometryDef
        pGeoDefEdit.GeometryType = esriGeometryType.esriGeometryPolygon
        pGeoDefEdit.SpatialReference = pSpRef

        pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry

        pFieldEdit.GeometryDef = pGeoDefEdit
        pFieldEdit.Name = "Shape"

        pFieldEdit.IsNullable = True
        pFldsEdit.AddField(pFieldEdit)

        pFieldEdit = New Field
        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
        pFieldEdit.Name = "Row"


        pFldsEdit.AddField(pFieldEdit)

        pFieldEdit = New Field
        pFieldEdit.Type = esriFieldType.esriFieldTypeInteger
        pFieldEdit.Name = "Col"
        pFldsEdit.AddField(pFieldEdit)

        pFieldEdit = New Field
        pFieldEdit.Type = esriFieldType.esriFieldTypeString
        pFieldEdit.Length = 16
        pFieldEdit.Name = "Name"
        pFldsEdit.AddField(pFieldEdit)

        pFlds = pFldsEdit
        MakeFields = pFlds
        Exit Function
ErrHandler:
        MsgBox("MakeFields error : " & Err.Source & "," & Err.Description)

    End Function


    Private Sub DeleteExisting(ByRef strWildCard As String)
        On Error GoTo ErrHandler
        'Purpose: Delete given file(s), given a wildcard filename
        'Inputs: strWildCard - the wildcard filename
        Dim pFSO As New Scripting.FileSystemObject

        ' Dir returns the first file matching the wildcard, or an empty string when nothing
        ' matches, so nothing is deleted when there is no match.
        If Dir(strWildCard) <> "" Then
            ' With force set to False, read-only files are not deleted, which the second Dir check
            ' then reports.
            pFSO.DeleteFile(strWildCard, False)
            If Dir(strWildCard) <> "" Then
                MsgBox("unable to delete " & strWildCard)
            End If
        End If
        Exit Sub
ErrHandler:
        MsgBox("DeleteExisting error : " & Err.Source & "," & Err.Description)

    End Sub

    Public Sub RunGPTool()
        Dim pGP As Object

        ' The geoprocessor is late bound, so tool names and arguments are only checked at run
        ' time.
        pGP = CreateObject("esriGeoprocessing.GpDispatch.1")

        pGP.Toolbox = "C:\Program files\ArcGIS\ArcToolbox\Toolboxes\Analysis Tools.tbx"

        ' "#" leaves the optional cluster tolerance at its default.
        pGP.Clip("C:\PROJECT\Project1\Watershed\Shape\fishnet.shp", "C:\PROJECT\Project1\Dataset.mdb\ArcHydro\Watershed", _
                    "C:\PROJECT\Project1\Watershed\Shape\fishnet_Clip3.shp", "#")

    End Sub
    ''' <summary>
    ''' Returns the envelope of the first selected rectangle graphic. Other selected elements are
    ''' skipped, and the result is Nothing when none is a rectangle.
    ''' </summary>
    Private Function GetEnv(ByRef pAV As IActiveView) As ESRI.ArcGIS.Geometry.IEnvelope
        On Error GoTo ErrHandler
        Dim pElem As IElement
        Dim pEnumElem As IEnumElement
        Dim pGraphics As IGraphicsContainerSelect
        pGraphics = pAV
        pEnumElem = pGraphics.SelectedElements
        pEnumElem.Reset()

        pElem = pEnumElem.Next
        Do Until pElem Is Nothing
            If TypeOf pElem Is IRectangleElement Then
                GetEnv = pElem.Geometry.Envelope
                Exit Function
            End If
            pElem = pEnumElem.Next
        Loop

        Exit Function
ErrHandler:
        MsgBox("GetEnv error : " & Err.Source & "," & Err.Description)
    End Function
    ''' <summary>
    ''' Same search as GetEnv, but it returns the rectangle element itself.
    ''' </summary>
    Private Function GetElement(ByRef pAV As IActiveView) As IElement
        On Error GoTo ErrHandler
        Dim pElem As IElement
        Dim pEnumElem As IEnumElement
        Dim pGraphics As IGraphicsContainerSelect
        pGraphics = pAV
        pEnumElem = pGraphics.SelectedElements
        pEnumElem.Reset()
        pElem = pEnumElem.Next
        Do Until pElem Is Nothing
            If TypeOf pElem Is IRectangleElement Then
                GetElement = pElem

                Exit Function
            End If
            pElem = pEnumElem.Next
        Loop

        Exit Function
ErrHandler:
        MsgBox("GetEnv error : " & Err.Source & "," & Err.Description)
    End Function

    ''' <summary>
    ''' Clips the input layer by the mask layer into a new class named OutName in the Access
    ''' workspace at pathname. When useSelectedInput or useSelectedClip is set, only selected
    ''' features take part in the clip.
    ''' </summary>
    Public Function ClipFeatureclass(ByRef pApp As IApplication, ByRef pInputFeatLayer As IFeatureLayer, ByRef pMaskFL As IFeatureLayer, _
                             ByRef pathname As String, ByRef OutName As String, _
                             ByRef useSelectedInput As Boolean, ByRef useSelectedClip As Boolean, Optional ByRef tol As Double = 0 _
                             ) As IFeatureClass

        'clip a feature from a source lyr using a defined mask(including selected feats)
        'returns a new feat cls in the target workspace
        'inputs: pInputFeatLayer - a IFeatureLayer that's added to the map
        '       pMaskFL - an IFeatureLayer that we're using to clip the first layer
        '       pathname - the workspace path where we'll save the new featureclass
        '        Boolean useSelectedInput - whether or not to clip using only selected data in the input layer
        '        Boolean useSelectedClip - whether or not to clip using a selection from the mask
        '       OutName - the basename(w/o ext) for our output featureclass


        Dim pGeoProc As IBasicGeoprocessor
        Dim pTable As ITable
        Dim pTableClip As ITable
        Dim pDSName As IDatasetName
        Dim pFCName As IFeatureClassName
        Dim pFC As IFeatureClass

        Dim pMxDoc As IMxDocument
        'Get application and map objects
        pMxDoc = pApp.Document

        pTable = pInputFeatLayer
        pFC = pInputFeatLayer.FeatureClass
        pTableClip = pMaskFL
        If pTable Is Nothing Or pTableClip Is Nothing Then
            MsgBox("Table QI failed")
            Exit Function
        End If

        Dim pWorkspaceName As IWorkspaceName


        pFCName = New FeatureClassName
        With pFCName
            .FeatureType = esriFeatureType.esriFTSimple
            .ShapeFieldName = "Shape"
            ' The output keeps the input's shape type.
            .ShapeType = pFC.ShapeType
        End With


        pWorkspaceName = New WorkspaceName
        ' The output is always written through the Access workspace factory, whatever kind of
        ' workspace the input comes from.
        pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesGDB.Accessworkspacefactory.1"
        pWorkspaceName.PathName = pathname
        pDSName = pFCName
        pDSName.Name = OutName
        pDSName.WorkspaceName = pWorkspaceName
        pGeoProc = New BasicGeoprocessor
        ClipFeatureclass = pGeoProc.Clip(pTable, useSelectedInput, pTableClip, useSelectedClip, tol, pFCName)

    End Function


End Module
