' Stand-in for the Scripting runtime's FileSystemObject (scrrun.dll) with its Folder(s)/File(s) objects, over System.IO.

Namespace Scripting

    ''' <summary>The file system object: existence checks, copy, delete and folder objects.</summary>
    <ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Public Function FileExists(ByVal FileSpec As String) As Boolean
            Return System.IO.File.Exists(FsoPath.Native(FileSpec))
        End Function

        Public Function FolderExists(ByVal FolderSpec As String) As Boolean
            Return System.IO.Directory.Exists(FsoPath.Native(FolderSpec))
        End Function

        ''' <summary>Deletes a file, or every file matching * and ? in the last part of the path.
        ''' Errors when nothing matches; read-only files only go when Force is True.</summary>
        Public Sub DeleteFile(ByVal FileSpec As String, Optional ByVal Force As Boolean = False)
            Dim spec As String = FsoPath.Native(FileSpec)
            Dim files As New List(Of String)
            Dim name As String = System.IO.Path.GetFileName(spec)
            If name.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
                Dim dir As String = System.IO.Path.GetDirectoryName(spec)
                If dir = "" Then dir = "."
                If System.IO.Directory.Exists(dir) Then
                    For Each f As String In System.IO.Directory.GetFiles(dir)
                        If FsoPath.Matches(System.IO.Path.GetFileName(f), name) Then files.Add(f)
                    Next
                End If
            ElseIf System.IO.File.Exists(spec) Then
                files.Add(spec)
            End If
            If files.Count = 0 Then Throw New System.IO.FileNotFoundException("File not found", FileSpec)
            For Each f As String In files
                Dim attr As System.IO.FileAttributes = System.IO.File.GetAttributes(f)
                If (attr And System.IO.FileAttributes.ReadOnly) <> 0 Then
                    If Not Force Then Throw New UnauthorizedAccessException("Permission denied: " & f)
                    System.IO.File.SetAttributes(f, attr And Not System.IO.FileAttributes.ReadOnly)
                End If
                System.IO.File.Delete(f)
            Next
        End Sub

        ''' <summary>Deletes a folder with all it holds.</summary>
        Public Sub DeleteFolder(ByVal FolderSpec As String, Optional ByVal Force As Boolean = False)
            Dim spec As String = FsoPath.Native(FolderSpec)
            If Not System.IO.Directory.Exists(spec) Then Throw New System.IO.DirectoryNotFoundException("Path not found: " & FolderSpec)
            ' Force is ignored here, whereas the runtime deletes read-only files only when Force
            ' is True; here Directory.Delete removes whatever it allows. A wildcard in the last
            ' part of the path is not expanded as the runtime does, so it ends in "Path not
            ' found".
            System.IO.Directory.Delete(spec, True)
        End Sub

        ''' <summary>Creates one folder; errors when it exists already or its parent does not.</summary>
        Public Function CreateFolder(ByVal Path As String) As Folder
            Dim spec As String = FsoPath.Trimmed(FsoPath.Native(Path))
            If System.IO.Directory.Exists(spec) OrElse System.IO.File.Exists(spec) Then
                Throw New System.IO.IOException("File already exists: " & Path)
            End If
            Dim parent As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(spec))
            If parent IsNot Nothing AndAlso Not System.IO.Directory.Exists(parent) Then
                Throw New System.IO.DirectoryNotFoundException("Path not found: " & Path)
            End If
            System.IO.Directory.CreateDirectory(spec)
            Return New Folder(spec)
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            Dim spec As String = FsoPath.Native(FolderPath)
            If Not System.IO.Directory.Exists(spec) Then Throw New System.IO.DirectoryNotFoundException("Path not found: " & FolderPath)
            Return New Folder(spec)
        End Function

        ''' <summary>The path without its last part (a string operation, as the original).</summary>
        Public Function GetParentFolderName(ByVal Path As String) As String
            Dim p As String = Path.TrimEnd("\"c, "/"c)
            Dim i As Integer = p.LastIndexOfAny(New Char() {"\"c, "/"c})
            If i < 0 Then Return ""
            Dim parent As String = p.Substring(0, i).TrimEnd("\"c, "/"c)
            If parent = "" OrElse parent.EndsWith(":") Then parent = p.Substring(0, i + 1)
            Return parent
        End Function

        ''' <summary>The last part of the path.</summary>
        Public Function GetFileName(ByVal Path As String) As String
            Dim p As String = Path.TrimEnd("\"c, "/"c)
            Return p.Substring(p.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        End Function

        Public Function BuildPath(ByVal Path As String, ByVal Name As String) As String
            If Path = "" OrElse Path.EndsWith("\") OrElse Path.EndsWith("/") Then Return Path & Name
            ' The runtime joins the parts with a backslash; here the platform's separator is used,
            ' so on a system other than Windows the result holds "/".
            Return Path & System.IO.Path.DirectorySeparatorChar & Name
        End Function

        ''' <summary>
        ''' Unlike the runtime's CopyFile, this stub does not expand a wildcard in Source (it gives
        ''' "File not found"). A Destination ending in a separator goes to File.Copy as the target
        ''' file's own path, where the runtime copies into that folder.
        ''' </summary>
        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            Dim src As String = FsoPath.Native(Source)
            Dim dst As String = FsoPath.Native(Destination)
            If Not System.IO.File.Exists(src) Then Throw New System.IO.FileNotFoundException("File not found", Source)
            If Not OverWriteFiles AndAlso System.IO.File.Exists(dst) Then Throw New System.IO.IOException("File already exists: " & Destination)
            System.IO.File.Copy(src, dst, OverWriteFiles)
        End Sub

        ''' <summary>Copies a folder with all it holds; into an existing folder it merges, and a
        ''' file already there is an error unless OverWriteFiles is True.</summary>
        Public Sub CopyFolder(ByVal Source As String, ByVal Destination As String, Optional ByVal OverWriteFiles As Boolean = True)
            Dim src As String = FsoPath.Native(Source)
            ' The runtime's CopyFolder also takes wildcards in the last part of Source and reads a
            ' Destination ending in a separator as the folder to copy into. This stub does
            ' neither, so a wildcard Source gives "Path not found".
            If Not System.IO.Directory.Exists(src) Then Throw New System.IO.DirectoryNotFoundException("Path not found: " & Source)
            CopyTree(src, FsoPath.Native(Destination), OverWriteFiles)
        End Sub

        Private Sub CopyTree(ByVal src As String, ByVal dst As String, ByVal overwrite As Boolean)
            System.IO.Directory.CreateDirectory(dst)
            For Each f As String In System.IO.Directory.GetFiles(src)
                Dim target As String = System.IO.Path.Combine(dst, System.IO.Path.GetFileName(f))
                If Not overwrite AndAlso System.IO.File.Exists(target) Then Throw New System.IO.IOException("File already exists: " & target)
                System.IO.File.Copy(f, target, overwrite)
            Next
            For Each d As String In System.IO.Directory.GetDirectories(src)
                CopyTree(d, System.IO.Path.Combine(dst, System.IO.Path.GetFileName(d)), overwrite)
            Next
        End Sub

    End Class

    ''' <summary>The class name the interop assembly gives the same object.</summary>
    Public Class FileSystemObjectClass
        Inherits FileSystemObject
    End Class

    ''' <summary>A folder on disk.</summary>
    Public Class Folder
        Private ReadOnly m_path As String

        Friend Sub New(ByVal path As String)
            m_path = FsoPath.Trimmed(System.IO.Path.GetFullPath(path))
        End Sub

        Public ReadOnly Property Path() As String
            Get
                Return m_path
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return System.IO.Path.GetFileName(m_path)
            End Get
        End Property

        Public ReadOnly Property SubFolders() As Folders
            Get
                Return New Folders(m_path)
            End Get
        End Property

        Public ReadOnly Property Files() As Files
            Get
                Return New Files(m_path)
            End Get
        End Property
    End Class

    ''' <summary>The subfolders of a folder, as they are when asked for.</summary>
    Public Class Folders
        Implements IEnumerable

        Private ReadOnly m_items As New List(Of Folder)

        Friend Sub New(ByVal parent As String)
            Dim dirs As String() = System.IO.Directory.GetDirectories(parent)
            Array.Sort(dirs, StringComparer.OrdinalIgnoreCase)
            For Each d As String In dirs
                m_items.Add(New Folder(d))
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A file on disk.</summary>
    Public Class File
        Private ReadOnly m_path As String

        Friend Sub New(ByVal path As String)
            m_path = System.IO.Path.GetFullPath(path)
        End Sub

        Public ReadOnly Property Path() As String
            Get
                Return m_path
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return System.IO.Path.GetFileName(m_path)
            End Get
        End Property
    End Class

    ''' <summary>The files of a folder, as they are when asked for.</summary>
    Public Class Files
        Implements IEnumerable

        Private ReadOnly m_items As New List(Of File)

        Friend Sub New(ByVal parent As String)
            Dim names As String() = System.IO.Directory.GetFiles(parent)
            Array.Sort(names, StringComparer.OrdinalIgnoreCase)
            For Each f As String In names
                m_items.Add(New File(f))
            Next
        End Sub

        ''' <summary>
        ''' Unlike the runtime's Files collection, this one has no Count, so callers can only
        ''' enumerate it.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>Path helpers: the code's backslash paths made native, wildcard matching.</summary>
    Friend Module FsoPath

        Friend Function Native(ByVal path As String) As String
            If path Is Nothing Then Return ""
            If System.IO.Path.DirectorySeparatorChar <> "\"c Then Return path.Replace("\"c, "/"c)
            Return path
        End Function

        ''' <summary>Without trailing separators, unless it is a root.</summary>
        Friend Function Trimmed(ByVal path As String) As String
            Dim t As String = path.TrimEnd(System.IO.Path.DirectorySeparatorChar, System.IO.Path.AltDirectorySeparatorChar)
            If t = "" OrElse t.EndsWith(":") Then Return path
            Return t
        End Function

        ''' <summary>Windows wildcard match of a file name, ignoring case ("*.*" is every name).</summary>
        Friend Function Matches(ByVal name As String, ByVal pattern As String) As Boolean
            If pattern = "*.*" Then pattern = "*"
            Dim rx As String = "^" & System.Text.RegularExpressions.Regex.Escape(pattern).Replace("\*", ".*").Replace("\?", ".") & "$"
            Return System.Text.RegularExpressions.Regex.IsMatch(name, rx, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        End Function

    End Module

End Namespace
