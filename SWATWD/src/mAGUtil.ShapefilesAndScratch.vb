' Saves rasters to folders or geodatabases, opens raster, Access, file-geodatabase and shapefile
' workspaces, creates shapefiles and splits file paths with plain character scans.
' ras_makepermanent picks a raster format from the output name's extension, then clears the target
' or picks a unique name, then opens the destination through ras_openWorkspace and writes with
' ISaveAs. ws_CreateShapefile2 and ws_createShapefile3 build a single geometry field when no field
' set is passed, then look up the geometry field's name before calling CreateFeatureClass.
' ws_filename, ws_ParseForFileName and ws_fileDir split only on the last backslash, so forward
' slashes are treated as ordinary characters.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.IO

Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

Partial Module mAGUtil

#Region "Raster Functions"

	''' <summary>
	''' Accepts an IRaster, an IRasterLayer or an IRasterDataset and copies its dataset to
	''' sPath\sOutName. It returns the new copy's default raster, or Nothing when the extension is
	''' unsupported or a step fails. Because sOutName and pGeoDS are ByRef, the caller's variables
	''' end up holding the name actually written and the new raster.
	''' </summary>
	Public Function ras_makepermanent(ByRef pApp As IApplication, ByRef pGeoDS As IGeoDataset, ByRef sPath As String, ByRef sOutName As String, ByRef bUniqueName As Boolean, ByRef eWSType As mxeRWSType) As IGeoDataset
		On Error GoTo ErrHandler
        Dim sExt As String
        Dim iPos As Short
        Dim sFileType As String
        Dim eType As esriDatasetType

        Dim pPropset As IPropertySet
        Dim pRasDS As IRasterDataset
        Dim pRasBand As IRasterBand
        Dim pRasBandCol As IRasterBandCollection
        Dim pNewRasDS As IRasterDataset
        Dim pRaster As IRaster
        Dim pSaveAs As ISaveAs
        Dim pRasWS As IRasterWorkspace
        Dim pRasWSEx As IRasterWorkspaceEx
        Dim pRasLayer As IRasterLayer

        ' A raster is resolved to its source dataset through band 0 of its band collection, which
        ' is the dataset ISaveAs copies.
        If TypeOf pGeoDS Is IRaster Then
            pRasBandCol = pGeoDS
            pRasBand = pRasBandCol.Item(0)
            pRasDS = pRasBand.RasterDataset

        ElseIf TypeOf pGeoDS Is IRasterLayer Then
            pRasLayer = pGeoDS
            ' For a layer, cvs_rl2r supplies the band collection, and the dataset is again reached
            ' through band 0.
            pRasBandCol = cvs_rl2r(pRasLayer)
            pGeoDS = CType(pRasLayer, IGeoDataset)
            pRasBand = pRasBandCol.Item(0)
            pRasDS = pRasBand.RasterDataset

        ElseIf TypeOf pGeoDS Is IRasterDataset Then
            pRasDS = pGeoDS
        End If

        ' If pGeoDS matched none of the three types, pSaveAs stays Nothing, the SaveAs call below
        ' raises, and control goes to ErrHandler.
        pSaveAs = pRasDS
        ' Determine Filetype through file extension
        iPos = InStrRev(sOutName, ".")
        ' InStrRev finds the last dot, so "a.b.tif" yields the extension "tif". The extension is
        ' lower-cased, so "TIF" matches as well.
        If (iPos > 0) Then
            sExt = LCase(Mid(sOutName, iPos + 1))
        Else
            sExt = ""
        End If

        ' The extension selects the format name passed to SaveAs: "dem" is written as GRID,
        ' "dem.tif" as TIFF, "dem.img" as IMAGINE Image.
        Select Case sExt
            Case ""
                sFileType = "GRID"
            Case "tif"
                sFileType = "TIFF"
            Case "img"
                sFileType = "IMAGINE Image"
            Case Else
                MsgBox("Make Permanent Raster: Unsupported file extension", MsgBoxStyle.Exclamation, "ArcSWAT")
                ' Leaving here returns Nothing before any file is deleted or renamed.
                Exit Function
        End Select

        ' gxerL records the last step reached, and ErrHandler reports it. It holds numbers here
        ' and a text label below, which Option Strict Off permits.
        gxerL = 10001
        ' Check unique Name
        If bUniqueName Then
            ' ws_uniqueFilename may return a different name, and since sOutName is ByRef the
            ' caller sees the name actually used.
            sOutName = ws_uniqueFilename(sPath, sOutName, "")
        Else
            ' Delete raster if it exist
            ws_deletefile(pApp, sPath, sOutName)
        End If
        gxerL = 10002
        ' save raster
        If (eWSType = mxeRWSType.mxeRWSTypeRaster) Then
            pRasWS = ras_openWorkspace(sPath, mxeRWSType.mxeRWSTypeRaster, False)
            pNewRasDS = pSaveAs.SaveAs(sOutName, pRasWS, sFileType)
        Else
            pRasWSEx = ras_openWorkspace(sPath, eWSType, False)
            pNewRasDS = pSaveAs.SaveAs(sOutName, pRasWSEx, "GDB")
        End If

        gxerL = "create defaultRaster.."
        ' CreateDefaultRaster turns the saved dataset into the IRaster that is both returned and
        ' stored in the ByRef pGeoDS.
        pGeoDS = pNewRasDS.CreateDefaultRaster
        ras_makepermanent = pGeoDS

        gxerL = 10003

        pRasDS = Nothing
        pRasBand = Nothing
        pRasBandCol = Nothing

        Exit Function
ErrHandler:
        ' ErrHandler receives gxerL so the report shows how far the save got. The function then
        ' returns Nothing.
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "ras_makepermanent", gxerL)
    End Function

#End Region

#Region "Workspace Functions"

    ''' <summary>
    ''' Returns the TEMP variable, falls back to TMP, then to "c:". No test is made that the chosen
    ''' location can actually be written.
    ''' </summary>
    Function ws_GetWriteableLocation() As String
        Dim QSS As String

        ' see if we are in a writable locations
        ' find the system temp directory -- its always an option
        QSS = VB.Environ("TEMP")
        If QSS = "" Then
            QSS = VB.Environ("TMP")
            If QSS = "" Then
                QSS = "c:"
            End If
        End If
        ws_GetWriteableLocation = QSS
    End Function


    ''' <summary>
    ''' IsWorkspace is checked first, so a path that is not an Access database returns Nothing
    ''' instead of raising. Errors while opening go to ErrHandler, and the function then returns
    ''' Nothing.
    ''' </summary>
    Function ws_openAccessWorkspace(ByRef connString As String) As IWorkspace
        On Error GoTo ErrHandler
        Dim pWSfact As IWorkspaceFactory

        pWSfact = New AccessWorkspaceFactory
        If pWSfact.IsWorkspace(connString) Then
            ws_openAccessWorkspace = pWSfact.OpenFromFile(connString, 0)
        Else
            ws_openAccessWorkspace = Nothing
        End If
        pWSfact = Nothing
        Exit Function

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "ws_openAccessWorkspace", Nothing)
    End Function

    ''' <summary>
    ''' With isConnect set, dir_Renamed is opened as a shapefile folder and Name as a feature class
    ''' in it. Otherwise Name is opened as a feature dataset and its first class is returned.
    ''' Nothing is returned when the folder is not a shapefile workspace or when an error is
    ''' trapped.
    ''' </summary>
    Function ws_OpenFeatureClass(ByRef dir_Renamed As String, ByRef Name As String, ByRef isConnect As Boolean) As IFeatureClass
        Dim pFeatureClassContainer As IFeatureClassContainer
        Dim pFeatureDataset As IFeatureDataset
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pPropset As IPropertySet
		Dim mShapeFileWorkspaceFactory As IWorkspaceFactory
		Dim mShapeWorkspace As IFeatureWorkspace

		ws_OpenFeatureClass = Nothing
        If isConnect Then
            mShapeFileWorkspaceFactory = New ShapefileWorkspaceFactory
            If mShapeFileWorkspaceFactory.IsWorkspace(dir_Renamed) Then
                ' Error trapping starts only in this branch. An error in the Else branch is not
                ' caught here and propagates to the caller.
                On Error GoTo ErrHandler
                'Open folder as workspace
                pPropset = New PropertySet
                pPropset.SetProperty("DATABASE", (dir_Renamed))
                mShapeWorkspace = mShapeFileWorkspaceFactory.Open(pPropset, 0)
                Return mShapeWorkspace.OpenFeatureClass(Name)
            End If
        Else
            pFeatureWorkspace = ws_openWorkspace(dir_Renamed, mxeWSType.mxeWSTypeShape)
            pFeatureDataset = pFeatureWorkspace.OpenFeatureDataset(Name)
            pFeatureClassContainer = pFeatureDataset
            ws_OpenFeatureClass = pFeatureClassContainer.Class(0)
        End If
        Exit Function

ErrHandler:
    End Function

	''' <summary>
	''' Returns the folder as a feature workspace when ShapefileWorkspaceFactory accepts it.
	''' Otherwise, or if opening fails, it returns Nothing.
	''' </summary>
	Function ws_OpenShapeFile2(ByRef dir_Renamed As String, ByRef Name As String) As IFeatureWorkspace
        Dim pFeatureWorkspace As IFeatureWorkspace
        Dim pPropset As IPropertySet
		Dim mShapeFileWorkspaceFactory As IWorkspaceFactory
		Dim mShapeWorkspace As IFeatureWorkspace

        ws_OpenShapeFile2 = Nothing

        mShapeFileWorkspaceFactory = New ShapefileWorkspaceFactory
        If mShapeFileWorkspaceFactory.IsWorkspace(dir_Renamed) Then
            On Error GoTo ErrHandler
            'Open folder as workspace
            pPropset = New PropertySet
            pPropset.SetProperty("DATABASE", (dir_Renamed))
            mShapeWorkspace = mShapeFileWorkspaceFactory.Open(pPropset, 0)

            ws_OpenShapeFile2 = mShapeWorkspace
        End If
        Exit Function

ErrHandler:
    End Function

    ''' <summary>
    ''' Opens sDir as a shapefile folder and removes any existing shapefile named sName. It then
    ''' builds the fields with Table_CreateBasicFields and creates the new class with "Shape" as its
    ''' geometry field.
    ''' </summary>
    Function ws_CreateShapefile(ByRef sDir As String, ByRef sName As String, ByRef ShapeType As esriGeometryType, ByRef hasM As Boolean, ByRef hasZ As Boolean, ByRef pSR As ISpatialReference) As IFeatureClass
        On Error GoTo ErrHandler
        Dim pShpFile As IFeatureClass
        Dim pNewShpFile As IFeatureClass
        Dim pDS As IDataset
        Dim pPropset As IPropertySet
        Dim pFields As IFields
        Dim pFeatureWorkspace As IFeatureWorkspace
		Dim pShapeFileWSFactory As IWorkspaceFactory

		ws_CreateShapefile = Nothing
        pShapeFileWSFactory = New ShapefileWorkspaceFactory
        pPropset = New PropertySet
        pPropset.SetProperty("DATABASE", (sDir))
        pFeatureWorkspace = pShapeFileWSFactory.Open(pPropset, 0)
        If pFeatureWorkspace IsNot Nothing Then
            ' An existing shapefile of this name is found through ws_OpenShapeFile and deleted, so
            ' CreateFeatureClass can reuse the name.
            pShpFile = ws_OpenShapeFile(sDir, sName)

            If pShpFile IsNot Nothing Then
                pDS = pShpFile
                pDS.Delete()
            End If
            pFields = Table_CreateBasicFields(ShapeType, hasM, hasZ, pSR)
            pNewShpFile = pFeatureWorkspace.CreateFeatureClass(sName, pFields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, "Shape", "")
			ws_CreateShapefile = pNewShpFile
        End If

        Exit Function

ErrHandler:
        ' Resume Next continues with the statement after the one that failed. Execution therefore
        ' carries on, and the function may return Nothing or whatever the later steps produce.
        Resume Next
    End Function

    ''' <summary>
    ''' Creates strName in fws as a simple feature class. Nothing is returned when fws is Nothing or
    ''' when an error occurs, and in the error case a message box shows the description.
    ''' </summary>
    Function ws_CreateShapefile2(ByRef fws As IFeatureWorkspace, ByRef strName As String, ByRef geomType As esriGeometryType, Optional ByRef pFields As IFields = Nothing, Optional ByRef pCLSID As UID = Nothing) As IFeatureClass

		Dim shapefldname As String
		Dim cnt, Indx As Short
		Dim newFLD As IField
		Dim pField As IField
		Dim pFieldEdit As IFieldEdit
		Dim pFieldsEdit As IFieldsEdit
		Dim pGeoDef As IGeometryDef
		Dim pGeoDefEdit As IGeometryDefEdit
		Dim pSpatRef As ISpatialReference

		On Error GoTo ErrHandler

		ws_CreateShapefile2 = Nothing
		If fws Is Nothing Then
			Exit Function
		End If

		' pCLSID is always replaced with the plain Feature class ID, and because it is ByRef the
		' caller's UID variable is overwritten as well.
		pCLSID = Nothing
		pCLSID = New UID
		pCLSID.Value = "esriGeoDatabase.Feature"

		' Both tests check for Nothing. Only then is a one-field set built, holding a "shape"
		' geometry field with an unknown coordinate system.
		If (CBool(pFields Is Nothing)) Or (IsNothing(pFields)) Then
			pFieldsEdit = New Fields
			'  set up geometry def
			pGeoDef = New GeometryDef
			pGeoDefEdit = CType(pGeoDef, IGeometryDefEdit)
			pSpatRef = New UnknownCoordinateSystem
			' set the domain or the projection engine will reset the defaults and you'll get a
			' domain error when you start snapping
			pSpatRef.SetDomain(0, 21474.83645, 0, 21474.83645)
			' With 100000 units per map unit, the 21474.83645 extent equals 2147483645 storage
			' steps, just inside the signed 32-bit range. X and Y coordinates outside 0 to
			' 21474.83645 fall outside this domain.
			pSpatRef.SetFalseOriginAndUnits(0, 0, 100000)

			With pGeoDefEdit
				.GeometryType = geomType
				.GridCount = 1
				' One spatial-index grid level with cells 10 map units wide. M and Z are both
				' switched off regardless of the geometry type.
				.GridSize(0) = 10
				.AvgNumPoints = 2
				.HasM = False
				.HasZ = False
				.SpatialReference = pSpatRef
			End With
			'  create shape field
			pField = New Field
			pFieldEdit = CType(pField, IFieldEdit)
			' shape field's properties are predefined. Other properties can also be set depending
			'  on the field type.
			With pFieldEdit
				.Name = "shape"
				.AliasName = "geometry"
				.Type = esriFieldType.esriFieldTypeGeometry
				.GeometryDef = pGeoDef
			End With

			pFieldsEdit.AddField(pField)
			pFields = pFieldsEdit

		End If
		' When several geometry fields exist, the last one found wins. When there are none,
		' shapefldname stays empty and CreateFeatureClass receives no shape field name.
		For Indx = 0 To pFields.FieldCount - 1
			If pFields.Field(Indx).Type = esriFieldType.esriFieldTypeGeometry Then
				shapefldname = pFields.Field(Indx).Name
			End If
		Next

		' create a shapefile
		ws_CreateShapefile2 = fws.CreateFeatureClass(strName, pFields, pCLSID, Nothing, esriFeatureType.esriFTSimple, shapefldname, "")

		Exit Function

ErrHandler:
		' The error is shown to the user, and the function returns the Nothing set at the start.
		MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
	End Function

	''' <summary>
	''' Works like ws_CreateShapefile2 but accepts an optional spatial reference for the generated
	''' geometry field. If the caller passes pFields, pSpatRef is ignored and the fields are used as
	''' given.
	''' </summary>
	Function ws_createShapefile3(ByRef fws As IFeatureWorkspace, ByRef strName As String, ByRef geomType As esriGeometryType, Optional ByRef pSpatRef As ISpatialReference = Nothing, Optional ByRef pFields As IFields = Nothing, Optional ByRef pCLSID As UID = Nothing) As IFeatureClass

		Dim shapefldname As String
		Dim cnt, Indx As Short
		Dim newFLD As IField
		Dim pField As IField
		Dim pFieldEdit As IFieldEdit
		Dim pFieldsEdit As IFieldsEdit
		Dim pGeoDef As IGeometryDef
		Dim pGeoDefEdit As IGeometryDefEdit
		Dim pSR As ISpatialReference

		On Error GoTo ErrHandler

		ws_createShapefile3 = Nothing
		If fws Is Nothing Then
			Exit Function
		End If

		pCLSID = Nothing
		pCLSID = New UID
		pCLSID.Value = "esriGeoDatabase.Feature"

		If (CBool(pFields Is Nothing)) Or (IsNothing(pFields)) Then
			pFieldsEdit = New Fields
			'  set up geometry def
			pGeoDef = New GeometryDef
			pGeoDefEdit = CType(pGeoDef, IGeometryDefEdit)

            ' Without a caller's spatial reference, the same unknown system and 0 to 21474.83645
            ' domain as in ws_CreateShapefile2 are used.
            If pSpatRef Is Nothing Then
                pSR = New UnknownCoordinateSystem
                ' set the domain or the projection engine will reset the defaults and you'll get a
                ' domain error when you start snapping
                pSR.SetDomain(0, 21474.83645, 0, 21474.83645)
                pSR.SetFalseOriginAndUnits(0, 0, 100000)
            Else
                pSR = pSpatRef
            End If

			With pGeoDefEdit
				.GeometryType = geomType
				.GridCount = 1
				.GridSize(0) = 10
				.AvgNumPoints = 2
				.HasM = False
				.HasZ = False
				.SpatialReference = pSR
			End With
			'  create shape field
			pField = New Field
			pFieldEdit = CType(pField, IFieldEdit)
			' shape field's properties are predefined. Other properties can also be set depending
			'  on the field type.
			With pFieldEdit
				.Name = "shape"
				.AliasName = "geometry"
				.Type = esriFieldType.esriFieldTypeGeometry
				.GeometryDef = pGeoDef
			End With

			pFieldsEdit.AddField(pField)
			pFields = pFieldsEdit

		End If

		' The last geometry field found supplies the shape field name passed to
		' CreateFeatureClass.
		For Indx = 0 To pFields.FieldCount - 1
			If pFields.Field(Indx).Type = esriFieldType.esriFieldTypeGeometry Then
				shapefldname = pFields.Field(Indx).Name
			End If
		Next

		' create a shapefile
		ws_createShapefile3 = fws.CreateFeatureClass(strName, pFields, pCLSID, Nothing, esriFeatureType.esriFTSimple, shapefldname, "")

		Exit Function

ErrHandler:
		MsgBox(Err.Description, MsgBoxStyle.Exclamation, "ArcSWAT")
	End Function


    ''' <summary>
    ''' Removes quotes, then returns the text after the last backslash. For example, "C:\a\dem.tif"
    ''' gives "dem.tif", or "dem" when bNoExtension is set.
    ''' </summary>
    Function ws_filename(ByVal sFilePath As String, Optional ByRef bNoExtension As Boolean = False) As String

		Dim i, s As Short
		Dim w1 As String

		On Error GoTo ErrHandler

		' strip quotes from sFilePath
        sFilePath = RemoveQuotes(sFilePath)

		s = Len(sFilePath)
		For i = s To 1 Step -1
			w1 = Mid(sFilePath, i, 1)
			If w1 = "\" Then
				Exit For
			End If
		Next i

        s = i + 1
        ' i ends at 0 when no backslash is found, so a plain name passes through whole. A trailing
        ' backslash, e.g. "C:\data\", or an empty path gives "".
        If s - 1 = Len(sFilePath) Then
            ws_filename = ""
            Exit Function
        End If

        ws_filename = Mid(sFilePath, s)
        If bNoExtension Then

            Dim j As Short
            Dim sPath As String

            sPath = ws_filename
            j = Len(sPath)
            If (j > 3) Then
                ' Only a three-letter extension is removed, by checking for a dot fourth from the
                ' end. "data.tiff" has "t" in that position and is returned unchanged, while
                ' ".tif" becomes "".
                If Mid(sPath, j - 3, 1) = "." Then
                    If j > 4 Then
                        ws_filename = Mid(sPath, 1, j - 4)
                    Else
                        ws_filename = ""
                    End If
                Else
                    ws_filename = sPath
                End If
            Else
                ws_filename = sPath
            End If
        End If

        Exit Function

ErrHandler:
        ' On error, any name already computed is kept; otherwise the unquoted input path is
        ' returned whole.
        If Len(ws_filename) > 0 Then
            Exit Function
        Else
            ws_filename = sFilePath
        End If
    End Function

    Function ws_fullName(ByRef pDS As IDataset) As String
        Dim sPath As String

        ' A separator is placed between the workspace path and the name when PathName lacks one.
        sPath = System.IO.Path.Combine(pDS.Workspace.PathName, pDS.Name)
        ws_fullName = sPath
    End Function

    ''' <summary>
    ''' Scans back to the last backslash and returns everything before it, so "C:\data\dem.tif"
    ''' gives "C:\data". When there is no backslash, or only one in the first position, the function
    ''' returns Nothing.
    ''' </summary>
    Function ws_fileDir(ByRef sPath As String) As String
        On Error GoTo ErrHandler
        Dim i As Short
        Dim s As String
        Dim w1 As String

        i = Len(sPath)

        Do While i >= 1
            s = Mid(sPath, i, 1)
            If s = "\" Then
                Exit Do
            End If
            i = i - 1
        Loop
        If i > 1 Then
            ws_fileDir = Mid(sPath, 1, i - 1)
        Else
            Exit Function
        End If

        Exit Function
' Errors leave the result as whatever was assigned, normally Nothing.
ErrHandler:
        ' catch error and return
    End Function

    ''' <summary>
    ''' Every call creates a new scratch workspace rather than reusing an earlier one.
    ''' </summary>
    Function ws_ScratchWorkspace() As IWorkspace
        Dim pScratchWSF As IScratchWorkspaceFactory
        Dim pScratchWS As IWorkspace

        pScratchWSF = New ScratchWorkspaceFactory
        pScratchWS = pScratchWSF.CreateNewScratchWorkspace()
        ws_ScratchWorkspace = pScratchWS
    End Function

    ''' <summary>
    ''' Opens the Access database at sOutPath and enumerates its datasets of type eDSType. It
    ''' returns True when one has exactly the name sOutName, compared as a case-sensitive string,
    ''' and False when none matches or the database holds none of that type.
    ''' </summary>
    Function ws_existINgdb(ByRef sOutPath As String, ByRef sOutName As String, ByRef eDSType As esriDatasetType) As Boolean
        Dim pWSF As IWorkspaceFactory
        Dim pFeatWS As IFeatureWorkspace
        Dim pWS As IWorkspace
        Dim pDSName As IDatasetName
        Dim pDSEnum As IEnumDataset
        Dim pDS As IDataset
        Dim pWSName As IWorkspaceName

        pWSF = New AccessWorkspaceFactory
        pWS = pWSF.OpenFromFile(sOutPath, 0)
        pFeatWS = CType(pWS, IFeatureWorkspace)

        ' check Workspace datasets..
        pDS = CType(pWS, IDataset)
        pWSName = CType(pDS.FullName, IWorkspaceName)
        ' Only table, feature class and feature dataset types create a name object. Any other
        ' eDSType leaves pDSName Nothing, the next line raises, and with no handler here the error
        ' reaches the caller.
        If eDSType = esriDatasetType.esriDTTable Then
            pDSName = New TableName
        ElseIf eDSType = esriDatasetType.esriDTFeatureClass Then
            pDSName = New FeatureClassName
        ElseIf eDSType = esriDatasetType.esriDTFeatureDataset Then
            pDSName = New FeatureDatasetName
        End If
        pDSName.Name = sOutName
        pDSName.WorkspaceName = pWSName
        ' The name object only holds sOutName for the comparison. The actual check walks the
        ' workspace's own dataset list.
        pDSEnum = pWS.Datasets(eDSType)

        pDS = pDSEnum.Next
        Do Until pDS Is Nothing
            If pDS.Name = pDSName.Name Then
                ws_existINgdb = True
                Exit Do
            End If
            ws_existINgdb = False
            pDS = pDSEnum.Next
        Loop

        pWSF = Nothing
        pWS = Nothing
        pFeatWS = Nothing
        pWSName = Nothing
        pDSName = Nothing
    End Function

    ''' <summary>
    ''' Creates a new scratch workspace each call. For Access it returns that workspace's PathName
    ''' itself, and for any other type it returns the folder containing it, as found by ws_fileDir.
    ''' </summary>
    Function ws_ScratchWorkspaceDir(Optional ByRef ProIDType As mxeProgIDType = mxeProgIDType.mxeProgIDTypeShape) As String

        Dim pScratchWSF As IScratchWorkspaceFactory
        Dim pScratchWS As IWorkspace

        pScratchWSF = New ScratchWorkspaceFactory
        pScratchWS = pScratchWSF.CreateNewScratchWorkspace()
        If ProIDType = mxeProgIDType.mxeProgIDTypeAccess Then
            ws_ScratchWorkspaceDir = pScratchWS.PathName
        Else
            ws_ScratchWorkspaceDir = ws_fileDir(pScratchWS.PathName)
        End If

        pScratchWSF = Nothing
        pScratchWS = Nothing
    End Function

    ''' <summary>
    ''' Uses the same last-backslash and three-letter-extension rules as ws_filename. On error,
    ''' however, it returns the result assigned so far, which is Nothing if nothing had been
    ''' assigned yet.
    ''' </summary>
    Function ws_ParseForFileName(ByVal sFilePath As String, Optional ByRef bNoExtension As Boolean = False) As String
        Dim i, s As Short
        Dim w1 As String
        On Error GoTo ErrHandler

        '  uSes paths or url..fnd last "\" in filepath

        ' strip quotes from sFilePath
        sFilePath = RemoveQuotes(sFilePath)

        s = Len(sFilePath)
        For i = s To 1 Step -1
            w1 = Mid(sFilePath, i, 1)
            If w1 = "\" Then
                Exit For
            End If
        Next i

        s = i + 1
        If s - 1 = Len(sFilePath) Then
            ws_ParseForFileName = ""
            Exit Function
        End If

        ws_ParseForFileName = Mid(sFilePath, s)
        If bNoExtension Then

            Dim j As Short
            Dim sPath As String

            sPath = ws_ParseForFileName
            j = Len(sPath)
            If (j > 3) Then
                If Mid(sPath, j - 3, 1) = "." Then
                    If j > 4 Then
                        ws_ParseForFileName = Mid(sPath, 1, j - 4)
                    Else
                        ws_ParseForFileName = ""
                    End If
                Else
                    ws_ParseForFileName = sPath
                End If
            Else
                ws_ParseForFileName = sPath
            End If

        End If

        Exit Function
ErrHandler:

    End Function

    ''' <summary>
    ''' Opens a fixed database path through ws_openAccessWorkspace and views the result as a raster
    ''' workspace. Nothing is returned or kept.
    ''' </summary>
    Private Sub ws_topenAccessWorksapce()

		Dim pRasWsEx As IRasterWorkspaceEx
		Dim sPath As String

		sPath = "D:\data\images.mdb"

		pRasWsEx = ws_openAccessWorkspace(sPath)

	End Sub

#End Region

#Region "RasterWorkspace"


    ''' <summary>
    ''' Opens sPath as an Access workspace through the "database" property and views it as
    ''' IRasterWorkspaceEx. There is no handler, so an open failure propagates to the caller.
    ''' </summary>
    Function ras_openAccessWorkspace(ByRef sPath As String) As IRasterWorkspaceEx
        Dim pPropset As IPropertySet
        Dim pWSF As IWorkspaceFactory
        Dim pRasWS As IRasterWorkspaceEx

        pWSF = New AccessWorkspaceFactory
        pPropset = New PropertySet
        pPropset.SetProperty("database", sPath)

        pRasWS = pWSF.Open(pPropset, 0)

        ras_openAccessWorkspace = pRasWS
    End Function

    ''' <summary>
    ''' Chooses the factory from eWSType: a raster folder opened from file, or an Access or file
    ''' geodatabase opened through the "database" property. Any other value returns Nothing and
    ''' leaves bSuccess False.
    ''' </summary>
    Function ras_openWorkspace(ByRef sPath As String, ByRef eWSType As mxeRWSType, Optional ByRef bSuccess As Boolean = False) As IWorkspace
		On Error GoTo ErrHandler

        Dim pPropset As IPropertySet
        Dim pRasWSF As IWorkspaceFactory
        Dim pRasWS As IRasterWorkspace
        Dim pRasWSEx As IRasterWorkspaceEx

        ' Clearing the ByRef flag first means it reads True only after an open has succeeded, and
        ' it stays False when the open raises.
        bSuccess = False

        If eWSType = mxeRWSType.mxeRWSTypeRaster Then

            pRasWSF = New RasterWorkspaceFactory
            pRasWS = pRasWSF.OpenFromFile(sPath, 0)
            ras_openWorkspace = pRasWS
            bSuccess = True

        ElseIf eWSType = mxeRWSType.mxeRWSTypeAccess Then

            pRasWSF = New AccessWorkspaceFactory
            pPropset = New PropertySet
            pPropset.SetProperty("database", sPath)
            pRasWSEx = pRasWSF.Open(pPropset, 0)

            ras_openWorkspace = pRasWSEx
            bSuccess = True

        ElseIf eWSType = mxeRWSType.mxeRWSTypeFGDB Then

            pRasWSF = New FileGDBWorkspaceFactory
            pPropset = New PropertySet
            pPropset.SetProperty("database", sPath)
            pRasWSEx = pRasWSF.Open(pPropset, 0)

            ras_openWorkspace = pRasWSEx
            bSuccess = True
        End If

        pRasWSF = Nothing
        Exit Function

ErrHandler:
        ErrHandler(Err.Number, Err.Description, "mAGUtil", "ras_openworkspace", Nothing)
        ' After ErrHandler has reported the error, the caller gets Nothing, and bSuccess stays
        ' False.
        ras_openWorkspace = Nothing
    End Function


#End Region

End Module
