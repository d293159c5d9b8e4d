' Holds the state shared across the add-in's commands and dialogs: the host application reference,
' one field per editing dialog, and a few flags, paths and current-selection values. Commands
' create a new dialog, store it in its field and show it modally, so each field refers to the most
' recently opened instance.
Option Explicit

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ADF
Imports SWAT_InputFileGen.Array2DClass


Namespace SWAT_InputFileEdit
Module Module1
    ''' <summary>
    ''' Set from the hook in cmdDatabases.OnCreate and read by that command's Enabled check.
    ''' </summary>
    Public m_pApp As IApplication
    Public frmEditSubInputForm As frmEditSubInput
    Public frmEditDatabasesForm As frmEditDatabases
    Public frmPestEditForm As frmPestEdit
    Public frmTillEditForm As frmTillEdit
    Public frmFertEditForm As frmFertEdit
    Public frmUrbanEditForm As frmUrbanEdit
    Public frmCropEditForm As frmCropEdit
    Public frmUsrSoilEditForm As frmUsrSoilEdit
    Public frmLookUpOVNForm As frmLookUpOVN
    Public frmLookUpSCSForm As frmLookUpSCS
    Public frmGwEditForm As frmGwEdit
    Public frmHruEditForm As frmHruEdit
    Public frmRteEditForm As frmRteEdit
    Public frmSolEditForm As frmSolEdit
    Public frmSwqEditForm As frmSwqEdit
    Public frmSubEditForm As frmSubEdit
    Public frmWusEditForm As frmWusEdit
    Public frmWgnEditForm As frmWgnEdit
    Public frmUserWgnEditForm As frmUserWgnEdit
    Public frmChmEditForm As frmChmEdit
    Public frmPndEditForm As frmPndEdit
    Public frmMgtEditForm As frmMgtEdit
    Public frmAddPstForm As frmAddPst
    Public frmMangOpForm As frmMangOp
    Public frmBsnEditForm As frmBsnEdit
    Public frmWwqEditForm As frmWwqEdit
    Public frmWriteInputFilesForm As frmWriteInputFiles
    Public frmSelResForm As frmSelRes
    Public frmResEditForm As frmResEdit
    ''' <summary>
    ''' cmdInlet fills in Text, mLabelText and mType on this form before showing it.
    ''' </summary>
    Public frmSelPtSrcForm As frmSelPtSrc
    Public frmPointSrcEditForm As frmPointSrcEdit
    Public helpwin As frmHelpMain
    Public frmIntegrateAPEXForm As frmIntegrateAPEX
    Public frmSelApexForm As frmSelApex
    Public frmOpSchedulesForm As frmOpSchedules
    Public frmOpsEditForm As frmOpsEdit
    Public frmAddOpsForm As frmAddOps
    Public frmSeptWqEditForm As frmSeptWqEdit
    Public frmSepEditForm As frmSepEdit
    Public frmLupEditForm As frmLupEdit
    Public frmSelLuForm As frmSelLu
    Public frmSnowEditForm As frmSnowEdit
    Public frmDPDForm As frmDPDEdit
    Public frmWPDForm As frmWPDEdit
    Public frmRIBForm As frmRIBEdit
    Public frmSFBForm As frmSFBEdit
    Public frmLIDEditForm As frmLIDEdit
    Public currSoilLayer As Integer
    ''' <summary>
    ''' Gates the Enabled property of the BSN, inlet, APEX and land use update commands. As a
    ''' Boolean it starts False, so those commands stay disabled until it is set True.
    ''' </summary>
    Public bSetup As Boolean
    
    Public dictPest As Scripting.Dictionary
   
    Public valCurrRes As Integer
    Public valCurrPtSrc As Integer
    Public strSWATAppPath As String
    ' Workspace names for Geodatabases
    Public m_wsnProject As String
    Public m_wsnOutGDB As String
    Public m_wsnRasGDB As String
    Public m_wsnSwatGDB As String
    Public m_wsnTextInOut As String
End Module
End Namespace
