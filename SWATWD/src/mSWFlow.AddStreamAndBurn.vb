' Traces flow paths over a D8 flow-direction raster (FDR) and writes new stream cells into a
' stream raster. It also burns a stream raster into a DEM, gives longest-flow-path lines the grid
' code of their subbasin, and finds the next reach downstream in a node-linked stream network. The
' two stream-adding routines share one trace: convert a map point to a pixel, follow the FDR codes
' cell by cell, and overwrite matching stream cells with a value above the stream band maximum
' until the path leaves the data or meets a different stream value. AddStreamNewUnMod works on one
' 3500-cell window around the point, while AddStreamNew walks both rasters block by block. Both
' routines set the module-level gxerl marker as they go so the error handler can report how far
' they got.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataManagementTools

Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports System.IO
Imports ESRI.ArcGIS.ConversionTools
Imports ESRI.ArcGIS.SpatialAnalystTools
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessor

Partial Module mSWFlow



    ''' <summary>
    ''' Traces downstream from point through FDR and overwrites Streams cells inside a single 3500
    ''' by 3500 window, using the value (stream band maximum + i). Cells outside that window are
    ''' never reached, because leaving the window ends the trace.
    ''' </summary>
    Public Sub AddStreamNewUnMod(ByRef point As IPoint, ByRef FDR As IRaster, ByRef Streams As IRaster, ByVal i As Integer)
        On Error GoTo Err
        gxerl = "1"
        ' Window edge in pixels. The 1750 used below is half of it, so the window is centred on
        ' the start cell where the raster edges allow.
        Const pixelSize As Integer = 3500
        Dim done As Boolean

        Dim xCoord As Integer
        Dim yCoord As Integer
        Dim colOffset As Integer
        Dim rowOffset As Integer
        Dim stopFlag As Boolean
        Dim In_Count As Integer

        Dim pRasBandFDR As IRasterBand 'band objects for reading pixels
        Dim pRasBandColFDR As IRasterBandCollection 'rasterbands in raster
        Dim rawpixels As IRawPixels
        Dim rasterpropsFDR As IRasterProps 'has raster properties
        Dim rowBufferFDR As IPixelBlock 'pixelblock buffers
        Dim pnt As IPnt
        Dim theReturnValue As Object

        Dim rawpixels2 As IRawPixels
        Dim pRasBandStreams As IRasterBand
        Dim pRasBandColStreams As IRasterBandCollection
        Dim rowbuffered As IPixelBlock
        Dim stopvalue As Integer
        Dim OutPixels As Object
        Dim pixelValue As Object

        pRasBandColFDR = FDR
        pRasBandFDR = pRasBandColFDR.Item(0)
        rasterpropsFDR = pRasBandFDR

        rawpixels = pRasBandFDR
        gxerl = "2"
        pRasBandColStreams = Streams
        pRasBandStreams = pRasBandColStreams.Item(0)
        rawpixels2 = pRasBandStreams

        gxerl = "3"
        pnt = New DblPnt
        pnt.SetCoords(pixelSize, pixelSize)
        ' Both buffers have the same size so that one column and row offset addresses the same
        ' cell in FDR and Streams.
        rowBufferFDR = rawpixels.CreatePixelBlock(pnt)
        rowbuffered = rawpixels2.CreatePixelBlock(pnt)


        With rasterpropsFDR.Extent
            ' Map-to-pixel conversion with a top-down row, e.g. XMin 0, XMax 1000, Width 100, X
            ' 255 gives column 25, and Y 255 on a 100-row raster gives 100 - 25 - 1 = row 74.
            xCoord = CInt(Fix((point.X - .XMin) / (.XMax - .XMin) * rasterpropsFDR.Width))
            yCoord = CInt(Fix((point.Y - .YMin) / (.YMax - .YMin) * rasterpropsFDR.Height))
            yCoord = rasterpropsFDR.Height - yCoord - 1
        End With


        ' Clamps the window origin at zero, so a start near the left or top edge gets a window
        ' that is not centred.
        If xCoord - 1750 < 0 Then
            xCoord = 0
        Else
            xCoord = xCoord - 1750
        End If

        If yCoord - 1750 < 0 Then
            yCoord = 0
        Else
            yCoord = yCoord - 1750
        End If

        colOffset = xCoord
        rowOffset = yCoord
        pnt = New DblPnt
        pnt.SetCoords(colOffset, rowOffset)

        ' Reads both rasters at the same offset. pnt keeps this offset until the write-back at the
        ' end.
        rawpixels.Read(pnt, rowBufferFDR)

        rawpixels2.Read(pnt, rowbuffered)

        ' Taken from the band statistics before any cell is written, so the new value starts above
        ' every value the statistics report.
        stopvalue = pRasBandStreams.Statistics.Maximum

        gxerl = "4"

        ' Writes go into this array and are pushed back to the stream block only after the loop
        ' ends.
        OutPixels = rowbuffered.SafeArray(0)

        gxerl = "5"

        With rasterpropsFDR.Extent
            ' Recomputes the start cell because xCoord and yCoord were overwritten with the window
            ' origin above.
            xCoord = CInt(Fix((point.X - .XMin) / (.XMax - .XMin) * rasterpropsFDR.Width))
            yCoord = CInt(Fix((point.Y - .YMin) / (.YMax - .YMin) * rasterpropsFDR.Height))
            yCoord = rasterpropsFDR.Height - yCoord - 1
        End With


        done = True

        ' The trace starts only if the start cell is inside the window and has FDR data. Its
        ' stream value becomes the value that later cells must match to be overwritten. Otherwise
        ' the loop is skipped and the block is written back unchanged.
        If xCoord < pixelSize + colOffset And xCoord >= colOffset And yCoord < pixelSize + rowOffset And yCoord >= rowOffset Then
            If rowBufferFDR.GetVal(0, xCoord - colOffset, yCoord - rowOffset) <> rasterpropsFDR.NoDataValue Then
                theReturnValue = rowbuffered.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
                done = False
            End If
        End If

        gxerl = "6"
        Dim oldvalue As Object

        ' New stream value, e.g. stream maximum 12 and i = 3 give 15.
        oldvalue = stopvalue + i

        stopFlag = False
        Dim streamindex As Integer
        Dim j As Integer
        Dim Checked As Boolean

        Do While Not done

            ' D8 codes with rows growing downward: 1 east, 2 southeast, 4 south, 8 southwest, 16
            ' west, 32 northwest, 64 north, 128 northeast. Any other code ends the trace.
            Select Case rowBufferFDR.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
                Case 1
                    xCoord = xCoord + 1
                Case 2
                    xCoord = xCoord + 1
                    yCoord = yCoord + 1
                Case 4
                    yCoord = yCoord + 1
                Case 8
                    yCoord = yCoord + 1
                    xCoord = xCoord - 1
                Case 16
                    xCoord = xCoord - 1
                Case 32
                    xCoord = xCoord - 1
                    yCoord = yCoord - 1
                Case 64
                    yCoord = yCoord - 1
                Case 128
                    xCoord = xCoord + 1
                    yCoord = yCoord - 1
                Case Else
                    Exit Do
            End Select


            ' Steps taken since the start or since the last restart. The restart logic compares
            ' against this count.
            streamindex = streamindex + 1

            done = True

            ' Stepping out of the window or onto FDR NoData leaves done True, which ends the loop.
            If xCoord < pixelSize + colOffset And xCoord >= colOffset And yCoord < pixelSize + rowOffset And yCoord >= rowOffset Then
                If rowBufferFDR.GetVal(0, xCoord - colOffset, yCoord - rowOffset) <> rasterpropsFDR.NoDataValue Then

                    pixelValue = rowbuffered.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
                    Checked = True


                    ' Boxed unsigned pixels are compared with Equals or Int64 conversion, other
                    ' types by late-bound comparison under Option Strict Off.
                    If TypeOf (pixelValue) Is System.UInt16 Or TypeOf (pixelValue) Is System.UInt32 Then
                        Checked = pixelValue.Equals(theReturnValue)
                    Else
                        If pixelValue <> theReturnValue Then
                            Checked = False
                        End If
                    End If


                    ' The cell holds a value other than the start value, so the trace either
                    ' restarts or stops here.
                    If Checked = False Then

                        If TypeOf (pixelValue) Is System.UInt16 Or TypeOf (pixelValue) Is System.UInt32 Then
                            Checked = (System.Convert.ToInt64(pixelValue) = System.Convert.ToInt64(oldvalue))
                        Else
                            If pixelValue = oldvalue Then
                                Checked = True
                            End If
                        End If

                        ' Reaching a cell already holding the new value restarts the trace from
                        ' the point. On that pass the old new value becomes the value to match and
                        ' one less is written.
                        If Checked = True Then
                            'new stream has been added to the stream network

                            xCoord = CInt(Fix((point.X - rasterpropsFDR.Extent.XMin) / (rasterpropsFDR.Extent.XMax - rasterpropsFDR.Extent.XMin) * rasterpropsFDR.Width))
                            yCoord = CInt(Fix((point.Y - rasterpropsFDR.Extent.YMin) / (rasterpropsFDR.Extent.YMax - rasterpropsFDR.Extent.YMin) * rasterpropsFDR.Height))
                            yCoord = rasterpropsFDR.Height - yCoord - 1

                            ' j keeps the step count at which the earlier pass met that cell, and
                            ' the restarted pass stops when it reaches the same count.
                            j = streamindex
                            streamindex = 0
                            theReturnValue = oldvalue
                            oldvalue = oldvalue - 1

                            done = False
                            stopFlag = True
                        Else
                            'the FDR grid may be correct or not (where FDR is created by switching off carve option), but the flowdir of this cell points away from the stream network that is being traced here
                            'e.g. it may cross the stream, or have flow in the wrong orientation
                            done = True

                        End If


                    Else
                        'This is a check to see if we get to the start of a tiledrain or not
                        If stopFlag = True Then
                            ' Ends the restarted pass after exactly j steps.
                            If streamindex = j Then
                                Exit Do
                            End If
                        End If

                        ' A cell already written in this pass means the flow directions loop.
                        If OutPixels(xCoord - colOffset, yCoord - rowOffset) = oldvalue Then
                            Exit Do
                        End If

                        ' Converts to the pixel's own type so that the array element keeps the
                        ' band's data type.
                        If TypeOf (pixelValue) Is System.UInt16 Then
                            OutPixels(xCoord - colOffset, yCoord - rowOffset) = System.Convert.ToUInt16(oldvalue)
                        ElseIf TypeOf (pixelValue) Is System.UInt32 Then
                            OutPixels(xCoord - colOffset, yCoord - rowOffset) = System.Convert.ToUInt32(oldvalue)
                        Else

                            OutPixels(xCoord - colOffset, yCoord - rowOffset) = oldvalue
                        End If

                        done = False

                    End If

                End If
            End If

            ' Counts loop passes. It is not read anywhere in this routine.
            In_Count = In_Count + 1
        Loop


        ' Copies the edited array back into the block and writes it at the window origin still
        ' held in pnt.
        rowbuffered.SafeArray(0) = OutPixels
        rawpixels2.Write(pnt, rowbuffered)


        ' Drops the COM references to the bands, buffers and array.
        pRasBandFDR = Nothing
        pRasBandColFDR = Nothing
        rasterpropsFDR = Nothing
        rawpixels = Nothing
        rowBufferFDR = Nothing
        pRasBandStreams = Nothing
        pRasBandColStreams = Nothing
        rawpixels2 = Nothing
        rowbuffered = Nothing
        OutPixels = Nothing
        pnt = Nothing
        pixelValue = Nothing

        Exit Sub
Err:
        ' Reports the point's X and the last gxerl marker that was reached.
        ErrHandler(Err.Number, Err.Description, "mSWFlow X = " & point.X, "AddstreamNew", gxerl)


    End Sub

    ''' <summary>
    ''' Same trace as AddStreamNewUnMod, but both rasters are walked in 3500 by 3500 blocks by
    ''' pixel-block cursors. The trace continues in each later block that contains the current cell,
    ''' and every block is written back in turn.
    ''' </summary>
    Public Sub AddStreamNew(ByRef point As IPoint, ByRef FDR As IRaster, ByRef Streams As IRaster, ByVal i As Integer)
        On Error GoTo Err
1:
2:
3:
4:
5:
6:
7:
8:
9:
10:
12:
13:
14:
16:
17:
18:
19:
20:
21:
22:
23:
24:
25:
26:     gxerl = "1"
        Dim done As Boolean

        Dim colOffset As Integer
        Dim rowOffset As Integer
        Dim numCols As Integer
        Dim numRows As Integer
        Dim colOffset2 As Integer
        Dim rowOffset2 As Integer
        Dim numCols2 As Integer
        Dim numRows2 As Integer
        Dim xCoord As Integer
        Dim yCoord As Integer
        Dim stopFlag As Boolean
        ' Incremented once per block and not otherwise read.
        Dim blockCount As Integer
        Dim In_Count As Integer

        Dim pRasBandCol As IRasterBandCollection 'rasterbands in raster
        Dim pRasBand As IRasterBand 'band objects for reading pixels
        Dim rasterprops As IRasterProps 'has raster properties
        Dim rawpixels As IRawPixels
        Dim rowBuffer As IPixelBlock3 'pixelblock buffers
        Dim pntBuffer As IPnt

        Dim RowBufferCursor As IPixelBlockCursor
        Dim pStreamBlockCursor As IPixelBlockCursor
        Dim pixelBlock2 As IPixelBlock
        Dim OutPixels As Object
        Dim pixelValue As Object
        Dim theReturnValue As Object
        Dim stopvalue As Integer
        ' Raster cache acquired for the stream pixels. It is returned after the block loop and
        ' also in the error handler.
        Dim pRasterCache As Object
        Dim rawpixels2 As IRawPixels
        Dim pRasBnd2 As IRasterBand
        Dim pRasBandCol2 As IRasterBandCollection
        Dim oldvalue As Object
        Dim streamindex As Integer
        Dim j As Integer
        Dim Checked As Boolean

27:     pRasBandCol = FDR
28:     pRasBand = pRasBandCol.Item(0)
29:     rasterprops = pRasBand
30:     rawpixels = pRasBand
31:
32:     gxerl = "2"
33:     pRasBandCol2 = Streams
34:     pRasBnd2 = pRasBandCol2.Item(0)
36:     rawpixels2 = pRasBnd2
38:     gxerl = "3"
39:     pntBuffer = New DblPnt
        RowBufferCursor = New PixelBlockCursor
        ' The FDR cursor and the stream cursor use the same block size, and the trace indexes the
        ' stream block with the FDR block's offsets, so the two cursors must advance in step.
        RowBufferCursor.InitByRawPixels(rawpixels, 3500, 3500)

        pStreamBlockCursor = New PixelBlockCursor
        pStreamBlockCursor.InitByRawPixels(rawpixels2, 3500, 3500)

        ' Fetches the first block from each cursor. The output offsets for the stream cursor are
        ' not used afterwards.
        rowBuffer = CType(RowBufferCursor.NextBlock(colOffset, rowOffset, numCols, numRows), IPixelBlock3)
        pixelBlock2 = pStreamBlockCursor.NextBlock(colOffset2, rowOffset2, numCols2, numRows2)
        pRasterCache = rawpixels2.AcquireCache
        ' Read before any block is written, as in AddStreamNewUnMod.
        stopvalue = pRasBnd2.Statistics.Maximum
48:
49:     pntBuffer.X = 0
50:     pntBuffer.Y = 0
53:     gxerl = "4"
58:     gxerl = "5"
59:     With rasterprops.Extent
60:         xCoord = CInt(Fix((point.X - .XMin) / (.XMax - .XMin) * rasterprops.Width))
61:         yCoord = CInt(Fix((point.Y - .YMin) / (.YMax - .YMin) * rasterprops.Height))
62:         yCoord = rasterprops.Height - yCoord - 1
63:
64:
        End With
65:
66:     done = True

        ' The start is checked only against the first block. If the point lies elsewhere, done
        ' stays True until the check after a later block is fetched.
        If xCoord < numCols + colOffset And xCoord >= colOffset And yCoord < numRows + rowOffset And yCoord >= rowOffset Then
            If rowBuffer.GetVal(0, xCoord - colOffset, yCoord - rowOffset) <> rasterprops.NoDataValue Then
                theReturnValue = pixelBlock2.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
                done = False
            End If
        End If
72:
73:
74:
75:     gxerl = "6"
76:
77:
79:     oldvalue = stopvalue + i
85:     stopFlag = False

        ' One pass per block pair. The inner trace runs only while done is False, so blocks the
        ' path never reaches are written back unchanged.
        Do While Not rowBuffer Is Nothing
            blockCount = blockCount + 1
            ' Fresh array per stream block. It holds this block's edits until the block is
            ' written.
            OutPixels = pixelBlock2.SafeArray(0)

86:         Do While Not done
87:             Select Case rowBuffer.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
                    ' Same D8 codes as above (1 east, 2 southeast, 4 south and so on clockwise to
                    ' 128 northeast).
                    Case 1
89:                     xCoord = xCoord + 1
90:
                    Case 2
91:                     xCoord = xCoord + 1
92:                     yCoord = yCoord + 1
93:
                    Case 4
94:                     yCoord = yCoord + 1
95:
                    Case 8
96:                     yCoord = yCoord + 1
97:                     xCoord = xCoord - 1
98:
                    Case 16
99:                     xCoord = xCoord - 1
100:
                    Case 32
101:                    xCoord = xCoord - 1
102:                    yCoord = yCoord - 1
103:
                    Case 64
104:                    yCoord = yCoord - 1
105:
                    Case 128
106:                    xCoord = xCoord + 1
107:                    yCoord = yCoord - 1
108:
                End Select
109:
110:            streamindex = streamindex + 1
111:
112:
113:            done = True
114:            If xCoord < numCols + colOffset And xCoord >= colOffset And yCoord < numRows + rowOffset And yCoord >= rowOffset Then
115:                If rowBuffer.GetVal(0, xCoord - colOffset, yCoord - rowOffset) <> rasterprops.NoDataValue Then
116:                    pixelValue = pixelBlock2.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
119:                    Checked = True
120:                    If TypeOf (pixelValue) Is System.UInt16 Or TypeOf (pixelValue) Is System.UInt32 Then
121:                        Checked = pixelValue.Equals(theReturnValue)
122:
                        Else
123:                        If pixelValue <> theReturnValue Then
124:                            Checked = False
125:
                            End If
126:
                        End If
127:
128:                    If Checked = False Then
132:                        If TypeOf (pixelValue) Is System.UInt16 Or TypeOf (pixelValue) Is System.UInt32 Then
133:                            Checked = (System.Convert.ToInt64(pixelValue) = System.Convert.ToInt64(oldvalue))
134:
                            Else
135:                            If pixelValue = oldvalue Then
136:                                Checked = True
137:
                                End If
138:
                            End If
139:
140:                        If Checked = True Then
                                'new stream has been added to the stream network
141:
142:
143:                            xCoord = CInt(Fix((point.X - rasterprops.Extent.XMin) / (rasterprops.Extent.XMax - rasterprops.Extent.XMin) * rasterprops.Width))
144:                            yCoord = CInt(Fix((point.Y - rasterprops.Extent.YMin) / (rasterprops.Extent.YMax - rasterprops.Extent.YMin) * rasterprops.Height))
145:                            yCoord = rasterprops.Height - yCoord - 1
146:                            j = streamindex
147:                            streamindex = 0
148:                            theReturnValue = oldvalue
149:                            oldvalue = oldvalue - 1
150:                            done = False
151:                            stopFlag = True
152:
                            Else
                                'the FDR grid may be correct or not (where FDR is created by switching off carve option), but the flowdir of this cell points away from the stream network that is being traced here
                                'e.g. it may cross the stream, or have flow in the wrong orientation
153:
154:                            done = True
155:
                            End If
156:
                        Else
                            'This is a check to see if we get to the start of a tiledrain or not
157:                        If stopFlag = True Then
158:                            If streamindex = j Then
159:                                Exit Do
                                End If
161:
                            End If
162:                        If TypeOf (pixelValue) Is System.UInt16 Then
163:                            OutPixels(xCoord - colOffset, yCoord - rowOffset) = System.Convert.ToUInt16(oldvalue)
164:
                            ElseIf TypeOf (pixelValue) Is System.UInt32 Then
165:                            OutPixels(xCoord - colOffset, yCoord - rowOffset) = System.Convert.ToUInt32(oldvalue)
166:
                            Else
167:                            OutPixels(xCoord - colOffset, yCoord - rowOffset) = oldvalue
168:
                            End If
169:
170:                        done = False
171:
                        End If
172:
                    Else
173:
174:
                    End If
175:
                End If
176:            In_Count = In_Count + 1
177:
            Loop
178:        pntBuffer.SetCoords(colOffset, rowOffset)
            ' Writes the block at the FDR block's offset, which pntBuffer has just been set to.
            pixelBlock2.SafeArray(0) = OutPixels
            ' Writing each block before the cursors advance keeps edits from being lost when the
            ' next block is fetched.
            rawpixels2.Write(pntBuffer, pixelBlock2)

180:        rowBuffer = RowBufferCursor.NextBlock(colOffset, rowOffset, numCols, numRows)
181:        pixelBlock2 = pStreamBlockCursor.NextBlock(colOffset2, rowOffset2, numCols2, numRows2)
182:        If xCoord < numCols + colOffset And xCoord >= colOffset And yCoord < numRows + rowOffset And yCoord >= rowOffset Then
183:            If rowBuffer.GetVal(0, xCoord - colOffset, yCoord - rowOffset) <> rasterprops.NoDataValue Then
184:                theReturnValue = pixelBlock2.GetVal(0, xCoord - colOffset, yCoord - rowOffset)
185:                done = False
186:
                End If
187:
            End If
188:
        Loop
189:    rawpixels2.ReturnCache(pRasterCache)

        ' Releases the COM references once the cache has been returned.
        pRasBand = Nothing
        pRasBandCol = Nothing
        rasterprops = Nothing
        rawpixels = Nothing
        rowBuffer = Nothing
        pRasBnd2 = Nothing
        pRasBandCol2 = Nothing
        rawpixels2 = Nothing
190:    pixelBlock2 = Nothing
191:    OutPixels = Nothing
192:    pntBuffer = Nothing
193:    pixelValue = Nothing

        Exit Sub
Err:
        ' Err.Erl gives the numeric line label that was last passed, which the labels throughout
        ' this routine provide.
        ErrHandler(Err.Number, Err.Description, "mSWFlow X = " & point.X, "AddstreamNew", "Line Num = " & Err.Erl)
        ' Returns the cache if the failure happened after it was acquired.
        If Not pRasterCache Is Nothing Then rawpixels2.ReturnCache(pRasterCache)


    End Sub


    ''' <summary>
    ''' Lowers streams relative to the rest of the DEM. Every cell off the stream raster is raised
    ''' by the DEM's full range, and stream cells keep their height. The result is returned as a new
    ''' layer named BurnedDem.
    ''' </summary>
    Public Function BurnDem(ByRef pApp As IApplication, ByRef pDEMGDS As IGeoDataset, ByRef pStreamRL As IRasterLayer) As IRasterLayer
        On Error GoTo Err
        Dim pLogicalOp As ILogicalOp
        Dim pCondOp As IConditionalOp
        Dim pBurnedDem As IGeoDataset
        Dim pRMO As IRasterMakerOp
        Dim MathOp As IMathSupportOp
        Dim pFillInGDS As IGeoDataset
        Dim pDEMRasSt As IRasterStatistics
        Dim DEMRange As Integer

        ' Burn the streams into the DEM

        pCondOp = New RasterConditionalOp
        pRMO = New RasterMakerOp
        ' Called with the raster maker before the constant raster is made, so the constant is
        ' created under whatever settings that helper derives from the DEM.
        mAGUtil.Arclic_SpatAnalEnv(pRMO, pDEMGDS)

        MathOp = New RasterMathSupportOp
        pLogicalOp = New RasterMathOps

        pDEMRasSt = mAGUtil.ras_Statistics(pDEMGDS)
        ' E.g. minimum 100 and maximum 350 give 250. A range like 249.4 rounds down to 249, so the
        ' raise can fall slightly short of the full relief.
        DEMRange = Math.Round(pDEMRasSt.Maximum - pDEMRasSt.Minimum)

        ' MakeConstant with True builds an integer constant raster of the range, which is added to
        ' every DEM cell.
        pFillInGDS = MathOp.Plus(pDEMGDS, pRMO.MakeConstant(DEMRange, True))
        ' Where the stream raster is NoData the raised DEM is used, and elsewhere the original
        ' height is used. In the example above, an off-stream cell at 200 becomes 450 and a stream
        ' cell at 300 stays 300.
        pBurnedDem = pCondOp.Con(pLogicalOp.IsNull(pStreamRL.Raster), pFillInGDS, pDEMGDS)

        ' Return skips the error label. After an error the function falls through to End Function
        ' and returns Nothing.
        Return mAGUtil.lyr_create(pApp, pBurnedDem, "BurnedDem", False, True)

Err:
        ErrHandler(Err.Number, Err.Description, "mSWFlow", "BurnStreams", gxerl)
    End Function

    ''' <summary>
    ''' For each feature in the longest-flow-path layer, copies GRIDCODE from the watershed polygon
    ''' found under one point of the line into that feature's GRID_CODE field.
    ''' </summary>
    Public Sub SetLongestPathGridCode(ByRef pLFPFL As IFeatureLayer, ByRef pWSDFL As IFeatureLayer)
        Dim pFeatCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim WSDFeat As IFeature
        pFeatCur = pLFPFL.Search(Nothing, False)
        pFeat = pFeatCur.NextFeature

        Dim feat_gridcode_fld As Integer
        ' Field indexes are looked up once and reused for every feature, so all features must
        ' share the schema of the first one.
        feat_gridcode_fld = pFeat.Fields.FindField("GRID_CODE")
        Dim feat_gridcode_fld_orig As Integer
        feat_gridcode_fld_orig = pWSDFL.FeatureClass.Fields.FindField("GRIDCODE")

        Do Until pFeat Is Nothing
            Dim pPolyline As IPolyline
            Dim tmppt As IPoint
            pPolyline = pFeat.Shape

            'get the gridcode of the subbasin that it lies in
            tmppt = New ESRI.ArcGIS.Geometry.Point
            ' Takes the point 60% of the way along the line, because True makes 0.6 a ratio of the
            ' line's length rather than a distance.
            pPolyline.QueryPoint(esriSegmentExtension.esriExtendTangents, 0.6, True, tmppt)

            WSDFeat = mAGUtil.ExtractFeatureFromOnePoint(pWSDFL, tmppt)

            ' When no watershed feature is found, GRID_CODE is left as it was, and the feature is
            ' still stored.
            If Not WSDFeat Is Nothing Then
                pFeat.Value(feat_gridcode_fld) = WSDFeat.Value(feat_gridcode_fld_orig)
            End If

            pFeat.Store()
            pFeat = pFeatCur.NextFeature
        Loop
    End Sub
    ''' <summary>
    ''' Returns the stream feature whose From_Node equals the To_Node of the feature with the given
    ''' ObjectID. This is the reach that the given one flows into, or Nothing if there is none.
    ''' </summary>
    Public Function FindNextStream(ByRef pStreamFL As IFeatureLayer, ByVal StreamID As Integer) As IFeature
        Dim pQf As IQueryFilter
        Dim pFeat As IFeature
        Dim pFeatCur As IFeatureCursor

        pQf = New QueryFilter
        ' Str puts a leading space before non-negative numbers, e.g. "ObjectID= 5", which the
        ' query still accepts.
        pQf.WhereClause = "ObjectID=" & Str(StreamID)
        pFeatCur = pStreamFL.Search(pQf, False)
        pFeat = pFeatCur.NextFeature

        ' The same filter object is reused, so only the where clause changes between the two
        ' searches.
        pQf.WhereClause = "From_Node=" & Str(pFeat.Value(pFeat.Fields.FindField("To_Node")))
        pFeatCur = pStreamFL.Search(pQf, False)
        pFeat = pFeatCur.NextFeature
        ' Only the first match is returned, so if several reaches start at that node only one of
        ' them is followed.
        FindNextStream = pFeat

    End Function


End Module
