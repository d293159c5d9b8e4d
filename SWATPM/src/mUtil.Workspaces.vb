' Helpers that open, create and probe ArcGIS workspaces and datasets: shapefile folders, personal
' geodatabase (.mdb) files, raster folders, ArcInfo coverages and SDE connections, each through
' its own workspace factory. Most openers trap errors and return Nothing, so callers test the
' result rather than catch exceptions. WS_OpenDataset tries the shapefile, Access and raster
' openers in turn to find a named dataset. WS_GetUniqueFileName calls it repeatedly, appending a
' counter until no dataset answers. WS_setWorkspace picks an opener from a workspace-type enum,
' and several routines set the shared gx_ErrorLine marker so the error reporter can name the
' failing step.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Math
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Security
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI

Namespace SWAT_PM
Partial Module mUtil

    ''' <summary>
    ''' Builds the fields from geometry type, M/Z flags and domain with Table_CreateBasicFields,
    ''' then creates a simple feature class in pFDS with no class extension and an empty config
    ''' keyword. The "Shape" argument must match the geometry field name those fields carry. No
    ''' handler is set, so creation errors reach the caller.
    ''' </summary>
    Public Function WS_CreateAccessFeatureClass(ByRef pFDS As IFeatureDataset, ByRef sFCName As String, ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean, ByRef pDomain As IEnvelope) As IFeatureClass

        Dim pName As IName
        Dim pCLSID As UID
        Dim pFC As IFeatureClass
        Dim pFields As IFields
        Dim pFeatureClass As IFeatureClass

        pFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pDomain)

        pCLSID = New UID
        ' The plain feature CLSID gives the class ordinary simple-feature behaviour, matching
        ' esriFTSimple below.
        pCLSID.Value = "esriGeoDatabase.Feature"
        pFC = pFDS.CreateFeatureClass(sFCName, pFields, pCLSID, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
        pFeatureClass = pFC
        Return pFeatureClass
    End Function

    ''' <summary>
    ''' Opens sDir as a shapefile workspace through a DATABASE property set. Any error jumps to
    ''' ErrHandler, which assigns nothing, so the function then returns Nothing.
    ''' </summary>
    Public Function WS_OpenShapefileWorkspace(ByRef sDir As String) As IWorkspace
        On Error GoTo ErrHandler

        Dim pWSF As IWorkspaceFactory
        Dim pPropertySet As IPropertySet

        Dim sFilters As String 'Filters for Database/File type
        Dim sFName As String   'Path to file selected

        'Set the workspace factory
        pWSF = New ShapefileWorkspaceFactory

        pPropertySet = New PropertySet
        pPropertySet.SetProperty("DATABASE", sDir)
        Return pWSF.Open(pPropertySet, 0)

        Exit Function
ErrHandler:

    End Function

    Public Function WS_OpenShapeFile(ByRef dir_Renamed As String, ByRef Name As String) As IFeatureClass
        'This function opens a shape file for a given
        'directory and name.  If there are any
        'problems, the function returns Nothing.

        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pFeatureClass As IFeatureClass
        Dim vPropertySet As IPropertySet

        ' Preset to Nothing so that every exit other than a successful open returns Nothing: a
        ' folder that is not a shapefile workspace, or a trapped error.
        WS_OpenShapeFile = Nothing

        pWorkspaceFactory = New ShapefileWorkspaceFactory

        If pWorkspaceFactory.IsWorkspace(dir_Renamed) Then
            ' The handler is armed only after the IsWorkspace test, so a failure while building
            ' the factory or testing the folder still reaches the caller.
            On Error GoTo ErrorHandler

            vPropertySet = New PropertySet
            vPropertySet.SetProperty("DATABASE", dir_Renamed)
            pFeatureWorkspace = pWorkspaceFactory.Open(vPropertySet, 0)
            pFeatureClass = pFeatureWorkspace.OpenFeatureClass(Name)
            WS_OpenShapeFile = pFeatureClass
        End If
' Reached both by fall-through after success and by a trapped error; in the error case the return
' keeps its preset Nothing.
ErrorHandler:
    End Function

    ''' <summary>
    ''' Creates a feature class in pFDS and fills in defaults for any CLSID, field set or extension
    ''' the caller leaves out. The optional arguments are ByRef, so a default built here (geomType,
    ''' pFields, pCLSID) is written back into a variable the caller passed.
    ''' </summary>
    Public Function WS_createDatasetFeatureClass(ByRef pFDS As IFeatureDataset, ByRef Name As String, ByRef featType As esriFeatureType, Optional ByRef geomType As esriGeometryType = esriGeometryType.esriGeometryPoint, Optional ByRef pFields As IFields = Nothing, Optional ByRef pCLSID As UID = Nothing, Optional ByRef pCLSEXT As UID = Nothing, Optional ByRef ConfigWord As String = "") As IFeatureClass
        'This function creates a new Feature Class.  If the function
        'succeeds, it returns the feature class.  If it fails, it
        'returns Nothing.
        On Error GoTo ErrorHandler
        Dim shape_field As String
        Dim aFClass As IFeatureClass
        Dim j As Short
        Dim nFields As Short

        Dim pField As IField
        Dim pFieldEdit As IFieldEdit
        Dim pFieldsEdit As IFieldsEdit

        Dim pGeometryDef As IGeometryDef
        Dim pGeometryDefEdit As IGeometryDefEdit

        WS_createDatasetFeatureClass = Nothing
        ' A missing dataset or an empty name returns Nothing quietly, with no message box.
        If pFDS Is Nothing Then Exit Function
        If Name = "" Then Exit Function

        'If we didn't get a CLSID, use the basic feature class.

        If pCLSID Is Nothing OrElse IsNothing(pCLSID.Value) Then
            ' A UID whose Value is unset counts as missing and is replaced by a fresh one chosen
            ' from featType. Any featType not listed below leaves that UID without a Value.
            pCLSID = Nothing
            pCLSID = New UID
            'Use the featureType to overwrite CLSID and geomType
            Select Case featType
                Case esriFeatureType.esriFTSimple
                    pCLSID.Value = "esriGeoDatabase.Feature"
                Case esriFeatureType.esriFTSimpleJunction
                    ' Simple junctions force point geometry, overriding whatever geomType the
                    ' caller supplied.
                    geomType = esriGeometryType.esriGeometryPoint
                    pCLSID.Value = "esriGeoDatabase.SimpleJunctionFeature"
                Case esriFeatureType.esriFTComplexJunction
                    ' Complex junctions keep the caller's geomType, which defaults to point.
                    pCLSID.Value = "esriGeoDatabase.ComplexJunctionFeature"
                Case esriFeatureType.esriFTSimpleEdge
                    ' Both edge types force polyline geometry whatever geomType was passed.
                    geomType = esriGeometryType.esriGeometryPolyline
                    pCLSID.Value = "esriGeoDatabase.SimpleEdgeFeature"
                Case esriFeatureType.esriFTComplexEdge
                    geomType = esriGeometryType.esriGeometryPolyline
                    pCLSID.Value = "esriGeoDatabase.ComplexEdgeFeature"
                Case esriFeatureType.esriFTAnnotation
                    ' Annotation classes are not built here and return Nothing.
                    Exit Function
            End Select
        End If

        'If we didn't get a list of fields, add the default Shape and ID
        'from the shapefile template.
        If pFields Is Nothing Or IsNothing(pFields) Then
            ' With no fields supplied, the default set is one geometry field named "shape" plus an
            ' OBJECTID field.
            pFieldsEdit = New Fields

            'Set the geometry description.
            pGeometryDef = New GeometryDef
            pGeometryDefEdit = pGeometryDef
            With pGeometryDefEdit
                .GeometryType = geomType
                ' One spatial-index grid level of size 10 and an average of 2 points per shape are
                ' fixed values, not derived from the data.
                .GridCount = 1
                .set_GridSize(0, 10.0#)
                .AvgNumPoints = 2
                ' M and Z are always off in the default geometry definition, whatever the target
                ' dataset holds.
                .HasM = False
                .HasZ = False
            End With

            'Add default Shape and ID fields.
            pField = New Field
            pFieldEdit = pField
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
                .Name = "OBJECTID"
                .AliasName = "object identifier"
                .Type = esriFieldType.esriFieldTypeOID
            End With
            pFieldsEdit.AddField(pField)

            ' The built collection replaces the caller's Nothing and, being ByRef, is handed back
            ' to the caller.
            pFields = pFieldsEdit
        End If

        'If we don't have a class extension UID, set it to Nothing
        'for CreateFeatureClass.
        If pCLSEXT Is Nothing OrElse IsNothing(pCLSEXT.Value) Then
            ' An extension UID with no Value is passed as Nothing, so CreateFeatureClass gets no
            ' class extension.
            pCLSEXT = Nothing
        End If

        'Get the name of the shape field
        For j = 0 To pFields.FieldCount - 1
            ' The shape field name is taken from the field set itself. If several geometry fields
            ' exist, the last one found wins.
            If pFields.Field(j).Type = esriFieldType.esriFieldTypeGeometry Then
                shape_field = pFields.Field(j).Name
            End If
        Next j

        'Create the feature class
        WS_createDatasetFeatureClass = pFDS.CreateFeatureClass(Name, pFields, pCLSID, pCLSEXT, featType, shape_field, ConfigWord)
        Exit Function

ErrorHandler:
        ' Any failure, including one from CreateFeatureClass, is shown in a message box and
        ' Nothing is returned.
        MsgBox(Err.Description, MsgBoxStyle.Information, "createDatasetFeatureClass")
        WS_createDatasetFeatureClass = Nothing
    End Function

    ''' <summary>
    ''' True only when the SDE connection opens and the named feature dataset opens in it. Any
    ''' error, such as a missing dataset name, lands in ErrHandler and yields False.
    ''' </summary>
    Public Function WS_IsSDEDataset(ByRef sDBName As String, ByRef sDSName As String) As Boolean
        On Error GoTo ErrHandler
        Dim pFDS As IFeatureDataset
        Dim pFWS As IFeatureWorkspace

        ' The IWorkspace result is assigned to an IFeatureWorkspace variable; Option Strict Off
        ' allows this implicit interface conversion.
        pFWS = WS_OpenSDEWorkspaceWithConnection(sDBName)
        If pFWS Is Nothing Then
            WS_IsSDEDataset = False
            Exit Function
        End If

        pFDS = pFWS.OpenFeatureDataset(sDSName)

        If pFDS Is Nothing Then
            WS_IsSDEDataset = False
            Exit Function
        Else
            WS_IsSDEDataset = True
            Exit Function
        End If

        Exit Function
ErrHandler:
        WS_IsSDEDataset = False

    End Function

    Public Function WS_OpenAccessDatabase(ByRef sDBName As String) As IFeatureWorkspace

        Dim pWSF As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace

        'Set the workspace factory
        On Error GoTo 0

        pWSF = New AccessWorkspaceFactory
        pFWS = pWSF.OpenFromFile(sDBName, 0)

        WS_OpenAccessDatabase = pFWS
        pWSF = Nothing
    End Function

    ''' <summary>
    ''' No error handling: a bad database path or a missing class name raises in the caller.
    ''' </summary>
    Public Function WS_OpenAccessFeatureClass(ByRef sDBName As String, ByRef sFCName As String) As IFeatureClass
        Dim pFWS As IFeatureWorkspace
        Dim pFC As IFeatureClass

        pFWS = WS_OpenAccessDatabase(sDBName)
        pFC = pFWS.OpenFeatureClass(sFCName)

        Return pFC
    End Function

    ''' <summary>
    ''' Opens sDir as a raster workspace. Errors return Nothing, and the IWorkspace result is
    ''' converted to IRasterWorkspace2 implicitly.
    ''' </summary>
    Public Function WS_OpenRasterWorkspace(ByRef sDir As String) As IRasterWorkspace2
        On Error GoTo ErrHandler

        Dim pWSF As IWorkspaceFactory

        'Set the workspace factory
        pWSF = New RasterWorkspaceFactory
        Return pWSF.OpenFromFile(sDir, 0)

        Exit Function
ErrHandler:
    End Function

    ''' <summary>
    ''' Resolves sConnect through a GxCatalog lookup and returns the workspace of the catalog object
    ''' it finds. If the object cannot be used as an IGxDatabase, or any step fails, Nothing is
    ''' returned.
    ''' </summary>
    Public Function WS_OpenSDEWorkspaceWithConnection(ByRef sConnect As String) As IWorkspace
        On Error GoTo ErrHandler

        Dim pGxCat As IGxCatalog
        Dim pGxDB As IGxDatabase

        pGxCat = New GxCatalog
        pGxDB = pGxCat.GetObjectFromFullName(sConnect, i)

        Return pGxDB.Workspace

        Exit Function
ErrHandler:
    End Function

    ''' <summary>
    ''' Connects to SDE with server, instance, user and password properties. No handler is set, so
    ''' connection failures reach the caller.
    ''' </summary>
    Public Function WS_OpenSDEWorkspace(ByRef server As String, ByRef instance As String, ByRef username As String, ByRef password As String) As IFeatureWorkspace
        Dim pWSF As IWorkspaceFactory
        Dim pPropSet As IPropertySet
        Dim pWS As IWorkspace
        Dim pFWS As IFeatureWorkspace


        pWSF = New SdeWorkspaceFactory
        pPropSet = New PropertySet

        With pPropSet
            .SetProperty("Server", server)
            .SetProperty("Instance", instance)
            .SetProperty("User", username)
            .SetProperty("Password", password)
        End With
        pWS = pWSF.Open(pPropSet, 0)
        pFWS = pWS

        Return pFWS

    End Function

    ''' <summary>
    ''' Counts the rows in the first band's attribute table. A raster without an attribute table
    ''' raises an error in the caller. Because the result is Short, more than 32767 rows raises an
    ''' overflow.
    ''' </summary>
    Public Function NumOfRow(ByRef pRaster As IRaster) As Short
        Dim pRasBandColl As IRasterBandCollection
        Dim pBand As IRasterBand
        Dim pTable As ITable

        pRasBandColl = pRaster
        pBand = pRasBandColl.Item(0)
        pTable = pBand.AttributeTable
        NumOfRow = pTable.RowCount(Nothing)

        pRasBandColl = Nothing
        pBand = Nothing
        pTable = Nothing
    End Function

    ''' <summary>
    ''' Example: if sName is "dem" and both "dem" and "dem1" open as datasets in sDir, the loop
    ''' tries "dem2", finds nothing and returns "dem2". Every probe goes through WS_OpenDataset, so
    ''' shapefiles, Access classes and grids all count as taken.
    ''' </summary>
    Public Function WS_GetUniqueFileName(ByRef sDir As String, ByRef sName As String, Optional ByRef sExtention As String = "") As String
        On Error GoTo ErrHandler
        Dim i As Short
        Dim sFName As String
        Dim pDS As IDataset

        sFName = sName
        i = 0

        Do
            'Check if file or database exists.	If it does, append increasing number to end of name.
            gx_ErrorLine = "1"
            ' Setting gx_ErrorLine before the call means an error reported here carries the step
            ' marker.
            pDS = WS_OpenDataset(sDir, sFName)
            If pDS Is Nothing Then Exit Do
            i = i + 1 'Increment untill uniqe name is formed
            ' The suffix is added to the original sName each time, never to the previous try, so
            ' names grow as dem1, dem2 and so on, not dem12.
            sFName = sName & Trim(CStr(i))
        Loop Until pDS Is Nothing

        WS_GetUniqueFileName = sFName
        pDS = Nothing

        Exit Function

ErrHandler:
        Call ErrHandler(Err.Number, Err.Description, "mUtil", "WS_GetUniqueFileName", gx_ErrorLine)
    End Function
	
    ''' <summary>
    ''' True only when sDir names an existing folder, since a grid raster is stored as a directory.
    ''' A path to a file returns False.
    ''' </summary>
    Public Function WS_RasterDatasetExist(ByRef sDir As String) As Boolean
        On Error GoTo ErrHandler
        Dim pFileSystem As Scripting.FileSystemObject
        Dim bCopy As Boolean

        pFileSystem = New Scripting.FileSystemObject

        If pFileSystem.FolderExists(sDir) Then
            'Raster is defined by a directory
            bCopy = True
        Else
            bCopy = False
        End If

        pFileSystem = Nothing

        WS_RasterDatasetExist = bCopy

        Exit Function
ErrHandler:
        MsgBox(CStr(Err.Number) & vbLf & Err.Description, , "Error in GetUniqueName ")

    End Function

    ''' <summary>
    ''' Returns the text before the last backslash: "C:\data\dem" gives "C:\data". Without a
    ''' backslash nothing is assigned and the result is Nothing.
    ''' </summary>
    Public Function WS_SplitWorkspaceName(ByRef sWholeName As String) As String
        On Error GoTo ErrHandler
        Dim i As Short

        i = InStrRev(sWholeName, "\")
        If i > 0 Then
            WS_SplitWorkspaceName = Mid(sWholeName, 1, i - 1)
        End If
        Exit Function

ErrHandler:
        MsgBox("Workspace Split:" & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the last path segment, with any extension replaced by ".shp": "C:\data\roads.dbf"
    ''' gives "roads.shp" and "C:\data\dem" gives "dem". A path with no backslash, or one ending in
    ''' a backslash, returns Nothing.
    ''' </summary>
    Public Function WS_SplitFileName(ByRef sWholeName As String) As String
        On Error GoTo ErrHandler
        Dim i As Short

        'Find the last slash
        Dim sCoverage As String
        Dim sWorkspace As String

        'Check is there is "\"
        i = InStrRev(sWholeName, "\")
        If i > 0 Then
            sWorkspace = Mid(sWholeName, 1, i - 1)
            If i = Len(sWholeName) Then Exit Function
            ' The length asked for is one more than the characters left. Trace: "C:\d\r.x" has i =
            ' 4, so Mid(whole, 5, 4) is clipped by Mid to "r.x".
            sCoverage = Mid(sWholeName, i + 1, Len(sWholeName) - Len(sWorkspace))
            'Check is there is "."
            i = InStr(sCoverage, ".")
            If i > 0 Then
                WS_SplitFileName = Mid(sCoverage, 1, i - 1) & ".shp"
            Else
                WS_SplitFileName = sCoverage
            End If
        End If

        Exit Function

ErrHandler:
        MsgBox("Workspace Split:" & Err.Description)
        Exit Function
    End Function

    Public Function WS_CopyRasterDataset(ByRef pRDS As IRasterDataset, ByRef sName As String, ByRef pWS As IWorkspace)

        ' Copies the raster dataset into pWS under sName; failures reach the caller.
        pRDS.Copy(sName, pWS)

    End Function

    Public Function WS_CreateAccessDatabase(ByRef sDir As String, ByRef sDBName As String, ByRef bOverwrite As Boolean) As IWorkspace
        On Error GoTo ErrHandler
        Dim pFileSystem As Object
        Dim pAFWSF As IWorkspaceFactory
        Dim pName As IName
        Dim pPropSet As IPropertySet
        Dim pWS As IWorkspace

        ' With bOverwrite set, an existing sDir\sDBName.mdb is deleted before it is recreated.
        If bOverwrite = True Then
            'Check if file exist
            pFileSystem = CreateObject("Scripting.FileSystemObject")
            With pFileSystem
                If .FileExists(sDir & "\" & sDBName & ".mdb") Then
                    Kill(sDir & "\" & sDBName & ".mdb")
                End If
            End With
        End If

        pAFWSF = New AccessWorkspaceFactory
        pPropSet = New PropertySet
        ' Create returns a name object, and opening that name yields the live workspace.
        pName = pAFWSF.Create(sDir, sDBName, pPropSet, 0)
        pWS = pName.Open

        WS_CreateAccessDatabase = pWS
        Exit Function

ErrHandler:
        ' Any failure, including the file delete, shows a message and leaves the return as
        ' Nothing.
        MsgBox("Workspace Split:" & Err.Description)
        Exit Function
    End Function

    ''' <summary>
    ''' Tries several ways to open sConnect as a feature workspace. The handler's Resume Next skips
    ''' any failing statement, so each failed attempt leaves pWorkspace as Nothing and the next
    ''' fallback runs. The order is: shapefile folder, Access file, Access factory on the parent
    ''' folder, GxCatalog on the full name, then GxCatalog on the parent folder.
    ''' </summary>
    Public Function WS_OpenFeatureWorkspace(ByRef sConnect As String) As IFeatureWorkspace
        On Error GoTo ErrHandler
        Dim fso As Scripting.FileSystemObject
        Dim pWSF As IWorkspaceFactory
        Dim pWorkspace As IFeatureWorkspace
        Dim pGxCat As IGxCatalog
        Dim pGxDB As IGxDatabase

        'Try to open as a shape file
        pWSF = New ShapefileWorkspaceFactory
        pWorkspace = pWSF.OpenFromFile(sConnect, 0)

        If pWorkspace Is Nothing Then
            'Try to open as a geodatabase
            pWSF = New AccessWorkspaceFactory
            pWorkspace = pWSF.OpenFromFile(sConnect, 0)
            If pWorkspace Is Nothing Then
                'Try to open as a file directory
                fso = New Scripting.FileSystemObject
                ' pWSF is still the Access factory here, so the parent folder is opened as an
                ' Access workspace, not as a shapefile folder.
                pWorkspace = pWSF.OpenFromFile(fso.GetParentFolderName(sConnect), 0)
                If pWorkspace Is Nothing Then

                    pGxCat = New GxCatalog
                    ' The shared i is reset before it is passed to GetObjectFromFullName.
                    i = 0
                    pGxDB = pGxCat.GetObjectFromFullName(sConnect, i)
                    pWorkspace = pGxDB.Workspace
                    If pWorkspace Is Nothing Then
                        pGxDB = pGxCat.GetObjectFromFullName(fso.GetParentFolderName(sConnect), i)
                        pWorkspace = pGxDB.Workspace
                    End If

                End If
            End If
        End If
        If pWorkspace Is Nothing Then
            ' The last retry uses whichever factory pWSF holds at this point, which is the Access
            ' factory when the shapefile attempt failed.
            pWorkspace = pWSF.OpenFromFile(sConnect, 0)
        End If

        WS_OpenFeatureWorkspace = pWorkspace
        Exit Function
ErrHandler:
        Resume Next
    End Function

    ''' <summary>
    ''' Picks an opener by workspace type: shapefile through WS_OpenFeatureWorkspace, raster through
    ''' WS_SetRasterWorkspace, ArcInfo only after IsWorkspace, and the SDE value through
    ''' WS_OpenAccessDatabase, treating sPath as an Access file. Any other value returns Nothing.
    ''' </summary>
    Public Function WS_setWorkspace(ByRef sPath As String, ByRef eDatasetType As mshDATATYPE_WORKSPACE) As IWorkspace

        Dim pWorkspace As IWorkspace
        Dim pWSF As IWorkspaceFactory

        If eDatasetType = mshDATATYPE_WORKSPACE.eSHAPE_mshDATATYPE_WORKSPACE Then
            pWorkspace = WS_OpenFeatureWorkspace(sPath)
        ElseIf eDatasetType = mshDATATYPE_WORKSPACE.eRASTER_mshDATATYPE_WORKSPACE Then
            pWorkspace = WS_SetRasterWorkspace(sPath)
        ElseIf eDatasetType = mshDATATYPE_WORKSPACE.eARCINFO_mshDATATYPE_WORKSPACE Then
            pWSF = New ArcInfoWorkspaceFactory
            If pWSF.IsWorkspace(sPath) Then
                pWorkspace = pWSF.OpenFromFile(sPath, 0)
            End If
        ElseIf eDatasetType = mshDATATYPE_WORKSPACE.eSDE_mshDATATYPE_WORKSPACE Then

            pWorkspace = WS_OpenAccessDatabase(sPath)
        End If

        WS_setWorkspace = pWorkspace

    End Function

    ''' <summary>
    ''' Looks up sName in sPath. If sPath is a shapefile folder it tries a feature class there;
    ''' otherwise it tries an Access workspace. If neither yields a dataset, it checks for a grid
    ''' folder sPath\sName and opens it as a raster. On Error Resume Next skips any failing call, so
    ''' a miss at one stage falls through to the next. gx_ErrorLine records the last step reached.
    ''' </summary>
    Public Function WS_OpenDataset(ByRef sPath As String, ByRef sName As String) As IDataset
        On Error Resume Next
        Dim pWSF As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace
        Dim pRWS As IRasterWorkspace2
        Dim pDS As IDataset

        'Try to open as a shape file
        pWSF = New ShapefileWorkspaceFactory
        gx_ErrorLine = "0"
        If pWSF.IsWorkspace(sPath) Then
            gx_ErrorLine = "1"
            pFWS = pWSF.OpenFromFile(sPath, 0)
            gx_ErrorLine = "2"
            If Not pFWS Is Nothing Then
                gx_ErrorLine = "3"
                pDS = pFWS.OpenFeatureClass(sName)
                If Not pDS Is Nothing Then
                    WS_OpenDataset = pDS
                    Exit Function
                End If

            End If
        Else
            'Try to open as an Access database
            gx_ErrorLine = "4"
            ' The IWorkspace from WS_openAccessWorkspace is converted to IFeatureWorkspace
            ' implicitly; a path that is not a geodatabase yields Nothing and the raster check
            ' follows.
            pFWS = WS_openAccessWorkspace(sPath)
            gx_ErrorLine = "5"
            If Not pFWS Is Nothing Then
                gx_ErrorLine = "6"
                pDS = pFWS.OpenFeatureClass(sName)
                gx_ErrorLine = "7"
                If Not pDS Is Nothing Then
                    WS_OpenDataset = pDS
                    Exit Function
                End If
            End If
        End If
        pWSF = Nothing
        'Try to open as a grid
        'Set the workspace factory
        gx_ErrorLine = "8"
        pWSF = New RasterWorkspaceFactory
        'If IsWorkspace == True that means the sPath is a valide workspace for grid.
        'otherwise, the sPath is not a workspace to grid.
        gx_ErrorLine = "9"
        If pWSF.IsWorkspace(sPath) Then
            'To check if the sPath \sName exit
            Dim sGridName As String
            gx_ErrorLine = "10"
            sGridName = sPath & "\" & sName
            ' The grid folder must exist before OpenRasterDataset is tried, so a missing name
            ' skips the open entirely.
            If WS_RasterDatasetExist(sGridName) Then
                pRWS = pWSF.OpenFromFile(sPath, 0)
                gx_ErrorLine = "11"
                If Not pRWS Is Nothing Then
                    gx_ErrorLine = "12"
                    pDS = pRWS.OpenRasterDataset(sName)
                Else
                    pDS = Nothing
                End If
            End If
        End If
        gx_ErrorLine = "14"
        pWSF = Nothing
        pFWS = Nothing
        pRWS = Nothing
        ' Holds the raster dataset when one was opened, otherwise Nothing.
        WS_OpenDataset = pDS
        Exit Function

ErrHandler:
        pDS = Nothing
        pWSF = Nothing
        pFWS = Nothing
        pRWS = Nothing
        Call ErrHandler(Err.Number, Err.Description, "mUtil", "WS_OpenDataset", gx_ErrorLine)
        WS_OpenDataset = Nothing
    End Function

    ''' <summary>
    ''' Uses TEMP, then TMP, and falls back to the drive root "c:" when both are unset or empty.
    ''' </summary>
    Public Function WS_GetWriteableLocation() As String
        Dim sPath As String

        sPath = Environ("TEMP")
        If sPath = "" Then
            sPath = Environ("TMP")
            If sPath = "" Then
                sPath = "c:"
            End If
        End If
        WS_GetWriteableLocation = sPath

    End Function

    ''' <summary>
    ''' The IsWorkspace test makes a path that is not a personal geodatabase return Nothing without
    ''' raising. Real errors are passed to ErrHandler and also return Nothing.
    ''' </summary>
    Public Function WS_openAccessWorkspace(ByRef connString As String) As IWorkspace
        On Error GoTo ErrHandler
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pWorkspace As IWorkspace

        pWorkspaceFactory = New AccessWorkspaceFactory
        If pWorkspaceFactory.IsWorkspace(connString) Then
            pWorkspace = pWorkspaceFactory.OpenFromFile(connString, 0)
        Else
            pWorkspace = Nothing
        End If

        WS_openAccessWorkspace = pWorkspace
        pWorkspaceFactory = Nothing
        Exit Function


ErrHandler:
        Call ErrHandler(Err.Number, Err.Description, "mUtil", "WS_openAccessWorkspace", "")
    End Function

    ''' <summary>
    ''' With isConnect true, opens the named feature class from a shapefile folder, as
    ''' WS_OpenShapeFile does. With it false, opens sName as a feature dataset in the workspace from
    ''' WS_setWorkspace and returns its first class. No handler is armed on that branch, so its
    ''' errors reach the caller.
    ''' </summary>
    Public Function WS_OpenFeatureClass(ByRef dir_Renamed As String, ByRef Name As String, ByRef isConnect As Boolean) As IFeatureClass
        'This function opens a shape file for a given
        'directory and name.  If there are any
        'problems, the function returns Nothing.

        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pFeatureClass As IFeatureClass
        Dim vPropertySet As IPropertySet
        Dim pFeatureDataset As IFeatureDataset
        Dim pFeatureClassContainer As IFeatureClassContainer

        WS_OpenFeatureClass = Nothing

        If isConnect Then

            pWorkspaceFactory = New ShapefileWorkspaceFactory

            If pWorkspaceFactory.IsWorkspace(dir_Renamed) Then
                On Error GoTo ErrorHandler

                vPropertySet = New PropertySet
                vPropertySet.SetProperty("DATABASE", dir_Renamed)
                pFeatureWorkspace = pWorkspaceFactory.Open(vPropertySet, 0)
                pFeatureClass = pFeatureWorkspace.OpenFeatureClass(Name)
                Return pFeatureClass
            End If
        Else
            pFeatureWorkspace = WS_setWorkspace(dir_Renamed, mshDATATYPE_WORKSPACE.eSHAPE_mshDATATYPE_WORKSPACE)
            pFeatureDataset = pFeatureWorkspace.OpenFeatureDataset(Name)

            pFeatureClassContainer = pFeatureDataset
            ' Only the class at index 0 is returned; any other classes in the dataset are ignored.
            WS_OpenFeatureClass = pFeatureClassContainer.Class(0)
        End If
ErrorHandler:
    End Function
   
    ''' <summary>
    ''' Same test-then-open path as WS_OpenShapeFile, but it returns the feature workspace itself
    ''' instead of a class, or Nothing when the folder is not a shapefile workspace or the open
    ''' fails.
    ''' </summary>
    Public Function WS_OpenShapeFile2(ByRef dir_Renamed As String, ByRef Name As String) As IFeatureWorkspace
        'This function opens a shape file for a given
        'directory and name.  If there are any
        'problems, the function returns Nothing.

        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim vPropertySet As IPropertySet

        WS_OpenShapeFile2 = Nothing

        pWorkspaceFactory = New ShapefileWorkspaceFactory

        If pWorkspaceFactory.IsWorkspace(dir_Renamed) Then
            On Error GoTo ErrorHandler

            vPropertySet = New PropertySet
            vPropertySet.SetProperty("DATABASE", dir_Renamed)
            pFeatureWorkspace = pWorkspaceFactory.Open(vPropertySet, 0)
            WS_OpenShapeFile2 = pFeatureWorkspace
        End If
ErrorHandler:
    End Function
    
End Module
End Namespace
