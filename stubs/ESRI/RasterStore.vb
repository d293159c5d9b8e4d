' Stand-in for ArcObjects raster storage: a raster is an ESRI ASCII grid held in memory (GridData).
' In a folder workspace it is the text file Name (or Name.asc) with Name.prj beside it; in a personal
' geodatabase (.mdb = SQLite file) it is a row of the table GDB_Rasters(Name, Grid, Prj).

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Mono.Data.Sqlite
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesRaster

    ''' <summary>The cells of a grid in memory: row 0 is the top (north) row; a NoData cell is Double.NaN.</summary>
    Public Class GridData
        Public NCols As Integer
        Public NRows As Integer
        Public XLL As Double
        Public YLL As Double
        Public CellSize As Double
        Public NoData As Double = -9999
        ''' <summary>True when the cells hold whole numbers (written without decimals).</summary>
        Public IsInteger As Boolean
        ''' <summary>The .prj text (ESRI WKT); "" when the grid has no spatial reference.</summary>
        Public Prj As String = ""
        Public Values As Double(,)

        Public Sub New(ByVal nCols As Integer, ByVal nRows As Integer, ByVal xll As Double, ByVal yll As Double, ByVal cellSize As Double)
            Me.NCols = nCols
            Me.NRows = nRows
            Me.XLL = xll
            Me.YLL = yll
            Me.CellSize = cellSize
            ReDim Values(nRows - 1, nCols - 1)
        End Sub

        ''' <summary>A grid of the same extent, cells and spatial reference, all NoData.</summary>
        Public Function EmptyCopy(ByVal bInteger As Boolean) As GridData
            Dim g As New GridData(NCols, NRows, XLL, YLL, CellSize)
            g.Prj = Prj
            g.IsInteger = bInteger
            g.NoData = NoData
            If bInteger AndAlso Not FitsInteger(NoData) Then g.NoData = -9999
            For r As Integer = 0 To NRows - 1
                For c As Integer = 0 To NCols - 1
                    g.Values(r, c) = Double.NaN
                Next
            Next
            Return g
        End Function

        ''' <summary>True for a whole number an Integer holds (a NoData value integer grids can keep).</summary>
        Public Shared Function FitsInteger(ByVal v As Double) As Boolean
            Return v = Math.Round(v) AndAlso Math.Abs(v) <= Integer.MaxValue
        End Function

        Public Function Clone() As GridData
            Dim g As New GridData(NCols, NRows, XLL, YLL, CellSize)
            g.Prj = Prj
            g.IsInteger = IsInteger
            g.NoData = NoData
            g.Values = CType(Values.Clone(), Double(,))
            Return g
        End Function

        ''' <summary>The NoData value as a pixel block holds it: Integer for an integer grid, Single otherwise.</summary>
        Public Function BoxedNoData() As Object
            If IsInteger Then Return CInt(NoData)
            Return CSng(NoData)
        End Function

        Public ReadOnly Property XMax() As Double
            Get
                Return XLL + NCols * CellSize
            End Get
        End Property

        Public ReadOnly Property YMax() As Double
            Get
                Return YLL + NRows * CellSize
            End Get
        End Property

        ''' <summary>The x of the centre of column c.</summary>
        Public Function XOf(ByVal c As Integer) As Double
            Return XLL + (c + 0.5) * CellSize
        End Function

        ''' <summary>The y of the centre of row r.</summary>
        Public Function YOf(ByVal r As Integer) As Double
            Return YMax - (r + 0.5) * CellSize
        End Function

        ''' <summary>The column holding x (may be outside 0..NCols-1).</summary>
        Public Function ColOf(ByVal x As Double) As Integer
            Return CInt(Math.Floor((x - XLL) / CellSize))
        End Function

        ''' <summary>The row holding y (may be outside 0..NRows-1).</summary>
        Public Function RowOf(ByVal y As Double) As Integer
            Return CInt(Math.Floor((YMax - y) / CellSize))
        End Function

        Public Function Inside(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return r >= 0 AndAlso r < NRows AndAlso c >= 0 AndAlso c < NCols
        End Function

        ''' <summary>The value of the cell holding (x, y); NaN outside the grid.</summary>
        Public Function ValueAt(ByVal x As Double, ByVal y As Double) As Double
            Dim r As Integer = RowOf(y), c As Integer = ColOf(x)
            If Not Inside(r, c) Then Return Double.NaN
            Return Values(r, c)
        End Function

        ''' <summary>The ESRI ASCII grid text of the cells.</summary>
        Public Function ToAscii() As String
            Dim ci As CultureInfo = CultureInfo.InvariantCulture
            Dim sb As New StringBuilder
            sb.Append("ncols ").Append(NCols).Append(vbLf)
            sb.Append("nrows ").Append(NRows).Append(vbLf)
            sb.Append("xllcorner ").Append(XLL.ToString("R", ci)).Append(vbLf)
            sb.Append("yllcorner ").Append(YLL.ToString("R", ci)).Append(vbLf)
            sb.Append("cellsize ").Append(CellSize.ToString("R", ci)).Append(vbLf)
            sb.Append("NODATA_value ").Append(NoData.ToString("R", ci)).Append(vbLf)
            For r As Integer = 0 To NRows - 1
                For c As Integer = 0 To NCols - 1
                    If c > 0 Then sb.Append(" "c)
                    Dim v As Double = Values(r, c)
                    If Double.IsNaN(v) Then
                        sb.Append(NoData.ToString("R", ci))
                    ElseIf IsInteger Then
                        sb.Append(Math.Round(v).ToString("R", ci))
                    Else
                        sb.Append(v.ToString("R", ci))
                    End If
                Next
                sb.Append(vbLf)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Reads ESRI ASCII grid text (xllcenter/yllcenter are taken too).</summary>
        Public Shared Function FromAscii(ByVal sText As String) As GridData
            Dim ci As CultureInfo = CultureInfo.InvariantCulture
            Dim tokens As String() = sText.Split(New Char() {" "c, vbTab(0), vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
            Dim header As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim k As Integer = 0
            While k + 1 < tokens.Length AndAlso Char.IsLetter(tokens(k)(0))
                header(tokens(k)) = tokens(k + 1)
                k += 2
            End While
            Dim cs As Double = Double.Parse(header("cellsize"), ci)
            Dim g As New GridData(Integer.Parse(header("ncols"), ci), Integer.Parse(header("nrows"), ci), 0, 0, cs)
            If header.ContainsKey("xllcorner") Then g.XLL = Double.Parse(header("xllcorner"), ci) Else g.XLL = Double.Parse(header("xllcenter"), ci) - cs / 2
            If header.ContainsKey("yllcorner") Then g.YLL = Double.Parse(header("yllcorner"), ci) Else g.YLL = Double.Parse(header("yllcenter"), ci) - cs / 2
            If header.ContainsKey("NODATA_value") Then g.NoData = Double.Parse(header("NODATA_value"), ci)
            g.IsInteger = True
            For r As Integer = 0 To g.NRows - 1
                For c As Integer = 0 To g.NCols - 1
                    Dim s As String = tokens(k)
                    k += 1
                    Dim v As Double = Double.Parse(s, ci)
                    If v = g.NoData Then
                        g.Values(r, c) = Double.NaN
                    Else
                        g.Values(r, c) = v
                        If g.IsInteger AndAlso (s.Contains(".") OrElse s.Contains("e") OrElse s.Contains("E")) Then g.IsInteger = False
                    End If
                Next
            Next
            If g.IsInteger AndAlso Not FitsInteger(g.NoData) Then g.NoData = -9999
            Return g
        End Function
    End Class

    ''' <summary>Where and how grids are kept: folder files and .mdb rows.</summary>
    Public Module RasterStore

        ''' <summary>The code writes Windows paths; files need this system's separators.</summary>
        Public Function LocalPath(ByVal sPath As String) As String
            If Path.DirectorySeparatorChar = "/"c Then Return sPath.Replace("\"c, "/"c)
            Return sPath
        End Function

        ''' <summary>The file of grid sName in folder sFolder: sFolder\sName, or sFolder\sName.asc when only that exists.</summary>
        Public Function FileOf(ByVal sFolder As String, ByVal sName As String) As String
            Dim sFile As String = Path.Combine(LocalPath(sFolder), sName)
            If File.Exists(sFile) Then Return sFile
            If File.Exists(sFile & ".asc") Then Return sFile & ".asc"
            ' The code names grids in any case (Windows does not care): find the file whatever its case.
            If Directory.Exists(LocalPath(sFolder)) Then
                For Each sFound As String In Directory.GetFiles(LocalPath(sFolder))
                    Dim sFoundName As String = Path.GetFileName(sFound)
                    If String.Equals(sFoundName, sName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(sFoundName, sName & ".asc", StringComparison.OrdinalIgnoreCase) Then Return sFound
                Next
            End If
            Return sFile
        End Function

        ''' <summary>True when sFolder holds a grid named sName.</summary>
        Public Function ExistsInFolder(ByVal sFolder As String, ByVal sName As String) As Boolean
            Return IsGridFile(FileOf(sFolder, sName))
        End Function

        ''' <summary>True when the file begins like an ESRI ASCII grid.</summary>
        Public Function IsGridFile(ByVal sFile As String) As Boolean
            If Not File.Exists(sFile) Then Return False
            Using sr As New StreamReader(sFile)
                Dim sLine As String = sr.ReadLine()
                Return sLine IsNot Nothing AndAlso sLine.TrimStart().StartsWith("ncols", StringComparison.OrdinalIgnoreCase)
            End Using
        End Function

        ''' <summary>Reads grid sFile and the .prj beside it.</summary>
        Public Function ReadGridFile(ByVal sFile As String) As GridData
            sFile = LocalPath(sFile)
            Dim g As GridData = GridData.FromAscii(File.ReadAllText(sFile))
            Dim sPrj As String = PrjFileOf(sFile)
            If File.Exists(sPrj) Then g.Prj = File.ReadAllText(sPrj).Trim()
            Return g
        End Function

        ''' <summary>Writes grid g to sFile and its .prj beside it.</summary>
        Public Sub WriteGridFile(ByVal sFile As String, ByVal g As GridData)
            sFile = LocalPath(sFile)
            File.WriteAllText(sFile, g.ToAscii())
            Dim sPrj As String = PrjFileOf(sFile)
            If g.Prj <> "" Then
                File.WriteAllText(sPrj, g.Prj)
            ElseIf File.Exists(sPrj) Then
                File.Delete(sPrj)
            End If
        End Sub

        ''' <summary>Deletes grid file sFile and its .prj.</summary>
        Public Sub DeleteGridFile(ByVal sFile As String)
            sFile = LocalPath(sFile)
            If File.Exists(sFile) Then File.Delete(sFile)
            If File.Exists(PrjFileOf(sFile)) Then File.Delete(PrjFileOf(sFile))
        End Sub

        Private Function PrjFileOf(ByVal sFile As String) As String
            If sFile.EndsWith(".asc", StringComparison.OrdinalIgnoreCase) Then Return sFile.Substring(0, sFile.Length - 4) & ".prj"
            Return sFile & ".prj"
        End Function

        ''' <summary>The names of the grids in folder sFolder.</summary>
        Public Function NamesInFolder(ByVal sFolder As String) As List(Of String)
            Dim names As New List(Of String)
            sFolder = LocalPath(sFolder)
            If Not Directory.Exists(sFolder) Then Return names
            For Each sFile As String In Directory.GetFiles(sFolder)
                Dim sExt As String = Path.GetExtension(sFile).ToLowerInvariant()
                If (sExt = "" OrElse sExt = ".asc") AndAlso IsGridFile(sFile) Then
                    Dim sName As String = If(sExt = ".asc", Path.GetFileNameWithoutExtension(sFile), Path.GetFileName(sFile))
                    If Not names.Contains(sName) Then names.Add(sName)
                End If
            Next
            names.Sort(StringComparer.OrdinalIgnoreCase)
            Return names
        End Function

        ''' <summary>An open connection to geodatabase sMdb; Nothing when the file or (unless bCreate) its GDB_Rasters table is missing.</summary>
        Private Function Connect(ByVal sMdb As String, ByVal bCreate As Boolean) As SqliteConnection
            If Not File.Exists(LocalPath(sMdb)) Then Return Nothing
            Dim cn As New SqliteConnection("Data Source=" & LocalPath(sMdb))
            cn.Open()
            If bCreate Then
                Using cmd As New SqliteCommand("CREATE TABLE IF NOT EXISTS GDB_Rasters (Name TEXT COLLATE NOCASE, Grid TEXT, Prj TEXT)", cn)
                    cmd.ExecuteNonQuery()
                End Using
            Else
                Using cmd As New SqliteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = 'GDB_Rasters'", cn)
                    If CLng(cmd.ExecuteScalar()) = 0 Then
                        cn.Dispose()
                        Return Nothing
                    End If
                End Using
            End If
            Return cn
        End Function

        ''' <summary>Reads grid sName of geodatabase sMdb; Nothing when there is none.</summary>
        Public Function GridFromMdb(ByVal sMdb As String, ByVal sName As String) As GridData
            Using cn As SqliteConnection = Connect(sMdb, False)
                If cn Is Nothing Then Return Nothing
                Using cmd As New SqliteCommand("SELECT Grid, Prj FROM GDB_Rasters WHERE Name = @p0", cn)
                    cmd.Parameters.AddWithValue("@p0", sName)
                    Using rd As SqliteDataReader = cmd.ExecuteReader()
                        If Not rd.Read() Then Return Nothing
                        Dim g As GridData = GridData.FromAscii(rd.GetString(0))
                        If Not rd.IsDBNull(1) Then g.Prj = rd.GetString(1)
                        Return g
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>The raster dataset sName of geodatabase sMdb; Nothing when there is none.</summary>
        Public Function OpenFromMdb(ByVal sMdb As String, ByVal sName As String) As RasterDataset
            If GridFromMdb(sMdb, sName) Is Nothing Then Return Nothing
            Return New RasterDataset(sMdb, sName, True)
        End Function

        ''' <summary>Stores raster pRaster (a Raster, RasterDataset or GridData) as sName in geodatabase sMdb, replacing one of that name.</summary>
        Public Sub SaveToMdb(ByVal sMdb As String, ByVal sName As String, ByVal pRaster As Object)
            Dim g As GridData = GridOf(pRaster)
            If Not File.Exists(LocalPath(sMdb)) Then Throw New FileNotFoundException("The geodatabase " & sMdb & " does not exist.")
            Using cn As SqliteConnection = Connect(sMdb, True)
                Using cmd As New SqliteCommand("DELETE FROM GDB_Rasters WHERE Name = @p0", cn)
                    cmd.Parameters.AddWithValue("@p0", sName)
                    cmd.ExecuteNonQuery()
                End Using
                Using cmd As New SqliteCommand("INSERT INTO GDB_Rasters (Name, Grid, Prj) VALUES (@p0, @p1, @p2)", cn)
                    cmd.Parameters.AddWithValue("@p0", sName)
                    cmd.Parameters.AddWithValue("@p1", g.ToAscii())
                    cmd.Parameters.AddWithValue("@p2", g.Prj)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>Removes grid sName from geodatabase sMdb.</summary>
        Public Sub DeleteFromMdb(ByVal sMdb As String, ByVal sName As String)
            Using cn As SqliteConnection = Connect(sMdb, False)
                If cn Is Nothing Then Return
                Using cmd As New SqliteCommand("DELETE FROM GDB_Rasters WHERE Name = @p0", cn)
                    cmd.Parameters.AddWithValue("@p0", sName)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

        ''' <summary>The names of the grids of geodatabase sMdb.</summary>
        Public Function NamesInMdb(ByVal sMdb As String) As List(Of String)
            Dim names As New List(Of String)
            Using cn As SqliteConnection = Connect(sMdb, False)
                If cn Is Nothing Then Return names
                Using cmd As New SqliteCommand("SELECT Name FROM GDB_Rasters ORDER BY Name", cn)
                    Using rd As SqliteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            names.Add(rd.GetString(0))
                        End While
                    End Using
                End Using
            End Using
            Return names
        End Function

        ''' <summary>The cells of a Raster, RasterDataset, GridData (or a raster band's dataset).</summary>
        Public Function GridOf(ByVal pRaster As Object) As GridData
            If TypeOf pRaster Is GridData Then Return CType(pRaster, GridData)
            If TypeOf pRaster Is Raster Then Return CType(pRaster, Raster).Grid
            If TypeOf pRaster Is RasterDataset Then Return CType(pRaster, RasterDataset).Grid
            If TypeOf pRaster Is RasterBand Then Return CType(pRaster, RasterBand).Owner.Grid
            If TypeOf pRaster Is String Then Return GridOf(OpenPath(CStr(pRaster)))
            Throw New ArgumentException("Not a raster: " & If(pRaster Is Nothing, "Nothing", pRaster.GetType().FullName))
        End Function

        ''' <summary>Writes grid g as sName into a folder raster workspace, a personal geodatabase workspace or a path (folder or .mdb).</summary>
        Public Function SaveGrid(ByVal g As GridData, ByVal sName As String, ByVal pWorkspace As Object) As RasterDataset
            Dim sPath As String
            If TypeOf pWorkspace Is String Then
                sPath = CStr(pWorkspace)
            Else
                sPath = CType(pWorkspace, IWorkspace).PathName
            End If
            sPath = sPath.TrimEnd("\"c, "/"c)
            If IsMdbPath(sPath) Then
                SaveToMdb(sPath, sName, g)
                Return New RasterDataset(sPath, sName, True)
            End If
            Dim sFile As String = FileOf(sPath, sName)
            If Not File.Exists(sFile) Then sFile = Path.Combine(LocalPath(sPath), sName)
            WriteGridFile(sFile, g)
            Return New RasterDataset(sPath, sName, False)
        End Function

        Public Function IsMdbPath(ByVal sPath As String) As Boolean
            Return sPath.TrimEnd("\"c, "/"c).EndsWith(".mdb", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The workspace of a path: a personal geodatabase for a .mdb, else a folder raster workspace.</summary>
        Public Function OpenWorkspace(ByVal sPath As String) As IWorkspace
            If IsMdbPath(sPath) Then Return CType(New DataSourcesGDB.AccessWorkspaceFactory, IWorkspaceFactory).OpenFromFile(sPath, 0)
            Return New RasterWorkspace(sPath)
        End Function

        ''' <summary>The raster dataset at a full path (folder\name or x.mdb\name), also a temporary one; an error when there is none.</summary>
        Public Function OpenPath(ByVal sFullPath As String) As RasterDataset
            Dim pTemp As RasterDataset = FindTemporary(sFullPath)
            If pTemp IsNot Nothing Then Return pTemp
            Dim i As Integer = sFullPath.TrimEnd("\"c, "/"c).LastIndexOfAny(New Char() {"\"c, "/"c})
            Dim sDir As String = sFullPath.Substring(0, i), sName As String = sFullPath.Substring(i + 1)
            If IsMdbPath(sDir) Then
                Dim pDS As RasterDataset = OpenFromMdb(sDir, sName)
                If pDS Is Nothing Then Throw New FileNotFoundException("The raster dataset " & sName & " was not found in " & sDir)
                Return pDS
            End If
            Return CType(New RasterWorkspace(sDir).OpenRasterDataset(sName), RasterDataset)
        End Function

        Private ReadOnly s_Temporaries As New Dictionary(Of String, WeakReference)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Remembers a temporary dataset by its complete name, so a tool given that name finds it while it is in use.</summary>
        Friend Sub RegisterTemporary(ByVal pDS As RasterDataset)
            If s_Temporaries.Count > 500 Then
                For Each sKey As String In New List(Of String)(s_Temporaries.Keys)
                    If Not s_Temporaries(sKey).IsAlive Then s_Temporaries.Remove(sKey)
                Next
            End If
            s_Temporaries(pDS.CompleteName) = New WeakReference(pDS)
        End Sub

        Private Function FindTemporary(ByVal sFullPath As String) As RasterDataset
            Dim w As WeakReference = Nothing
            If Not s_Temporaries.TryGetValue(sFullPath, w) Then Return Nothing
            Return CType(w.Target, RasterDataset)
        End Function

        Private s_TempMdb As String
        Private s_TableCount As Integer

        ''' <summary>A new table in this process's scratch geodatabase (for attribute and statistics tables), from column definitions and rows;
        ''' the rows' object IDs count up from iFirstOID (below 0: each row's first value is its object ID); without bOIDField the table has no object ID field.</summary>
        Friend Function ScratchTable(ByVal sPrefix As String, ByVal sColumns As String, ByVal rows As List(Of Object()), Optional ByVal iFirstOID As Integer = 1, Optional ByVal bOIDField As Boolean = True) As ITable
            If s_TempMdb Is Nothing Then
                s_TempMdb = Path.Combine(Path.GetTempPath(), "RasterTables" & Process.GetCurrentProcess().Id & ".mdb")
                If File.Exists(s_TempMdb) Then File.Delete(s_TempMdb)
            End If
            s_TableCount += 1
            Dim sTable As String = sPrefix & s_TableCount
            Using cn As New SqliteConnection("Data Source=" & s_TempMdb)
                cn.Open()
                Using tr As SqliteTransaction = cn.BeginTransaction()
                    Using cmd As New SqliteCommand("CREATE TABLE [" & sTable & "] (" & If(bOIDField, "OBJECTID INTEGER PRIMARY KEY AUTOINCREMENT, ", "") & sColumns & ")", cn, tr)
                        cmd.ExecuteNonQuery()
                    End Using
                    Dim iOID As Integer = iFirstOID
                    For Each r As Object() In rows
                        Dim sParams As New List(Of String)
                        For k As Integer = 0 To r.Length - 1
                            sParams.Add("@p" & k)
                        Next
                        Using cmd As New SqliteCommand("INSERT INTO [" & sTable & "] VALUES (" & If(iFirstOID < 0 OrElse Not bOIDField, "", iOID & ", ") & String.Join(", ", sParams) & ")", cn, tr)
                            For k As Integer = 0 To r.Length - 1
                                cmd.Parameters.AddWithValue("@p" & k, r(k))
                            Next
                            cmd.ExecuteNonQuery()
                        End Using
                        iOID += 1
                    Next
                    tr.Commit()
                End Using
            End Using
            Dim pFWS As IFeatureWorkspace = CType(CType(New DataSourcesGDB.AccessWorkspaceFactory, IWorkspaceFactory).OpenFromFile(s_TempMdb, 0), IFeatureWorkspace)
            Return pFWS.OpenTable(sTable)
        End Function

        ''' <summary>The value attribute table of an integer grid: one row per value (ascending) with its cell count;
        ''' as in a grid's table, the object IDs start at 0.</summary>
        Public Function AttributeTableOf(ByVal g As GridData) As ITable
            Dim counts As New SortedDictionary(Of Long, Long)
            For Each v As Double In g.Values
                If Double.IsNaN(v) Then Continue For
                Dim k As Long = CLng(Math.Round(v))
                Dim n As Long = 0
                counts.TryGetValue(k, n)
                counts(k) = n + 1
            Next
            Dim rows As New List(Of Object())
            For Each kv As KeyValuePair(Of Long, Long) In counts
                rows.Add(New Object() {kv.Key, kv.Value})
            Next
            Return ScratchTable("VAT", "Value INTEGER, Count INTEGER", rows, 0)
        End Function

        ''' <summary>The values among the given ones that satisfy an SQL where clause on field sField (e.g. "Value >= 100").</summary>
        Public Function ValuesWhere(ByVal values As IEnumerable(Of Double), ByVal sWhere As String, Optional ByVal sField As String = "Value") As HashSet(Of Double)
            Dim result As New HashSet(Of Double)
            Using cn As New SqliteConnection("Data Source=:memory:")
                cn.Open()
                Using cmd As New SqliteCommand("CREATE TABLE t ([" & sField & "] DOUBLE, Count INTEGER)", cn)
                    cmd.ExecuteNonQuery()
                End Using
                Using tr As SqliteTransaction = cn.BeginTransaction()
                    For Each v As Double In values
                        Using cmd As New SqliteCommand("INSERT INTO t VALUES (@p0, 0)", cn, tr)
                            cmd.Parameters.AddWithValue("@p0", v)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tr.Commit()
                End Using
                Dim sSql As String = "SELECT [" & sField & "] FROM t"
                If Not String.IsNullOrEmpty(sWhere) AndAlso sWhere.Trim() <> "" Then sSql &= " WHERE " & sWhere
                Using cmd As New SqliteCommand(sSql, cn), rd As SqliteDataReader = cmd.ExecuteReader()
                    While rd.Read()
                        result.Add(rd.GetDouble(0))
                    End While
                End Using
            End Using
            Return result
        End Function

    End Module

End Namespace
