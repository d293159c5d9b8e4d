Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads user-defined watershed polygons from disk or from a map layer. It clears any earlier
    ''' delineation, checks the fields, copies the data to the output geodatabase as WDWATERSHED and
    ''' adds a styled "Watershed" layer.
    ''' </summary>
    Private Sub cmdOpenWs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenWs.Click
        '! Event:      cmdOpenWS.Click

        'comment created January 4, 2006
        '*********************************************************************************************
        'Defined Variables
        'pEnumGxObject is the pointer to the IEnumGxObject interface
        Dim pEnumGxObject As IEnumGxObject
        'pGxObject is the pointer to the IGxObject interface
        Dim pGxObject As IGxObject
        'pGxDataset is the pointer to the IGxDataset interface
        Dim pGxDataset As IGxDataset
        'pFC is the pointer to the IFeatureClass interface
        Dim pFC As IFeatureClass
        'pFL is the pointer to the IFeatureLayer interface
        Dim pFL As IFeatureLayer
        'pGeoDS is the pointer to the IGeoDataset interface
        Dim pGeoDS As IGeoDataset
        'pGxFilter is the pointer to the IGxObjectFilter interface
        Dim pGxFilter As IGxObjectFilter
        'pGxDilog is the pointer to the IGxDialog interface
        Dim pGxDialog As IGxDialog

        Dim pEnumLyr As IEnumLayer
        Dim pLyr As ILayer
        Dim strfName As String
        'end comment created January 4, 2006

        On Error GoTo ErrHandler

        GC.Collect()

        ' A non-empty path means a user watershed was loaded before. Only then is the layer name
        ' set that the removal loop below matches.
        If Me.txtUserWs.Text <> "" Then
            strfName = "Watershed"
        End If


        MsgBox("Your pre-defined watersheds must have 'SUBBASIN' IDs that start with '1' and are consecutive. If not, SWAT2012 will not run successfully.", MsgBoxStyle.Information, "ArcSWAT")


        ' This runs before the confirmation prompt, so these layers are removed even if the user
        ' then cancels.
        Call mSWMain.RemoveLuLayers(m_pMxDoc, ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirGrid), mAGUtil.mxeWSType.mxeWSTypeRaster), ws_openWorkspace(m_pWS.wsn(SWWorkspace.mxeSWDir.mxeSWDirFGDB), mAGUtil.mxeWSType.mxeWSTypeFGDB))


        'the following code will delete all of the spatial data information and clear the dictionary
        'only if the "CreateWatershed" button was clicked before...
        If gxdic(mxePST.ePST_dirtyStrDef) Then
            'check if the "delete" option was clicked (TRUE) or "cancel" was clicked (FALSE)
            gxMsgRet = MsgBox("If you proceed, the previous watershed delineation will be removed." & vbNewLine & "Continue?", MsgBoxStyle.OkCancel, "ArcSWAT")
            ' Cancelling here leaves the earlier delineation and its datasets untouched.
            If gxMsgRet = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            ' Both branches reset progress, but only this branch also deletes datasets and
            ' graphics.
            Call ResetMasterProgress_NewReclass(m_wsnOutGDB)

            ' Stand-alone feature classes in the output geodatabase are deleted first, then those
            ' inside feature datasets.
            Call m_pWS.deleteDSinAccess(SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)

            m_pWS.deleteDSinFDS()

            'need to disable the cmdCalSubbainParam
            Me.cmdCalSubbainParam.Enabled = False

            'refresh the objects
            m_pClipDEMGDS = Nothing

            m_pHEFL = Nothing
            m_pMPFL = Nothing

            'remove all graphic elements
            Dim pMxDoc As IMxDocument = m_pApp.Document
            Dim pGraphicsContainer As IGraphicsContainer = pMxDoc.FocusMap
            Dim pactiveview As IActiveView = pMxDoc.FocusMap
            ' Removes every graphic element on the focus map, not only those from the delineation.
            Call pGraphicsContainer.DeleteAllElements()
        Else
            Call ResetMasterProgress_NewReclass(m_wsnOutGDB)
        End If

        bWshdDone = False 'while no delineation done

        'Added 5/15/2007
        Call EnableProcedure(True, True, True, False, False, False, False, False, False, False, False)

        ' Outlet and subbasin counts go back to 0 so later steps do not use values from the
        ' removed delineation.
        persistvar(gxdic, mxePST.ePST_ntmNumOutlets, 0)
        persistvar(gxdic, mxePST.ePST_ntmNumSubs, 0)
        lblOutlets.Text = "Number of Outlets: "
        lblSubs.Text = "Number of Subbasins: "
        'end here

        'Delete existing Watershed layers
        pEnumLyr = m_pMap.Layers(Nothing, True)
        ' Layers(Nothing, True) enumerates recursively, so matching layers inside group layers are
        ' removed too.
        pEnumLyr.Reset()
        pLyr = pEnumLyr.Next
        While Not pLyr Is Nothing
            If pLyr.Name = strfName Then
                m_pMap.DeleteLayer(pLyr)
            End If
            pLyr = pEnumLyr.Next
        End While


        ' The main form stays hidden while the dialogs are open. It is shown again once they
        ' are closed.
        frmMainForm.Hide()

        'Open pre-defined watershed layer from TOC or define watershed layer watershed code files

        Call dialogBoxSetting(mxeDlg.mxeDlg_openDataset, "Open User Watersheds", "Select Option", mxeListBox.mxeListBox_selectSingle)
        ' The choice made in this modal dialog is read from gxe_loadDataSelected. Any value other
        ' than disk or TOC skips both branches.
        VB6.ShowForm(frmDialogBox.DefInstance, VB6.FormShowConstants.Modal, Me)

        'process added 05/04/2006
        If gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_disk Then
            pGxDialog = New GxDialogClass

            '{D57658CF-10C9-11D3-8EE5-0000F8042E5D}
            pGxFilter = New ESRI.ArcGIS.Catalog.GxFilterPolygonFeatureClassesClass 'originally GxFilterShapefilesClass

            pGxDialog.ObjectFilter = pGxFilter

            ' Only the first selected object is used.
            Call pGxDialog.DoModalOpen(frmMainForm.Handle.ToInt32, pEnumGxObject)

            If Not pEnumGxObject Is Nothing Then pGxObject = pEnumGxObject.Next
            ' The form comes back once the dialog is closed, also when a check below refuses the
            ' dataset.
            Call frmMainForm.Show()

            If pGxObject Is Nothing Then
                Exit Sub
            End If

            pGxDataset = pGxObject

            pFC = pGxDataset.Dataset

            pGeoDS = pFC

            ''''''''''''''''''''''''''''''''''''''''''''
            'added 1/4/06
            'to carry out the following checking on the polygon dataset
            'projection should be valid
            '4 fields including OID and Shape
            'the 3rd field must be GRIDCODE and be integer
            'the 4th field must be Subbasin and be integer

            'check for valid projection
            If TypeOf pGeoDS.SpatialReference Is IUnknownCoordinateSystem Then
                MsgBox("Dataset projection not defined ... must define projection.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            'check for number of fields
            If pFC.Fields.FieldCount > 4 Then
                MsgBox("Your watershed dataset has extra fields. Please correct the dataset to contain only the fields specified in the user manual (a 'Shape' field and unique identifier field are allowed as well).", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            'check for the existence of GRIDCODE
            If pFC.FindField("GRIDCODE") <> 2 Then
                MsgBox("Invalid dataset. User watershed dataset must have a field 'GRIDCODE' in field position 2. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If


            'check for integer type on GRIDCODE
            If pFC.Fields.Field(pFC.Fields.FindField("GRIDCODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                MsgBox("Invalid dataset. User watershed dataset field 'GRIDCODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            'check for the existence of Subbasin
            If pFC.FindField("Subbasin") <> 3 Then
                MsgBox("Invalid dataset. User watershed dataset must have a field 'Subbasin' in field position 3. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            'check for integer type on Subbasin
            If pFC.Fields.Field(pFC.Fields.FindField("Subbasin")).Type <> esriFieldType.esriFieldTypeInteger Then
                MsgBox("Invalid dataset. User watershed dataset field 'Subbasin' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                Exit Sub
            End If

            'end add 1/4/06
            ''''''''''''''''''''''''''''''''''''''''''''

            Dim pDS As IDataset
            pDS = pFC

            Dim pDsName As IDatasetName
            pDsName = pDS.FullName

            'added May 23, 2006

            Dim strOldDs As String   'source file name
            ' A shapefile is addressed by its .shp file path. A geodatabase class is addressed by
            ' its workspace path plus class name.
            If pDsName.Category = "Shapefile Feature Class" Then
                strOldDs = pDsName.WorkspaceName.PathName & "\" & pDsName.Name & ".shp"
            Else
                strOldDs = pDsName.WorkspaceName.PathName & "\" & pDsName.Name
            End If

            ' The source is copied, never used in place. If the copy fails, the method stops.
            If FeatureClass2FeatureClass(strOldDs, m_wsnOutGDB, "WDWATERSHED") = False Then
                Exit Sub
            End If

            ' The layer is built on the project copy, so the source dataset is never styled or
            ' edited.
            pFC = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
            m_pWSDFL = m_pWS.createlayer(pFC, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD, True)
            m_pWSDFL.Name = "Watershed"

            'add the shapefile to the map and refresh the view of the map
            Call Rend_ApplyLyrFile(m_pApp, m_pWSDFL, "Type", strAppPath & "LayerFiles\Watershed.lyr")

            ' The source path is stored without the .shp extension. Once persisted, it makes the
            ' next call remove Watershed layers.
            txtUserWs.Text = pGxDataset.DatasetName.WorkspaceName.PathName & "\" & pGxDataset.DatasetName.Name

            pGxDialog = Nothing
            pEnumGxObject = Nothing
            pGxFilter = Nothing

            Call frmMainForm.Show()

        ElseIf gxe_loadDataSelected = mxeDataLoad.mxeDataLoad_TOC Then
            Call dialogBoxSetting(mxeDlg.mxeDlg_showFeatLyrsPoly, "Select User Watershed Layer", "Select User Watershed Layer", mxeListBox.mxeListBox_selectSingle)

            frmDialogBox.DefInstance.ShowDialog()
            Call frmMainForm.Show()

            ' This is Nothing when no layer was chosen. Execution then still reaches the
            ' persistence and enabling steps below.
            If Not gx_pArryFLs Is Nothing Then
                ' Only the first chosen layer is used.
                pFL = gx_pArryFLs.Element(0)

                pFC = pFL.FeatureClass

                pGeoDS = pFC

                ''''''''''''''''''''''''''''''''''''''''''''
                'added 1/4/06
                'to carry out the following checking on the polygon dataset
                'projection should be valid
                '4 fields including OID and Shape
                'the 3rd field must be GRIDCODE and be integer
                'the 4th field must be Subbasin and be integer

                'check for valid projection
                If TypeOf pGeoDS.SpatialReference Is IUnknownCoordinateSystem Then
                    MsgBox("Dataset projection not defined ... must define projection.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'check for number of fields
                If pFC.Fields.FieldCount > 4 Then
                    MsgBox("Your watershed dataset has extra fields. Please correct the dataset to contain only the fields specified in the user manual (a 'Shape' field and unique identifier field are allowed as well).", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'check for the existence of GRIDCODE
                If pFC.FindField("GRIDCODE") <> 2 Then
                    MsgBox("Invalid dataset. User watershed dataset must have a field 'GRIDCODE' in field position 2. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'check for integer type on GRIDCODE
                If pFC.Fields.Field(pFC.Fields.FindField("GRIDCODE")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'GRIDCODE' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'check for the existence of Subbasin
                If pFC.FindField("Subbasin") <> 3 Then
                    MsgBox("Invalid dataset. User watershed dataset must have a field 'Subbasin' in field position 3. See ArcSWAT Example Inputs for proper format.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'check for integer type on Subbasin
                If pFC.Fields.Field(pFC.Fields.FindField("Subbasin")).Type <> esriFieldType.esriFieldTypeInteger Then
                    MsgBox("Invalid dataset. User watershed dataset field 'Subbasin' must be of type 'integer'.", MsgBoxStyle.Information, "ArcSWAT")
                    Exit Sub
                End If

                'end add 1/4/06
                ''''''''''''''''''''''''''''''''''''''''''''''

                'added May 23, 2006
                Dim pDS As IDataset
                pDS = pFC

                Dim pDsName As IDatasetName
                pDsName = pDS.FullName

                Dim strOldDs As String   'source file name
                If pDsName.Category = "Shapefile Feature Class" Then
                    strOldDs = pDsName.WorkspaceName.PathName & "\" & pDsName.Name & ".shp"
                Else
                    strOldDs = pDsName.WorkspaceName.PathName & "\" & pDsName.Name
                End If

                If FeatureClass2FeatureClass(strOldDs, m_wsnOutGDB, "WDWATERSHED") = False Then
                    Exit Sub
                End If

                pFC = m_pWS.opends(SWWorkspace.mxeSWDir.mxeSWDirFGDB, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD, SWWorkspace.mxeSWWSType.mxeSWWSTypeFGDB, esriDatasetType.esriDTFeatureClass)
                ' pDS still refers to the source dataset, so the text box records where the data
                ' came from, not the copy.
                txtUserWs.Text = pDS.Workspace.PathName & "\" & pDS.Name

                m_pWSDFL = m_pWS.createlayer(pFC, SWWorkspace.mxeSWDSN.mxeSWDSN_WDFWSD, True)
                m_pWSDFL.Name = "Watershed"

                'add the shapefile to the map and refresh the view of the map
                Call Rend_ApplyLyrFile(m_pApp, m_pWSDFL, "Type", strAppPath & "LayerFiles\Watershed.lyr")

                ' Runs after the copy's layer is added, so gx_pSelLayer is removed only once its
                ' replacement exists.
                Call m_pMap.DeleteLayer(gx_pSelLayer)
            End If

            Call frmMainForm.Show()
        Else
            Call frmMainForm.Show()
        End If

        ' Marks the flow-direction/accumulation step as the current button state for the rest of
        ' the form.
        gxe_btnIDClicked = mxeBTN.mxeBTN_flowdirAcc

        m_pActView.Refresh()
        m_pMxDoc.UpdateContents()

        ' Saves the path so the loaded watershed can be found again.
        persistvar(gxdic, mxePST.ePST_txtUserWshds, txtUserWs.Text)
        ' Stream input is enabled after either branch, including when the TOC list returned no
        ' layer.
        txtUserSt.Enabled = True
        cmdOpenSt.Enabled = True

        Exit Sub

ErrHandler:
        ' Any runtime error in the method lands here. It is reported under the
        ' "WatershedDelineation" form and "cmdOpenWS" event names.
        Call ErrHandler(Err.Number, Err.Description, "WatershedDelineation", "cmdOpenWS", gxerl)
    End Sub

End Class
