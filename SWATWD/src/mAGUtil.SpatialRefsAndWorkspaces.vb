' Utility routines for ArcGIS layers, spatial references, container paths, workspaces, feature
' classes and deletion. lyr_SpatRef finds a layer's spatial reference, and sr_gcs builds on it.
' The LocationSupports functions classify a container string by combining IsCoverage with the
' Access and SDE string tests. ras_openrds also writes the module-level gxerl string before each
' geodatabase open. ws_deletedataset passes through ws_deletefile and falls back to the dataset's
' own Delete. Most routines trap errors and return Nothing or False, some after a message box.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Catalog
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto


Partial Module mAGUtil

    ''' <summary>
    ''' Picks the dataset behind the layer by kind: a feature layer's feature class, a TIN layer's
    ''' dataset, or the raster dataset of a raster layer's first band, and returns that dataset's
    ''' spatial reference. A missing reference triggers a warning but is still returned as Nothing.
    ''' A layer of any other kind leaves pDS unset, so reading its reference raises; the handler
    ''' then shows the error text and the function returns Nothing.
    ''' </summary>
    Function lyr_SpatRef(ByRef pLayer As ILayer) As ISpatialReference
        'returns the spatial reference of a layer if defined
        On Error GoTo eh
        Dim pDS As IGeoDataset
        If TypeOf pLayer Is IFeatureLayer Then 'for a feature layer, look at the features' spatial reference
            Dim pFLayer As IFeatureLayer
            pFLayer = pLayer
            pDS = pFLayer.FeatureClass
        ElseIf TypeOf pLayer Is ITinLayer Then
            Dim pTinLayer As ITinLayer
            pTinLayer = pLayer
            pDS = pTinLayer.Dataset
        ElseIf TypeOf pLayer Is IRasterLayer Then
            Dim pRLayer As IRasterLayer
            Dim pRasBandCol As IRasterBandCollection
            Dim pRasBand As IRasterBand
            pRLayer = pLayer
            pRasBandCol = pRLayer.Raster
            ' Band 0 is used only to reach the raster dataset that holds it; a raster with no
            ' bands raises here and goes to the handler.
            pRasBand = pRasBandCol.Item(0)
            pDS = pRasBand.RasterDataset
        End If
        If pDS.SpatialReference Is Nothing Then
            MsgBox("Projection needs to be defined", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If
        Return pDS.SpatialReference

eh:
        MsgBox("Spatial Reference:" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Rewrites the spatial reference stored on the layer's feature class when bforce is True and
    ''' the class allows it, then refreshes the active view. AlterSpatialReference changes the
    ''' definition only and does not reproject feature coordinates. With bforce False the current
    ''' reference is only read and nothing changes. There is no error handler, so failures reach the
    ''' caller.
    ''' </summary>
    Sub SpatRef_AlterSpatialReference2(ByRef pApp As IApplication, ByRef pSrceFL As IFeatureLayer, ByRef pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference, Optional ByRef bforce As Boolean = True)


        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim pDS As IGeoDataset
        Dim pGDSE As IGeoDatasetSchemaEdit

        'for each feature layer to be projected
        pDS = pSrceFL
        Dim pProjectedSpatialReference As IProjectedCoordinateSystem
        Dim pSpatialReference As ISpatialReference
        Dim pSpatialReferenceFactory As ISpatialReferenceFactory2
        pSpatialReference = pDS.SpatialReference

        If bforce = True Then
            pDS = pSrceFL.FeatureClass
            pGDSE = pDS
            If pGDSE.CanAlterSpatialReference Then
                pSpatialReferenceFactory = New SpatialReferenceEnvironment
                ' pSpatRef must be a projected coordinate system, because this assignment casts
                ' it; a geographic reference raises an invalid-cast error here, before anything is
                ' altered.
                pProjectedSpatialReference = pSpatRef
                pGDSE.AlterSpatialReference(pProjectedSpatialReference)
                pSpatialReference = pDS.SpatialReference
                pMxDoc.ActiveView.Refresh()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Raster counterpart of SpatRef_AlterSpatialReference2. It shows the layer's current reference
    ''' in a message box and converts the layer to its raster dataset with cvs_rl2rds. It then
    ''' alters that dataset's reference when allowed and shows the new name. The alter acts on the
    ''' dataset, not on the layer object.
    ''' </summary>
    Sub SpatRef_AlterSpatialReference(ByRef pApp As IApplication, ByRef pSrceRL As IRasterLayer, ByRef pSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference, Optional ByRef bforce As Boolean = True)

        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        Dim pDS As IGeoDataset
        Dim pGDSE As IGeoDatasetSchemaEdit

        'for each raster to be projected
        pDS = pSrceRL
        Dim pProjectedSpatialReference As IProjectedCoordinateSystem
        Dim pSpatialReference As ISpatialReference
        Dim pSpatialReferenceFactory As ISpatialReferenceFactory2
        Dim pRasDS As IRasterDataset

        pSpatialReference = pDS.SpatialReference
        ' If the layer has no spatial reference, pSpatialReference is Nothing and reading Name
        ' raises; with no handler the error reaches the caller before any change.
        MsgBox(pSrceRL.Name & " SpatialReference is " & pSpatialReference.Name, MsgBoxStyle.Exclamation, "ArcSWAT")
        If bforce = True Then
            pRasDS = cvs_rl2rds(pSrceRL)
            pDS = pRasDS
            pGDSE = pDS
            If pGDSE.CanAlterSpatialReference Then
                pSpatialReferenceFactory = New SpatialReferenceEnvironment
                pProjectedSpatialReference = pSpatRef
                pGDSE.AlterSpatialReference(pProjectedSpatialReference)
                pSpatialReference = pDS.SpatialReference
                MsgBox(pSrceRL.Name & " SpatialReference is " & pSpatialReference.Name, MsgBoxStyle.Exclamation, "ArcSWAT")
                pMxDoc.ActiveView.Refresh()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the geographic coordinate system underlying a projected layer. A geographic
    ''' reference fails the cast. An undefined reference makes the property read fail, after
    ''' lyr_SpatRef has shown its own warning. Either error reaches the caller, since there is no
    ''' handler here.
    ''' </summary>
    Public Function sr_gcs(ByRef pTargetL As ILayer) As IGeographicCoordinateSystem

        Dim spatref As ISpatialReference = lyr_SpatRef(pTargetL)
        Dim pProjCS As IProjectedCoordinateSystem = spatref
        Dim spatref_geo As IGeographicCoordinateSystem = pProjCS.GeographicCoordinateSystem
        pProjCS = Nothing
        spatref = Nothing

        Return spatref_geo

    End Function
    ''' <summary>
    ''' Trims an array at its first Nothing element, keeping only the filled prefix. Because
    ''' inputArray is ByRef, the caller's variable is resized as well as returned.
    ''' </summary>
    Public Function ResizeArray(ByRef inputArray As Object)
        Dim iOldSize As Int16

        ' For a 0-based array of 5 slots UBound is 4, so iOldSize is 4 and indices 0 to 4 are
        ' scanned.
        iOldSize = UBound(inputArray) - LBound(inputArray)

        For i = 0 To iOldSize
            ' Any filled elements after the first Nothing are dropped along with it.
            If IsNothing(inputArray(i)) Then
                Exit For
            End If
        Next

        ' With index 2 empty, 5 slots become indices 0 to 1. With no empty slot among 0 to 4, i
        ' ends at 5 and indices 0 to 4 are kept. An empty first slot gives a zero-length array.
        ReDim Preserve inputArray(0 To i - 1)
        ResizeArray = inputArray
    End Function
    ''' <summary>
    ''' True when ".mdb" appears anywhere in the string, which marks a personal geodatabase. The
    ''' match is on the substring, so a folder name containing it also counts.
    ''' </summary>
    Function LocationSupportsAccess(ByRef sContainer As String) As Boolean
        Dim iStart As Integer
        On Error GoTo No
        iStart = InStr(sContainer, ".mdb")
        Return (iStart > 0)
No:
        Return False
    End Function
    Function LocationSupportsRasters(ByRef sContainer As String) As Boolean
        On Error GoTo No
        ' Rasters, TINs and shapefiles use the same test: the container is not an ArcInfo
        ' coverage, not an Access location and not an SDE location. And does not short-circuit, so
        ' IsCoverage always runs and opens a workspace.
        Return (Not IsCoverage(sContainer) And Not LocationSupportsAccess(sContainer) And Not _
        LocationSupportsSDE(sContainer))
No:
        Return False
    End Function
    Function LocationSupportsTins(ByRef sContainer As String) As Boolean
        On Error GoTo No
        ' Same rule as LocationSupportsRasters.
        Return (Not IsCoverage(sContainer) And Not LocationSupportsAccess(sContainer) And Not _
        LocationSupportsSDE(sContainer))
No:
        Return False
    End Function
    Function LocationSupportsSDE(ByRef sContainer As String) As Boolean
        Dim iStart As Integer
        On Error GoTo No
        ' An SDE location is recognised only when the string begins with "Database"; finding it
        ' further along gives InStr a value above 1 and so False.
        iStart = InStr(sContainer, "Database")
        Return (iStart = 1)
No:
        Return False
    End Function
    Function LocationSupportsShapefiles(ByRef sContainer As String) As Boolean
        On Error GoTo No
        Return (Not IsCoverage(sContainer) And (Not LocationSupportsAccess(sContainer) And Not _
        LocationSupportsSDE(sContainer)))

No:
        Return False
    End Function
    ''' <summary>
    ''' Splits the path into parent folder and file name, opens the folder as an ArcInfo workspace
    ''' and asks for a feature dataset of that name; finding one means the path is a coverage.
    ''' </summary>
    Function IsCoverage(ByRef sContainer As Object) As Boolean
        On Error GoTo No
        Dim pFSO As New Scripting.FileSystemObject, pFW As IFeatureWorkspace, pWSF As IWorkspaceFactory
        Dim pFDS As IFeatureDataset
        Dim sFolder As String, sFileName As String
        sFolder = pFSO.GetParentFolderName(sContainer)
        sFileName = pFSO.GetFileName(sContainer)
        pWSF = New ArcInfoWorkspaceFactory
        ' If the folder is not an ArcInfo workspace this open raises. Resume Next in the handler
        ' then continues line by line, leaving pFDS Nothing, so the result below is False.
        pFW = pWSF.OpenFromFile(sFolder, 0)
        pFDS = pFW.OpenFeatureDataset(sFileName)
        IsCoverage = Not (pFDS Is Nothing)
        Exit Function
No:
        'Error trap needed to check whether the workspace is
        'a valid arc/info workspace or not.  If it is not this
        'function should return false.

        Resume Next
    End Function
    ''' <summary>
    ''' Reads the current user's last ArcCatalog browse location from the registry through
    ''' WScript.Shell; if the value is missing or the read fails, "Catalog" is returned.
    ''' </summary>
    Private Function GetLastBrowseLocation() As String
        On Error GoTo No
        Dim MyShellObject As Object = CreateObject("WScript.Shell")
        Return MyShellObject.RegRead("HKEY_CURRENT_USER\Software\ESRI\ArcCatalog\Settings\LastBrowseLocation")
No:
        Return "Catalog"
    End Function
    ''' <summary>
    ''' Chooses the raster workspace kind from the extension of sPath: MDB opens a personal
    ''' geodatabase, GDB a file geodatabase, anything else a raster folder workspace. sFileName is
    ''' then opened in that workspace. isRDSDirty is set True on every path that gets past the open.
    ''' Any error jumps to the empty handler, so the caller receives Nothing.
    ''' </summary>
    Function ras_openrds(ByRef sPath As String, ByRef sFileName As String, Optional ByRef isRDSDirty As Boolean = False) As IRasterDataset
        On Error GoTo No

        Dim pRWS As IRasterWorkspace
        Dim pRWSEx As IRasterWorkspaceEx
        Dim pRDS As IRasterDataset

        If UCase(FileExtension(sPath)) = "MDB" Then
            pRWSEx = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeAccess, False)
            ' gxerl records the call about to be made and its path, so it still holds that text if
            ' the open fails.
            gxerl = "ras_openrds = pRWSEx.OpenRasterDataset(" & sFileName & ")" & vbCrLf & "path:" & sPath
            ' After this warning the next line still runs; on a Nothing workspace it raises and
            ' the function returns Nothing.
            If pRWSEx Is Nothing Then MsgBox("failed to open " & sPath & " workspace", MsgBoxStyle.Exclamation, "ArcSWAT")
            pRDS = pRWSEx.OpenRasterDataset(Trim(sFileName))
            isRDSDirty = True
        ElseIf UCase(FileExtension(sPath)) = "GDB" Then
            pRWSEx = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeFGDB, False)
            gxerl = "ras_openrds = pRWSEx.OpenRasterDataset(" & sFileName & ")" & vbCrLf & "path:" & sPath
            If pRWSEx Is Nothing Then MsgBox("failed to open " & sPath & " workspace", MsgBoxStyle.Exclamation, "ArcSWAT")
            pRDS = pRWSEx.OpenRasterDataset(Trim(sFileName))
            isRDSDirty = True

        Else
            pRWS = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeRaster, False)

            ' Unlike the geodatabase branches, the name is passed here without Trim.
            pRDS = pRWS.OpenRasterDataset(sFileName)
            isRDSDirty = True
        End If
        Return pRDS
No:

    End Function
    Public Function ws_deletefile(ByRef pApp As IApplication, ByRef sDir As String, ByRef sName As String) As Boolean
        ' Under Resume Next a raising file delete does not stop the following line, so there True
        ' means the delete step was reached, not that it succeeded.
        On Error Resume Next
        Dim pDS As IDataset
        Dim bDeleted As Boolean = False
        Dim pLayer As ILayer
        Dim pMxDoc As IMxDocument = pApp.Document
        Dim pMap As IMap = pMxDoc.FocusMap

        ' Feature classes and raster datasets are deleted through the geodatabase; anything else,
        ' including an unresolved name, is treated as a plain file in sDir.
        pDS = ws_opendataset(sDir, sName)
        If TypeOf (pDS) Is FeatureClass Or TypeOf (pDS) Is RasterDataset Then
            Dim blayerorTable As Boolean
            ' A layer showing this dataset is removed from the focus map first, so the map no
            ' longer refers to the dataset when it is deleted.
            pLayer = lyr_findbyDataset(pApp, pDS, blayerorTable)
            If blayerorTable Then
                pMap.DeleteLayer(pLayer)
            End If
            ' Clearing Err first makes the check below reflect only the Delete call.
            Err.Clear()
            pDS.Delete()
            bDeleted = (Err.Number = 0)

        Else
            Dim pFSO As New Scripting.FileSystemObject
            If pFSO.FileExists(sDir & "\" & sName) Then
                pFSO.DeleteFile(sDir & "\" & sName)
                bDeleted = True
            End If
        End If
        pDS = Nothing
        pMxDoc = Nothing
        pMap = Nothing

        Return bDeleted

    End Function

    ''' <summary>
    ''' Splits the dataset into directory and name and tries ws_deletefile. When that reports False,
    ''' it calls Delete on the dataset directly. A Nothing dataset returns False without a message.
    ''' Any raised error shows its text and number and returns False.
    ''' </summary>
    Function ws_deletedataset(ByRef pApp As IApplication, ByRef pDS As IDataset) As Boolean
        On Error GoTo eh
        If pDS Is Nothing Then Exit Function

        Dim sDir As String = DS_DataSource(pDS, mxeDTNameType.mxeDTNameTypePathName)
        Dim sName As String = DS_DataSource(pDS, mxeDTNameType.mxeDTNameTypeName)
        If ws_deletefile(pApp, sDir, sName) = False Then
            pDS.Delete()
        End If
        Return True
eh:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
        Return False

    End Function

    Public Function ws_CreateAccessFeatureClass(ByRef pFDS As IFeatureDataset, ByRef sFCName As String, ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean, ByRef pDomain As IEnvelope) As IFeatureClass
        'creates a feature class in a feature dataset for a feature workspace

        Dim pFlds As IFields
        ' The fields come from Table_CreateBasicFields; the class is created as a simple feature
        ' class with no extension and "Shape" as its geometry field name.
        pFlds = Table_CreateBasicFields(ShapeType, hasM, hasZ, pDomain)
        Dim pUID As New UID
        pUID.Value = "esriGeoDatabase.Feature"
        Return pFDS.CreateFeatureClass(sFCName, pFlds, pUID, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function
    Public Function ws_OpenShapefileWorkspace(ByRef sDir As String) As IWorkspace
        'opens a workspace in a directory containing shapefiles
        'to open an individual shapefile, use ws_OpenShapeFile
        Dim pWSF As IWorkspaceFactory
        Dim pPS As IPropertySet

        On Error GoTo eh
        ' The DATABASE property points the shapefile factory at sDir; an error leaves the result
        ' Nothing.
        pWSF = New ShapefileWorkspaceFactory
        pPS = New PropertySet
        pPS.SetProperty("DATABASE", sDir)
        ws_OpenShapefileWorkspace = pWSF.Open(pPS, 0)

eh:

    End Function
    Function ws_OpenShapeFile(ByRef dir_Renamed As String, ByRef Name As String) As IFeatureClass
        'gets pointer to shapefile dir\Name.shp
        'if name of dataset is known, workspace can be opened
        'using ws_OpenFileWorkspace
        Dim pWS As IWorkspaceFactory
        Dim pPS As IPropertySet
        Dim pFWS As IFeatureWorkspace
        Dim pDS As IFeatureClass
        ws_OpenShapeFile = Nothing
        pWS = New ShapefileWorkspaceFactory
        ' IsWorkspace is checked before the handler is armed. A directory that is not a shapefile
        ' workspace returns Nothing without an open attempt, and later errors also return Nothing.
        If pWS.IsWorkspace(dir_Renamed) Then
            On Error GoTo eh
            pPS = New PropertySet
            pPS.SetProperty("DATABASE", dir_Renamed)
            pFWS = pWS.Open(pPS, 0)
            pDS = pFWS.OpenFeatureClass(Name)
            ws_OpenShapeFile = pDS
        End If
eh:
    End Function

    ''' <summary>
    ''' Creates a feature class in pFDS and fills in what the caller omits: a class ID chosen from
    ''' featType, and a two-field set of geometry plus object ID. An empty name or a Nothing dataset
    ''' returns Nothing. Errors show their message and return Nothing.
    ''' </summary>
    Public Function ws_createDatasetFeatureClass(ByRef pFDS As IFeatureDataset, ByRef Name As String, ByRef featType As esriFeatureType, Optional ByRef geomType As esriGeometryType = esriGeometryType.esriGeometryPoint, Optional ByRef pFields As IFields = Nothing, Optional ByRef pCLSID As UID = Nothing, Optional ByRef pCLSEXT As UID = Nothing, Optional ByRef ConfigWord As String = "") As IFeatureClass
        'to set featType, use the followings:
        '   - esriFeatureType.esriFTSimple
        '   - esriFeatureType.esriFTSimpleJunction
        '   - esriFeatureType.esriFTComplexJunction
        '   - esriFeatureType.esriFTSimpleEdge
        '   - esriFeatureType.esriFTAnnotation
        '   - esriFeatureType.esriFTComplexEdge
        '   - esriFeatureType.esriFTDimension
        '
        'also, depending upon featType set geomType into one of the followings:
        '   - esriGeometryType.esriGeometryAny
        '   - esriGeometryType.esriGeometryEnvelope
        '   - esriGeometryType.esriGeometryPoint
        '   - esriGeometryType.esriGeometryMultiPoint
        '   - esriGeometryType.esriGeometryLine
        '   - esriGeometryType.esriGeometryCircularArc
        '   - esriGeometryType.esriGeometryBezier3Curve
        '   - esriGeometryType.esriGeometryPath
        '   - esriGeometryType.esriGeometryPolyline
        '   - esriGeometryType.esriGeometryRing
        '   - esriGeometryType.esriGeometryPolygon

        Dim iField As Short
        Dim sGeometryField As String
        Dim pFC As IFeatureClass
        'test for feature dataset

        On Error GoTo eh
        ws_createDatasetFeatureClass = Nothing
        If pFDS Is Nothing Then Exit Function
        If Name = "" Then Exit Function

        ' pCLSID and geomType are ByRef, so the UID created here and any geometry type forced
        ' below are written back to the caller. Simple junctions force points, and simple and
        ' complex edges force polylines, overriding the argument.
        If pCLSID Is Nothing OrElse IsNothing(pCLSID.Value) Then
            pCLSID = Nothing
            pCLSID = New UID
            Select Case featType
                Case esriFeatureType.esriFTSimple
                    pCLSID.Value = "esriGeoDatabase.Feature"
                Case esriFeatureType.esriFTSimpleJunction
                    geomType = esriGeometryType.esriGeometryPoint
                    pCLSID.Value = "esriGeoDatabase.SimpleJunctionFeature"
                Case esriFeatureType.esriFTComplexJunction
                    pCLSID.Value = "esriGeoDatabase.ComplexJunctionFeature"
                Case esriFeatureType.esriFTSimpleEdge
                    geomType = esriGeometryType.esriGeometryPolyline
                    pCLSID.Value = "esriGeoDatabase.SimpleEdgeFeature"
                Case esriFeatureType.esriFTComplexEdge
                    geomType = esriGeometryType.esriGeometryPolyline
                    pCLSID.Value = "esriGeoDatabase.ComplexEdgeFeature"
                Case esriFeatureType.esriFTAnnotation
                    ' Annotation classes are not created; the function returns Nothing.
                    Exit Function
            End Select
        End If

        If pFields Is Nothing Or IsNothing(pFields) Then
            Dim pFieldsEdit As IFieldsEdit
            pFieldsEdit = New Fields

            Dim pGeometryDef As IGeometryDef
            pGeometryDef = New GeometryDef
            'assign the geometry type
            Dim pGDE As IGeometryDefEdit
            pGDE = pGeometryDef
            With pGDE
                .GeometryType = geomType
                ' One spatial index grid of size 10 with an average of two points per feature. M
                ' and Z are always off in these default fields.
                .GridCount = 1
                .GridSize(0) = 10
                .AvgNumPoints = 2
                .HasM = False
                .HasZ = False
            End With

            Dim pField As IField
            Dim pFieldEdit As IFieldEdit
            pField = New Field
            pFieldEdit = pField

            'create a field to hold the geometry
            'see ArcDeveloper help for more information
            'on creating a IGeometryDef

            With pFieldEdit

                .Name = "shape"
                .AliasName = "geometry"
                .Type = esriFieldType.esriFieldTypeGeometry
                .GeometryDef = pGeometryDef
            End With
            pFieldsEdit.AddField(pField)

            pField = New Field
            pFieldEdit = pField

            With pFieldEdit
                ' The object ID field of the default set is named keyID.
                .Name = "keyID"
                .AliasName = "object identifier"
                .Type = esriFieldType.esriFieldTypeOID
            End With
            pFieldsEdit.AddField(pField)

            pFields = pFieldsEdit

        End If
        If pCLSEXT Is Nothing OrElse IsNothing(pCLSEXT.Value) Then
            pCLSEXT = Nothing
        End If

        ' The geometry field name is read from the fields themselves. With several geometry fields
        ' the last one wins; with none the name stays empty.
        For iField = 0 To pFields.FieldCount - 1
            If pFields.Field(iField).Type = esriFieldType.esriFieldTypeGeometry Then
                sGeometryField = pFields.Field(iField).Name
            End If
        Next
        ws_createDatasetFeatureClass = pFDS.CreateFeatureClass(Name, pFields, pCLSID, pCLSEXT, featType, sGeometryField, ConfigWord)

        Exit Function
eh:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        Return Nothing
    End Function
    ''' <summary>
    ''' True only if the connection opens and a feature dataset of that name exists. Any failure,
    ''' including a Nothing workspace, lands in the handler and gives False.
    ''' </summary>
    Function ws_IsGDBDataset(ByRef sDBName As String, ByRef sDSName As String) As Boolean
        On Error GoTo eh
        Dim pFW As IFeatureWorkspace
        Dim pFDS As IFeatureDataset
        pFW = ws_OpenSDEWorkspaceWithConnection(sDBName)
        pFDS = pFW.OpenFeatureDataset(sDSName)
        ws_IsGDBDataset = Not (pFDS Is Nothing)
        Exit Function
eh:
        ws_IsGDBDataset = False
    End Function
    Function ws_OpenAccessDatabase(ByRef sDBName As String) As IFeatureWorkspace
        'opens a personal geodatabase and returns an iFeatureWorkspace pointer
        On Error GoTo eh
        Dim pFWSF As IWorkspaceFactory
        Dim pFW As IFeatureWorkspace
        pFWSF = New AccessWorkspaceFactory
        pFW = pFWSF.OpenFromFile(sDBName, 0)
        pFWSF = Nothing
        ws_OpenAccessDatabase = pFW
        Exit Function
eh:
        ' ErrHandler receives the error number, text, module and procedure names; the function
        ' then returns Nothing.
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "ws_OpenAccessDatabase", "")
    End Function
    Function ws_OpenAccessFeatureClass(ByRef sDBName As String, ByRef sFCName As String) As IFeatureClass
        Dim pFW As IFeatureWorkspace
        Dim pFC As IFeatureClass

        ' There is no handler here. If the database fails to open, pFW is Nothing and the next
        ' line raises to the caller.
        pFW = ws_OpenAccessDatabase(sDBName)
        pFC = pFW.OpenFeatureClass(sFCName)

        ws_OpenAccessFeatureClass = pFC

    End Function
    Public Function ws_OpenSDEWorkspaceWithConnection(ByRef sConnect As String) As IWorkspace
        'opens an sde workspace
        On Error GoTo eh
        Dim pGxCatalog As IGxCatalog
        Dim pGxDatabase As IGxDatabase
        pGxCatalog = New GxCatalog
        ' The full name is resolved through a new GxCatalog. An object that is not a database
        ' fails the cast, and the empty handler returns Nothing.
        pGxDatabase = CType(pGxCatalog.GetObjectFromFullName(sConnect, i), IGxDatabase)

        ws_OpenSDEWorkspaceWithConnection = pGxDatabase.Workspace
        Exit Function
eh:

    End Function
    Public Function ws_OpenSDEWorkspace(ByRef server As String, ByRef instance As String, ByRef username As String, ByRef password As String) As IFeatureWorkspace
        'opens an sde workspace

        Dim pWS As IWorkspaceFactory = New SdeWorkspaceFactory
        ' The connection is built from server, instance, user and password. There is no handler,
        ' so connection failures raise to the caller.
        Dim p As IPropertySet = New PropertySet
        With p
            .SetProperty("Server", server)
            .SetProperty("Instance", instance)
            .SetProperty("User", username)
            .SetProperty("Password", password)
        End With

        Dim pf As IWorkspace = pWS.Open(p, 0)
        ws_OpenSDEWorkspace = CType(pf, IFeatureWorkspace)
    End Function
    ''' <summary>
    ''' Counts rows in the attribute table of the raster's first band. CShort raises an overflow
    ''' above 32767 rows, and there is no handler.
    ''' </summary>
    Public Function NumOfRow(ByRef pRaster As IRaster) As Short
        Dim pRasBandCol As IRasterBandCollection = pRaster
        Dim pRasBand As IRasterBand
        pRasBand = pRasBandCol.Item(0)
        Dim pTable As ITable = pRasBand.AttributeTable
        NumOfRow = CShort(pTable.RowCount(Nothing))
        pRasBandCol = Nothing
        pRasBand = Nothing
        pTable = Nothing
    End Function
End Module
