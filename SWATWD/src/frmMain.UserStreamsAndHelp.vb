' Lets the user load a predefined stream network, either a polyline feature class picked on disk
' or a feature layer already in the map, and routes context help for the watershed delineation
' form. Loading resets the delineation state first, then checks the chosen feature class for a
' projection and a fixed field layout. It copies the class into the output geodatabase as WDREACH
' and shows it as a "Reach" layer. The mouse-enter handlers each rebuild ContextMenu1 with the
' single shared m_HelpItem, whose click handler opens or reuses the help window.
#Region "Option Statements"
Option Strict Off
Option Explicit On
#End Region

#Region "Imports Statements"
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System
Imports System.IO
#End Region

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Class Member Declarations"
#End Region

    ''' <summary>
    ''' Resets earlier delineation results, asks whether the streams come from disk or from the map,
    ''' validates the chosen feature class and copies it into the output geodatabase. Only a path
    ''' that gets through every check reaches the shared tail, which stores the source path and
    ''' enables cmdStream.
    ''' </summary>
    Private Sub cmdOpenSt_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenSt.Click
        ' ststr is set only when txtUserSt already holds a path. Otherwise it stays Nothing, which
        ' VB compares as an empty string, so the loop below then matches only layers with an empty
        ' name.
        Dim ststr As String
        ' Any runtime error below jumps to ErrHandler, which reports it and shows the main form
        ' again, since the form may be hidden at that point.
        On Error GoTo ErrHandler
        GC.Collect()
        If txtUserSt.Text <> "" Then
            ststr = "WDREACH"
        End If
        ' Passes the project's raster grid workspace and file geodatabase workspace, each opened
        ' here by ws_openWorkspace, to RemoveLuLayers.
        mSWMain.RemoveLuLayers(m_pMxDoc, mAGUtil.ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mAGUtil.mxeWSType.mxeWSTypeRaster), mAGUtil.ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mAGUtil.mxeWSType.mxeWSTypeFGDB))
        mSWMain.ResetMasterProgress_NewReclass(mSWGlobal.m_wsnOutGDB)
        ' Loading new streams invalidates any earlier delineation, so the watershed is marked as
        ' not done. The call below enables only the first three procedure flags.
        bWshdDone = False
        EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)
        ' Stored outlet and subbasin counts go back to zero and the labels lose their numbers, so
        ' figures from an earlier run are not shown against the new streams.
        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, 0)
        persistvar(gxdic, mxePST.ePST_ntmNumSubs, 0)
        lblOutlets.Text = "Number of Outlets: "
        lblSubs.Text = "Number of Subbasins: "
        Dim pEnumLayer As IEnumLayer
        ' The second argument True makes the enumeration recursive, so layers nested inside group
        ' layers are visited as well.
        pEnumLayer = m_pMap.Layers(Nothing, True)
        'reset enumerator
        pEnumLayer.Reset()

        'cycle through layers, deleting the ones with the user streams name
        Dim pTmpLayer As ILayer
        pTmpLayer = pEnumLayer.Next
        ' Drops every map layer named WDREACH, so that loading again does not leave an older copy
        ' of the user streams in the map.
        While Not pTmpLayer Is Nothing
            If pTmpLayer.Name = ststr Then
                m_pMap.DeleteLayer(pTmpLayer)
            End If
            pTmpLayer = pEnumLayer.Next
        End While

        ' The main form is hidden while the choice dialog is up. The branch below reads the user's
        ' choice from gxe_loadDataSelected.
        frmMainForm.Hide()
        dialogBoxSetting(mxeDlg.mxeDlg_openDataset, "Open User Streams", "Select Option", mxeListBox.mxeListBox_selectSingle)
        ShowForm(frmDialogBox.DefInstance, 1, Me)

        ' Disk branch: the user browses for a feature class with the catalog dialog.
        If gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_disk Then
            Dim pGxDialog As IGxDialog
            Dim pFilter As IGxObjectFilter

            pGxDialog = New GxDialog
            ' The filter lets the dialog list only polyline feature classes.
            pFilter = New GxFilterPolylineFeatureClasses
            pGxDialog.ObjectFilter = pFilter

            Dim pEnum As IEnumGxObject
            Dim pGxDataset As IGxDataset
            Dim pGxObj As IGxObject
            Dim pFC As IFeatureClass
            Dim pGeoDataset As IGeoDataset
            Dim pDataset As IDataset
            Dim pName As IDatasetName
            Dim lyrStr As String

            ' DoModalOpen blocks until the dialog closes, with the main form's window handle as
            ' its parent. If the user cancels, pEnum stays Nothing and pGxObj is never set.
            pGxDialog.DoModalOpen(frmMainForm.Handle.ToInt32, pEnum)
            If Not pEnum Is Nothing Then pGxObj = pEnum.Next
            ' The form comes back once the dialog is closed, also when a check below refuses the
            ' dataset.
            frmMainForm.Show()
            ' A cancelled dialog leaves without touching the text box, the persisted path or
            ' cmdStream.
            If pGxObj Is Nothing Then
                Exit Sub
            End If
            pGxDataset = pGxObj

            pFC = pGxDataset.Dataset
            pGeoDataset = pFC
            ' A feature class whose spatial reference is an unknown coordinate system is refused,
            ' because it has no projection defined.
            If TypeOf pGeoDataset.SpatialReference Is IUnknownCoordinateSystem Then
                MsgBox("Dataset projection not defined ... must define projection.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            'test if dataset is valid
            If pFC.Fields.FieldCount > 8 Then
                ' A class with more than eight fields fails here. The checks below pin six named
                ' integer fields to indexes 2 through 7, leaving indexes 0 and 1 for the
                ' identifier and shape, for example FID, Shape, ARCID, GRID_CODE, FROM_NODE,
                ' TO_NODE, Subbasin, SubbasinR.
                MsgBox("Your watershed dataset has extra fields. Please correct the dataset to contain only the fields specified in the user manual (a 'Shape' field and unique identifier field are allowed as well).", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If
            'check ARCID field
            If pFC.FindField("ARCID") <> 2 Then
                ' FindField returns -1 for a missing field, so a missing ARCID fails the same test
                ' as one placed at the wrong index.
                MsgBox("Invalid dataset. User stream dataset must have a field 'ARCID' in field position 2. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            Else
                ' Only esriFieldTypeInteger passes the type test, so a short integer or double
                ' ARCID is refused even when it sits at the right index.
                If pFC.Fields.Field(pFC.Fields.FindField("ARCID")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'ARCID' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
            End If
            ' GRID_CODE must sit directly after ARCID at index 3. Each later check fixes one more
            ' index, so any reordering of fields is caught.
            If pFC.FindField("GRID_CODE") <> 3 Then
                MsgBox("Invalid dataset. User stream dataset must have a field 'GRID_CODE' in field position 3. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            Else
                If pFC.Fields.Field(pFC.Fields.FindField("GRID_CODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'GRID_CODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
            End If
            'check FROM_NODE field
            If pFC.FindField("FROM_NODE") <> 4 Then
                MsgBox("Invalid dataset. User stream dataset must have a field 'FROM_NODE' in field position 4. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            Else
                If pFC.Fields.Field(pFC.Fields.FindField("FROM_NODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'FROM_NODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
            End If
            'check TO_NODE field
            If pFC.FindField("TO_NODE") <> 5 Then
                MsgBox("Invalid dataset. User stream dataset must have a field 'TO_NODE' in field position 5. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            Else
                If pFC.Fields.Field(pFC.Fields.FindField("TO_NODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'TO_NODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
            End If
            ' Subbasin at index 6 and SubbasinR at index 7 complete the layout. With the count
            ' check above, they leave no room for any other attribute.
            If pFC.FindField("Subbasin") <> 6 Then
                MsgBox("Invalid dataset. User stream dataset must have a field 'Subbasin' in field position 6. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            Else
                If pFC.Fields.Field(pFC.Fields.FindField("Subbasin")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'Subbasin' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
            End If
            If pFC.FindField("SubbasinR") <> 7 Then
                MsgBox("Invalid dataset. User stream dataset must have a field 'SubbasinR' in field position 7. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            Else
                If pFC.Fields.Field(pFC.Fields.FindField("SubbasinR")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'SubbasinR' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
            End If

            pDataset = pFC
            pName = pDataset.FullName
            ' A shapefile's dataset name has no extension, so ".shp" is appended to give a file
            ' path. Geodatabase classes use the workspace path joined with the class name.
            If pName.Category = "Shapefile Feature Class" Then
                lyrStr = pName.WorkspaceName.PathName & "\" & pName.Name & ".shp"
            Else
                lyrStr = pName.WorkspaceName.PathName & "\" & pName.Name
            End If
            ' Copies the source into the output geodatabase as WDREACH. A False result stops here,
            ' leaving the map and the persisted path unchanged.
            If Not FeatureClass2FeatureClass(lyrStr, mSWGlobal.m_wsnOutGDB, "WDREACH") Then
                Exit Sub
            End If
            ' The layer is built from the dataset reopened from the project file geodatabase, not
            ' from the user's source, so the copy is what later steps see.
            pFC = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
            m_pHEFL = m_pWS.createlayer(pFC, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, True)
            m_pHEFL.Name = "Reach"
            ' Symbology comes from Reach.lyr in the application's LayerFiles folder, passed with
            ' the field name "Type".
            mAGUtil.Rend_ApplyLyrFile(m_pApp, m_pHEFL, "Type", strAppPath & "LayerFiles\" & "Reach.lyr")

            'save the stream file to a textbox
            txtUserSt.Text = pGxDataset.DatasetName.WorkspaceName.PathName & "\" & pGxDataset.DatasetName.Name

            ' Releases the COM references to the dialog, enumerator and filter before the form is
            ' shown again.
            pGxDialog = Nothing
            pEnum = Nothing
            pFilter = Nothing
            frmMainForm.Show()
        ElseIf gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_TOC Then
            ' Map branch: the dialog lists the feature layers in the map, and the chosen layers
            ' come back in gx_pArryFLs.
            dialogBoxSetting(mxeDlg.mxeDlg_showFeatLyrs, "Select User Streams Layer", "Select User Streams Layer", mxeListBox.mxeListBox_selectSingle)
            frmDialogBox.DefInstance.ShowDialog()
            frmMainForm.Show()
            ' gx_pArryFLs is Nothing when nothing was picked. In that case the handler skips
            ' loading but still runs the shared tail below.
            If Not gx_pArryFLs Is Nothing Then

                Dim pFeatLayer As IFeatureLayer
                Dim pFeatClass As IFeatureClass
                Dim pDataset As IDataset
                Dim pName As IDatasetName
                Dim lyrStr As String
                Dim pGeoDataset As IGeoDataset

                ' The dialog is in single-select mode, so only the first element is read.
                pFeatLayer = gx_pArryFLs.Element(0)
                pFeatClass = pFeatLayer.FeatureClass
                pGeoDataset = pFeatClass

                If TypeOf pGeoDataset.SpatialReference Is IUnknownCoordinateSystem Then
                    MsgBox("Dataset projection not defined ... must define projection.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'test if dataset is valid
                If pFeatClass.Fields.FieldCount > 8 Then
                    MsgBox("Your watershed dataset has extra fields. Please correct the dataset to contain only the fields specified in the user manual (a 'Shape' field and unique identifier field are allowed as well).", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If
                'check ARCID field
                If pFeatClass.FindField("ARCID") <> 2 Then
                    MsgBox("Invalid dataset. User stream dataset must have a field 'ARCID' in field position 2. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                Else
                    If pFeatClass.Fields.Field(pFeatClass.Fields.FindField("ARCID")).Type <> esriFieldType.esriFieldTypeInteger Then
                        MsgBox("Invalid dataset. User watershed dataset field 'ARCID' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End If
                End If
                If pFeatClass.FindField("GRID_CODE") <> 3 Then
                    MsgBox("Invalid dataset. User stream dataset must have a field 'GRID_CODE' in field position 3. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                Else
                    If pFeatClass.Fields.Field(pFeatClass.Fields.FindField("GRID_CODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                        MsgBox("Invalid dataset. User watershed dataset field 'GRID_CODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End If
                End If
                'check FROM_NODE field
                If pFeatClass.FindField("FROM_NODE") <> 4 Then
                    MsgBox("Invalid dataset. User stream dataset must have a field 'FROM_NODE' in field position 4. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                Else
                    If pFeatClass.Fields.Field(pFeatClass.Fields.FindField("FROM_NODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                        MsgBox("Invalid dataset. User watershed dataset field 'FROM_NODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End If
                End If
                'check TO_NODE field
                If pFeatClass.FindField("TO_NODE") <> 5 Then
                    MsgBox("Invalid dataset. User stream dataset must have a field 'TO_NODE' in field position 5. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                Else
                    If pFeatClass.Fields.Field(pFeatClass.Fields.FindField("TO_NODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                        MsgBox("Invalid dataset. User watershed dataset field 'TO_NODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End If
                End If
                If pFeatClass.FindField("Subbasin") <> 6 Then
                    MsgBox("Invalid dataset. User stream dataset must have a field 'Subbasin' in field position 6. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                Else
                    If pFeatClass.Fields.Field(pFeatClass.Fields.FindField("Subbasin")).Type <> esriFieldType.esriFieldTypeInteger Then
                        MsgBox("Invalid dataset. User watershed dataset field 'Subbasin' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End If
                End If
                If pFeatClass.FindField("SubbasinR") <> 7 Then
                    MsgBox("Invalid dataset. User stream dataset must have a field 'SubbasinR' in field position 7. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                Else
                    If pFeatClass.Fields.Field(pFeatClass.Fields.FindField("SubbasinR")).Type <> esriFieldType.esriFieldTypeInteger Then
                        MsgBox("Invalid dataset. User watershed dataset field 'SubbasinR' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                        Exit Sub
                    End If
                End If


                pDataset = pFeatClass
                pName = pDataset.FullName
                ' Builds the source path the same way as the disk branch, adding ".shp" only for
                ' shapefiles.
                If pName.Category = "Shapefile Feature Class" Then
                    lyrStr = pName.WorkspaceName.PathName & "\" & pName.Name & ".shp"
                Else
                    lyrStr = pName.WorkspaceName.PathName & "\" & pName.Name
                End If
                If Not FeatureClass2FeatureClass(lyrStr, mSWGlobal.m_wsnOutGDB, "WDREACH") Then
                    Exit Sub
                End If

                pFeatClass = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
                ' The text box gets the workspace path joined with the dataset name, without the
                ' ".shp" that lyrStr adds for shapefiles.
                txtUserSt.Text = pDataset.Workspace.PathName & "\" & pDataset.Name
                m_pHEFL = m_pWS.createlayer(pFeatClass, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFREACH, True)
                m_pHEFL.Name = "Reach"
                mAGUtil.Rend_ApplyLyrFile(m_pApp, m_pHEFL, "Type", strAppPath & "LayerFiles\" & "Reach.lyr")
                ' Removes the layer held in gx_pSelLayer from the map once the copy and its Reach
                ' layer exist.
                m_pMap.DeleteLayer(gx_pSelLayer)
            End If
            frmMainForm.Show()
        Else
            frmMainForm.Show()
        End If
        ' Runs after either branch that did not exit early, and also when neither load option was
        ' chosen.
        gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc

        m_pActView.Refresh() 'shows user pick is successfull

        m_pMxDoc.UpdateContents()

        ' The text box content is persisted, which may be the previous path when nothing new was
        ' loaded, and stream definition is enabled from here on.
        persistvar(gxdic, mxePST.ePST_txtUsersStreams, txtUserSt.Text)
        cmdStream.Enabled = True

        Exit Sub
ErrHandler:
        ' Reports the error with fixed context strings that name the module and routine.
        mErrorHandler.ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "cmdOpenWS", gxerl)
        frmMainForm.Show()
    End Sub

    ''' <summary>
    ''' Keeps one help window. A new frmHelpMain is created only when none exists or when the
    ''' existing window's noclose flag is False. Either way the window is brought forward and set to
    ''' page 1.
    ''' </summary>
    Private Sub m_HelpItem_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs)
        If helpwin Is Nothing Then
            helpwin = New frmHelpMain
        ElseIf helpwin.noclose = False Then
            helpwin = New frmHelpMain
        End If
        helpwin.BringToFront()
        helpwin.Show()
        helpwin.ASPDF_WD.setCurrentPage(1)
    End Sub

    ''' <summary>
    ''' Each mouse-enter handler clears ContextMenu1 and adds back the one shared m_HelpItem, so the
    ''' right-click menu always holds a single entry for the last area entered. The handler also
    ''' records that area's help section key in m_HelpItemLoc.
    ''' </summary>
    Private Sub frmDemSetup_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles frmDemSetup.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: DEM Setup"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_02"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Entering the form itself selects the general delineation help, section SECTION_05_01.
    ''' </summary>
    Private Sub frmMain_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Watershed Delineation General Help"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_01"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Stream definition uses SECTION_05_03. The two group boxes inside it use the subsections _01
    ''' and _02.
    ''' </summary>
    Private Sub frmStreamDefinition_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles frmStreamDefinition.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Stream Definition Help"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_03"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Handles grpDemBased despite its name, pointing the menu at the threshold help subsection.
    ''' </summary>
    Private Sub Frame6_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grpDemBased.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Stream Definition Help - Threshold"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_03_01"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' Handles grpPreDef, pointing the menu at the pre-defined watersheds help subsection.
    ''' </summary>
    Private Sub Frame7_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grpPreDef.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Stream Definition Help - Pre-defined Watersheds"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_03_02"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub


    ''' <summary>
    ''' Entering the outlet definition area sets the menu to the outlet definition section
    ''' SECTION_05_04.
    ''' </summary>
    Private Sub frmOutletDefinition_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles frmOutletDefinition.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Outlet Definition"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_04"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

    ''' <summary>
    ''' The watershed outlets area maps to SECTION_05_05.
    ''' </summary>
    Private Sub frmMainWatershed_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles frmMainWatershed.MouseEnter
        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Watershed Outlets"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_05"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub


    ''' <summary>
    ''' Entering the subbasin parameter area sets SECTION_05_06, the last of the section keys set in
    ''' these handlers.
    ''' </summary>
    Private Sub frmCalculateParam_MouseEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles frmCalculateParam.MouseEnter

        ContextMenu1.MenuItems.Clear()
        m_strHelpItem = "Get Help: Calculate Subbasin Parameters"
        m_HelpItem.Text = m_strHelpItem
        m_HelpItemLoc = "SECTION_05_06"
        ContextMenu1.MenuItems.Add(m_HelpItem)
    End Sub

End Class
