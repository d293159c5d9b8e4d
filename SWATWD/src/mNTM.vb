' Builds a chain of comma-separated text files from a layer of connected lines (each line with
' from/to nodes), then works out for each mesh box which neighbouring box it drains to.
' populateMeshBoxID tags each line with a value taken from the overlay box that contains it.
' createStreamTextFile dumps the lines and stores their count in m_textlinecount, which sizes the
' arrays of every later stage. The order, flow-length and direction stages must then run in that
' order, each reading the previous file token by token and writing it back with columns added. The
' last stage writes per box a downstream box, an eight-neighbour direction code and a meandering
' ratio.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessor
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mNTM

    'USER OUTPUT VARIABLES
    Public Const MXC_NC_txtStream As String = "ntmStream.txt"
    Public Const MXC_NC_txtStreamOrder As String = "ntmStreamOrder.txt"
    Public Const MXC_NC_txtFlowLength As String = "ntmStreamLength.txt"
    Public Const MXC_NC_txtUFDirection As String = "ntmUpFlowDirection.txt"

    ''' <summary>
    ''' Row count of the target layer, set only by createStreamTextFile. The three reader stages use
    ''' it as the upper bound of their 1-based arrays, so it must be set first in the same session,
    ''' and their input must have no more data rows than this count.
    ''' </summary>
    Private m_textlinecount As Integer

    ''' <summary>
    ''' For each overlay feature, writes that feature's first field value into MeshBoxID of every
    ''' target feature lying wholly inside a slightly enlarged envelope of the overlay feature's
    ''' extent. Target features that straddle a box edge keep whatever MeshBoxID they already had,
    ''' and where boxes overlap the overlay feature read last wins.
    ''' </summary>
    Public Sub populateMeshBoxID(ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
    ByRef pOverLayFL As ESRI.ArcGIS.Carto.IFeatureLayer, _
    Optional ByRef extentExpandRatio As Single = 0.01)
        Dim pFeatCur As IFeatureCursor
        Dim idxMBoxID As Integer
        Dim pFeature As IFeature
        Dim pEnv As IEnvelope
        Dim pFeatCur_1 As ICursor
        Dim pFeature_1 As IRow
        Dim pSpatialFilter As ISpatialFilter

        ' The field is added before FindField so that idxMBoxID points at it.
        mAGUtil.Table_AddField(pTargetFL.FeatureClass, "MeshBoxID", True, esriFieldType.esriFieldTypeInteger, 6, 0, 0)

        idxMBoxID = pTargetFL.FeatureClass.FindField("MeshBoxID")

        'first select meshbox features
        pFeatCur = pOverLayFL.Search(Nothing, False)
        pFeature = pFeatCur.NextFeature
        pSpatialFilter = New SpatialFilter
        Do While Not pFeature Is Nothing
            pEnv = pFeature.Extent

            pSpatialFilter.Geometry = pEnv
            pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            pSpatialFilter.GeometryField = pTargetFL.FeatureClass.ShapeFieldName

            Dim pSelectionSet As ISelectionSet
            ' The intersect query against the unexpanded extent gathers the candidates, so the
            ' stricter Contains test below runs only on this selection set rather than on the
            ' whole class.
            pSelectionSet = pTargetFL.FeatureClass.Select(pSpatialFilter, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, Nothing)

            ' With asRatio False the amounts are absolute map units: for a 1000 by 500 box and the
            ' default ratio 0.01, the envelope is expanded by 10 and 5 units, so lines ending
            ' exactly on the box edge still count as contained.
            pEnv.Expand(pFeature.Extent.Width * extentExpandRatio, pFeature.Extent.Height * extentExpandRatio, False)

            pSpatialFilter.Geometry = pEnv
            pSpatialFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelContains
            pSelectionSet.Search(pSpatialFilter, False, pFeatCur_1)
            pFeature_1 = pFeatCur_1.NextRow
            Do While Not pFeature_1 Is Nothing
                ' Value(0) is whatever the overlay class holds in its first field. Store writes
                ' each matched row at once, one update per line.
                pFeature_1.Value(idxMBoxID) = pFeature.Value(0)
                pFeature_1.Store()
                pFeature_1 = pFeatCur_1.NextRow
            Loop

            pFeature = pFeatCur.NextFeature
        Loop

    End Sub

    ''' <summary>
    ''' Writes one row per target feature with ARCID, Shape_Length, FROM_NODE, TO_NODE and
    ''' MeshBoxID, under a five-name header that createStreamOrderTextFile skips as five tokens. Any
    ''' error is passed to ErrHandler, and the jump to CleanUp still closes file 1.
    ''' </summary>
    Public Sub createStreamTextFile(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
    ByRef sTextFileFullPathName As String, _
    ByRef pTargetFL As ESRI.ArcGIS.Carto.IFeatureLayer)
        On Error GoTo ErrorHandler
        Dim fs As Scripting.FileSystemObject = CreateObject("Scripting.FileSystemObject")

        Dim i, j As Integer
        Dim pFeatCur As IFeatureCursor
        Dim pTargetTbl As IFeatureClass
        Dim pFeature As IFeature
        Dim idxArcID, idxShapeLeng, idxFrom, idxTo, idxMeshID As Integer
        Dim sBuf As String
        Dim vBuf As Object
        Dim pStepPro As ESRI.ArcGIS.esriSystem.IStepProgressor
        Dim vMB As Object

        pTargetTbl = pTargetFL.FeatureClass

        ' FindField returns -1 for a missing field; reading Value(-1) in the loop then raises an
        ' error that lands in ErrorHandler, leaving only the rows written so far.
        idxArcID = pTargetTbl.FindField("ARCID")
        idxShapeLeng = pTargetTbl.FindField("Shape_Length")
        idxFrom = pTargetTbl.FindField("FROM_NODE")
        idxTo = pTargetTbl.FindField("TO_NODE")
        idxMeshID = pTargetTbl.FindField("MeshBoxID")
        pTargetTbl = Nothing

        If fs.FileExists(sTextFileFullPathName) Then
            fs.DeleteFile(sTextFileFullPathName)
        End If

        ' File number 1 is fixed, and the reader stages and countRowInTextFile also use it, so
        ' none of them may run while another holds number 1 open.
        FileOpen(1, sTextFileFullPathName, OpenMode.Output)
        PrintLine(1, "LineID, ShapeLength, FromNode, ToNode, BoxID")

        pFeatCur = pTargetFL.Search(Nothing, False)
        pFeature = pFeatCur.NextFeature

        ' Kept module-wide because the later stages size their arrays from it and never recount
        ' the file.
        m_textlinecount = pTargetFL.FeatureClass.FeatureCount(Nothing)
        pStepPro = mAGUtil.setupProgressor(pApp, m_textlinecount)
        vMB = 0.0001
        Do While Not pFeature Is Nothing
            i = i + 1
            mAGUtil.onProcessing(pStepPro, i, "Creating stream text file...", 0.0001)
            ' The length is rounded to one decimal (123.456 is written as 123.5), and every later
            ' stage works from this rounded value.
            PrintLine(1, pFeature.Value(idxArcID) & "," & _
            Math.Round(pFeature.Value(idxShapeLeng), 1) & "," & _
            pFeature.Value(idxFrom) & "," & _
            pFeature.Value(idxTo) & "," & _
            pFeature.Value(idxMeshID))
            pFeature = pFeatCur.NextFeature
        Loop

CleanUp:
        FileClose(1)
        pStepPro = Nothing
        Exit Sub

ErrorHandler:
        ErrHandler(Err.Number, Err.Description, "mNTM", "createStreamTextFile", gxerl)
        GoTo CleanUp

    End Sub

    ''' <summary>
    ''' Gives each line an order equal to one plus the longest run of lines feeding it. Lines whose
    ''' FromNode is no line's ToNode get 1, and a line is ordered in a round only if every line
    ''' feeding it was ordered in an earlier round. Rows are written as they are ordered, so all
    ''' order-1 lines come first, then order 2 and so on, which createFlowLengthTextFile depends on.
    ''' Example: headwaters A and B meeting at C give C order 2; if C and another headwater E feed
    ''' D, D waits a round and gets 3.
    ''' </summary>
    Public Sub createStreamOrderTextFile(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
    ByRef strInFullPathName As String, _
    ByRef strOutFullPathName As String)
        Dim j, k, m As Integer
        ' Arrays run from 1 to m_textlinecount and index 0 is unused. Going by the column order,
        ' NodeUp holds FromNode, AUpstreamNodeDown holds ToNode and AUpstreamOrder holds BoxID.
        Dim Name(m_textlinecount) As Integer
        Dim STOrder(m_textlinecount) As Integer
        Dim AUpstreamNodeDown(m_textlinecount) As Integer
        Dim AUpstreamOrder(m_textlinecount) As Integer
        Dim SaveSTOrder(m_textlinecount) As Integer

        Dim Length(m_textlinecount) As Double
        Dim NodeUp(m_textlinecount) As Integer

        Dim vStr1, vStr2, vStr3, vStr4, vStr5, vStr6 As Object
        Dim sStr7 As String
        Dim fs As Scripting.FileSystemObject
        Dim pSTO As Object
        Dim pStepPro As IStepProgressor
        Dim vMB As Object

        pStepPro = mAGUtil.setupProgressor(pApp, m_textlinecount)
        vMB = 0.0001

        fs = CreateObject("Scripting.FileSystemObject")
        FileOpen(1, strInFullPathName, OpenMode.Input)

        j = 0

        ' Consumes the five header names; Input splits on commas, so each name is one token.
        Input(1, vStr1)
        Input(1, vStr2)
        Input(1, vStr3)
        Input(1, vStr4)
        Input(1, sStr7)

        ' Each row must be exactly five tokens; a short or long row shifts every later value into
        ' the wrong array.
        Do While Not EOF(1)
            mAGUtil.onProcessing(pStepPro, j, "Reading Input text file...", 0.0001)
            j = j + 1

            Input(1, Name(j))
            Input(1, Length(j))

            Input(1, NodeUp(j))
            Input(1, AUpstreamNodeDown(j))
            Input(1, AUpstreamOrder(j))
        Loop

        ' m is the number of data rows read.
        m = j
        FileClose(1)

        If fs.FileExists(strOutFullPathName) Then
            fs.DeleteFile(strOutFullPathName)
        End If
        FileOpen(2, strOutFullPathName, OpenMode.Output)

        PrintLine(2, "LineID, ShapeLength, FromNode, ToNode, BoxID, Order")
        Dim currOrder As Integer
        Dim iRepeat As Integer
        For j = 1 To m
            mAGUtil.onProcessing(pStepPro, j, "Writing stream order...", 0.0001)

            STOrder(j) = 1
            For k = 1 To m
                ' One line whose ToNode equals this FromNode is enough to mark the line as not yet
                ' ordered. The jump to 67 skips the SaveSTOrder assignment, whose default 0
                ' already matches.
                If AUpstreamNodeDown(k) = NodeUp(j) Then
                    STOrder(j) = 0
                    GoTo 67
                End If
            Next
            SaveSTOrder(j) = STOrder(j)
            If STOrder(j) = 1 Then

                ' Order is written as "0.000", for example 1.000, and the next stage reads it back
                ' into an Integer array.
                pSTO = VB6.Format(Name(j), "0")
                sStr7 = VB6.Format(Length(j), "0.000")
                vStr3 = VB6.Format(NodeUp(j), "0")
                vStr4 = VB6.Format(AUpstreamNodeDown(j), "0")
                vStr5 = VB6.Format(AUpstreamOrder(j), "0")
                vStr6 = VB6.Format(STOrder(j), "0.000")

                PrintLine(2, pSTO & ", " & sStr7 & ", " & vStr3 & ", " & vStr4 & ", " & vStr5 & ", " & vStr6)
            End If
67:     Next

        ' Each pass of the Do loop is one order level, starting at 2. Decisions within a pass use
        ' SaveSTOrder, the snapshot from the end of the previous pass, so a line ordered earlier
        ' in the same pass cannot let a downstream line join that level.
        currOrder = 1
        iRepeat = 1
        Do While (iRepeat = 1)
            currOrder = currOrder + 1
            iRepeat = 0

            For j = 1 To m
                mAGUtil.onProcessing(pStepPro, j, "Writing stream order...", 0.0001)

                If STOrder(j) = 0 Then
                    For k = 1 To m
                        ' Any feeding line still unordered in the snapshot defers this line to a
                        ' later pass.
                        If AUpstreamNodeDown(k) = NodeUp(j) And SaveSTOrder(k) = 0 Then
                            GoTo 68
                        End If
                    Next
                    STOrder(j) = currOrder

                    pSTO = VB6.Format(Name(j), "0")
                    sStr7 = VB6.Format(Length(j), "0.000")
                    vStr3 = VB6.Format(NodeUp(j), "0")
                    vStr4 = VB6.Format(AUpstreamNodeDown(j), "0")
                    vStr5 = VB6.Format(AUpstreamOrder(j), "0")
                    vStr6 = VB6.Format(STOrder(j), "0.000")

                    PrintLine(2, pSTO & ", " & sStr7 & ", " & vStr3 & ", " & vStr4 & ", " & vStr5 & ", " & vStr6)
                End If

68:             If STOrder(j) = 0 Then
                    ' iRepeat stays 0 only when a whole pass leaves no line at 0, which ends the
                    ' loop.
                    iRepeat = 1
                End If
            Next
            ' Refreshed only after the whole pass, so the next level sees every line ordered in
            ' this one.
            For j = 1 To m
                SaveSTOrder(j) = STOrder(j)
            Next
        Loop

        FileClose(2)
        pStepPro = Nothing

    End Sub

    ''' <summary>
    ''' Computes for each line the longest path length from a headwater down to and including the
    ''' line. Order-1 lines take their own length; every other line takes its own length plus the
    ''' largest total among lines whose ToNode equals its FromNode. The input is sorted by ascending
    ''' order and a feeding line always has a lower order, so every feeder of row j lies before it
    ''' and one forward pass suffices. Example: feeders totalling 100 and 250 into a 50-long line
    ''' give 300.
    ''' </summary>
    Public Sub createFlowLengthTextFile(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
    ByRef strInFullPathName As String, _
    ByRef strOutFullPathName As String)

        Dim j, k, m, n As Integer
        Dim Name(m_textlinecount) As Integer
        Dim STOrder(m_textlinecount) As Integer
        Dim AUpstreamNodeDown(m_textlinecount) As Integer
        Dim AUpstreamOrder(m_textlinecount) As Integer

        Dim Length(m_textlinecount) As Double
        Dim NodeUp(m_textlinecount) As Integer
        Dim UpArcLengths(m_textlinecount) As Double

        Dim pCellSide As Object
        Dim Maxlength As Double
        Dim vStr1, vStr2, vStr3, vStr4, vStr5, vStr6 As Object
        Dim sStr7 As String
        Dim fs As Scripting.FileSystemObject
        Dim pSTO As Object
        Dim pStepPro As IStepProgressor
        Dim vMB As Object

        fs = CreateObject("Scripting.FileSystemObject")
        pStepPro = mAGUtil.setupProgressor(pApp, m_textlinecount)
        vMB = 0.001

        FileOpen(1, strInFullPathName, OpenMode.Input)

        j = 0

        ' Six header tokens this time, the extra one being the Order name.
        Input(1, vStr1)
        Input(1, vStr2)
        Input(1, vStr3)
        Input(1, vStr4)
        Input(1, vStr5)
        Input(1, sStr7)

        Do While Not EOF(1)
            mAGUtil.onProcessing(pStepPro, j, "processing...", 0.0001)
            j = j + 1

            Input(1, Name(j))
            Input(1, Length(j))

            Input(1, NodeUp(j))
            Input(1, AUpstreamNodeDown(j))
            Input(1, AUpstreamOrder(j))
            Input(1, STOrder(j))


        Loop

        m = j
        FileClose(1)

        ' Copies lengths for the leading run of order-1 rows and stops at the first other order.
        ' If every row is order 1, the loop finishes with j = m + 1, so n = m and the second loop
        ' does nothing.
        For j = 1 To m
            mAGUtil.onProcessing(pStepPro, j, "processing...", 0.0001)

            If STOrder(j) = 1 Then
                UpArcLengths(j) = Length(j)
            Else
                Exit For
            End If
        Next
        n = j - 1

        For j = n + 1 To m
            mAGUtil.onProcessing(pStepPro, j, "processing...", 0.0001)

            Maxlength = 0

            ' Only rows before j are searched, which relies on the sorted order noted above.
            For k = 1 To j - 1

                If AUpstreamNodeDown(k) = NodeUp(j) Then
                    If UpArcLengths(k) > Maxlength Then
                        Maxlength = UpArcLengths(k)
                    End If
                End If
            Next
            ' When no earlier row feeds this line, Maxlength stays 0 and the total is just the
            ' line's own length.
            UpArcLengths(j) = Maxlength + Length(j)
        Next

        If fs.FileExists(strOutFullPathName) Then
            fs.DeleteFile(strOutFullPathName)
        End If
        FileOpen(2, strOutFullPathName, OpenMode.Output)

        PrintLine(2, "LineID, ShapeLength, FromNode, ToNode, BoxID, Order, UpstreamFlowLength")

        For j = 1 To m
            mAGUtil.onProcessing(pStepPro, j, "calculating flowlength...", 0.0001)

            pSTO = VB6.Format(Name(j), "0")
            sStr7 = VB6.Format(Length(j), "0.000")
            vStr3 = VB6.Format(NodeUp(j), "0")
            vStr4 = VB6.Format(AUpstreamNodeDown(j), "0")
            vStr5 = VB6.Format(AUpstreamOrder(j), "0")
            ' Order is written back as a whole number here, unlike the "0.000" format of the
            ' previous stage.
            vStr6 = VB6.Format(STOrder(j), "0")
            pCellSide = VB6.Format(UpArcLengths(j), "0.000")

            PrintLine(2, pSTO & ", " & sStr7 & ", " & vStr3 & ", " & vStr4 & ", " & vStr5 & ", " & vStr6 & ", " & pCellSide)
        Next

        FileClose(2)

        pStepPro.Hide()
        pStepPro = Nothing

    End Sub

    'Create all of the UpFlowDirection data.
    Public Sub createUFDirection(ByRef pApp As ESRI.ArcGIS.Framework.IApplication, _
    ByRef strInFullPathName As String, _
    ByRef strOutFullPathName As String, _
    ByRef numCols As Object, ByRef Threshold As Object, _
    ByRef cellside As Object, ByRef numTracArcs As Object)
        ' Works per box rather than per line. For each distinct BoxID it takes the exit line (the
        ' box's line with the greatest upstream flow length) and finds the box that line flows
        ' into (ExitBoxID) and the length the lines run through it; when that run is shorter than
        ' Threshold, it follows up to numTracArcs further lines to reach the box beyond. Targets
        ' two cells away in a straight line are pulled back to the adjacent cell and crossing
        ' diagonal pairs are reset, before each box gets a direction code and a meandering ratio.
        ' Box IDs are treated as cells numbered row by row with numCols per row.
        Dim vStr1, vStr2, vStr3, vStr4, vStr5, vStr6, vStr7 As Object
        Dim vStr8, vStr9, vStr10, vStr11, vStr12 As Object
        Dim vStr As Object

        Dim sStr6 As String
        Dim fs As Scripting.FileSystemObject
        Dim pSTO As Object

        Dim Name(m_textlinecount) As Integer
        Dim NodeUp(m_textlinecount) As Integer
        Dim AUpstreamNodeDown(m_textlinecount) As Integer
        Dim AUpstreamOrder(m_textlinecount) As Integer
        Dim STOrder(m_textlinecount) As Integer
        Dim UpstreamNameID(m_textlinecount) As Integer
        Dim NodeDown(m_textlinecount) As Integer
        Dim iUF(m_textlinecount) As Integer
        Dim iCounter(m_textlinecount) As Integer
        Dim NextNodeDown(m_textlinecount) As Integer
        Dim LeftPointer(m_textlinecount) As Integer
        Dim DownArc(m_textlinecount) As Integer

        Dim Length(m_textlinecount) As Double
        Dim UpstreamLength(m_textlinecount) As Double
        Dim dblMaxLen(m_textlinecount) As Double
        Dim dblMeander(m_textlinecount) As Double
        Dim LengthDown(m_textlinecount) As Double
        Dim SaveUpstreamLength(m_textlinecount) As Double
        ' Holds row indices of the lines traced downstream of the run through ExitBoxID, filled
        ' from index 1 up to numTracArcs.
        Dim vArcArray(numTracArcs) As Integer

        Dim j, k, m, kk, ir, n, jR, a As Integer

        Dim ir2 As Integer
        Dim iNodeCnt As Integer
        Dim iCurNodeID As Integer

        Dim Ratio As Object
        Dim dblPRatio, dblSRatio As Double
        Dim pNumUFs As Integer
        Dim pNumDFs As Integer

        fs = CreateObject("Scripting.FileSystemObject")

        FileOpen(3, strInFullPathName, OpenMode.Input)

        j = 0

        ' Seven header tokens, the last one being the UpstreamFlowLength name.
        Input(3, vStr1)
        Input(3, vStr2)
        Input(3, vStr3)
        Input(3, vStr4)
        Input(3, vStr5)
        Input(3, vStr6)
        Input(3, sStr6)

        ' Rows keep the order createFlowLengthTextFile wrote them in; that order decides which box
        ' is listed first and which line wins ties below.
        Do While Not EOF(3)
            j = j + 1

            Input(3, Name(j))
            Input(3, Length(j))
            Input(3, NodeUp(j))
            Input(3, AUpstreamNodeDown(j))
            Input(3, AUpstreamOrder(j))
            Input(3, STOrder(j))
            Input(3, UpstreamLength(j))
        Loop

        m = j
        FileClose(3)

        a = 0

        ' Collects distinct BoxIDs in first-seen order into UpstreamNameID(1..jR); a repeated ID
        ' jumps past the append.
        For j = 1 To m

            For k = 1 To a
                If AUpstreamOrder(j) = UpstreamNameID(k) Then
                    GoTo 68
                End If
            Next

            a = a + 1
            UpstreamNameID(a) = AUpstreamOrder(j)

68:     Next
        jR = a

        ' Exit line per box: the strictly-greater test keeps the first row on ties, and a box
        ' whose lines all have UpstreamLength 0 keeps iCounter 0.
        For j = 1 To jR

            dblMaxLen(j) = 0
            iCounter(j) = 0

            For k = 1 To m

                If UpstreamNameID(j) = AUpstreamOrder(k) Then

                    If UpstreamLength(k) > dblMaxLen(j) Then
                        dblMaxLen(j) = UpstreamLength(k)
                        iCounter(j) = k
                    End If
                End If
            Next

        Next

        ' ExitBoxID is the box of the first line that starts at the exit line's ToNode, and
        ' LeftPointer is that box's position in UpstreamNameID. When no line starts there, the box
        ' drains out of the network and both stay 0.
        For j = 1 To jR
            NextNodeDown(j) = 0
            LeftPointer(j) = 0

            For k = 1 To m
                If AUpstreamNodeDown(iCounter(j)) = NodeUp(k) Then
                    NextNodeDown(j) = AUpstreamOrder(k)

                    ' Every BoxID in the file was collected above, so this search finds the box
                    ' and jumps to 69.
                    For ir = 1 To jR
                        If UpstreamNameID(ir) = NextNodeDown(j) Then
                            LeftPointer(j) = ir
                            GoTo 69
                        End If
                    Next
                    Exit For
                End If
            Next

69:     Next

        ' Only boxes with an ExitBoxID get a reach; the Else branch zeroes the others.
        For j = 1 To jR
            If NextNodeDown(j) <> 0 Then

                LengthDown(j) = 0
                iCurNodeID = iCounter(j)

                ' Walks line by line from the exit line while the next line lies in ExitBoxID,
                ' adding lengths to LengthDown. It stops at the first line outside that box or at
                ' a dead end, leaving iCurNodeID at the last line walked; the jump to 67 restarts
                ' the For from 1.
                Do
                    For k = 1 To m
                        If AUpstreamNodeDown(iCurNodeID) = NodeUp(k) AndAlso AUpstreamOrder(k) = NextNodeDown(j) Then
                            LengthDown(j) = LengthDown(j) + Length(k)
                            iCurNodeID = k
                            k = 1
                            GoTo 67
                        End If
                    Next

                    Exit Do
67:             Loop

                ' DownArc starts as the box reached just after the run through ExitBoxID, or 0 if
                ' the path ends there.
                DownArc(j) = 0
                For k = 1 To m
                    If AUpstreamNodeDown(iCurNodeID) = NodeUp(k) Then
                        DownArc(j) = AUpstreamOrder(k)
                        Exit For
                    End If
                Next

                ' Records up to numTracArcs further downstream lines, following the first matching
                ' line at each node.
                iNodeCnt = 1
                Do
                    For n = 1 To m
                        If AUpstreamNodeDown(iCurNodeID) = NodeUp(n) Then
                            vArcArray(iNodeCnt) = n
                            iCurNodeID = n
                            n = 1
                            If iNodeCnt = numTracArcs Then
                                iNodeCnt = iNodeCnt + 1
                                Exit For
                            Else
                                iNodeCnt = iNodeCnt + 1
                                GoTo 77
                            End If
                        End If
                    Next
                    Exit Do
77:             Loop
                ' Whether the path ends before the limit or at it, iNodeCnt was incremented once
                ' past the last stored line.
                iNodeCnt = iNodeCnt - 1

                'Find if it forms a loop within the number of arcs specified.
                'Sum arc length and calculate maximum down stream length within specified arcs
                Dim iCtr, iICtr2 As Integer
                iCtr = 1
                Do
                    For ir2 = iCtr To iNodeCnt

                        If AUpstreamOrder(vArcArray(ir2)) = NextNodeDown(j) Then
                            For iICtr2 = iCtr To ir2
                                LengthDown(j) = LengthDown(j) + Length(vArcArray(iICtr2))
                            Next

                            iCtr = ir2 + 1
                            GoTo 88
                        ElseIf iCtr > iNodeCnt Then
                            DownArc(j) = AUpstreamOrder(vArcArray(iCtr - 1))
                        Else
                            DownArc(j) = AUpstreamOrder(vArcArray(iCtr))
                        End If
                    Next
                    Exit Do
88:             Loop

                'Determine upstream length rollup here

                SaveUpstreamLength(j) = LengthDown(j)

                ' SaveUpstreamLength keeps the reach through ExitBoxID before any further
                ' extension. Example: a reach of 300 and a Threshold of 500 give 0.6, so the run
                ' through ExitBoxID counts as too short and DownArc becomes the target.
                Ratio = LengthDown(j) / Threshold
                If Ratio < 1 Then
                    Do
                        ' Extends the reach along the traced lines, from where the previous scan
                        ' stopped, through each line that lies in DownArc.
                        For ir = iCtr To iNodeCnt
                            If AUpstreamOrder(vArcArray(ir)) = DownArc(j) Then
                                For iICtr2 = iCtr To ir
                                    LengthDown(j) = LengthDown(j) + Length(vArcArray(iICtr2))
                                Next
                                iCtr = ir + 1
                                GoTo 45
                            End If
                        Next
                        Exit Do
45:                 Loop
                    NodeDown(j) = DownArc(j)
                Else
                    ' Reach long enough: ExitBoxID itself is the target.
                    NodeDown(j) = NextNodeDown(j)
                End If
            Else
                LengthDown(j) = 0
                NodeDown(j) = 0
            End If
        Next

        ' A box with a reach but no target (DownArc stayed 0) falls back to ExitBoxID.
        For j = 1 To jR
            If LengthDown(j) > 0 And NodeDown(j) = 0 Then
                NodeDown(j) = NextNodeDown(j)
            End If
        Next

        ' A target two cells away along a row (±2) or a column (±2·numCols) is replaced by the
        ' adjacent cell in between, and the reach reverts to the saved one. With numCols 10, box
        ' 45 targeting 65 is redirected to 55.
        For j = 1 To jR
            If NodeDown(j) = UpstreamNameID(j) + 2 Then
                NodeDown(j) = UpstreamNameID(j) + 1
                LengthDown(j) = SaveUpstreamLength(j)
            End If
            If NodeDown(j) = UpstreamNameID(j) - 2 Then
                NodeDown(j) = UpstreamNameID(j) - 1
                LengthDown(j) = SaveUpstreamLength(j)
            End If

            If NodeDown(j) = UpstreamNameID(j) + (2 * numCols) Then
                NodeDown(j) = UpstreamNameID(j) + numCols
                LengthDown(j) = SaveUpstreamLength(j)
            End If
            If NodeDown(j) = UpstreamNameID(j) - (2 * numCols) Then
                NodeDown(j) = UpstreamNameID(j) - numCols
                LengthDown(j) = SaveUpstreamLength(j)
            End If
        Next

        ' Codes the target relative to the box: 1 for +1, 4 for −numCols, 16 for −1, 64 for
        ' +numCols, and 2, 8, 32 and 128 for the diagonals. A box with no target gets 0, and a
        ' target that is not a neighbour gets −99.
        For j = 1 To jR
            kk = NodeDown(j)
            Select Case kk

                Case 0
                    iUF(j) = 0
                Case UpstreamNameID(j) + 1
                    iUF(j) = 1
                Case UpstreamNameID(j) - numCols + 1
                    iUF(j) = 2
                Case UpstreamNameID(j) - numCols
                    iUF(j) = 4
                Case UpstreamNameID(j) - numCols - 1
                    iUF(j) = 8
                Case UpstreamNameID(j) - 1
                    iUF(j) = 16
                Case UpstreamNameID(j) + numCols - 1
                    iUF(j) = 32
                Case UpstreamNameID(j) + numCols
                    iUF(j) = 64
                Case UpstreamNameID(j) + numCols + 1
                    iUF(j) = 128
                Case Else
                    iUF(j) = -99
            End Select
        Next

        ' Resets pairs whose diagonal moves would cross. With numCols 10, box 25 coded 2 targets
        ' 16 while box 15 coded 128 targets 26, so both go back to their ExitBoxID and saved
        ' reach. Since every j,k pair is tried, each crossing is caught from either side.
        For j = 1 To jR
            For k = 1 To jR
                If (iUF(j) = 2 And iUF(k) = 128 And UpstreamNameID(j) = UpstreamNameID(k) + numCols) Or _
                (iUF(j) = 2 And iUF(k) = 8 And UpstreamNameID(j) = UpstreamNameID(k) - 1) Or _
                (iUF(j) = 32 And iUF(k) = 128 And UpstreamNameID(j) = UpstreamNameID(k) + 1) Or _
                (iUF(j) = 32 And iUF(k) = 8 And UpstreamNameID(j) = UpstreamNameID(k) - numCols) Then
                    NodeDown(j) = NextNodeDown(j)
                    LengthDown(j) = SaveUpstreamLength(j)
                    NodeDown(k) = NextNodeDown(k)
                    LengthDown(k) = SaveUpstreamLength(k)
                End If
            Next
        Next

        ' Recoded because the reset above may have changed NodeDown; an ExitBoxID that is not
        ' adjacent yields −99.
        For j = 1 To jR
            Select Case NodeDown(j)
                Case 0
                    iUF(j) = 0
                Case UpstreamNameID(j) + 1
                    iUF(j) = 1
                Case UpstreamNameID(j) - numCols + 1
                    iUF(j) = 2
                Case UpstreamNameID(j) - numCols
                    iUF(j) = 4
                Case UpstreamNameID(j) - numCols - 1
                    iUF(j) = 8
                Case UpstreamNameID(j) - 1
                    iUF(j) = 16
                Case UpstreamNameID(j) + numCols - 1
                    iUF(j) = 32
                Case UpstreamNameID(j) + numCols
                    iUF(j) = 64
                Case UpstreamNameID(j) + numCols + 1
                    iUF(j) = 128
                Case Else
                    iUF(j) = -99
            End Select
        Next

        'calculate the percentages of diagonal and secondary flowpath
        pNumDFs = 0
        pNumUFs = 0

        ' Meandering is the reach divided by the straight distance to the target: cellside for
        ' side moves and √2·cellside for diagonals. With cellside 100 and a reach of 150, a side
        ' move gives 1.5 and a diagonal 1.061. pNumDFs counts side moves and pNumUFs diagonals;
        ' codes 0 and −99 count as neither.
        For j = 1 To jR

            Select Case iUF(j)
                Case 0
                    dblMeander(j) = 0
                Case 1, 4, 16, 64
                    dblMeander(j) = CDbl(LengthDown(j) / cellside)
                    pNumDFs = pNumDFs + 1
                Case 2, 8, 32, 128
                    dblMeander(j) = CDbl(LengthDown(j) / (Math.Sqrt(2) * cellside))
                    pNumUFs = pNumUFs + 1
                Case -99
                    dblMeander(j) = -99
            End Select
        Next
        ' The two percentages add up to 100 and form the side-to-corner line of the report.
        dblPRatio = 100 * (pNumDFs / (pNumDFs + pNumUFs))
        dblSRatio = 100 * (pNumUFs / (pNumDFs + pNumUFs))

        If fs.FileExists(strOutFullPathName) Then
            fs.DeleteFile(strOutFullPathName)
        End If
        FileOpen(4, strOutFullPathName, OpenMode.Output)

        ' The report opens with the run parameters and the side/corner split, then a blank line,
        ' then one row per box.
        vStr8 = VB6.Format(numCols, "0")
        vStr9 = VB6.Format(Threshold, "0.000")
        vStr11 = VB6.Format(cellside, "0.000")
        vStr12 = VB6.Format(numTracArcs, "")
        vStr1 = VB6.Format(dblPRatio, "0.00")
        vStr2 = VB6.Format(dblSRatio, "0.00")


        PrintLine(4, "Number of columns = " & vStr8)
        PrintLine(4, "Threshold = " & vStr9)
        PrintLine(4, "Cell side = " & vStr11)
        PrintLine(4, "numTracArcs = " & numTracArcs)
        PrintLine(4, "Side-to-corner ratio = " & vStr1 & " / " & vStr2)
        PrintLine(4)

        ' The column names map in order to UpstreamNameID, NodeDown, iUF, LengthDown, dblMeander,
        ' iCounter, dblMaxLen, NextNodeDown, LeftPointer, SaveUpstreamLength and DownArc.
        vStr7 = "BoxID, DSBoxID, FDBox, Reach, Meandering, ExitLineIndex, BoxU/SLength, ExitBoxID, ExitBoxIndex, ShortReach, NextExitBoxID"
        PrintLine(4, vStr7)

        For j = 1 To jR
            vStr = VB6.Format(UpstreamNameID(j), "0")
            vStr3 = VB6.Format(NodeDown(j), "0")
            vStr4 = VB6.Format(iUF(j), "0")
            vStr5 = VB6.Format(LengthDown(j), "0.000")
            vStr6 = VB6.Format(dblMeander(j), "0.000")
            vStr10 = VB6.Format(iCounter(j), "0")
            vStr11 = VB6.Format(dblMaxLen(j), "0.000")
            vStr12 = VB6.Format(NextNodeDown(j), "0")
            vStr8 = VB6.Format(LeftPointer(j), "0")
            pSTO = VB6.Format(SaveUpstreamLength(j), "0.000")
            vStr9 = VB6.Format(DownArc(j), "0")
            PrintLine(4, vStr & ", " & vStr3 & ", " & vStr4 & "," & vStr5 & "," & vStr6 & "," & vStr10 & "," & vStr11 & "," & vStr12 & "," & vStr8 & "," & pSTO & "," & vStr9)
        Next
        FileClose(4)

    End Sub

    ''' <summary>
    ''' Counts the comma- and line-separated tokens read by Input, not text lines: a file with a
    ''' five-field header and three five-field rows returns 20. It uses file number 1, so it must
    ''' not be called while that number is open. With no declared return type, it returns Object.
    ''' </summary>
    Public Function countRowInTextFile(ByRef sFilePath As String)
        Dim i As Integer
        Dim vBuf As Object

        FileOpen(1, sFilePath, OpenMode.Input)

        Do While Not EOF(1)
            Input(1, vBuf)
            i = i + 1
        Loop

        FileClose(1)

        countRowInTextFile = i

    End Function

End Module
