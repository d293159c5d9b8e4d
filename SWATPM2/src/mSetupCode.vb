Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ADF.CATIDs

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Runtime.InteropServices
Imports OleDb
Module mSetupCode

    ''' <summary>
    ''' Builds the project folder tree, creates the spatial and raster Access databases and resets
    ''' the MasterProgress row. It returns True only after every step succeeds, and False when the
    ''' user declines an overwrite or any error occurs. strSpatDBN and strRasterDBN are ByRef, so
    ''' the caller gets them back without a ".mdb" extension.
    ''' </summary>
    Public Function SetupDirStruct(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, ByRef strWorkDir As String, _
                                      ByRef strSpatDBN As String, ByRef strRasterDBN As String, ByRef strSwatDBN As String) As Boolean

        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        Dim pFileIOPerm As System.Security.Permissions.FileIOPermission
        Dim pFileIOPerm2 As System.Security.Permissions.FileIOPermission
        Dim pFileIOPerm3 As System.Security.Permissions.FileIOPermission
        Dim pFileSystemObject As New Scripting.FileSystemObject
        Dim strNewFolderName As String
        Dim strTempCreateDir As String
        Dim strWatershedDir As String
        Dim strScenariosDir As String
        Dim strDefDir As String
        Dim strTablesInDir As String
        Dim strTablesOutDir As String
        Dim strTxtInOutDir As String
        Dim strWatershedGridDir As String
        Dim strShapeFileDir As String
        Dim strTableDir As String
        Dim strTextDir As String
        Dim strScenarioDir As String
        Dim strTempDir As String
        Dim strSWATAccessDB As String
        Dim strPropertyName As String
        Dim strPropertyValue As Object
        Dim msgresult As Object
        Dim pMasterProgresscursor As ESRI.ArcGIS.Geodatabase.ICursor
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim pMasterProgressRow As ESRI.ArcGIS.Geodatabase.IRow
        Dim pFeatWs As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pSelSet As ESRI.ArcGIS.Geodatabase.ISelectionSet
        Dim pWorkSpace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pTable As ESRI.ArcGIS.Geodatabase.ITable
        Dim pTSTypeTab As ESRI.ArcGIS.Geodatabase.ITable
        Dim pTSTypeFWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pWorkspace2 As ESRI.ArcGIS.Geodatabase.IWorkspace2
        ' Any runtime error from here on, whatever its cause, goes to errHand. That handler
        ' reports a permissions problem and leaves the return value False.
        On Error GoTo errHand

        ' create project file folders
        pFileIOPerm = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, strWorkDir)
        pFileIOPerm.Assert() 'Begin to assert the permission
        If pFileSystemObject.FolderExists(strWorkDir) = False Then
            pFileSystemObject.CreateFolder(strWorkDir)
            System.IO.File.SetAttributes(strWorkDir, IO.FileAttributes.Normal)
        End If
        System.Security.CodeAccessPermission.RevertAssert() 'End the assert and stop overriding the permission

        strNewFolderName = ""
        'string path - parent directory strTempDir is the path for strTempCreateDir
        strTempDir = strWorkDir

        'create watershed subdirectory
        strNewFolderName = strTempDir & "\Watershed"
        strWatershedDir = strNewFolderName
        strWatershedGridDir = strNewFolderName & "\Grid"
        strTempCreateDir = strNewFolderName & "\Temp"
        strShapeFileDir = strNewFolderName & "\Shapes"
        strTableDir = strNewFolderName & "\Tables"
        strTextDir = strNewFolderName & "\text"

        'create scenarios subdirectory
        strNewFolderName = strTempDir & "\Scenarios"
        strScenariosDir = strNewFolderName

        'create Default scenario directory (create scenario)
        strNewFolderName = strScenariosDir & "\Default"
        strDefDir = strNewFolderName
        strScenarioDir = strNewFolderName & "\Scen"
        strTablesInDir = strNewFolderName & "\TablesIn"
        strTablesOutDir = strNewFolderName & "\TablesOut"
        strTxtInOutDir = strNewFolderName & "\TxtInOut"

        'trim extension off of spatialdb name and set full path name

        If FileExtension(strSpatDBN) = "MDB" Then
            strSpatDBN = RemoveExtension(strSpatDBN)
        End If
        strSWATAccessDB = strWorkDir & "\" & strSpatDBN & ".mdb"

        If FileExtension(strRasterDBN) = "MDB" Then
            strRasterDBN = RemoveExtension(strRasterDBN)
        End If
        ' strPropertyValue is reused as the raster database path, and strPropertyName below as
        ' prompt text.
        strPropertyValue = strWorkDir & "\" & strRasterDBN & ".mdb"

        ' When both databases exist the prompt offers only Yes and No, and both files are deleted.
        ' When just one exists, only that file is deleted before both are created.
        If pFileSystemObject.FileExists(CStr(strPropertyValue)) And pFileSystemObject.FileExists(strSWATAccessDB) Then
            'make sure mdb should be overwritten
            strPropertyName = strSWATAccessDB & " and " & strPropertyValue & " already exist. Do you want to overwrite them?"
            msgresult = MsgBox(strPropertyName, MsgBoxStyle.YesNo, "Spatial Database Files Already Exist")
            Select Case msgresult
                Case MsgBoxResult.Yes
                    pFileSystemObject.DeleteFile(CStr(strPropertyValue))
                    pFileSystemObject.DeleteFile(strSWATAccessDB)
                    WS_CreateAccessDatabase(strWorkDir, strRasterDBN, True)
                    WS_CreateAccessDatabase(strWorkDir, strSpatDBN, True)
                Case MsgBoxResult.No
                    SetupDirStruct = False
                    Exit Function
            End Select
        ElseIf pFileSystemObject.FileExists(strSWATAccessDB) Then
            'make sure mdb should be overwritten
            strPropertyName = strSWATAccessDB & " already exists. Do you want to overwrite it?"
            msgresult = MsgBox(strPropertyName, MsgBoxStyle.YesNoCancel, "Spatial Database File Exists")
            Select Case msgresult
                Case MsgBoxResult.Yes
                    pFileSystemObject.DeleteFile(strSWATAccessDB, True)
                    WS_CreateAccessDatabase(strWorkDir, strSpatDBN, True)
                    WS_CreateAccessDatabase(strWorkDir, strRasterDBN, True)
                Case MsgBoxResult.No, MsgBoxResult.Cancel
                    SetupDirStruct = False
                    Exit Function
            End Select
        ElseIf pFileSystemObject.FileExists(CStr(strPropertyValue)) Then
            'make sure mdb should be overwritten
            strPropertyName = strPropertyValue & " already exists. Do you want to overwrite it?"
            msgresult = MsgBox(strPropertyName, MsgBoxStyle.YesNoCancel, "Spatial Database File Exists")
            Select Case msgresult
                Case MsgBoxResult.Yes
                    pFileSystemObject.DeleteFile(CStr(strPropertyValue), True)
                    WS_CreateAccessDatabase(strWorkDir, strSpatDBN, True)
                    WS_CreateAccessDatabase(strWorkDir, strRasterDBN, True)
                Case MsgBoxResult.No, MsgBoxResult.Cancel
                    SetupDirStruct = False
                    Exit Function
            End Select
        Else
            'if mdb does not exist then write it
            WS_CreateAccessDatabase(strWorkDir, strRasterDBN, True)
            WS_CreateAccessDatabase(strWorkDir, strSpatDBN, True)
        End If

        'Check if old project files exist
        'Delete everything that exists so don't get mixed up with different versions
        pFileIOPerm2 = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, strWatershedDir)
        pFileIOPerm2.Assert()
        ' This wipe runs after the database overwrite prompts above, so an answer of No there
        ' leaves the Watershed and Scenarios trees as they are.
        If pFileSystemObject.FolderExists(strWatershedDir) = True Then 'Check to see if the Watershed directory exists
            DeleteFolder((strWatershedDir)) 'Delete everything under Watershed directory
        End If
        System.Security.CodeAccessPermission.RevertAssert()
        '---------------
        pFileIOPerm3 = New System.Security.Permissions.FileIOPermission(System.Security.Permissions.FileIOPermissionAccess.AllAccess, strScenariosDir)
        pFileIOPerm3.Assert()
        If pFileSystemObject.FolderExists(strScenariosDir) = True Then 'Check to see if the Scenarios directory exists
            DeleteFolder((strScenariosDir)) 'Delete everything under Scenarios directory
        End If
        System.Security.CodeAccessPermission.RevertAssert()


        'check if watershed directory exists, if needed create it
        If pFileSystemObject.FolderExists(strWatershedDir) = False Then
            ' FileSystemObject.CreateFolder does not make missing parents. Each parent (Watershed,
            ' Scenarios, Default) must be created before its children below, so keep this order.
            pFileSystemObject.CreateFolder(strWatershedDir)
            System.IO.File.SetAttributes(strWatershedDir, IO.FileAttributes.Normal)
        End If


        'check if watershed/grid directory exists, if needed create it

        If pFileSystemObject.FolderExists(strWatershedGridDir) = False Then
            pFileSystemObject.CreateFolder(strWatershedGridDir)
            System.IO.File.SetAttributes(strWatershedGridDir, IO.FileAttributes.Normal)
        End If

        'check if watershed/temp directory exists, if needed create it

        If pFileSystemObject.FolderExists(strTempCreateDir) = False Then
            pFileSystemObject.CreateFolder(strTempCreateDir)
            System.IO.File.SetAttributes(strTempCreateDir, IO.FileAttributes.Normal)
        End If


        'check if watershed/shapes directory exists, if needed create it

        If pFileSystemObject.FolderExists(strShapeFileDir) = False Then
            pFileSystemObject.CreateFolder(strShapeFileDir)
            System.IO.File.SetAttributes(strShapeFileDir, IO.FileAttributes.Normal)
        End If

        'check if watershed/tables directory exists, if needed create it

        If pFileSystemObject.FolderExists(strTableDir) = False Then
            pFileSystemObject.CreateFolder(strTableDir)
            System.IO.File.SetAttributes(strTableDir, IO.FileAttributes.Normal)
        End If

        'check if watershed/txt files directory exists, if needed create it

        If pFileSystemObject.FolderExists(strTextDir) = False Then
            pFileSystemObject.CreateFolder(strTextDir)
            System.IO.File.SetAttributes(strTextDir, IO.FileAttributes.Normal)
        End If

        'check if scenarios directory exists, if needed create it

        If pFileSystemObject.FolderExists(strScenariosDir) = False Then
            pFileSystemObject.CreateFolder(strScenariosDir)
            System.IO.File.SetAttributes(strScenariosDir, IO.FileAttributes.Normal)
        End If

        'check if scenario directory exists, if needed create it

        If pFileSystemObject.FolderExists(strDefDir) = False Then
            pFileSystemObject.CreateFolder(strDefDir)
            System.IO.File.SetAttributes(strDefDir, IO.FileAttributes.Normal)
        End If

        'check if strScenarioDir directory exists, if needed create it

        If pFileSystemObject.FolderExists(strScenarioDir) = False Then
            pFileSystemObject.CreateFolder(strScenarioDir)
            System.IO.File.SetAttributes(strScenarioDir, IO.FileAttributes.Normal)
        End If

        'check if tablesin directory exists, if needed create it

        If pFileSystemObject.FolderExists(strTablesInDir) = False Then
            pFileSystemObject.CreateFolder(strTablesInDir)
            System.IO.File.SetAttributes(strTablesInDir, IO.FileAttributes.Normal)
        End If

        'check if tablesout directory exists, if needed create it

        If pFileSystemObject.FolderExists(strTablesOutDir) = False Then
            pFileSystemObject.CreateFolder(strTablesOutDir)
            System.IO.File.SetAttributes(strTablesOutDir, IO.FileAttributes.Normal)
        End If

        'check if txtinout files directory exists, if needed create it

        If pFileSystemObject.FolderExists(strTxtInOutDir) = False Then
            pFileSystemObject.CreateFolder(strTxtInOutDir)
            System.IO.File.SetAttributes(strTxtInOutDir, IO.FileAttributes.Normal)
        End If

        'Copy the SWAT database to the project directory
        If strSwatDBN = strWorkDir & "\SWAT2012.mdb" Then 'Only if its the default
            If pFileSystemObject.FileExists(strWorkDir & "\SWAT2012.mdb") = False Then
                pFileSystemObject.CopyFile(strSWATAppPath & "\Databases\SWAT2012.mdb", strWorkDir & "\SWAT2012.mdb")
            End If
        End If

        WriteProjectKey(strSWATAccessDB)

        'Set project name in ArcMap title
        pApp.Caption = strSWATAccessDB

        'write progress to progress table
        'check if progress table exists
        'first open SWATAccess database as a featureworkspace object
        pWorkSpace = WS_openAccessWorkspace(strSWATAccessDB)
        pFeatWs = pWorkSpace
        pWorkspace2 = pWorkSpace

        If Not pWorkspace2.NameExists(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable, "MasterProgress") Then
            'define new table
            pFields = New ESRI.ArcGIS.Geodatabase.Fields
            pFieldsEdit = pFields
            CreateSeriesTable(pFieldsEdit, "WorkDir", 50 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "OutputGDB", 15 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "RasterGDB", 15 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "SwatGDB", 50 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "WshdGrid", 6 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "ClipDemGrid", 6 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "SoilOption", 4 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "NumLuClasses", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
            CreateSeriesTable(pFieldsEdit, "DoneWSDDel", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
            CreateSeriesTable(pFieldsEdit, "DoneSoilLand", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
            CreateSeriesTable(pFieldsEdit, "DoneWeather", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
            CreateSeriesTable(pFieldsEdit, "DoneModelSetup", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
            CreateSeriesTable(pFieldsEdit, "DoneModelRun", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger)
            CreateSeriesTable(pFieldsEdit, "OID", 10, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID)
            CreateSeriesTable(pFieldsEdit, "MGT1_Checked", 1, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
            CreateSeriesTable(pFieldsEdit, "ArcSWAT_V_Create", 3 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            ' 3 * 4 = 12 is exactly the length of the version text "2012.10_7.26" written into
            ' this field and the next by the two ArcSWAT_V_* writes below, so a longer version
            ' string would need a wider field here.
            CreateSeriesTable(pFieldsEdit, "ArcSWAT_V_Curr", 3 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)
            CreateSeriesTable(pFieldsEdit, "AccessExePath", 50 * 4, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString)

            ' pUID is only set in this branch. The TimeSeries CreateTable call reuses it, so it is
            ' Nothing there whenever MasterProgress already existed.
            pUID = New ESRI.ArcGIS.esriSystem.UID
            pUID.Value = "esriGeodatabase.Row.1"
            pTable = pFeatWs.CreateTable("MasterProgress", pFields, pUID, Nothing, "Default")
            pMasterProgressRow = pTable.CreateRow
        Else
            ' An existing MasterProgress table must already hold a row. Only the first row
            ' returned is overwritten, and with no row NextRow gives Nothing and the assignments
            ' below raise into errHand.
            pTable = pFeatWs.OpenTable("MasterProgress")
            pMasterProgresscursor = pTable.Search(Nothing, False)
            pMasterProgressRow = pMasterProgresscursor.NextRow
            pMasterProgresscursor = Nothing
        End If

        ' Every setup value is reset and every Done flag is zeroed. A rerun of setup therefore
        ' marks all later steps as not done, for a new row and a reused row alike.
        pMasterProgressRow.Value(pTable.FindField("WorkDir")) = strWorkDir
        pMasterProgressRow.Value(pTable.FindField("OutputGDB")) = strSpatDBN
        pMasterProgressRow.Value(pTable.FindField("RasterGDB")) = strRasterDBN
        pMasterProgressRow.Value(pTable.FindField("SwatGDB")) = strSwatDBN
        pMasterProgressRow.Value(pTable.FindField("WshdGrid")) = ""
        pMasterProgressRow.Value(pTable.FindField("ClipDemGrid")) = ""
        pMasterProgressRow.Value(pTable.FindField("SoilOption")) = ""
        ' Double zero is written into integer fields, and the field converts it.
        pMasterProgressRow.Value(pTable.FindField("NumLuClasses")) = 0.0
        pMasterProgressRow.Value(pTable.FindField("DoneWSDDel")) = 0.0
        pMasterProgressRow.Value(pTable.FindField("DoneSoilLand")) = 0.0
        pMasterProgressRow.Value(pTable.FindField("DoneWeather")) = 0.0
        pMasterProgressRow.Value(pTable.FindField("DoneModelSetup")) = 0.0
        pMasterProgressRow.Value(pTable.FindField("DoneModelRun")) = 0.0
        pMasterProgressRow.Value(pTable.FindField("ArcSWAT_V_Create")) = "2012.10_7.26"
        pMasterProgressRow.Value(pTable.FindField("ArcSWAT_V_Curr")) = "2012.10_7.26"
        pMasterProgressRow.Value(pTable.FindField("AccessExePath")) = ""
        pMasterProgressRow.Store()

        'Save Project Setup by adding TimeSeries table if it doesn't exist, and Clearing it if it does

        If Not pWorkspace2.NameExists(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTTable, "TimeSeries") Then
            'define new table
            pFields = New ESRI.ArcGIS.Geodatabase.Fields
            pFieldsEdit = pFields
            CreateSeriesTable(pFieldsEdit, "OBJECTID", 5, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID)
            CreateSeriesTable(pFieldsEdit, "FeatureID", 5, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
            CreateSeriesTable(pFieldsEdit, "TSTypeID", 5, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger)
            CreateSeriesTable(pFieldsEdit, "TSDateTime", 5, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate)
            CreateSeriesTable(pFieldsEdit, "TSValue", 5, ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble)

            pFeatWs.CreateTable("TimeSeries", pFields, pUID, Nothing, "Default")
        Else
            pTable = pFeatWs.OpenTable("TimeSeries")
            ' A Nothing filter deletes every row, so an existing TimeSeries table is emptied
            ' rather than recreated.
            pTable.DeleteSearchedRows(Nothing)
        End If

        'copy TSType from SWAT database to SWATAccess database

        If strSwatDBN <> "" Then
            gx_ErrorLine = "Set pTSTypeFWS = WS_OpenAccessDatabase(strSWATDBN)) "
            pTSTypeFWS = WS_OpenAccessDatabase(Trim(strSwatDBN))
            gx_ErrorLine = "Set pTSTypeTab = pTSTypeFWS.OpenTable"
            pTSTypeTab = pTSTypeFWS.OpenTable("TSType")
            If Not (pTSTypeTab Is Nothing) Then
                gx_ErrorLine = "Set pSelset=pFsel.selectionset"
                ' A Nothing query selects every row, so the whole TSType table is exported into
                ' the spatial database.
                pSelSet = pTSTypeTab.Select(Nothing, ESRI.ArcGIS.Geodatabase.esriSelectionType.esriSelectionTypeIDSet, _
                            ESRI.ArcGIS.Geodatabase.esriSelectionOption.esriSelectionOptionNormal, Nothing)
                gx_ErrorLine = "Set pTsTypeTab=mutil.Table_ExportToTable..."
                pTSTypeTab = Table_ExportToTable(gxdic.Item(mshPersist.ePST_CurProc), pTSTypeTab, strSWATAccessDB, "TSType", pSelSet, mshWS_PROGIDTYPE.eAccessworkspacefactory)
            End If
        End If

        'copy text files from lib directory to project directory
        pFileSystemObject.CopyFile(strSWATAppPath & "\Databases\CropLu.txt", strTextDir & "\CropLu.txt", True)
        pFileSystemObject.CopyFile(strSWATAppPath & "\Databases\UrbanLu.txt", strTextDir & "\UrbanLu.txt", True)

        'save variables and paths in project setup dictionary
        saveVariantToDictionary(gxdic, mshPersist.ePST_ProjectSetupIsDirty, True)

        saveVariantToDictionary(gxdic, mshPersist.ePST_txtOpenpath, strWorkDir)
        saveVariantToDictionary(gxdic, mshPersist.ePST_txtSWATGDB, strSwatDBN)
        saveVariantToDictionary(gxdic, mshPersist.ePST_txtOutGDB, strSpatDBN)
        saveVariantToDictionary(gxdic, mshPersist.ePST_cboFtrDSN, strRasterDBN)
        saveVariantToDictionary(gxdic, mshPersist.ePST_dirSDEWS, strSWATAccessDB)
        saveVariantToDictionary(gxdic, mshPersist.ePST_dirGrid, strWatershedGridDir)
        saveVariantToDictionary(gxdic, mshPersist.ePST_dirShape, strShapeFileDir)
        saveVariantToDictionary(gxdic, mshPersist.ePST_dirText, strTextDir)
        saveVariantToDictionary(gxdic, mshPersist.ePST_dirTextInOut, strTxtInOutDir)
        saveVariantToDictionary(gxdic, mshPersist.ePST_WSDToolIsDirty, False)

        SetupDirStruct = True
        Exit Function


' The message always blames permissions, but this handler receives every error in the function.
' The function returns False because nothing sets it to True on this path.
errHand:
        MsgBox("You do not have proper permissions to create a SWAT project in this folder. Please choose another folder or have your administrator modify the permissions.", MsgBoxStyle.Exclamation, "ArcSWAT")

    End Function

    ''' <summary>
    ''' Upgrades the project input database on cnSwatInput. Each table step runs only when the
    ''' column its upgrade adds is absent, so a second run skips finished tables. The final UPDATE
    ''' MasterProgress (the version stamp) is written even when intSetupDone is not 1. An exception
    ''' shows a message and skips the remaining steps and the stamp.
    ''' </summary>
    Public Sub UpdateDatabase(ByRef intSetupDone As Integer, ByRef intMgt1Check As Integer)
        Try
            Dim ada As OleDbDataAdapter
            Dim SelectCmd As OleDbCommand
            If intSetupDone = 1 Then
                '5.  hru.dat
                SelectCmd = New OleDbCommand("SELECT * FROM hru;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                Dim table As New DataTable
                ' Only the column set is used. Fill also loads every row of the table.
                ada.Fill(table)
                If table.Columns.Contains("DIS_STREAM") = False Then
                    UpdateHruTableTo_V212()
                End If

                '6.  bsn.dat
                SelectCmd = New OleDbCommand("SELECT * FROM bsn;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("DORM_HR") = False Then
                    UpdateBSNTableto_V212()
                End If

                '11. rte.dat
                SelectCmd = New OleDbCommand("SELECT * FROM rte;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("ICANAL") = False Then
                    UpdateRteTableTo_V212()
                End If

                '13. mgt.dat
                SelectCmd = New OleDbCommand("SELECT * FROM mgt2;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("PST_DEP") = False Then
                    UpdateMgt2TableTo_V212()
                End If

                '15. mgt1.dat
                If intMgt1Check = 0 Then
                    CheckMgt1_HUSC()
                End If
            End If

            SelectCmd = New OleDbCommand("UPDATE MasterProgress SET ArcSWAT_V_Curr = '2012.10_7.26';", cnSwatInput)
            SelectCmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub

    ''' <summary>
    ''' Upgrades a 2005 or 2009 project input database. Each step is gated on a column its upgrade
    ''' adds, as in UpdateDatabase. An error stops all later steps and the version stamp.
    ''' </summary>
    Public Sub UpdateDatabase2005_2009(ByRef intSetupDone As Integer, ByRef intMgt1Check As Integer)
        Try
            Dim ada As OleDbDataAdapter
            Dim SelectCmd As OleDbCommand
            If intSetupDone = 1 Then

                'Update Input Database from version 2005 to 2012
                '4. fig.fig
                'N/A

                '7. cio
                SelectCmd = New OleDbCommand("SELECT * FROM cio;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                Dim table As New DataTable
                ada.Fill(table)
                If table.Columns.Contains("DEPFILE") = False Then
                    UpdateCioTable_V2x()
                End If
                ' All four cio checks read the same table, filled once before any update runs. A
                ' 2005 database lacking all four columns therefore gets every step, in the order
                ' V2x, 2005To2009, 93_6, 93_7, and that order must be kept.
                If table.Columns.Contains("ISOL") = False Then
                    UpdateCioTable_2005To2009()
                End If
                If table.Columns.Contains("IHUMUS") = False Then
                    UpdateCioTable_2009_93_6()
                End If
                If table.Columns.Contains("ISNOW") = False Then
                    UpdateCioTable_2009_93_7()
                End If

                '9.  hru.dat 
                SelectCmd = New OleDbCommand("SELECT * FROM hru;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("EVPOT") = False Then
                    UpdateHruTable_2005To2009()
                End If
                If table.Columns.Contains("CF") = False Then
                    UpdateHruTable_2009_93_7()
                End If

                '10. .gw
                SelectCmd = New OleDbCommand("SELECT * FROM gw;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("LAT_ORGN") = False Then
                    UpdateGWTable_2009_93_7()
                End If

                '11. .sub
                SelectCmd = New OleDbCommand("SELECT * FROM sub;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                'Can not update from 2005 to 2009 due to changes that affects weather inputs.

                If table.Columns.Contains("SUBSNOW") = False Then
                    UpdateSubTable_2009_93_7()
                End If

                '12. .swq
                SelectCmd = New OleDbCommand("SELECT * FROM chm;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("PPERCO_SUB1") = False Then
                    UpdateChmTable_2009_93_7()
                End If

                '13. bsn.dat
                SelectCmd = New OleDbCommand("SELECT * FROM bsn;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("VCRIT") = False Then
                    UpdateBSNTable_2005To2009()
                End If
                If table.Columns.Contains("BFLO_DIST") = False Then
                    UpdateBSNTable_2009_93_5To2009_93_6()
                End If

                '15. rte.dat
                SelectCmd = New OleDbCommand("SELECT * FROM rte;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("CH_SIDE") = False Then
                    UpdateRteTable_2005To2009()
                End If


                '16. mgt.dat
                SelectCmd = New OleDbCommand("SELECT * FROM mgt2;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                ' The OP_NUM pass runs only together with the 2005 to 2009 mgt2 update, straight
                ' after it.
                If table.Columns.Contains("IRR_SALT") = False Then
                    UpdateMgt2Table_2005To2009()
                    UpdateMgt2_OP_NUM()
                End If
                ' IRR_SC is tested against the table as read before the 2005 update above ran. A
                ' 2005 table therefore takes both steps in turn.
                If table.Columns.Contains("IRR_SC") = False Then
                    UpdateMgt2Table_2009_93_5To2009_93_6()
                End If

                '18.
                SelectCmd = New OleDbCommand("SELECT * FROM mgt1;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("CN_SLOPE") = False Then
                    UpdateMgt1Table_2005To2009()
                End If


                If intMgt1Check = 0 Then
                    '19
                    CheckMgt1_HUSC()
                End If

                '21. (.wwq)
                SelectCmd = New OleDbCommand("SELECT * FROM wwq;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("CHLA_SUBCO") = False Then
                    UpdateWwqTable_2005To2009()
                End If

                '23. pnd.dat
                SelectCmd = New OleDbCommand("SELECT * FROM pnd;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("PNDEVCOEFF") = False Then
                    UpdatePndTable_2005To2009()
                End If
                If table.Columns.Contains("PND_D50") = False Then
                    UpdatePndTable_2009_93_7()
                End If

                '24. res.dat
                SelectCmd = New OleDbCommand("SELECT * FROM res;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("EVRSV") = False Then
                    UpdateResTable_2005To2009()
                End If

                'Conversion from 2009_93_6 to 2009_93_7 supported only in 2009.93_6
                If Left(strArcSWAT_V_Curr, 4) = "2009" Then

                    'Update Input Database from 2009_93_6 to 2009_93_7

                    '25. sep tables
                    SelectCmd = New OleDbCommand("SELECT * FROM sep;", cnSwatInput)
                    ada = New OleDbDataAdapter
                    ada.SelectCommand = SelectCmd
                    table = New DataTable
                    ada.Fill(table)
                    If table.Columns.Contains("ISEP_OPT") = False Then
                        MsgBox("The 'SEP' table in your current SWAT project database is not compatible with " & _
                        "ArcSWAT 200.93.6 and the latest version of swat2009.  You must save a copy of your old 'SEP' table, " & _
                        "and then re-create the 'SEP' tables from the 'Write Input Tables'/'Write Septic Data' menu item  before proceeding. " & _
                        "SWAT2009 willnot run unless the 'SEP' table and inputs are updated.", _
                        MsgBoxStyle.Information, "ArcSWAT")
                    End If

                End If
            End If
            ' The stamp is written whether or not any table needed changes.
            SelectCmd = New OleDbCommand("UPDATE MasterProgress SET ArcSWAT_V_Curr = '2012.10_7.26';", cnSwatInput)
            SelectCmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub

    ''' <summary>
    ''' Upgrades the parameter database on cnSwatParam. The crop and OpSchedules steps are gated on
    ''' BM_DIEOFF and PST_DEP, but the range updates between them run on every call.
    ''' </summary>
    Public Sub UpdateSWATDatabase()
        Try
            'Update SWAT database from version 2009_93_7 to 2012_10 
            '2.  crop
            Dim SelectCmd As New OleDbCommand("SELECT * FROM crop;", cnSwatParam)
            Dim ada As New OleDbDataAdapter
            ada.SelectCommand = SelectCmd
            Dim table As New DataTable
            ada.Fill(table)
            If table.Columns.Contains("BM_DIEOFF") = False Then
                UpdateCropTableTo_V212("crop")
            End If

            '3.  cropdefault
            SelectCmd = New OleDbCommand("SELECT * FROM cropdefault;", cnSwatParam)
            ada = New OleDbDataAdapter
            ada.SelectCommand = SelectCmd
            table = New DataTable
            ada.Fill(table)
            If table.Columns.Contains("BM_DIEOFF") = False Then
                UpdateCropTableTo_V212("cropdefault")
            End If

            '4. croprng
            UpdateCropRng()

            '5. hruRng
            UpdateHruRng()

            '6. Bsn.rng
            UpdateBsnRng()

            '11. rte.rng
            UpdateRteRng()

            '13
            'update to 2005 # scheduled operations is longer than 2009_93_7.  This update will provide for more space.

            UpdateMgt2Range()

            '15  
            'update to 2005 data must be in place prior to updating the operations schedule table.

            SelectCmd = New OleDbCommand("SELECT * FROM OpSchedules;", cnSwatParam)
            ada = New OleDbDataAdapter
            ada.SelectCommand = SelectCmd
            table = New DataTable
            ada.Fill(table)
            If table.Columns.Contains("PST_DEP") = False Then
                UpdateOpSchedulesTo_V215()
            End If


        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub

    ''' <summary>
    ''' Brings the parameter database from 2005 to 2009. It also copies missing septic and operation
    ''' range tables from the application's swat2009.mdb into sSwatGDBName. An error shows a message
    ''' and skips all later steps.
    ''' </summary>
    Public Sub UpdateSWATDatabase_2009(ByVal sSwatGDBName As String)
        Try
            Dim SelectCmd As OleDbCommand
            Dim ada As OleDbDataAdapter
            Dim table As DataTable
            'Update SWAT database from version 2005 to 2009
            'update SWAT ranges table
            'trop.rng  (2009 version did not introduce changes.)
            'crop.rng  (2009 version did not introduce changes.)
            '2. hru.rng
            UpdateHruRng_2009()

            '3.  gw.rng
            UpdateGwRng_2009_93_7()

            '4.  swq.rng
            UpdateChmRng_2009_93_7()


            '5  bsn.rng
            UpdateBsnRng_2009()

            '9.  rte.rng
            UpdateRteRng_2009()

            '10 mgt.rng
            UpdateMgt2Range_2009()

            '11  wwq.rng
            UpdateWqwRng_2009()

            '14  pnd.rng
            UpdatePndRng_2009()

            '15  res.rng
            UpdateResRng_2009()

            'I. Operations Tables
            'fert.dat - 2009_93_7 to 2009_93_6: no changes made
            '1. mgt.sch added two new operations for use with urban seeding

            'update to 2005 data must be in place prior to updating the operations schedule table.
            SelectCmd = New OleDbCommand("SELECT * FROM OpSchedules;", cnSwatParam)
            ada = New OleDbDataAdapter
            ada.SelectCommand = SelectCmd
            table = New DataTable
            ada.Fill(table)
            If table.Columns.Contains("IRR_SALT") = False Then
                UpdateOpSchedules_2005To2009()
                UpdateOpSch_OP_NUM()
            End If

            ' Like the mgt2 checks in UpdateDatabase2005_2009, this tests the columns as they were
            ' before the 2005 update ran. A 2005 table takes both steps, and the OP_NUM pass sits
            ' between them.
            If table.Columns.Contains("IRR_SC") = False Then
                UpdateOpSchedules_2009_93_5To2009_93_6()
            End If
            'Missing operation number 54.
            'No basis exists for generating new irrigation scedule for that operation
            'Therefore, no changes to opschedules table.

            'update Input GDB table hrus if it exist. (Table only exist when running SWAT AddinProjToNewVer)
            If AccessTableExistsPM(cnSwatInput, "hrus") = True Then
                SelectCmd = New OleDbCommand("SELECT * FROM hrus;", cnSwatInput)
                ada = New OleDbDataAdapter
                ada.SelectCommand = SelectCmd
                table = New DataTable
                ada.Fill(table)
                If table.Columns.Contains("HRU_GIS") = False Then
                    UpdateHrus_2005To2009()
                End If
            End If

            'update the old SWAT project to add missing tables (this is becuase the project was setup with version previous to 2009.93.6)
            'a. septwq tables
            Using sourceCon As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strSWATAppPath & "Databases\swat2009.mdb")
            sourceCon.Open()
            ' Doubling single quotes keeps the path a valid Jet string literal inside IN '...'.
            ' For example, C:\a'b\SWAT.mdb becomes C:\a''b\SWAT.mdb.
            Dim sSafeGDBName As String = Replace(sSwatGDBName, "'", "''")

            ' The existence test runs on cnSwatParam, while the copy writes into sSwatGDBName
            ' through sourceCon. Both must name the same parameter database. Only missing tables
            ' are copied, so existing ones are never replaced.
            If AccessTableExistsPM(cnSwatParam, "septwq") = False Then
                SelectCmd = New OleDbCommand("SELECT septwq.* INTO septwq IN '" & sSafeGDBName & "' FROM septwq;", sourceCon)
                SelectCmd.ExecuteNonQuery()
            End If
            If AccessTableExistsPM(cnSwatParam, "septwqdefault") = False Then
                SelectCmd = New OleDbCommand("SELECT septwqdefault.* INTO septwqdefault IN '" & sSafeGDBName & "' FROM septwqdefault;", sourceCon)
                SelectCmd.ExecuteNonQuery()
            End If
            If AccessTableExistsPM(cnSwatParam, "septwqrng") = False Then
                SelectCmd = New OleDbCommand("SELECT septwqrng.* INTO septwqrng IN '" & sSafeGDBName & "' FROM septwqrng;", sourceCon)
                SelectCmd.ExecuteNonQuery()
            End If
            If AccessTableExistsPM(cnSwatParam, "seprng") = False Then
                SelectCmd = New OleDbCommand("SELECT seprng.* INTO seprng IN '" & sSafeGDBName & "' FROM seprng;", sourceCon)
                SelectCmd.ExecuteNonQuery()
            End If
            'b. ops.rng table
            If AccessTableExistsPM(cnSwatParam, "opsrng") = False Then
                SelectCmd = New OleDbCommand("SELECT opsrng.* INTO opsrng IN '" & sSafeGDBName & "' FROM opsrng;", sourceCon)
                SelectCmd.ExecuteNonQuery()
            End If
            ' The new tables are already written, so the source connection is no longer needed.
            sourceCon.Close()
            End Using
            'The following closing and opening of the cnSwatParam access db connection is to get the new db table schema to be recognized.
            'Its hit and miss (sometimes a problem, other times not).
            cnSwatParam.Close()
            cnSwatParam.Open()

            UpdateSepRng_2009()
            UpdateSeptWqRng_2009()

        Catch ex As Exception
            MsgBox(ex.Message & ": Unable to update database to SWAT2009.", MsgBoxStyle.Information, "ArcSWAT")
        End Try
    End Sub

End Module
