' Shared module for the watershed delineation add-in. It holds the global state other code reads
' and writes: project and geodatabase names, the ArcMap application, document, map and view
' references, the open forms, and the enum-typed selection flags that dialog forms check. Raster
' operators come from setRAOperator or setRAOperator2, which return one COM object and also hand
' back its environment interface so the caller can adjust both. Progress display is built with
' StepProgressor, then ProgressDialog, then repeated ProgressReport calls on the same object. The
' remaining helpers copy field values, label features, and snap or move outlet points onto stream
' polylines.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.SpatialAnalyst
Imports Microsoft.VisualBasic.Compatibility
Module mSWGlobal
    Public Const COMMAND_CATEGORY = "&Watershed Delineator"
    Public Const THIS_PROJECT As String = "SWAT_WD"
    Public strAppPath As String 'current application path

    Public m_wsnProject As String 'identify current watershed project
    Public m_wsnOutGDB As String  'current watershed output gdb
    Public m_wsnRasGDB As String  'current raster gdb of current watershed project.
    Public m_pApp As IApplication = Nothing
    Public m_pMxDoc As IMxDocument = Nothing
    Public m_pMap As IMap = Nothing
    Public m_pActView As IActiveView = Nothing
    Public helpwin As frmHelpMain
    Public frmCloseProgressForm As frmCloseProgress
    Public frmMainForm As frmMain          'module level variable store the form pointer

    Public gxNLMax As Short

    Public valResCnt As Integer
    Public g_valSnapCnt As Integer

    ''' <summary>
    ''' Module-wide loop counters shared by every routine that uses them: findLayerByDataset loops
    ''' on i and DistributeOutletsToStream resets and bumps k, so nesting such routines would
    ''' overwrite each other's counter.
    ''' </summary>
    Public j As Integer, i As Integer, k As Integer

    Public gx_pArryFLs As IArray
    Public gx_pSelLayer As ILayer
    Public gxSelPntIDs As Object

    ''' <summary>
    ''' Set together by dialogBoxSetting; the selection form reads these to choose which list to
    ''' show, its caption and text, and whether several items may be picked.
    ''' </summary>
    Public gxe_dlgSelected As mxeDlg
    Public gx_sDialogDescrip As String
    Public gx_sDialogCaption As String
    Public gx_eMultiSelect As mxeListBox

    Public gxe_burninSelected As mxeBurnIn
    Public gxe_loadDataSelected As mxeDataLoad
    Public gxe_redefineSelected As mxeRedefine
    Public gxe_defineInlet As mxeDefineInlet
    Public gxe_maskSelected As mxeMask

    Public gx_bStop As Boolean
    Public gx_bUpdateFlowDef As Boolean
    Public gx_bUpdateStreamlink As Boolean

    Public bWshdDone As Boolean

    Public gxe_btnIDClicked As mxeBTN
    Public gxerl As String
    Public gxdic As Scripting.IDictionary
    ''' <summary>
    ''' gxStep and gxPauseTime carry no type of their own here and, under Option Strict Off, are
    ''' Object like the last named one.
    ''' </summary>
    Public gxPrg As IStepProgressor, gxStep, gxPauseTime As Object, gxNumStep As Integer
    'for the persistent variables.
    Public gxDebugText As SWTxtFileHandler = New SWTxtFileHandler
    Public bolWshdFormOpen As Boolean = False
    Public frmReportForm As frmReports
    Public m_strModel As String = "SWAT"
    Public gxMsgRet As VB.MsgBoxResult
    ''' <summary>
    ''' Upper bounds are inclusive, so this array holds 51 entries (0 to 50) and m_dsn below holds
    ''' 32 (0 to 31).
    ''' </summary>
    Public valResAdded(50) As Integer
    Public m_bolLFP As Boolean = False
    Public m_dsn(31) As String

    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' Used with SetWindowPos: SWP_NOSIZE Or SWP_NOMOVE gives 3, telling Windows to ignore the
    ''' position and size arguments and change only the z-order.
    ''' </summary>
    Public Const HWND_TOPMOST As Short = -1
    Public Const SWP_NOSIZE As Short = 1
    Public Const SWP_NOMOVE As Short = 2
    Public Const HWND_NOTOPMOST As Short = -2

    ''' <summary>
    ''' Clears the caller's variable through the ByRef parameter; the function itself returns
    ''' Nothing.
    ''' </summary>
    Public Function mxnothing(ByRef obj As stdole.IUnknown) As Object
        obj = Nothing
    End Function
    ''' <summary>
    ''' Builds one Spatial Analyst operator by kind and returns it as a plain COM pointer for the
    ''' caller to cast to the matching operator interface. pRAEnv is replaced by that same object's
    ''' environment interface, so settings made through pRAEnv apply to the returned operator. If
    ''' eSAOp matches none of the four cases, pRAEnv stays a fresh RasterAnalysis and the result is
    ''' Nothing. The output workspace is set only when one is passed.
    ''' </summary>
    Public Function setRAOperator(ByRef eSAOp As mxeSAOp, _
                                  ByRef pRAEnv As IRasterAnalysisEnvironment, _
                                  ByRef pRAEnvRas As IRaster, _
                                  Optional ByRef pOutWS As IWorkspace = Nothing) As stdole.IUnknown
        pRAEnv = New RasterAnalysis

        Dim pRAHydroOp As IHydrologyOp
        Dim pRAMathOp As IMathOp
        Dim pRACnvrsnOp As IConversionOp
        Dim pRAExtr As IExtractionOp
        Dim pUnkOut As stdole.IUnknown

        Select Case eSAOp
            Case mxeSAOp.mxeSAOpHydro
                pRAHydroOp = New RasterHydrologyOp
                pRAEnv = pRAHydroOp
                pUnkOut = pRAHydroOp
            Case mxeSAOp.mxeSAOpCVS
                pRACnvrsnOp = New RasterConversionOp
                pRAEnv = pRACnvrsnOp
                pUnkOut = pRACnvrsnOp
            Case mxeSAOp.mxeSAOpExtr
                pRAExtr = New RasterExtractionOp
                pRAEnv = pRAExtr
                pUnkOut = pRAExtr
            Case mxeSAOp.mxeSAOpMath
                pRAMathOp = New RasterMathOps
                pRAEnv = pRAMathOp
                pUnkOut = pRAMathOp
        End Select

        'add the mask
        Arclic_SpatAnalEnv(pRAEnv, pRAEnvRas)

        If (pOutWS Is Nothing) = False Then
            pRAEnv.OutWorkspace = pOutWS
        End If

        setRAOperator = pUnkOut
    End Function
    ''' <summary>
    ''' Same as setRAOperator, but the output workspace is given by name and opened through
    ''' ws_openWorkspace as a raster workspace; an empty name leaves the output workspace unset.
    ''' </summary>
    Public Function setRAOperator2(ByRef eSAOp As mxeSAOp, _
                                  ByRef pRAEnv As IRasterAnalysisEnvironment, _
                                  ByRef pRAEnvRas As IRaster, _
                                  Optional ByRef sOutWSName As String = "") As stdole.IUnknown
        pRAEnv = New RasterAnalysis

        Dim pRAHydroOp As IHydrologyOp
        Dim pRAMathOp As IMathOp
        Dim pRACnvrsnOp As IConversionOp
        Dim pRAExtr As IExtractionOp
        Dim pUnkOut As stdole.IUnknown
        Dim pOutWS As IWorkspace
        Select Case eSAOp
            Case mxeSAOp.mxeSAOpHydro
                pRAHydroOp = New RasterHydrologyOp
                pRAEnv = pRAHydroOp
                pUnkOut = pRAHydroOp
            Case mxeSAOp.mxeSAOpCVS
                pRACnvrsnOp = New RasterConversionOp
                pRAEnv = pRACnvrsnOp
                pUnkOut = pRACnvrsnOp
            Case mxeSAOp.mxeSAOpExtr
                pRAExtr = New RasterExtractionOp
                pRAEnv = pRAExtr
                pUnkOut = pRAExtr
            Case mxeSAOp.mxeSAOpMath
                pRAMathOp = New RasterMathOps
                pRAEnv = pRAMathOp
                pUnkOut = pRAMathOp
        End Select

        'add the mask
        Arclic_SpatAnalEnv(pRAEnv, pRAEnvRas)

        If Not sOutWSName = "" Then
            pOutWS = ws_openWorkspace(sOutWSName, mxeWSType.mxeWSTypeRaster)
            pRAEnv.OutWorkspace = pOutWS
        End If

        setRAOperator2 = pUnkOut
    End Function
    ''' <summary>
    ''' Returns True only when the named Access database opens and contains a table called TSType.
    ''' With Resume Next, a failed open leaves both objects Nothing, so any failure along the way
    ''' yields False.
    ''' </summary>
    Public Function TSTypeIsExit(ByRef sDatabaseName As String) As Boolean
        On Error Resume Next
        Dim pFWS As IFeatureWorkspace
        Dim pTbl As ITable
        pFWS = ws_OpenAccessDatabase(sDatabaseName)
        pTbl = pFWS.OpenTable("TSType")

        If (pTbl Is Nothing) = False Then
            TSTypeIsExit = True
        Else
            TSTypeIsExit = False
        End If

    End Function

    ''' <summary>
    ''' Must be called before the selection form is shown, since the form takes its mode, caption,
    ''' text and single or multi selection from the globals set here.
    ''' </summary>
    Public Sub dialogBoxSetting(ByRef eSelDialog As mxeDlg, _
                                  ByRef sCaption As String, _
                                  ByRef sDescrip As String, _
                                  Optional ByRef eMultiSelect As mxeListBox = mxeListBox.mxeListBox_selectSingle)
        gxe_dlgSelected = eSelDialog ' a flag to the called form to decide what dialog box to invoke to handle this selection.
        gx_sDialogCaption = sCaption
        gx_sDialogDescrip = sDescrip
        gx_eMultiSelect = eMultiSelect
    End Sub

    ''' <summary>
    ''' Removing an existing key first gives overwrite semantics, because the dictionary's Add
    ''' raises an error when the key is already present.
    ''' </summary>
    Public Sub persistvar(ByRef pDict As Scripting.IDictionary, ByRef vKey As System.Object, ByRef vValue As System.Object)
        If pDict.Exists(vKey) Then pDict.Remove(vKey)
        pDict.Add(vKey, vValue)
    End Sub
    ''' <summary>
    ''' Reuses the splash form's default instance as a modal message window. The interval is in
    ''' milliseconds and, being a Short, cannot exceed 32767.
    ''' </summary>
    Public Sub mxMsgBox(ByRef sDescrip As String, _
                        Optional ByRef iTimeInterval As Short = 1000, _
                        Optional ByRef sCaption As String = "")
        frmSplash.DefInstance.Timer1.Interval = iTimeInterval
        frmSplash.DefInstance.Text = sCaption
        frmSplash.DefInstance.lblDescrip.Text = sDescrip
        frmSplash.DefInstance.ShowDialog()
    End Sub

    ''' <summary>
    ''' Raises the form above all non-topmost windows without moving or resizing it. Any API or
    ''' handle error goes to ErrHandler, and the function returns no value.
    ''' </summary>
    Public Function TopMost(ByRef f As System.Windows.Forms.Form)
        On Error GoTo L0
        SetWindowPos(f.Handle.ToInt32(), HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE)
        Exit Function
L0:
        Call ErrHandler(Err.Number, Err.Description, "mSWGlobal", "TopMost", Nothing)
    End Function
    ''' <summary>
    ''' Rounds the distance between two coordinates to a whole number of cells. Example: 100 and 137
    ''' with cellSize 30 gives 37 / 30 = 1.23, rounded to 1, so 30. CInt rounds halves to even: 45 /
    ''' 30 = 1.5 gives 60, but 75 / 30 = 2.5 also gives 60. A zero cellSize makes the quotient
    ''' non-finite and CInt raises an overflow error.
    ''' </summary>
    Public Function extentDiff(ByRef coord1 As Double, ByRef coord2 As Double, ByRef cellSize As Double) As Double
        Dim diff As Double
        Dim iDiff As Integer
        diff = Math.Abs(coord1 - coord2)
        iDiff = CInt(diff / cellSize)
        extentDiff = iDiff * cellSize
    End Function
    ''' <summary>
    ''' Shrinks pExt1 toward pExt2 side by side, moving each edge only in whole-cell steps so the
    ''' result stays on pExt1's cell grid. An edge already inside pExt2 is kept. Example on X with
    ''' cell 30: pExt1.XMin 0 and pExt2.XMin 95 give xmin = 0 + 90 = 90. Because extentDiff rounds
    ''' to the nearest cell, an edge can land up to half a cell outside pExt2: a gap of 110 becomes
    ''' 120. Equal edges take the Else branch and move by 0.
    ''' </summary>
    Public Function optimizeExtent(ByRef pExt1 As IEnvelope, ByRef pExt2 As IEnvelope, ByRef cellSize As Double) As IEnvelope
        Dim pEnv As IEnvelope
        pEnv = New Envelope
        Dim xmin As Double, xMax As Double, ymin As Double, yMax As Double
        If pExt1.XMin - pExt2.XMin > 0 Then
            xmin = pExt1.XMin
        Else
            xmin = pExt1.XMin + mSWGlobal.extentDiff(pExt1.XMin, pExt2.XMin, cellSize)
        End If

        If pExt1.XMax - pExt2.XMax < 0 Then
            xMax = pExt1.XMax
        Else
            xMax = pExt1.XMax - mSWGlobal.extentDiff(pExt1.XMax, pExt2.XMax, cellSize)
        End If

        If pExt1.YMin - pExt2.YMin > 0 Then
            ymin = pExt1.YMin
        Else
            ymin = pExt1.YMin + mSWGlobal.extentDiff(pExt1.YMin, pExt2.YMin, cellSize)
        End If
        If pExt1.YMax - pExt2.YMax < 0 Then
            yMax = pExt1.YMax
        Else
            yMax = pExt1.YMax - mSWGlobal.extentDiff(pExt1.YMax, pExt2.YMax, cellSize)
        End If
        pEnv.PutCoords(xmin, ymin, xMax, yMax)
        optimizeExtent = pEnv
    End Function
    ''' <summary>
    ''' Moves the progressor to lPos and rewrites the dialog text. Str puts a leading space before
    ''' positive numbers, so lPos 40 reads "Processing... 40% :  " followed by the title, a line
    ''' break, the description and "...".
    ''' </summary>
    Public Sub ProgressReport(ByRef pStepPrg As IStepProgressor, _
                          ByRef pPrgDlg As IProgressDialog2, _
                          ByRef lPos As Integer, _
                          ByRef sTitle As String, _
                          ByRef sDescrip As String)
        pStepPrg.Position = lPos

        With pPrgDlg
            .Description = "Processing..." & Str(lPos) & "% :  " & sTitle & vbCrLf & sDescrip & "..."
        End With
    End Sub

    ''' <summary>
    ''' Adds an integer ArcID field to the layer's feature class and fills it with the offset plus
    ''' the value of each feature's first field. Example: offset 1000 and a first-field value of 7
    ''' store 1007. The cursor is non-recycling, so each feature is its own object and can be stored
    ''' while iterating.
    ''' </summary>
    Public Sub UniqueFeatureID(ByRef pSrceFL As IFeatureLayer, _
                                ByRef dblValueAdded As Double)
        Dim pFCls As IFeatureClass, lFldIdx As Integer
        pFCls = pSrceFL.FeatureClass

        Call Table_AddField(pFCls, "ArcID", True, esriFieldType.esriFieldTypeInteger, 10, 0, 0)

        Dim pFeat As IFeature, pFCur As IFeatureCursor

        pFCur = pSrceFL.Search(Nothing, False)
        pFeat = pFCur.NextFeature
        lFldIdx = pFeat.Fields.FindField("ArcID")
        While (pFeat Is Nothing) = False
            pFeat.Value(lFldIdx) = dblValueAdded + pFeat.Value(0)
            pFeat.Store()
            pFeat = pFCur.NextFeature
        End While
    End Sub
    ''' <summary>
    ''' Creates a progress dialog object with no cancel tracker and no owner window, then sets its
    ''' range and step. Pass the result to ProgressDialog, which casts the same object to
    ''' IProgressDialog2.
    ''' </summary>
    Public Function StepProgressor(ByRef minRange As Integer, _
                                    ByRef maxRange As Integer, _
                                    ByRef stepValue As Integer) As IStepProgressor
        Dim pProgDlg As IProgressDialogFactory = New ProgressDialogFactory
        Dim pStepProg As IStepProgressor = pProgDlg.Create(Nothing, 0)

        With pStepProg
            .MinRange = minRange
            .MaxRange = maxRange
            .StepValue = stepValue
        End With

        StepProgressor = pStepProg
    End Function
    ''' <summary>
    ''' pStepProg must be the object returned by StepProgressor, because the cast to
    ''' IProgressDialog2 succeeds only on the dialog the factory created. Title and text are set
    ''' before the dialog and progressor are shown, so the first display already carries them.
    ''' </summary>
    Public Function ProgressDialog(ByRef Title As String, _
                                   ByRef Descrip As String, _
                                    ByRef pStepProg As IStepProgressor) As IProgressDialog2
        Dim pProgDlg As IProgressDialog2

        pProgDlg = pStepProg
        With pProgDlg
            .Title = Title
            .Description = Descrip
        End With
        ProgressDialog = pProgDlg


        pProgDlg.ShowDialog()

        pStepProg.Show()

    End Function
    ''' <summary>
    ''' Replaces every graphic element in the focus map, not only earlier labels, with one text
    ''' element per feature whose field value is greater than 0. Each text sits on the feature's own
    ''' shape. Rows with null or non-positive values are filtered out by the where clause, and any
    ''' error is reported in a message box.
    ''' </summary>
    Public Sub LabelFeatures(ByRef pApp As IApplication, ByRef TargetLayer As IFeatureLayer, ByRef FieldName As String)
        On Error GoTo L0
        Dim FeatCursor As IFeatureCursor
        Dim mouseFt As IFeature
        Dim pFldIndex As Integer
        Dim pTextElement As ITextElement
        Dim pEle As IElement
        Dim pGraphicsContainer As IGraphicsContainer
        Dim pActiveView As IActiveView
        Dim pQueryFilter As IQueryFilter
        Dim pMxDoc As IMxDocument = pApp.Document
        pGraphicsContainer = pMxDoc.FocusMap
        pActiveView = pMxDoc.FocusMap
        'if there's current cursor existing, clean it.
        If (FeatCursor Is Nothing) = False AndAlso System.Runtime.InteropServices.Marshal.IsComObject(FeatCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(FeatCursor)
        pQueryFilter = New QueryFilter()

        ' The field name is concatenated as-is, so it must be a valid, unquoted numeric column
        ' name in the layer's SQL dialect.
        pQueryFilter.WhereClause = FieldName & " > 0"

        FeatCursor = TargetLayer.Search(pQueryFilter, False)
        mouseFt = FeatCursor.NextFeature
        pGraphicsContainer.DeleteAllElements()
        pActiveView.Refresh()

        pFldIndex = mouseFt.Fields.FindField(FieldName)
        'Cycle through retrieved features
        Do While Not mouseFt Is Nothing
            pTextElement = New TextElement()
            pEle = pTextElement 'interface inheritance, see ArcGIS Developer Help for details
            'Set the text's value to that which was retrieved from the Field Value
            pTextElement.Text = CStr(mouseFt.Value(pFldIndex))

            'Set a geometry to that of the selected feature's Shape
            pEle.Geometry = mouseFt.Shape

            pGraphicsContainer.AddElement(pTextElement, 0)

            mouseFt = FeatCursor.NextFeature

        Loop

        ' Only the graphics phase is redrawn after the labels are added, which avoids redrawing
        ' the map layers again after the full Refresh above.
        pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

        'Release the feature cursor.
        FeatCursor = Nothing
        Exit Sub
L0:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Redraws the focus map's whole active view; pTargetLayer is not read.
    ''' </summary>
    Public Sub ZoomToExtent(ByRef pApp As IApplication, ByRef pTargetLayer As ILayer)
        Dim pDoc As IMxDocument = CType(pApp.Document, IMxDocument)
        Dim pFrameView As IActiveView = CType(pDoc.FocusMap, IActiveView)
        pFrameView.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the layer's AreaOfInterest envelope.
    ''' </summary>
    Public Function GetRasterEnvExtent(ByRef pTargetLayer As ILayer) As IEnvelope
        GetRasterEnvExtent = pTargetLayer.AreaOfInterest

    End Function

    ''' <summary>
    ''' Looks up the editor toolbar by its UID. If it is hidden, it is first docked on the left;
    ''' then it is always set to the hidden dock state.
    ''' </summary>
    Public Sub DockBar(ByRef pApp As IApplication)
        Dim pCmdBar As ICommandBar
        Dim pID As UID = New UID

        pID.Value = "esriEditor.EditingToolbarNew"
        Dim pCmds As ICommandBars = pApp.Document.CommandBars
        pCmdBar = pCmds.Find(pID, False, False)

        'Dock the toolbar left
        If pCmdBar.IsVisible = False Then
            pCmdBar.Dock(esriDockFlags.esriDockLeft, Nothing)
        End If
        pCmdBar.Dock(esriDockFlags.esriDockHide, Nothing)

    End Sub


    ''' <summary>
    ''' Returns the first top-level layer in the focus map whose data source path equals the
    ''' dataset's path, or Nothing if none matches. Layers inside group layers are not visited,
    ''' because IMap.Layer only returns top-level layers.
    ''' </summary>
    Public Function findLayerByDataset(ByRef pApp As IApplication, _
                                       ByRef pDS As IDataset) As ILayer
        Dim pLayer As ILayer
        Dim pMap As IMap
        Dim lLyrCnt As Short
        Dim pMxDoc As IMxDocument
        Dim sDSName As String
        pMxDoc = pApp.Document
        pMap = pMxDoc.FocusMap
        lLyrCnt = pMap.LayerCount()

        For i = 0 To lLyrCnt - 1
            pLayer = pMap.Layer(i)
            sDSName = lyr_dataSource(pLayer, mxeDTNameType.mxeDTNameTypePathName)
            If sDSName = DS_DataSource(pDS, mxeDTNameType.mxeDTNameTypePathName) Then
                findLayerByDataset = pLayer
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Appends one field of the given name, type and length to the fields collection. Call it once
    ''' per column before the collection is used to create a table.
    ''' </summary>
    Public Sub CreateSeriesTable(ByRef pFieldsEdit As IFieldsEdit, _
                                 ByRef sFieldName As String, _
                                 ByRef lLength As Integer, _
                                 ByRef eFieldType As esriFieldType)
        Dim pField As IField
        Dim pFieldEdit As IFieldEdit

        pField = New Field
        pFieldEdit = pField
        With pFieldEdit
            .Length = lLength
            .Name = sFieldName
            .Type = eFieldType
        End With
        pFieldsEdit.AddField(pField)
    End Sub

    ''' <summary>
    ''' For each point passing pQFlt, identifies stream features at the point's location. When
    ''' nothing is hit, that single point, selected by its POINTID, is snapped to stream vertices
    ''' within SnapDist. Because the filter object is passed by reference, the caller's pQFlt keeps
    ''' the last POINTID where clause after the call. The cursor was opened before that change, so
    ''' it still walks the original selection.
    ''' </summary>
    Public Sub DistributeOutletsToStream(ByRef pApp As IApplication, ByRef pHEFL As IFeatureLayer, _
                                        ByRef pPntFL As IFeatureLayer, _
                                        ByRef pQFlt As IQueryFilter, _
                                        ByVal SnapDist As Double)
        Dim lCnt As Integer, lFldIdx As Integer
        Dim pArry As IArray = New ESRI.ArcGIS.esriSystem.Array
        Dim pFeat As IFeature
        Dim pIdenObj As IFeatureIdentifyObj
        Dim pIden As IIdentify = pHEFL
        lFldIdx = pPntFL.FeatureClass.Fields.FindField("POINTID")
        Dim pIDObj As IRowIdentifyObject
        Dim pIdArry As IArray
        Dim pPt As IPoint
        Dim pFId As IFeature
        Dim pfCur As IFeatureCursor = pPntFL.Search(pQFlt, False)
        lCnt = 0
        k = 0
        pFId = pfCur.NextFeature
        While (pFId Is Nothing) = False
            pPt = pFId.Shape
            pIdArry = pIden.Identify(pPt)
            Dim pPrevFeat As IFeature
            If pIdArry Is Nothing Then
                pQFlt.WhereClause = "POINTID=" & Str(pFId.Value(lFldIdx))
                BatchSnappingToPoints(pApp, pPntFL, pQFlt, pHEFL, esriGeometryHitPartType.esriGeometryPartVertex, SnapDist)
            End If
            ' Only an identify result whose first element is a feature result is used; the stream
            ' feature it refers to is collected in pArry.
            If (pIdArry Is Nothing) = False AndAlso TypeOf pIdArry.Element(0) Is IFeatureIdentifyObj Then
                pIdenObj = pIdArry.Element(0)
                pIDObj = pIdenObj
                pFeat = pIDObj.Row
                pArry.Add(pFeat)
                If k = 0 Then
                    k = k + 1
                Else
                    For lCnt = 0 To pArry.Count - 2
                        pPrevFeat = pArry.Element(lCnt)
                    Next
                End If
            End If
            pFId = pfCur.NextFeature
        End While
        pFId = Nothing
        pfCur = Nothing
        pIDObj = Nothing
        pIdArry = Nothing
        pIdenObj = Nothing
        pIden = Nothing

    End Sub

    ''' <summary>
    ''' Works in two passes. First, every point in pPntFL is snapped onto stream boundaries within
    ''' SnapDist. Then each point that has a stream feature within 0.5 map units is projected onto
    ''' the first such feature's polyline and stored.
    ''' </summary>
    Public Sub DistributeOutletsToStream2(ByRef pApp As IApplication, ByRef pHEFL As IFeatureLayer, _
                                        ByRef pPntFL As IFeatureLayer, _
                                        ByRef pStreamPt As IFeatureClass, _
                                        ByRef pQFlt As IQueryFilter, _
                                        ByVal SnapDist As Double)
        Dim pArry As IArray
        Dim pIDObj As IRowIdentifyObject
        Dim pIdArry As IArray
        pArry = New ESRI.ArcGIS.esriSystem.Array

        Dim pPt As IPoint
        Dim pFId As IFeature
        Dim pfCur As IFeatureCursor
        Dim pIdenObj As IFeatureIdentifyObj
        Dim pIden As IIdentify

        ' Every point is first snapped onto the stream boundaries. After that, a point with no
        ' stream within the 0.5 map-unit buffer below is left where it is.
        BatchSnappingToPoints(pApp, pPntFL, Nothing, pHEFL, esriGeometryHitPartType.esriGeometryPartBoundary, SnapDist)

        pfCur = pPntFL.Search(Nothing, False)
        pFId = pfCur.NextFeature
        While (pFId Is Nothing) = False
            'convert feature point into geometry.
            pPt = pFId.Shape
            Dim pGeo As IGeometry, pTopO As ITopologicalOperator
            pTopO = pPt
            'create geometry.
            pGeo = pTopO.Buffer(0.5)
            'create search on buffer.
            Dim pSFlt As ISpatialFilter = New SpatialFilter
            With pSFlt
                .Geometry = pGeo
                .GeometryField = "SHAPE"
                .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            End With

            Dim pStreamfCur As IFeatureCursor = pHEFL.Search(pSFlt, False)
            Dim pStreamF As IFeature = pStreamfCur.NextFeature
            If (pStreamF Is Nothing) = False Then

            'move pPt slightly toward the center of the stream segment... 
            '  it will move along the stream link for a short distance for sure.

            pPt.X = pPt.X + (frmMainForm.m_dblCellsize / 100)
            ' The point is nudged off its exact snapped spot before being projected. Example:
            ' cellsize 30 shifts it by 0.3 in X and 0.06 in Y.
            pPt.Y = pPt.Y + (frmMainForm.m_dblCellsize / 500)
            Dim pPolyline As IPolyline
            Dim pSnapPt As IPoint
            Dim dbRg, lftOFset As Double
            Dim bRightSide As Boolean
            pPolyline = pStreamF.ShapeCopy
            pSnapPt = New Point
            ' Projects the nudged point onto the nearest spot of this one polyline without
            ' extending its ends, so the result always lies on the stream feature.
            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPt, _
                                            True, pSnapPt, _
                                            dbRg, lftOFset, bRightSide)

            pPt.X = pSnapPt.X
            pPt.Y = pSnapPt.Y

            pFId.Shape = pPt
            pFId.Store()
            End If
            pFId = pfCur.NextFeature

            pStreamfCur = Nothing


            ' Forcing a collection frees the dropped stream cursor's COM object before the next
            ' search, so cursors do not pile up across many points.
            System.GC.Collect()

        End While
        pFId = Nothing
        pfCur = Nothing

        pIDObj = Nothing

        pIdArry = Nothing
        pIdenObj = Nothing
        pIden = Nothing

    End Sub

    ''' <summary>
    ''' Copies a value from source to target features, matched on a key, like a one-to-one join.
    ''' Target features come from the where clause, or all of them when it is empty. Each target's
    ''' key is put into a numeric equality clause with no quotes; for key 12, Str makes "KEY= 12".
    ''' Only the first matching source row is used. A target whose key has no source match raises an
    ''' error that goes to ErrHandler and stops the remaining updates.
    ''' </summary>
    Public Sub SetFieldValue(ByRef pTgtFC As IFeatureClass, _
                            ByRef sTgtValFldName As String, _
                            ByRef sTgtQFltWhereclause As String, _
                            ByRef pSrceFC As IFeatureClass, _
                            ByRef sSrceValFldName As String, _
                            ByRef sTgtKeyFldName As String, _
                            ByRef sSrceKeyFldName As String)
        On Error GoTo L0
        Dim lSrceFldIdx As Integer, _
                lTgtKeyFldIdx As Integer, lTgtValFldIdx As Integer
        Dim pTgtF As IFeature
        Dim pTgtFCur As IFeatureCursor
        Dim pSrceFCur As IFeatureCursor
        Dim pQFlt As IQueryFilter
        Dim pSQFlt As IQueryFilter
        pQFlt = New QueryFilter
        If Not sTgtQFltWhereclause = "" Then pQFlt.WhereClause = sTgtQFltWhereclause

        pSQFlt = New QueryFilter

        lSrceFldIdx = pSrceFC.FindField(sSrceValFldName)
        pTgtFCur = pTgtFC.Search(pQFlt, False)
        pTgtF = pTgtFCur.NextFeature
        lTgtKeyFldIdx = pTgtF.Fields.FindField(sTgtKeyFldName)
        lTgtValFldIdx = pTgtF.Fields.FindField(sTgtValFldName)

        While (pTgtF Is Nothing) = False
            pSQFlt.WhereClause = sSrceKeyFldName & "=" & Str(pTgtF.Value(lTgtKeyFldIdx))

            'get the queryfilter from the target feature and subsequently get the
            'record from source feature class by the queryfilter
            pSrceFCur = pSrceFC.Search(pSQFlt, False)
            'set the feature to that retrieved from source, from where the value held in field
            pTgtF.Value(lTgtValFldIdx) = pSrceFCur.NextFeature.Value(lSrceFldIdx)
            pTgtF.Store()
            'Get next target feature
            pTgtF = pTgtFCur.NextFeature
            'clean feature cursor and the queryfilter to release the memory
            pSrceFCur = Nothing
            pSQFlt = Nothing
            pSQFlt = New QueryFilter
            System.GC.Collect()
        End While

        pTgtFCur = Nothing
        pQFlt = Nothing
        pSQFlt = Nothing
        System.GC.Collect()
        Exit Sub
L0:
        Call ErrHandler(Err.Number, Err.Description, "mSWGlobal", "SetFieldValue", Nothing)
    End Sub

    ' move point features based on the input point feature and its target point.
    Public Sub MovePointFeatures(ByRef pSrceF As IFeature, ByRef pTargetPnt As IPoint)
        On Error GoTo L0
        Dim pSrcePnt As IPoint
        Dim dbx, dby As Double, pGeometry As IGeometry
        pSrcePnt = CType(pSrceF.Shape, IPoint)
        gxerl = "1"
        dbx = pTargetPnt.X - pSrcePnt.X
        dby = pTargetPnt.Y - pSrcePnt.Y
        MsgBox("Target X and Y=" & Str(pTargetPnt.X) & " " & Str(pTargetPnt.Y) & vbCrLf & _
               "Source X and Y" & Str(pSrcePnt.X) & ": " & Str(pSrcePnt.Y))
        Dim pTrnsFrm2D As ITransform2D
        gxerl = "2"
        pTrnsFrm2D = CType(pSrceF.Shape, ITransform2D)
        pTrnsFrm2D.Move(dbx, dby)
        pGeometry = pTrnsFrm2D
        pSrceF.Shape = pGeometry
        pSrceF.Store()
        Exit Sub
L0:
        Call ErrHandler(Err.Number, Err.Description, "mSWGlobal", "movePointFeatures", gxerl)
    End Sub

    ''' <summary>
    ''' Shows the raster analysis environment in one message box: prefixes, cell size, extent, mask,
    ''' output spatial reference and output workspace. A missing extent leaves all coordinates at 0,
    ''' and a missing mask, spatial reference or workspace shows as an empty name.
    ''' </summary>
    Public Sub printspatialAnalystEnvironment(ByRef pRAEnv As IRasterAnalysisEnvironment)
        With pRAEnv
            Dim pEnv As IEnvelope
            Dim pGeoDS As IGeoDataset
            Dim pDS As IDataset
            Dim TempName As String
            Dim xmin, xMax, ymin, yMax As Double

            Dim dCellSize As Double
            ' Get the Environment CELLSIZE and read it
            .GetCellSize(esriRasterEnvSettingEnum.esriRasterEnvValue, dCellSize)

            .GetExtent(esriRasterEnvSettingEnum.esriRasterEnvValue, pEnv)
            pGeoDS = .Mask
            If Not pEnv Is Nothing Then
                xmin = pEnv.XMin
                xMax = pEnv.XMax
                ymin = pEnv.YMin
                yMax = pEnv.YMax
            End If
            If Not pGeoDS Is Nothing Then
                pDS = pGeoDS
                TempName = pDS.BrowseName
            Else
                TempName = ""
            End If

            Dim SR As String
            Dim outWS As String
            If Not pRAEnv.OutSpatialReference Is Nothing Then
                SR = pRAEnv.OutSpatialReference.Name
            Else : SR = ""
            End If
            If Not pRAEnv.OutWorkspace Is Nothing Then
                outWS = pRAEnv.OutWorkspace.PathName
            Else : outWS = ""
            End If

            MsgBox("DefaultOutputRasterPrefix: " & pRAEnv.DefaultOutputRasterPrefix & _
                   vbCrLf & "DefaultOutputVectorPrefix: " & pRAEnv.DefaultOutputVectorPrefix & _
                   vbCrLf & "Cellsize: " & dCellSize & vbCrLf & "Extent  " & _
                   vbCrLf & "   xmin =" & xmin & "  xMax=" & xMax & vbCrLf & _
                   "   yxmin =" & ymin & "  yMax=" & yMax & vbCrLf & "Mask Name: " & TempName _
                   & vbCrLf & "OutputSpatialReference: " & SR & vbCrLf & "OutWorkspaceName: " & outWS)
        End With
    End Sub


    ''' <summary>
    ''' The five selection enums used by the dialogs (burn-in, mask, data load, redefine, inlet)
    ''' start at 10, 20, 30, 40 and 50, so their values never overlap when held in one variable.
    ''' </summary>
    Public Enum mxeBurnIn
        mxeBurnIn_DSN = 10
        mxeBurnIn_RFV1 = 11
        mxeBurnIn_RFV3 = 12
        mxeBurnIn_NHD = 13
    End Enum

    ''' <summary>
    ''' Values run from 0 to 8 in declaration order, and dialogBoxSetting stores the chosen one in
    ''' gxe_dlgSelected.
    ''' </summary>
    Public Enum mxeDlg
        mxeDlg_burnIn = 0
        mxeDlg_openDataset
        mxeDlg_enumDataset
        mxeDlg_redefine
        mxeDlg_defineInlet
        mxeDlg_showRasLyrs
        mxeDlg_showFeatLyrs
        mxeDlg_mask
        mxeDlg_showFeatLyrsPoly
    End Enum
    
    Public Enum mxeDataLoad
        mxeDataLoad_disk = 30
        mxeDataLoad_TOC
    End Enum

    Public Enum mxeRedefine
        mxeRedefine_Outlet = 40
        mxeRedefine_Inlet
    End Enum

    Public Enum mxeDefineInlet
        mxeDefineInlet_pointsource = 50
        mxeDefineInlet_WatershedRain

    End Enum

    Public Enum mxeMask
        eDISK_mxeMask = 20
        eVIEW_mxeMask
        eMANUAL_mxeMask
    End Enum

    Public Enum mxeListBox
        mxeListBox_selectSingle = 0
        mxeListBox_selectMult
    End Enum

    '* the following are all the event pointer for 'Click' event of the button on the
    '* user interface.

    Public Enum mxeBTN
        mxeBTN_openDem = 1
        mxeBTN_mapinfo
        mxeBTN_delinMask
        mxeBTN_editVertex
        mxeBTN_flowdirAcc
        mxeBTN_strDef
        mxeBTN_openTable
        mxeBTN_addPoint
        mxeBTN_removeIOutlet
        mxeBTN_redefine
        mxeBTN_select
        mxeBTN_undo
        mxeBTN_wsdDelin
        mxeBTN_SBNParamsCalc
        mxeBTN_AddResrv
        mxeBTN_remResrv

    End Enum

    ''' <summary>
    ''' Members without a value continue from the previous one, so the text paths take 5 to 8. Every
    ''' other member is numbered explicitly, and no two members share a value.
    ''' </summary>
    Public Enum mxePST
        ePST_txtDemPath = 5
        ePST_txtMaskPath
        ePST_txtThresholdArea
        ePST_txtBurnInPath
        ePST_txtAddbyTable = 15
        ePST_propZfactor = 13
        ePST_propTotalAccArea = 14

        ePST_dirtyProjectSetup = 16
        ePST_dirtyWSDTool = 17
        ePST_dirtyFlowDirAcc = 18
        ePST_dirtyStrDef = 19
        ePST_dirtyWSDDelin = 20
        ePST_dirtyWSDParams = 21

        ePST_eventPointAdded = 30
        ePST_ntmCellside = 31
        ePST_ntmFlowLenThreshold = 32
        ePST_ntmNumTraceArc = 33

        ePST_ntmNumOutlets = 40
        ePST_ntmNumSubs = 41
        ePST_txtUserWshds = 50
        ePST_txtUsersStreams = 51
    End Enum
End Module
