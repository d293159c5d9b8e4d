' Opens, creates, finds and deletes ArcGIS datasets and workspaces kept in shapefile folders,
' raster folders, personal Access databases and catalog connections. Callers pass paths and names
' as strings, and the open helpers choose a workspace factory and return a workspace or dataset,
' with Nothing as the usual sign of failure. WS_GetUniqueFileName probes candidate names through
' WS_OpenDataset, which tries feature classes first and rasters second, and gates the raster step
' with WS_RasterDatasetExist. Some routines show errors in a message box and return False or
' Nothing, while others let errors rise to the caller. WS_OpenDataset and WS_GetUniqueFileName
' both write the shared gx_ErrorLine step marker.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog

Partial Module mUtil
#Region "Datasets"

    ''' <summary>
    ''' Tries file-level deletion first, using the dataset's workspace path and name, and falls back
    ''' to IDataset.Delete only when WS_DeleteFile returns False. A Nothing dataset exits at once
    ''' with the default False and no message.
    ''' </summary>
    Public Function WS_Deletedataset(ByRef pApp As IApplication, ByRef pDS As IDataset) As Boolean
        On Error GoTo ErrorHandler

        If pDS Is Nothing Then Exit Function

        If WS_DeleteFile(pApp, pDS.Workspace.PathName, pDS.Name, Nothing) = False Then
            pDS.Delete()
        End If

        WS_Deletedataset = True
        Exit Function
ErrorHandler:
        ' An error from either delete path is shown to the user and becomes False instead of
        ' rising to the caller.
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
        WS_Deletedataset = False
    End Function


    ''' <summary>
    ''' Deletes feature classes from the workspace holding the layer's data. With sClassName empty
    ''' it deletes every feature class in that workspace, the layer's own included; otherwise it
    ''' deletes the first whose BrowseName matches exactly, and still returns True when none
    ''' matches.
    ''' </summary>
    Public Function WS_DeleteClass(ByRef pSrceFL As IFeatureLayer, Optional ByRef sClassName As String = "") As Boolean
        On Error GoTo ErrorHandler

        ' The layer is taken as IDataset only to reach its workspace; the same variable then
        ' serves as the enumeration cursor.
        Dim pDS As IDataset = pSrceFL

        Dim pEnumDS As IEnumDataset = pDS.Workspace.Datasets(esriDatasetType.esriDTFeatureClass)
        pDS = pEnumDS.Next

        Do Until pDS Is Nothing
            If sClassName = "" Then
                pDS.Delete()
                pDS = pEnumDS.Next
            Else
                If pDS.BrowseName = sClassName Then
                    pDS.Delete()
                    ' Leaving the loop after the first match means later classes are never
                    ' visited.
                    Exit Do
                End If
                pDS = pEnumDS.Next
            End If
        Loop

        pDS = Nothing
        pEnumDS = Nothing

        WS_DeleteClass = True
        Exit Function
ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Error Number: " & Err.Number)
        WS_DeleteClass = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds fields through Table_CreateBasicFields from the geometry type, M and Z flags and
    ''' domain envelope, then creates a simple feature class whose shape field is named Shape. No
    ''' error trap is set, so failures rise to the caller.
    ''' </summary>
    Public Function WS_CreateAccessFeatureClass(ByRef pFDS As IFeatureDataset, ByRef sFCName As String, ByRef ShapeType As ESRI.ArcGIS.Geometry.esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean, ByRef pDomain As ESRI.ArcGIS.Geometry.IEnvelope) As IFeatureClass
        Dim pFields As IFields
        Dim pNewFC As IFeatureClass
        Dim pCLSID As UID

        pFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pDomain)

        pCLSID = New UID
        pCLSID.Value = "esriGeoDatabase.Feature"

        pNewFC = pFDS.CreateFeatureClass(sFCName, pFields, pCLSID, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, "Shape", "")

        WS_CreateAccessFeatureClass = pNewFC

ErrorHandler:
        Exit Function
    End Function

    ''' <summary>
    ''' Opens a shapefile folder through a DATABASE property set; on error the handler just ends the
    ''' function, which then returns Nothing.
    ''' </summary>
    Public Function WS_OpenShapefileWorkspace(ByRef sDir As String) As IWorkspace
        On Error GoTo ErrorHandler
        Dim pWSFact As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace
        Dim pPropSet As IPropertySet

        pWSFact = New ShapefileWorkspaceFactory
        pPropSet = New PropertySet
        pPropSet.SetProperty("DATABASE", sDir)
        WS_OpenShapefileWorkspace = pWSFact.Open(pPropSet, 0)

ErrorHandler:
    End Function

    ''' <summary>
    ''' Returns Nothing when the folder is not a shapefile workspace. The trap is armed only after
    ''' IsWorkspace, so an error while opening the workspace or the class jumps to PROTECTION and
    ''' keeps the Nothing set at the start.
    ''' </summary>
    Public Function WS_OpenShapeFile(ByRef dir_Renamed As String, ByRef Name As String) As IFeatureClass
        Dim pFc As IFeatureClass
        Dim pFWS As IFeatureWorkspace
        Dim pPropSet As IPropertySet


        WS_OpenShapeFile = Nothing

        Dim pWSFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
        If pWSFact.IsWorkspace(dir_Renamed) = True Then
            On Error GoTo PROTECTION
            pPropSet = New PropertySet
            pPropSet.SetProperty("DATABASE", dir_Renamed)
            pFWS = pWSFact.Open(pPropSet, 0) 'Shapefile workspace
            pFc = pFWS.OpenFeatureClass(Name)
            WS_OpenShapeFile = pFc
        End If
PROTECTION:

    End Function

    ''' <summary>
    ''' Creates a feature class in a feature dataset, filling in class ID and fields when the caller
    ''' leaves them out, then takes the shape field name from the final field set. Returns Nothing
    ''' for a missing dataset, an empty name, the annotation type or any error, which is also shown
    ''' in a message box.
    ''' </summary>
    Public Function WS_createDatasetFeatureClass(ByRef pFDS As IFeatureDataset, ByRef Name As String, ByRef featType As esriFeatureType, Optional ByRef geomType As ESRI.ArcGIS.Geometry.esriGeometryType = esriGeometryType.esriGeometryPoint, Optional ByRef pFields As IFields = Nothing, Optional ByRef pCLSID As UID = Nothing, Optional ByRef pCLSEXT As UID = Nothing, Optional ByRef ConfigWord As String = "") As IFeatureClass
        On Error GoTo ErrorHandler
        Dim pFieldsEdit As IFieldsEdit
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pShpName As String
        Dim i As Short
        Dim pGeomDef As IGeometryDef
        Dim pGeomDefEdit As IGeometryDefEdit

        WS_createDatasetFeatureClass = Nothing
        If pFDS Is Nothing Then Exit Function
        If Name = "" Then Exit Function

        ' Without a class ID one is chosen from featType. Junction and edge types also reset
        ' geomType, so esriFTSimpleEdge gets a polyline shape even if a point was passed. Both
        ' parameters are ByRef, so a variable the caller passed is changed too.
        If pCLSID Is Nothing OrElse IsNothing(pCLSID.Value) = True Then
            pCLSID = Nothing
            pCLSID = New UIDClass
            'if the user did not specify a type, assume the default.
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
                Case esriFeatureType.esriFTAnnotation   'not supported at 8.0
                    WS_createDatasetFeatureClass = Nothing
                    Exit Function
            End Select
        End If

        'if the user did not specify a field collection use the basic one
        If (pFields Is Nothing = True) Or IsNothing(pFields) = True Then
            ' Default schema: a geometry field named shape with a 2D definition of the chosen
            ' type, one grid level of size 10, plus an OBJECTID field.
            pFieldsEdit = New Fields
            pGeomDef = New GeometryDef
            pGeomDefEdit = pGeomDef
            pGeomDefEdit.GeometryType = geomType
            pGeomDefEdit.GridCount = 1
            pGeomDefEdit.GridSize(0) = 10
            pGeomDefEdit.AvgNumPoints = 2
            pGeomDefEdit.HasM = False
            pGeomDefEdit.HasZ = False
            'shape field
            pField = New Field
            pFieldEdit = pField
            pFieldEdit.Name = "shape"
            pFieldEdit.AliasName = "geometry"
            pFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
            pFieldEdit.GeometryDef = pGeomDef
            pFieldsEdit.AddField(pField)
            pField = New Field
            pFieldEdit = pField
            pFieldEdit.Name = "OBJECTID"
            pFieldEdit.AliasName = "object identifier"
            pFieldEdit.Type = esriFieldType.esriFieldTypeOID
            pFieldsEdit.AddField(pField)
            pFields = pFieldsEdit
        End If

        ' An extension UID with no value counts as none and is passed as Nothing.
        If (pCLSEXT Is Nothing = True) OrElse IsNothing(pCLSEXT.Value) = True Then
            pCLSEXT = Nothing
        End If


        'figure out the shape field
        For i = 0 To pFields.FieldCount - 1
            ' If several geometry fields exist, the last one found is used, since each match
            ' overwrites pShpName.
            If pFields.Field(i).Type = esriFieldType.esriFieldTypeGeometry Then
                pShpName = pFields.Field(i).Name
            End If
        Next i

        WS_createDatasetFeatureClass = pFDS.CreateFeatureClass(Name, pFields, pCLSID, pCLSEXT, featType, pShpName, ConfigWord)

        Exit Function
ErrorHandler:
        MsgBox(Err.Description, MsgBoxStyle.Information, "createDatasetFeatureClass")
        WS_createDatasetFeatureClass = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' Opens the connection named by sDBName through WS_OpenSDEWorkspaceWithConnection and reports
    ''' whether a feature dataset named sDSName opens in it; any error while opening becomes False.
    ''' </summary>
    Public Function WS_IsSDEDataset(ByRef sDBName As String, ByRef sDSName As String) As Boolean
        On Error GoTo ErrorHandler
        Dim pDS As IFeatureDataset


        Dim pFWS As IFeatureWorkspace = WS_OpenSDEWorkspaceWithConnection(sDBName)

        If pFWS Is Nothing Then Return False

        pDS = pFWS.OpenFeatureDataset(sDSName)
        If pDS Is Nothing Then
            WS_IsSDEDataset = False
        Else
            WS_IsSDEDataset = True
        End If

        Exit Function
ErrorHandler:
        WS_IsSDEDataset = False
    End Function

    Public Function WS_OpenAccessDatabase(ByRef sDBName As String) As IFeatureWorkspace
        ' A database that does not open raises its error to the caller.
        Dim pWS As IFeatureWorkspace
        Dim pWSFact As IWorkspaceFactory


        pWSFact = New AccessWorkspaceFactoryClass
        pWS = pWSFact.OpenFromFile(sDBName, 0)
        WS_OpenAccessDatabase = pWS
        pWSFact = Nothing
    End Function

    Public Function WS_OpenAccessFeatureClass(ByRef sDBName As String, ByRef sFCName As String) As IFeatureClass
        Dim pWS As IFeatureWorkspace
        pWS = WS_OpenAccessDatabase(sDBName)
        ' There is no handler here: if the database does not open, the error raises to the
        ' caller.
        WS_OpenAccessFeatureClass = pWS.OpenFeatureClass(sFCName)

ErrorHandler:
    End Function

    ''' <summary>
    ''' Opens a folder as a raster workspace; on error the result stays Nothing.
    ''' </summary>
    Public Function WS_OpenRasterWorkspace(ByRef sDir As String) As IRasterWorkspace2
        On Error GoTo ErrorHandler
        Dim pWSFact As IWorkspaceFactory

        pWSFact = New RasterWorkspaceFactory
        WS_OpenRasterWorkspace = pWSFact.OpenFromFile(sDir, 0)

ErrorHandler:
    End Function

    ''' <summary>
    ''' Resolves a full catalog name into a GxDatabase and returns its workspace. A failure to
    ''' resolve, or an object that is not a GxDatabase, ends in the handler and leaves Nothing.
    ''' </summary>
    Public Function WS_OpenSDEWorkspaceWithConnection(ByRef sConnect As String) As IWorkspace
        On Error GoTo ErrorHandler
        Dim pGxCatalog As IGxCatalog
        Dim pGxDB As IGxDatabase

        pGxCatalog = New GxCatalog
        pGxDB = pGxCatalog.GetObjectFromFullName(sConnect, i)

        WS_OpenSDEWorkspaceWithConnection = pGxDB.Workspace

ErrorHandler:
    End Function

    ''' <summary>
    ''' Opens an SDE connection from server, instance, user and password properties. Errors are not
    ''' trapped here and rise to the caller.
    ''' </summary>
    Public Function WS_OpenSDEWorkspace(ByRef server As String, ByRef instance As String, ByRef username As String, ByRef password As String) As IFeatureWorkspace
        Dim pWSFact As IWorkspaceFactory
        Dim pPropSet As IPropertySet
        Dim pWorkspace As IWorkspace

        pWSFact = New SdeWorkspaceFactory
        pPropSet = New PropertySet

        'the connection properties
        With pPropSet
            .SetProperty("Server", server)
            .SetProperty("Instance", instance)
            .SetProperty("User", username)
            .SetProperty("Password", password)
        End With

        'open the connection
        pWorkspace = pWSFact.Open(pPropSet, 0)

        WS_OpenSDEWorkspace = pWorkspace
    End Function

    ''' <summary>
    ''' Counts rows in the attribute table of the raster's first band. With no handler set, a band
    ''' without a table, or a count above 32767 that does not fit a Short, raises to the caller.
    ''' </summary>
    Public Function NumOfRow(ByRef pRaster As IRaster) As Short
        Dim pTable As ITable
        Dim pRBC As IRasterBandCollection
        Dim pRB As IRasterBand
        Dim pRowCount As Integer
        Dim sDir As String

        pRBC = pRaster
        pRB = pRBC.Item(0)
        pTable = pRB.AttributeTable


        pRowCount = pTable.RowCount(Nothing)

        NumOfRow = CShort(pRowCount)

        pRBC = Nothing
        pRB = Nothing
        pTable = Nothing
ErrorHandler:
    End Function

    ''' <summary>
    ''' Appends 1, 2, 3 and so on to sName until WS_OpenDataset finds nothing under sDir. For
    ''' example, with roads and roads1 present, it returns roads2.
    ''' </summary>
    Public Function WS_GetUniqueFileName(ByRef sDir As String, ByRef sName As String, Optional ByRef sExtention As String = "") As String
        Dim pDS As IDataset
        Dim pWorkspace As IWorkspace
        Dim pName As String
        Dim i As Short

        On Error GoTo ErrorHandler
        pName = sName
        i = 0
        Do
            gx_ErrorLine = "1"
            ' WS_OpenDataset overwrites gx_ErrorLine with its own step markers, so the handler
            ' below may report one of those values.
            pDS = WS_OpenDataset(sDir, pName)
            If pDS Is Nothing Then
                Exit Do
            Else
                i = i + 1
                pName = sName & Trim(CStr(i))
            End If
        Loop Until pDS Is Nothing

        WS_GetUniqueFileName = pName
        pDS = Nothing
        Exit Function

ErrorHandler:
        Call ErrHandler(Err.Number, Err.Description, "mUtil", "WS_GetUniqueFileName", gx_ErrorLine)
    End Function

    ''' <summary>
    ''' Only checks that a folder exists at the path. WS_OpenDataset calls it on path\name before
    ''' opening a raster, so a raster stored as a single file fails this check.
    ''' </summary>
    Public Function WS_RasterDatasetExist(ByRef sDir As String) As Boolean
        Dim pFileSO As Scripting.FileSystemObject

        On Error GoTo errorhandler
        pFileSO = New Scripting.FileSystemObject


        If pFileSO.FolderExists(sDir) Then
            WS_RasterDatasetExist = True
        Else
            WS_RasterDatasetExist = False
        End If
        pFileSO = Nothing
        Exit Function

errorhandler:
        MsgBox(CStr(Err.Number) & vbLf & Err.Description, , "Error in GetUniqueName ")

    End Function

    ''' <summary>
    ''' Returns everything before the last backslash, so C:\data\roads.shp gives C:\data; a name
    ''' with no backslash returns Nothing.
    ''' </summary>
    Public Function WS_SplitWorkspaceName(ByRef sWholeName As String) As String
        Dim iPos As Short

        On Error GoTo errorhandler
        iPos = CShort(InStrRev(sWholeName, "\"))
        If iPos > 0 Then
            WS_SplitWorkspaceName = Mid(sWholeName, 1, iPos - 1)
        End If
        Exit Function

errorhandler:
        MsgBox("Workspace Split:" & Err.Description)
    End Function

    ''' <summary>
    ''' Takes the part after the last backslash and, if it contains a dot, replaces everything from
    ''' the first dot with .shp. For example, C:\data\roads.dbf gives roads.shp and C:\data\roads
    ''' gives roads. A path ending in a backslash, or without one, returns Nothing.
    ''' </summary>
    Public Function WS_SplitFileName(ByRef sWholeName As String) As String
        Dim iPos As Short
        Dim sPathName As String
        Dim sFileName As String

        On Error GoTo errorhandler
        iPos = CShort(InStrRev(sWholeName, "\"))
        If iPos > 0 Then
            sPathName = Mid(sWholeName, 1, iPos - 1)

            'if this user passes a full path name.
            If iPos = Len(sWholeName) Then
                Exit Function
            Else
                sFileName = Mid(sWholeName, iPos + 1, Len(sWholeName) - Len(sPathName))
                ' InStr finds the first dot, so roads.v2.dbf becomes roads.shp.
                iPos = CShort(InStr(sFileName, "."))
                If iPos > 0 Then
                    WS_SplitFileName = Mid(sFileName, 1, iPos - 1) & ".shp"
                Else
                    WS_SplitFileName = sFileName
                End If
            End If
        End If
        Exit Function

errorhandler:
        MsgBox("Workspace Split:" & Err.Description)
    End Function

    '  This is an oversimplification.  The Binary data set will be copied correctly,
    '  but the other components will remain in the Source Dataset.  This begs the
    '  issue of qualifying a DataSet more completely.
    '
    '  Copy binary, floating point file to the file specified
    Public Function WS_CopyRasterDataset(ByRef pRDS As IRasterDataset, ByRef sName As String, ByRef pWS As IWorkspace)
        'Copy the dataset.

        pRDS.Copy(sName, pWS)

    End Function

    ''' <summary>
    ''' With bOverwrite set, an existing sDir\sDBName.mdb is deleted first. The factory then creates
    ''' the personal geodatabase, and the returned workspace name is opened. Any error shows a
    ''' message and returns Nothing.
    ''' </summary>
    Public Function WS_CreateAccessDatabase(ByRef sDir As String, ByRef sDBName As String, ByRef bOverwrite As Boolean) As IWorkspace
        On Error GoTo errorhandler
        Dim pName As IName
        Dim pWorkspace As IWorkspace
        Dim pWSFact As AccessWorkspaceFactory
        Dim pWSName As IWorkspaceName

        If bOverwrite = True Then
            If My.Computer.FileSystem.FileExists(sDir & "\" & sDBName & ".mdb") Then
                'vb file delete expects a full path with the file.
                My.Computer.FileSystem.DeleteFile(sDir & "\" & sDBName & ".mdb")
            End If
        End If

        ' The factory is created late-bound by its ProgID.
        pWSFact = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory")
        pWSName = pWSFact.Create(sDir, sDBName, Nothing, 0)

        pName = pWSName
        pWorkspace = pName.Open()

        WS_CreateAccessDatabase = pWorkspace
        Exit Function

errorhandler:
        MsgBox("Workspace Split:" & Err.Description)

    End Function

    ''' <summary>
    ''' Tries the path as a shapefile folder, then as an Access database, then its parent folder as
    ''' an Access database, then the path as a catalog database, then the parent as a catalog
    ''' database. The chain stops at the first attempt that opens.
    ''' </summary>
    Public Function WS_OpenFeatureWorkspace(ByRef sConnect As String) As IFeatureWorkspace

        On Error GoTo ErrorHandler

        Dim pWSF As IWorkspaceFactory = New ShapefileWorkspaceFactory
        Dim pWspace As IFeatureWorkspace
        Dim pFSO As Scripting.FileSystemObject

        pWspace = pWSF.OpenFromFile(sConnect, 0)
        If pWspace Is Nothing Then
            pWSF = New AccessWorkspaceFactoryClass
            pWspace = pWSF.OpenFromFile(sConnect, 0)
            If pWspace Is Nothing Then
                pFSO = New Scripting.FileSystemObject
                ' Opens the parent with the Access factory, so for C:\data\p.mdb\roads it tries
                ' C:\data\p.mdb.
                pWspace = pWSF.OpenFromFile(pFSO.GetParentFolderName(sConnect), 0)
                If pWspace Is Nothing Then
                    Dim pGxCatalog As IGxCatalog
                    Dim pGxDB As IGxDatabase
                    pGxCatalog = New GxCatalog
                    i = 0
                    pGxDB = pGxCatalog.GetObjectFromFullName(sConnect, i)
                    pWspace = pGxDB.Workspace
                    If pWspace Is Nothing Then
                        pGxDB = pGxCatalog.GetObjectFromFullName(pFSO.GetParentFolderName(sConnect), i)
                        pWspace = pGxDB.Workspace
                    End If
                End If
            End If
        End If

        'This should always be an open-able thing because sConnect is a path,
        'and a path must ultimately be to something. This should be able to open
        If pWspace Is Nothing Then
            ' pWSF is whichever factory was assigned last, which is the Access factory once the
            ' chain has passed the first attempt.
            pWspace = pWSF.OpenFromFile(sConnect, 0)
        End If

        ' set the function equal to the workspace.
        WS_OpenFeatureWorkspace = pWspace
        Exit Function

ErrorHandler:
        ' Resume Next lets each failed step fall through with pWspace unchanged, so the function
        ' does not raise and returns Nothing when nothing opened.
        Resume Next
    End Function

    ''' <summary>
    ''' Chooses how to open by workspace type. Shapefile paths go through WS_OpenFeatureWorkspace
    ''' and rasters through WS_SetRasterWorkspace. ArcInfo paths open only if the factory recognises
    ''' them, and a type not listed returns Nothing.
    ''' </summary>
    Public Function WS_setWorkspace(ByRef sPath As String, ByRef eDatasetType As mshDATATYPE_WORKSPACE) As IWorkspace
        Dim pWorkspace As IWorkspace
        Dim pWorkspaceFact As IWorkspaceFactory

        'SWAT_PM is only concerned with Shapefiles, Rasters, and Access Databases
        If eDatasetType = mshDATATYPE_WORKSPACE.eSHAPE_mshDATATYPE_WORKSPACE Then
            pWorkspace = WS_OpenFeatureWorkspace(sPath)
        ElseIf eDatasetType = mshDATATYPE_WORKSPACE.eRASTER_mshDATATYPE_WORKSPACE Then
            pWorkspace = WS_SetRasterWorkspace(sPath)
        ElseIf eDatasetType = mshDATATYPE_WORKSPACE.eARCINFO_mshDATATYPE_WORKSPACE Then
            pWorkspaceFact = New ArcInfoWorkspaceFactory
            If pWorkspaceFact.IsWorkspace(sPath) Then
                pWorkspace = pWorkspaceFact.OpenFromFile(sPath, 0)
            End If
        ElseIf eDatasetType = mshDATATYPE_WORKSPACE.eSDE_mshDATATYPE_WORKSPACE Then
            pWorkspace = WS_OpenAccessDatabase(sPath)
        End If

ErrorHandler:
        ' With no On Error set, execution simply reaches this label after the branches, which
        ' assigns the result.
        WS_setWorkspace = pWorkspace
    End Function

    ''' <summary>
    ''' Looks for sName under sPath first as a feature class, then as a raster, and returns the
    ''' first found or Nothing. A shapefile folder uses the shapefile factory and any other path
    ''' uses WS_openAccessWorkspace; under Resume Next a missing class leaves the result Nothing and
    ''' execution moves on.
    ''' </summary>
    Public Function WS_OpenDataset(ByRef sPath As String, ByRef sName As String) As IDataset

        On Error Resume Next

        Dim pWspace As IFeatureWorkspace
        Dim pRWSpace As IRasterWorkspace2
        Dim pWSFact As IWorkspaceFactory = New ShapefileWorkspaceFactory
        Dim r As Object
        Dim t As Object
        Dim s As String

        'OK, I really don't understand, but I'm getting some results from Rasters
        'being called as shapes.  I'm going to make it always look for shapes and rasters
        ' each time.

        '-------this works with tables .esriDTTable

        gx_ErrorLine = "0"
        If pWSFact.IsWorkspace(sPath) Then
            gx_ErrorLine = "1"
            pWspace = pWSFact.OpenFromFile(sPath, 0)
            gx_ErrorLine = "2"
            If Not pWspace Is Nothing Then
                gx_ErrorLine = "3"
                WS_OpenDataset = pWspace.OpenFeatureClass(sName)
                If WS_OpenDataset Is Nothing = False Then
                    Exit Function
                End If
            End If
        Else
            gx_ErrorLine = "4"
            pWspace = WS_openAccessWorkspace(sPath)
            gx_ErrorLine = "5"
            If pWspace Is Nothing = False Then
                gx_ErrorLine = "6"
                WS_OpenDataset = pWspace.OpenFeatureClass(sName)
                gx_ErrorLine = "7"
                If WS_OpenDataset Is Nothing = False Then
                    Exit Function
                End If
            End If
        End If

        ' This step is reached only when no feature class was found, and the factory variable is
        ' reused for a raster factory.
        pWSFact = Nothing

        gx_ErrorLine = "8"
        pWSFact = New RasterWorkspaceFactoryClass

        gx_ErrorLine = "9"
        If pWSFact.IsWorkspace(sPath) Then
            gx_ErrorLine = "10"
            ' The raster opens only if a folder sPath\sName exists, such as C:\data\elev for a
            ' grid named elev.
            s = sPath & "\" & sName
            If WS_RasterDatasetExist(s) Then
                pRWSpace = pWSFact.OpenFromFile(sPath, 0)
                gx_ErrorLine = "11"
                If Not pRWSpace Is Nothing Then
                    gx_ErrorLine = "12"
                    WS_OpenDataset = pRWSpace.OpenRasterDataset(sName)
                Else
                    WS_OpenDataset = Nothing
                End If
            End If
        End If
        gx_ErrorLine = "14"
        pWSFact = Nothing
        pWspace = Nothing
        pRWSpace = Nothing
        Exit Function

ErrorHandler:
        WS_OpenDataset = Nothing
        pWSFact = Nothing
        pWspace = Nothing
        pRWSpace = Nothing
        Call ErrHandler(Err.Number, Err.Description, "mUtil", "WS_OpenDataset", gx_ErrorLine)
    End Function

#End Region

End Module
