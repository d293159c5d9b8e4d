' Opens ArcGIS workspaces and datasets from folder or database paths, finds free names for new
' outputs, creates personal geodatabases, and writes in-memory rasters to disk. The open routines
' try workspace factories in a fixed order: shapefile, then Access, then file raster, then
' raster-in-Access through ras_openWorkspace. Under On Error Resume Next a failed attempt just
' leaves Nothing and the next one runs. ws_uniqueFilename depends on ws_opendataset returning
' Nothing for a name that does not exist. The permanent-raster routines call ws_uniqueFilename or
' ws_deletefile before writing, so the target name is free. Many functions report errors with a
' message box or mErrorHandler.ErrHandler instead of raising them, so callers must check for
' Nothing or False.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.Math
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.GeoAnalyst


Partial Module mAGUtil

    ''' <summary>
    ''' Probes sDir with ws_opendataset until a name fails to open. The first probe is sName alone;
    ''' later probes append 1, 2, … and the extension. For example, with "flow" and "flow1" present
    ''' and no extension, the result is "flow2". If the Short counter overflows past 32767, the
    ''' error goes to the handler and the function returns Nothing.
    ''' </summary>
    Function ws_uniqueFilename(ByRef sDir As String, ByRef sName As String, Optional ByRef sExtention As String = "") As String

        Dim i As Short
        Dim pDSet As IDataset
        Dim sTemp As String

        On Error GoTo ErrHandler

        sTemp = sName
        i = 0
        ' sExtention is ByRef, so adding the dot here also changes the caller's variable.
        If sExtention <> "" Then sExtention = "." & sExtention

        Do
            pDSet = ws_opendataset(sDir, sTemp)

            ' This exit is the one that actually ends the loop; the Loop Until test checks the
            ' same condition.
            If pDSet Is Nothing Then Exit Do

            i = i + 1
            ' Trim(i) turns the counter into text with no padding, so sName "dem", counter 2 and
            ' extension "tif" give "dem2.tif".
            sTemp = Trim(sName & Trim(i) & sExtention)
        Loop Until pDSet Is Nothing

        ws_uniqueFilename = sTemp
        pDSet = Nothing

        Exit Function
ErrHandler:
        ' After an error the function returns its unassigned value, Nothing, and gxerl is passed
        ' to the handler as context.
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "mAGUtil", "ws_uniqueFilename", gxerl)
    End Function

    ''' <summary>
    ''' Returns True only when sDir is an existing folder; it does not look at what the folder
    ''' holds. Any error shows a message and returns False.
    ''' </summary>
    Function ws_RasterDatasetExist(ByRef sDir As String) As Boolean
        Dim fso As Scripting.FileSystemObject

        On Error GoTo ErrHandler

        fso = CreateObject("Scripting.FileSystemObject")
        If fso.FolderExists(sDir) Then
            ws_RasterDatasetExist = True
        Else
            ws_RasterDatasetExist = False
        End If
        fso = Nothing

        Exit Function
ErrHandler:
        MsgBox(CStr(Err.Number) & vbLf & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Returns the text before the last backslash, so "C:\data\dem" gives "C:\data". With no
    ''' backslash the function returns Nothing.
    ''' </summary>
    Function ws_SplitWorkspaceName(ByRef sWholeName As String) As String
        Dim nPos As Short

        On Error GoTo ErrHandler

        nPos = InStrRev(sWholeName, "\")


        If nPos > 0 Then ws_SplitWorkspaceName = Mid(sWholeName, 1, nPos - 1)

        Exit Function
ErrHandler:
        MsgBox("Workspace Split:" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Takes the part after the last backslash and replaces any extension with ".shp", so
    ''' "C:\data\rivers.dbf" gives "rivers.shp". A path with no backslash, or one ending in a
    ''' backslash, returns Nothing.
    ''' </summary>
    Function ws_SplitFileName(ByRef sWholeName As String) As String
        Dim nPos As Short
        Dim sTemp As Object

        On Error GoTo ErrHandler

        nPos = InStrRev(sWholeName, "\")

        If nPos > 0 Then
            sTemp = Mid(sWholeName, 1, nPos - 1)

            If nPos = Len(sWholeName) Then Exit Function

            ws_SplitFileName = Mid(sWholeName, nPos + 1, Len(sWholeName) - Len(sTemp))

            ' InStr finds the first dot, so "a.b.dbf" becomes "a.shp".
            nPos = InStr(ws_SplitFileName, ".")

            If nPos > 0 Then
                ws_SplitFileName = Mid(ws_SplitFileName, 1, nPos - 1) & ".shp"
            End If
        End If
        Exit Function
ErrHandler:
        MsgBox("Workspace Split:" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Copies the raster dataset into pWS under sName. No return value is assigned, and there is no
    ''' error handler, so failures reach the caller.
    ''' </summary>
    Function ws_CopyRasterDataset(ByRef pRDS As IRasterDataset, ByRef sName As String, ByRef pWS As IWorkspace) As Object
        pRDS.Copy(sName, pWS)
    End Function

    ''' <summary>
    ''' When bOverwrite is True, deletes sDir\sDBName.mdb if it exists, then creates a new personal
    ''' geodatabase with the Access factory and opens it. If any step fails, the handler shows a
    ''' message and the function returns Nothing.
    ''' </summary>
    Public Function ws_createmdb(ByRef sDir As String, ByRef sDBName As String, ByRef bOverwrite As Boolean) As IFeatureWorkspace
        Dim pName As IName
        Dim pPS As IPropertySet
        Dim pWSf As IWorkspaceFactory
        Dim pWSN As IWorkspaceName
        Dim pfws As IFeatureWorkspace
        Dim fso As Object

        On Error GoTo ErrHandler

        'delete old MDB?

        If bOverwrite Then
            fso = CreateObject("Scripting.FileSystemObject")

            If fso.FileExists(sDir & "\" & sDBName & ".mdb") Then
                Kill(sDir & "\" & sDBName & ".mdb")
            End If
        End If

        'Create new workspace
        pWSf = New AccessWorkspaceFactoryClass
        pPS = New PropertySetClass

        ' Create returns a workspace name, not an open workspace. Casting it to IName and calling
        ' Open gives the workspace, which is then used as an IFeatureWorkspace.
        pWSN = pWSf.Create(sDir, sDBName, pPS, 0)
        pName = pWSN
        pfws = pName.Open

        ws_createmdb = pfws
        pfws = Nothing


        Exit Function
ErrHandler:
        MsgBox("Workspace Split:" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
    End Function

    ''' <summary>
    ''' Each attempt runs under On Error Resume Next, and the next one runs only while pFWS is still
    ''' Nothing. The order is: the path as a shapefile folder, as an Access file, its parent folder
    ''' through the Access factory, then catalog lookups of the path and of its parent folder.
    ''' </summary>
    Function ws_OpenFeatureWorkspace(ByRef sConnect As String) As IFeatureWorkspace
        Dim fso As Scripting.FileSystemObject
        Dim pWSF As IWorkspaceFactory
        Dim pFWS As IFeatureWorkspace
        Dim pGDB As IGxDatabase
        Dim i As Integer
        Dim pGxCat As IGxCatalog

        On Error Resume Next
        pWSF = New ShapefileWorkspaceFactoryClass
        pFWS = pWSF.OpenFromFile(sConnect, 0)
        If pFWS Is Nothing Then
            pWSF = New AccessWorkspaceFactoryClass
            pFWS = pWSF.OpenFromFile(sConnect, 0)
            If pFWS Is Nothing Then
                fso = New Scripting.FileSystemObject
                pFWS = pWSF.OpenFromFile(fso.GetParentFolderName(sConnect), 0)
                If pFWS Is Nothing Then

                    pGxCat = New GxCatalog
                    i = 0
                    pGDB = pGxCat.GetObjectFromFullName(sConnect, i)
                    ' If the catalog object is missing or is not an IGxDatabase, this line fails
                    ' silently and pFWS stays Nothing.
                    pFWS = pGDB.Workspace
                    If pFWS Is Nothing Then
                        pGDB = pGxCat.GetObjectFromFullName(fso.GetParentFolderName(sConnect), i)
                        pFWS = pGDB.Workspace

                    End If
                End If
            End If
        End If
        ' If this point is reached, pWSF still holds the Access factory from the cascade above.
        If pFWS Is Nothing Then
            'One further alternative
            pFWS = pWSF.OpenFromFile(sConnect, 0)
        End If
        ws_OpenFeatureWorkspace = pFWS
    End Function

    ''' <summary>
    ''' Chooses an opener by workspace type; a type not listed returns Nothing. The ArcInfo case
    ''' calls IsWorkspace first, so a path that is not a coverage workspace returns Nothing instead
    ''' of raising an error.
    ''' </summary>
    Function ws_openWorkspace(ByRef sPath As String, ByRef eDatasetType As mxeWSType) As IWorkspace
        Dim pWorkspaceFactory As IWorkspaceFactory
        Dim pWorkspace As IWorkspace = Nothing

        Select Case eDatasetType
            Case mxeWSType.mxeWSTypeShape
                pWorkspace = ws_OpenFeatureWorkspace(sPath)
            Case mxeWSType.mxeWSTypeRaster
                pWorkspace = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeRaster, False)
            Case mxeWSType.mxeWSTypeArcInfo
                pWorkspaceFactory = New ArcInfoWorkspaceFactoryClass
                If pWorkspaceFactory.IsWorkspace(sPath) Then
                    pWorkspace = pWorkspaceFactory.OpenFromFile(sPath, 0)
                End If
            Case mxeWSType.mxeWSTypeFGDB
                pWorkspace = ws_OpenAccessDatabase(sPath)
            Case mxeWSType.mxeWSTypeRGDB
                pWorkspace = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeAccess, False)
        End Select
        ws_openWorkspace = pWorkspace
    End Function

    ''' <summary>
    ''' Scans the subsets of pFDS in order and returns True at the first exact name match. It
    ''' returns False for an empty feature dataset or when no name matches.
    ''' </summary>
    Function ws_FeatureclassExist(ByRef pFDS As IFeatureDataset, ByRef FCName As String) As Boolean
        Dim pEDS As IEnumDataset
        Dim pDS As IDataset

        Dim i As Short

        pEDS = pFDS.Subsets
        pEDS.Reset()
        pDS = pEDS.Next
        ws_FeatureclassExist = False
        If pDS Is Nothing Then Exit Function

        i = 1

        Do While Not pDS Is Nothing
            If pDS.Name = FCName Then
                ws_FeatureclassExist = True
                Exit Do
            End If

            pDS = pEDS.Next
            i = i + 1
        Loop
    End Function

    ''' <summary>
    ''' Appends 1, 2, … to FCName until no subset has that name; with "streams" and "streams1"
    ''' present, the result is "streams2". Each probe scans all subsets again through
    ''' ws_FeatureclassExist.
    ''' </summary>
    Function ws_UniqueFeatureclassName(ByRef pFDS As IFeatureDataset, ByRef FCName As String) As String
        Dim pEDS As IEnumDataset
        Dim pDS As IDataset
        Dim sTempName As String
        Dim i As Short

        pEDS = pFDS.Subsets
        pDS = pEDS.Next()
        sTempName = FCName
        i = 1
        Do While ws_FeatureclassExist(pFDS, sTempName)
            sTempName = FCName & i
            i = i + 1
        Loop

        ws_UniqueFeatureclassName = sTempName
    End Function

    ''' <summary>
    ''' Returns the first subset named FCName, cast to IFeatureClass, or Nothing when no subset
    ''' matches.
    ''' </summary>
    Function ws_FindFeatureClass(ByRef pFDS As IFeatureDataset, ByRef FCName As String) As IFeatureClass
        Dim pEDS As IEnumDataset
        Dim pDS As IDataset

        pEDS = pFDS.Subsets
        pDS = pEDS.Next()

        ws_FindFeatureClass = Nothing

        Do While Not pDS Is Nothing
            If pDS.Name = FCName Then
                ws_FindFeatureClass = pDS
                Exit Do
            End If
            pDS = pEDS.Next()
        Loop
    End Function

    ''' <summary>
    ''' Tries each opener in turn, shapefile, then Access, then file raster, then raster-in-Access,
    ''' and returns the first dataset named sName. Errors are suppressed, so a missing workspace or
    ''' name falls through to the next opener and finally returns Nothing.
    ''' </summary>
    Public Function ws_opendataset(ByRef sPath As String, ByRef sName As String) As IDataset
        Dim pFileworkspace As IWorkspaceFactory
        Dim pDBWorkspaceFactory As IWorkspaceFactory
        Dim pDS As IDataset
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pRasterWorkspace As IRasterWorkspace
        Dim pRasterWorkspaceEx As IRasterWorkspaceEx
        Dim pRWF As IWorkspaceFactory
        On Error Resume Next
        ws_opendataset = Nothing

        'Try shape file or shp table first
        pFileworkspace = New ShapefileWorkspaceFactoryClass
        pFeatureWorkspace = pFileworkspace.OpenFromFile(sPath, 0)
        ' The Access branch is tried only when the shapefile factory cannot open sPath, for
        ' example when sPath is an .mdb file.
        If Not pFeatureWorkspace Is Nothing Then 'or DB
            'dataset can be a featurelayer or a table
            pDS = pFeatureWorkspace.OpenFeatureClass(sName)
            If Not pDS Is Nothing Then
                ' The feature class is opened again for the return value; the first open only
                ' tests whether it exists.
                ws_opendataset = pFeatureWorkspace.OpenFeatureClass(sName)
                Exit Function
            Else
                pDS = pFeatureWorkspace.OpenTable(sName)
                If Not pDS Is Nothing Then
                    ws_opendataset = pFeatureWorkspace.OpenTable(sName)
                    Exit Function
                End If
            End If
        Else 'try DB
            pDBWorkspaceFactory = New AccessWorkspaceFactoryClass
            pFeatureWorkspace = pDBWorkspaceFactory.OpenFromFile(sPath, 0)
            If Not pFeatureWorkspace Is Nothing Then
                'dataset can be a featurelayer, a table, or a featuredataset
                pDS = pFeatureWorkspace.OpenFeatureClass(sName)
                If Not pDS Is Nothing Then
                    ws_opendataset = pFeatureWorkspace.OpenFeatureClass(sName)
                    Exit Function
                Else
                    pDS = pFeatureWorkspace.OpenTable(sName)
                    If Not pDS Is Nothing Then
                        ws_opendataset = pFeatureWorkspace.OpenTable(sName)
                        Exit Function
                    Else
                        pDS = pFeatureWorkspace.OpenFeatureDataset(sName)
                        If Not pDS Is Nothing Then
                            ws_opendataset = pFeatureWorkspace.OpenFeatureDataset(sName)
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If
        'then try file based raster
        pRWF = New RasterWorkspaceFactoryClass
        pRasterWorkspace = pRWF.OpenFromFile(sPath, 0)
        If Not pRasterWorkspace Is Nothing Then
            pDS = pRasterWorkspace.OpenRasterDataset(sName)
            If Not pDS Is Nothing Then
                ws_opendataset = pRasterWorkspace.OpenRasterDataset(sName)
                Exit Function
            End If
        Else 'open raster in mdb
            ' This runs only when the raster factory could not open sPath. If opening fails here,
            ' the suppressed error leaves the result as Nothing.
            pRasterWorkspaceEx = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeAccess, False)
            pDS = pRasterWorkspaceEx.OpenRasterDataset(sName)
            ws_opendataset = pDS
        End If
    End Function
    ''' <summary>
    ''' Unlike ws_opendataset, does not probe. The caller names the workspace type, and for vector
    ''' workspaces also the dataset type. Raster types ignore eDSType. A vector dataset type other
    ''' than feature class, feature dataset or table returns Nothing.
    ''' </summary>
    Function ws_opends(ByRef sPath As String, ByRef sName As String, ByRef eWSType As mxeWSType, ByRef eDSType As esriDatasetType) As IDataset
        Dim pFileworkspace As IWorkspaceFactory
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pRasterWorkspace As IRasterWorkspace
        Dim pRasterWorkspaceEx As IRasterWorkspaceEx
        Dim pFF As IWorkspaceFactory
        Dim pdbFF As IWorkspaceFactory
        Dim bIsvector As Boolean

        On Error Resume Next
        ws_opends = Nothing

        'Try shape file or shp table first
        Select Case eWSType
            Case mxeWSType.mxeWSTypeShape
                pFileworkspace = New ShapefileWorkspaceFactoryClass
                pFeatureWorkspace = pFileworkspace.OpenFromFile(sPath, 0)
                bIsvector = True
            Case mxeWSType.mxeWSTypeFGDB
                pdbFF = New AccessWorkspaceFactoryClass
                pFeatureWorkspace = pdbFF.OpenFromFile(sPath, 0)
                bIsvector = True

            Case mxeWSType.mxeWSTypeRaster
                'try file based rasters
                pFF = New RasterWorkspaceFactoryClass
                pRasterWorkspace = pFF.OpenFromFile(sPath, 0)
                bIsvector = False
                ws_opends = pRasterWorkspace.OpenRasterDataset(sName)
            Case mxeWSType.mxeWSTypeRGDB
                'try Raster database
                pRasterWorkspaceEx = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeAccess, False)
                bIsvector = False
                ws_opends = pRasterWorkspaceEx.OpenRasterDataset(sName)
        End Select


        ' bIsvector is set only by the two vector cases, so raster types and unknown workspace
        ' types skip this block.
        If bIsvector Then
            Select Case eDSType
                Case esriDatasetType.esriDTFeatureClass
                    ws_opends = pFeatureWorkspace.OpenFeatureClass(sName)
                    Exit Function
                Case esriDatasetType.esriDTFeatureDataset
                    ws_opends = pFeatureWorkspace.OpenFeatureDataset(sName)
                    Exit Function
                Case esriDatasetType.esriDTTable
                    ws_opends = pFeatureWorkspace.OpenTable(sName)
                    Exit Function
            End Select
        End If
    End Function

    ''' <summary>
    ''' Frees the output name first: it either finds a unique name, which is written back to the
    ''' caller's sOutName because the parameter is ByRef, or deletes the existing dataset. It then
    ''' saves the raster as a GRID in the raster workspace and returns it as a raster through
    ''' cvs_rds2r.
    ''' </summary>
    Public Function ws_MakePerminentGrid2(ByRef pApp As IApplication, ByRef pRaster As IRaster, ByRef sOutPath As String, ByRef sOutName As String, Optional ByRef boolUniqueName As Boolean = False) As IRaster
        Dim pCRasterColl As IRasterBandCollection
        Dim pRDS As IRasterDataset
        Dim pRWS As IRasterWorkspace
        On Error GoTo ErrHandler

        'make the raster permanent
        If boolUniqueName Then
            sOutName = ws_uniqueFilename(sOutPath, sOutName)
        Else
            ws_deletefile(pApp, sOutPath, sOutName)
        End If

        pRWS = ras_openWorkspace(sOutPath, mxeRWSType.mxeRWSTypeRaster, False)
        pCRasterColl = pRaster
        pRDS = pCRasterColl.SaveAs(sOutName, pRWS, "GRID")
        ws_MakePerminentGrid2 = cvs_rds2r(pRDS)

        Exit Function
ErrHandler:
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "mAGUtil", "MakePerminentGrid2", gxerl)
    End Function

    ''' <summary>
    ''' Frees the output name as ws_MakePerminentGrid2 does. If bInteger is set, it first converts
    ''' the raster to integer through Op_math. It then copies the dataset behind band 0 into
    ''' sOutPath and reopens the copy with ras_openrds to return it.
    ''' </summary>
    Function ws_MakePerminentGrid(ByRef pApp As IApplication, ByRef pRaster As IRaster, ByRef sOutPath As String, ByRef sOutName As String, Optional ByRef boolUniqueName As Boolean = False, Optional ByRef bInteger As Object = True) As IRaster
        Dim pCRasterBD As IRasterBand
        Dim pCRasterColl As IRasterBandCollection
        Dim pRDS As IRasterDataset
        Dim pRWS As IRasterWorkspace
        Dim pRaster2 As Raster
        Dim pMathOp As IMathSupportOp

        On Error GoTo ErrHandler

        'make the raster permanent
        If boolUniqueName Then
            sOutName = ws_uniqueFilename(sOutPath, sOutName)
        Else
            ws_deletefile(pApp, sOutPath, sOutName)
        End If

        ' bInteger is an Object defaulting to True, so CBool converts whatever the caller passed,
        ' such as a Boolean or the string "False".
        If CBool(bInteger) Then
            pMathOp = New RasterMathSupportOpClass
            pRaster = Op_math(pApp, pMathOp, pRaster, Nothing, mxeMathOp.mxeMathOpInt, False, 1, True)
        End If

        pRaster2 = New Raster
        pRWS = ras_openWorkspace(sOutPath, mxeRWSType.mxeRWSTypeRaster, False)
        pCRasterColl = pRaster
        pCRasterBD = pCRasterColl.Item(0)
        pRDS = pCRasterBD.RasterDataset
        ' When the source dataset cannot be copied, the function shows a message and returns
        ' Nothing.
        If pRDS.CanCopy = False Then
            MsgBox("cannot make permanent", MsgBoxStyle.Exclamation, "ArcSWAT")
            pRDS = Nothing
            pCRasterBD = Nothing
            pCRasterColl = Nothing
            pRWS = Nothing

            Exit Function
        End If

        If pRWS Is Nothing = False Then
            ' gxerl records the step in progress for error reporting.
            gxerl = "pRDS.Copy .."
            pRDS.Copy(sOutName, pRWS)
        Else
            MsgBox("Invalid workspace", MsgBoxStyle.Exclamation, "ArcSWAT")
        End If

        ' This reopen also runs after the "Invalid workspace" message. If it fails, control goes
        ' to ErrHandler.
        ws_MakePerminentGrid = ras_openrds(sOutPath, sOutName, False).CreateDefaultRaster
        pRDS = Nothing
        pCRasterBD = Nothing
        pCRasterColl = Nothing
        pRWS = Nothing

        Exit Function
ErrHandler:
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "mAGUtil", "MakePerminentGrid", sOutName)
        ' On Error GoTo -1 clears the pending error so that Resume Next takes effect. The fallback
        ' SaveAs below then runs without raising, and the function returns Nothing.
        On Error GoTo -1
        On Error Resume Next
        pCRasterColl.SaveAs(sOutName, pRWS, "GRID")
    End Function

    ''' <summary>
    ''' Chooses the output format from the extension: none gives GRID, "tif" gives TIFF, and "img"
    ''' gives IMAGINE Image. For example, "slope.tif" is written as TIFF. It returns False for an
    ''' empty path or name, an unsupported extension, a GRID source that cannot be copied, or any
    ''' error.
    ''' </summary>
    Function ws_MakePermanentRaster(ByRef pRaster As IRaster, ByRef sOutputPath As String, ByRef sOutputName As String) As Boolean
        'saves the given raster to the given path with the given name
        Dim pCRasterBD As IRasterBand
        Dim pCRasterColl As IRasterBandCollection
        Dim pRDS As IRasterDataset
        Dim pRWS As IWorkspace
        Dim ptds As ITemporaryDataset
        Dim nPos As Short
        Dim sExt, sFormat As String

        On Error GoTo EH
        ws_MakePermanentRaster = True
        If sOutputPath = "" Or sOutputName = "" Then
            ws_MakePermanentRaster = False
        Else
            ' The extension is everything after the first dot, so "a.b.tif" yields "b.tif" and is
            ' rejected as unsupported.
            nPos = InStr(sOutputName, ".")
            If nPos > 0 Then
                sExt = Mid(sOutputName, nPos + 1)
            Else
                sExt = ""
            End If
            Select Case sExt
                Case ""
                    sFormat = "GRID"
                Case "tif"
                    sFormat = "TIFF"
                Case "img"
                    sFormat = "IMAGINE Image"
                Case Else
                    MsgBox("Make Permanent Raster: Unsupported file extension", MsgBoxStyle.Exclamation, "ArcSWAT")
                    ws_MakePermanentRaster = False
                    Exit Function
            End Select
            pRWS = ras_openWorkspace(sOutputPath, mxeRWSType.mxeRWSTypeRaster, False)
            pCRasterColl = pRaster
            pCRasterBD = pCRasterColl.Item(0)
            pRDS = pCRasterBD.RasterDataset
            ' GRID output is saved with SaveAs from the band collection. Other formats cast the
            ' source to ITemporaryDataset and use MakePermanentAs.
            If sFormat = "GRID" Then
                If pRDS.CanCopy = False Then
                    ws_MakePermanentRaster = False
                    Exit Function
                End If
                pCRasterColl.SaveAs(sOutputName, pRWS, sFormat)
            Else
                ptds = pRDS
                ptds.MakePermanentAs(sOutputName, pRWS, sFormat)
            End If
        End If
        Exit Function
EH:
        MsgBox("Make Permanent Raster:" & Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
        ws_MakePermanentRaster = False
    End Function
End Module
