' Keeps raster copies in step between a grid workspace folder and a personal geodatabase, builds a
' grayscale stretch renderer for a raster dataset, defines numeric codes for data, layer and
' operation kinds, and shows error dialogs. CleanRaster and DelGrids both ask ws_uniqueFilename
' for a name based on the raster name, then read the numeric suffix of the result to work out
' which numbered copies are in frmMainForm.m_pGridWS. CleanRaster replaces the geodatabase raster
' with one of those copies, while DelGrids deletes the copies from the folder. Both run
' geoprocessing tools through a local Geoprocessor, then drop it and force a garbage collection
' that waits for finalizers.
Option Explicit On

Imports System
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.SpatialAnalystTools

Partial Module mAGUtil
#Region "Operations"

#Region "Remove Grid GDB copies"
    ''' <summary>
    ''' Copies raster name+(N-1) from the grid workspace into the geodatabase under the plain raster
    ''' name, where N is the numeric suffix of the name from ws_uniqueFilename. The existing
    ''' geodatabase raster is deleted first when frmMainForm.bRasterInGDB flags it with 1. Each step
    ''' shows its own error dialog, so a failed suffix or delete step does not stop the copy.
    ''' </summary>
    Public Sub CleanRaster(ByVal strRasterName As String)
        Dim pGP As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim exDeleteRaster As New Delete
        Dim exCopyRaster As New CopyRaster
        Dim strParam2 As String
        Dim strTemp1 As String
        Dim iPos As Integer

        mSWFlow.Sleep(1000)

        Try
            strParam2 = ws_uniqueFilename(frmMainForm.m_pGridWS.PathName, strRasterName, "")
            ' A returned name equal to the raster name ends the routine with no delete or copy.
            If strParam2 = strRasterName Then Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message + ": " + "In CleanRaster", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End Try
        Try
            strParam2 = ws_uniqueFilename(frmMainForm.m_pGridWS.PathName, strRasterName, "")
            If strParam2 = strRasterName Then Exit Sub
        Catch ex As Exception
            MsgBox(ex.Message + ": " + "In CleanRaster", MsgBoxStyle.Information, "ArcSWAT")
            Exit Sub
        End Try
        Try
            ' Val reads the leading number after the raster name. For "dem" and a returned "dem3",
            ' Mid gives "3", iPos is 2 and strTemp1 becomes "dem2". A returned "dem1" gives iPos 0
            ' and the unsuffixed "dem". Trim removes the leading space that Str puts before
            ' positive numbers.
            iPos = CInt(Val(Mid(strParam2, Len(strRasterName) + 1)) - 1)
            If iPos = 0 Then
                strTemp1 = strRasterName
            Else
                strTemp1 = strRasterName & Trim(Str(iPos))
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ": " + "In CleanRaster", MsgBoxStyle.Information, "ArcSWAT")
        End Try
        Try
            ' The geodatabase path is m_wsnRasGDB plus ".mdb\" plus the raster name, so
            ' m_wsnRasGDB must hold the database path without its extension.
            If frmMainForm.bRasterInGDB.Item(strRasterName) = 1 Then
                exDeleteRaster.in_data = m_wsnRasGDB & ".mdb\" & strRasterName
                ' With AddOutputsToMap set to False, tool results are not added to the map.
                pGP.AddOutputsToMap = False
                pGP.Execute(exDeleteRaster, Nothing)
            End If
        Catch ex As Exception
            MsgBox(ex.Message + ": " + "In DeleteRaster", MsgBoxStyle.Information, "ArcSWAT")
        End Try
        Try
            'need to copy raster into GDB
            exCopyRaster.in_raster = frmMainForm.m_pGridWS.PathName & strTemp1
            exCopyRaster.out_rasterdataset = m_wsnRasGDB & ".mdb\" & strRasterName 'Rasterdataset path
            pGP.AddOutputsToMap = False
            pGP.Execute(exCopyRaster, Nothing)
        Catch ex As Exception
            MsgBox(ex.Message + ": " + "In CopyRaster", MsgBoxStyle.Information, "ArcSWAT")
        End Try
        ' Dropping the geoprocessor and forcing a collection with pending finalizers releases the
        ' COM objects the tools hold before the routine returns.
        pGP = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Deletes the raster name and each numbered copy name1 to name(N-1) from the grid workspace,
    ''' where N is the suffix from ws_uniqueFilename. With a returned "dem3" it deletes dem, dem1
    ''' and dem2, but only those names that ws_RasterDatasetExist reports as present.
    ''' </summary>
    Public Sub DelGrids(ByVal strRasterName As String)
        Dim pGP As New ESRI.ArcGIS.Geoprocessor.Geoprocessor
        Dim exDeleteRaster As New Delete
        Dim strParam2 As String
        Dim iPos As Integer
        Dim strTemp1 As String
        Dim i As Integer

        Try
            strParam2 = ws_uniqueFilename(frmMainForm.m_pGridWS.PathName, strRasterName, "")
            If strParam2 = strRasterName Then Exit Sub
            iPos = CInt(Val(Mid(strParam2, Len(strRasterName) + 1)) - 1)
            For i = 0 To iPos
                If i = 0 Then
                    strTemp1 = strRasterName
                Else
                    strTemp1 = strRasterName & Trim(Str(i))
                End If
                ' Errors for a single copy are swallowed, so one failed delete does not stop the
                ' rest. Only a failure in the name lookup or suffix parsing reaches the dialog.
                Try
                    If ws_RasterDatasetExist(frmMainForm.m_pGridWS.PathName & strTemp1) Then
                        exDeleteRaster.in_data = frmMainForm.m_pGridWS.PathName & strTemp1
                        pGP.AddOutputsToMap = False
                        pGP.Execute(exDeleteRaster, Nothing)
                    End If
                Catch
                End Try
            Next i
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try
        pGP = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
#End Region

#Region "Basic Raster Functions"
    ''' <summary>
    ''' Builds a black-to-white stretch renderer for band 0 of the dataset's default raster,
    ''' stretched over two standard deviations. Any failure returns Nothing instead of raising an
    ''' error, so callers must check the result.
    ''' </summary>
    Public Function StretchRenderer(ByVal rasterDataset As IRasterDataset) As IRasterRenderer
        Try
            'create algorithmic color ramp to define color of symbols of features (polygons)
            Dim pFromRGBColor As IRgbColor = New RgbColor
            pFromRGBColor.Red = 0
            pFromRGBColor.Green = 0
            pFromRGBColor.Blue = 0
            Dim pToRGBColor As IRgbColor = New RgbColor
            pToRGBColor.Red = 255
            pToRGBColor.Green = 255
            pToRGBColor.Blue = 255

            Dim pAlgorithmicColorRamp As IAlgorithmicColorRamp = New AlgorithmicColorRamp
            ' A 255-step ramp from RGB 0,0,0 to 255,255,255. CreateRamp runs only after both end
            ' colors are set.
            pAlgorithmicColorRamp.Size = 255
            pAlgorithmicColorRamp.FromColor = pFromRGBColor

            pAlgorithmicColorRamp.ToColor = pToRGBColor

            Dim boolOK As Boolean
            pAlgorithmicColorRamp.CreateRamp(boolOK)

            'create stretch renderer to render the raster data, set its ColorRamp as color ramp just created
            Dim pStretchRenderer As IRasterStretchColorRampRenderer = New RasterStretchColorRampRenderer
            Dim pRasterRenderer As IRasterRenderer = pStretchRenderer
            Dim pRaster As ESRI.ArcGIS.Geodatabase.IRaster
            pRaster = rasterDataset.CreateDefaultRaster
            pRasterRenderer.Raster = pRaster
            pRasterRenderer.Update()
            pStretchRenderer.BandIndex = 0
            pStretchRenderer.ColorRamp = pAlgorithmicColorRamp
            ' The same renderer object is cast to IRasterStretch. A StandardDeviationsParam of 2
            ' clips the stretch at the mean plus or minus two standard deviations.
            Dim pRasterStretchCtr As IRasterStretch = pRasterRenderer
            pRasterStretchCtr.StretchType = esriRasterStretchTypesEnum.esriRasterStretch_StandardDeviations
            pRasterStretchCtr.StandardDeviationsParam = 2
            StretchRenderer = pRasterRenderer
        Catch ex As Exception
            StretchRenderer = Nothing
        End Try
    End Function

#End Region

#End Region

#Region "GEODATABASE DEFINITION"
    Public Enum mxeDTNameType
        mxeDTNameTypePathName = 400
        mxeDTNameTypeBrowseName = 401
        mxeDTNameTypeName = 402
        mxeDTNameTypeDataType = 403
        mxeDTNameTypeFullName = 404
    End Enum

    Public Enum mxeSAOp
        mxeSAOpHydro = 1
        mxeSAOpCVS = 2
        mxeSAOpExtr = 3
        mxeSAOpMath = 4
    End Enum

    ''' <summary>
    ''' mxeLyrType and mxeDlgLyrBrowse use the same values 60 to 66, member for member, so a value
    ''' converted from one to the other keeps the matching kind.
    ''' </summary>
    Public Enum mxeLyrType
        mxeLyrTypePoint = 60
        mxeLyrTypeLine = 61
        mxeLyrTypePolygon = 62
        mxeLyrTypeRaster = 63
        mxeLyrTypeShape = 64
        mxeLyrTypeTin = 65
        mxeLyrTypeAny = 66
    End Enum

    Public Enum mxeDlgLyrBrowse
        mxeDlgLyrBrowsePoint = 60
        mxeDlgLyrBrowseLine = 61
        mxeDlgLyrBrowsePoly = 62
        mxeDlgLyrBrowseRaster = 63
        mxeDlgLyrBrowseShape = 64
        mxeDlgLyrBrowseTIN = 65
        mxeDlgLyrBrowseAll = 66
    End Enum

    Public Enum mxeDataCVS
        mxeDataCVSRasterToPoint = 70
        mxeDataCVSRasterToLine = 71
        mxeDataCVSRasterToPolygon = 72
    End Enum

    Public Enum mxeGDBType
        mxeGDBTypeRaster = 1
        mxeGDBTypeFeature = 2
    End Enum

    Public Enum mxeProgIDType
        mxeProgIDTypeAccess = 300
        mxeProgIDTypeShape = 301
    End Enum

    Public Enum mxeMathOp
        mxeMathOpAdd = 500
        mxeMathOpSub = 501
        mxeMathOpMult = 502
        mxeMathOpDiv = 503
        mxeMathOpInt = 504
        mxeMathOpFloat = 505
    End Enum

    Public Enum mxeLogicalOp
        mxeLogicalOpGT = 800
        mxeLogicalOpLT = 80
        mxeLogicalOpE = 802
        mxeLogicalOpGTE = 803
        mxeLogicalOpLTE = 804
        mxeLogicalOpNE = 805
    End Enum

    ''' <summary>
    ''' mxeRWSType and mxeWSType both start at 1 but number the raster and file geodatabase kinds
    ''' differently, so a value of one must not be reused as the other.
    ''' </summary>
    Public Enum mxeRWSType
        mxeRWSTypeRaster = 1
        mxeRWSTypeAccess = 2
        mxeRWSTypeFGDB = 3
    End Enum

    Public Enum mxeWSType
        mxeWSTypeFGDB = 1
        mxeWSTypeRGDB = 2
        mxeWSTypeRaster = 3
        mxeWSTypeShape = 4
        mxeWSTypeArcInfo = 5
    End Enum

#End Region
End Module

Module mErrorHandler
#Region "Error handler"
  Public ErrNum As Integer
  Public ErrMsg As String
  Public mvarIsConnected As Boolean

  ''' <summary>
  ''' Shows the error number, message, module, function and optional procedure text in one
  ''' information dialog. ErrProcedure is ByRef, so a caller's variable holding Nothing is set to an
  ''' empty string, and any other value is replaced by its string form. The function sets no return
  ''' value, so it returns Nothing.
  ''' </summary>
  Public Function ErrHandler(ByVal ErrorNumber As Integer, ByVal ErrorMessage As String, _
                            ByVal ModuleName As String, ByVal FunctionName As String, _
                            Optional ByRef ErrProcedure As Object = Nothing)
    If IsNothing(ErrProcedure) Then ErrProcedure = "" Else _
        ErrProcedure = CStr(ErrProcedure)
    MsgBox("Error Number:  " & CStr(ErrorNumber) & vbCrLf & _
    "Error Message:  " & ErrorMessage & vbCrLf & _
    "Module name:  " & ModuleName & vbCrLf & _
    "Function name:  " & FunctionName & vbCrLf & _
    "Procedure(error line or description):  " & ErrProcedure, MsgBoxStyle.Information)
  End Function

  ''' <summary>
  ''' Shows a critical dialog that lists the broken rules passed in. Like ErrHandler, it returns
  ''' Nothing.
  ''' </summary>
  Public Function InvalidHandler(ByVal strBrokenRules As String)
    MsgBox("The following fields must be filled With: " & strBrokenRules, vbCritical)
  End Function
#End Region
End Module
