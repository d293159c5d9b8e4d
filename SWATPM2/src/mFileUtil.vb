' Provides Windows file dialogs, path-string helpers, a temp-folder lookup, Access geodatabase
' compaction and folder write checks. GetFileToOpen and GetFileToSave fill an OPENFILENAME record
' in the Win32 style and pass it to a dialog call. They then cut the returned buffer at its first
' null with ReturnWOEndNull. FileName and FileDir split a path at its last backslash; FileName
' first strips surrounding quotes with RemoveQuotes, and GetFileToSave uses FileDir's result as
' its starting folder. CheckWritePermission reads the folder's access rules, while CheckPermission
' tests writing by appending to a log.txt in the folder.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Geodatabase
Imports System.Security.Permissions
Imports System.Security.AccessControl
Imports System.Security.Principal

Module mFileUtil
    ''' <summary>
    ''' Laid out like the Win32 OPENFILENAME record with 32-bit Integer handles. GetFileToSave
    ''' passes it ByRef to GetSaveFileNameA. GetFileToOpen passes it to the managed GetOpenFileName
    ''' below, which reads only the filter, filter index, initial directory, title and FLAGS and
    ''' writes back only lpstrFile.
    ''' </summary>
    Private Structure OPENFILENAME
        Dim lStructSize As Integer
        Dim hwndOwner As Integer
        Dim hInstance As Integer
        Dim lpstrFilter As String
        Dim lpstrCustomFilter As String
        Dim nMaxCustFilter As Integer
        Dim nFilterIndex As Integer
        Dim lpstrFile As String
        Dim nMaxFile As Integer
        Dim lpstrFileTitle As String
        Dim nMaxFileTitle As Integer
        Dim lpstrInitialDir As String
        Dim lpstrTitle As String
        Dim FLAGS As Integer
        Dim nFileOffset As Short
        Dim nFileExtension As Short
        Dim lpstrDefExt As String
        Dim lCustData As Integer
        Dim lpfnHook As Integer
        Dim lpTemplateName As String
    End Structure

    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure

    Public Structure WIN32_FIND_DATA
        Dim dwFileAttributes As Integer
        Dim ftCreationTime As FILETIME
        Dim ftLastAccessTime As FILETIME
        Dim ftLastWriteTime As FILETIME
        Dim nFileSizeHigh As Integer
        Dim nFileSizeLow As Integer
        Dim dwReserved0 As Integer
        Dim dwReserved1 As Integer
        ''' <summary>
        ''' The fixed 260- and 14-character buffers marshal inline, so the structure has the size
        ''' that FindFirstFileA and FindNextFileA write into.
        ''' </summary>
        <VBFixedString(260), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public cFileName As String
        <VBFixedString(14), MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> Public cAlternate As String
    End Structure

    ''' <summary>
    ''' The .NET form of comdlg32's GetOpenFileNameA: shows the dialog the structure describes and
    ''' writes the chosen file (in the Windows form the paths here use) into lpstrFile; 0 when cancelled.
    ''' </summary>
    Private Function GetOpenFileName(ByRef pOPENFILENAME As OPENFILENAME) As Integer
        Using dlg As New OpenFileDialog
            ' Win32 filters are null-separated pairs ending in a double null. Trailing nulls are
            ' dropped and each remaining null becomes the "|" that OpenFileDialog expects, so
            ' "Text (*.txt)" & Chr(0) & "*.txt" & Chr(0) & Chr(0) becomes "Text (*.txt)|*.txt".
            dlg.Filter = Replace(pOPENFILENAME.lpstrFilter.TrimEnd(Chr(0)), Chr(0), "|")
            dlg.FilterIndex = pOPENFILENAME.nFilterIndex
            dlg.InitialDirectory = pOPENFILENAME.lpstrInitialDir
            dlg.Title = pOPENFILENAME.lpstrTitle
            ' Only FileName is copied back below, so when several files are selected the caller
            ' receives the first selected path.
            dlg.Multiselect = (pOPENFILENAME.FLAGS And OFN_ALLOWMULTISELECT) <> 0
            If dlg.ShowDialog() <> DialogResult.OK Then Return 0
            ' The appended null lets ReturnWOEndNull find the end of the path, as it would in an
            ' API-filled buffer.
            pOPENFILENAME.lpstrFile = Replace(dlg.FileName, "/", "\") & Chr(0)
            Return 1
        End Using
    End Function
    Private Declare Function GetSaveFileName Lib "comdlg32.dll" Alias "GetSaveFileNameA" (ByRef pOPENFILENAME As OPENFILENAME) As Integer
    Public Declare Function FindFirstFile Lib "kernel32" Alias "FindFirstFileA" (ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
    Public Declare Function FindNextFile Lib "kernel32.dll" Alias "FindNextFileA" (ByVal hFindFile As Integer, ByRef lpFindFileData As WIN32_FIND_DATA) As Integer
    Public Declare Function FindClose Lib "kernel32.dll" (ByVal hFindFile As Integer) As Integer
    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function SetEnvironmentVariable Lib "kernel32" Alias "SetEnvironmentVariableA" (ByVal lpName As String, ByVal lpValue As String) As Integer
    Private Declare Function EnableWindow Lib "user32" (ByVal hwnd As Integer, ByVal fEnable As Integer) As Integer
    Private Declare Function GetEnvironmentVariable Lib "kernel32" Alias "GetEnvironmentVariableA" (ByVal lpName As String, ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    ''' <summary>The .NET form of kernel32's GetTempPathA: writes the temp folder into lpBuffer.</summary>
    Public Function GetTempPath(ByVal nBufferLength As Integer, ByRef lpBuffer As String) As Integer
        lpBuffer = System.IO.Path.GetTempPath() & Chr(0)
        ' The count excludes the appended null, as GetTempPathA's return does, so for "C:\Temp\"
        ' it is 8.
        Return Len(lpBuffer) - 1
    End Function
    Public Declare Function LockWindowUpdate Lib "user32" (ByVal hwndLock As Integer) As Integer
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Public Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Flag bits for OPENFILENAME.FLAGS; the Short values widen to Integer when stored in FLAGS. In
    ''' this module only OFN_ALLOWMULTISELECT, OFN_FILEMUSTEXIST and OFN_OVERWRITEPROMPT are set.
    ''' </summary>
    Private Const OFN_ALLOWMULTISELECT As Short = &H200S
    Private Const OFN_CREATEPROMPT As Short = &H2000S
    Private Const OFN_ENABLEHOOK As Short = &H20S
    Private Const OFN_ENABLETEMPLATE As Short = &H40S
    Private Const OFN_ENABLETEMPLATEHANDLE As Short = &H80S
    Private Const OFN_EXTENSIONDIFFERENT As Short = &H400S
    Private Const OFN_FILEMUSTEXIST As Short = &H1000S
    Private Const OFN_HIDEREADONLY As Short = &H4S
    Private Const OFN_NOCHANGEDIR As Short = &H8S
    Private Const OFN_NODEREFERENCELINKS As Integer = &H100000
    Private Const OFN_NONETWORKBUTTON As Integer = &H20000
    Private Const OFN_NOREADONLYRETURN As Short = &H8000S
    Private Const OFN_NOVALIDATE As Short = &H100S
    Private Const OFN_OVERWRITEPROMPT As Short = &H2S
    Private Const OFN_PATHMUSTEXIST As Short = &H800S
    Private Const OFN_READONLY As Short = &H1S
    Private Const OFN_SHAREAWARE As Short = &H4000S
    Private Const OFN_SHOWHELP As Short = &H10S

    ''' <summary>
    ''' Trims the value and returns "" when it is a lone quote character. Otherwise it strips at
    ''' most one leading and one trailing quote, double or single, each independently, so a
    ''' mismatched pair such as 'abc" also gives abc. Spaces inside the quotes are kept, because
    ''' trimming happens before the quotes come off.
    ''' </summary>
    Public Function RemoveQuotes(ByVal sTempExp) As String
        'function that searches expession for non-number based field and resets exp.

        On Error GoTo L0

Retry:      'if string contains quotes
        sTempExp = Trim(sTempExp)
        Dim sTemptest As String
        sTemptest = sTempExp
        If sTempExp <> ChrW(&H22S) And sTempExp <> ChrW(&H27S) Then
            If Left(Trim(sTempExp), 1) = ChrW(&H22S) Or Left(Trim(sTempExp), 1) = ChrW(&H27S) Or Right(Trim(sTempExp), 1) = ChrW(&H22S) Or Right(Trim(sTempExp), 1) = ChrW(&H27S) Then
                If Left(Trim(sTempExp), 1) = ChrW(&H22S) Or Left(Trim(sTempExp), 1) = ChrW(&H27S) Then
                    sTempExp = Mid(sTempExp, 2)
                End If
                ' Tested on the already shortened value, so for two double quotes the first is
                ' removed above and the second here, leaving an empty string.
                If Right(Trim(sTempExp), 1) = ChrW(&H22S) Or Right(Trim(sTempExp), 1) = ChrW(&H27S) Then
                    sTempExp = Mid(sTempExp, 1, Len(sTempExp) - 1)
                End If
                RemoveQuotes = sTempExp
            Else
                'if string starts with quotes but don't end with it....
                RemoveQuotes = sTempExp
            End If
        Else
            RemoveQuotes = ""
        End If
        Exit Function

' Reached on a runtime error; returns the trimmed input as it was before any quote was stripped.
L0:
        RemoveQuotes = sTemptest
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash of the unquoted path. It returns the whole path
    ''' when there is no backslash and "" when the path ends in one. With bNoExtension only a
    ''' three-letter extension is dropped: "run.txt" gives "run" and ".txt" gives "", but "a.xlsx"
    ''' stays whole. Forward slashes are not treated as separators.
    ''' </summary>
    Public Function FileName(ByVal sFilePath As String, Optional ByRef bNoExtension As Boolean = False) As String
        'return just the file name from full file path
        On Error GoTo L0
        Dim iPos As Short
        Dim iStart As Short
        Dim sChar As String
        Dim sTemp As String
        sFilePath = RemoveQuotes(sFilePath)

        ' When no backslash exists the loop runs out with iPos at 0, so iStart is 1 and the whole
        ' string is kept.
        For iPos = Len(sFilePath) To 1 Step -1
            sChar = Mid(sFilePath, iPos, 1)    'get a character only
            If sChar = "\" Then Exit For
        Next iPos

        iStart = iPos + 1
        If iStart - 1 = Len(sFilePath) Then
            sTemp = ""
        Else
            sTemp = Mid(sFilePath, iStart)
        End If
        If bNoExtension Then
            If Len(sTemp) > 3 Then
                ' Position Len-3 holds the dot of a three-letter extension; for "run.txt" (length
                ' 7) that is position 4.
                If Mid(sTemp, Len(sTemp) - 3, 1) = "." Then
                    If Len(sTemp) > 4 Then
                        FileName = Mid(sTemp, 1, Len(sTemp) - 4)
                    Else
                        FileName = ""
                    End If
                Else
                    FileName = sTemp
                End If
            Else
                FileName = sTemp
            End If
        Else
            FileName = sTemp
        End If
        Exit Function
' Reached on a runtime error, such as a Short overflow for paths over 32767 characters. It returns
' whatever name was already cut, or else the unquoted path.
L0:
        If Len(sTemp) > 0 Then
            FileName = sTemp
        Else
            FileName = sFilePath
        End If
        Exit Function
    End Function
    ''' <summary>
    ''' Shows the open dialog with chosen files required to exist and returns the chosen path, or ""
    ''' on cancel. The dialog starts in sDefaultPath when it has more than one character and in the
    ''' current directory otherwise.
    ''' </summary>
    Public Function GetFileToOpen(Optional ByRef sDefaultPath As String = "", Optional ByRef sFilter As String = "", Optional ByRef lOwnerHwnd As Object = Nothing, Optional ByRef bMultiSelect As Boolean = False) As String
        'function to get file to open

        Dim pOPF As OPENFILENAME
        Dim sStr As String
        Dim lTemp As Integer
        Dim sPath As String
        Dim lRtn As Integer

        On Error GoTo L0
        If Len(sDefaultPath) > 1 Then sPath = sDefaultPath

        pOPF.lStructSize = Len(pOPF)
        If Not IsNothing(lOwnerHwnd) Then
            pOPF.hwndOwner = lOwnerHwnd
        End If

        pOPF.hInstance = Microsoft.VisualBasic.Compatibility.VB6.Support.GetHInstance().ToInt32()
        pOPF.lpstrFilter = sFilter
        pOPF.nFilterIndex = 1
        ' A buffer of 257 nulls with nMaxFile 256 keeps one character for the terminator; the same
        ' size is reused for the file-title buffer.
        pOPF.lpstrFile = New String(Chr(0), 257)
        pOPF.nMaxFile = Len(pOPF.lpstrFile) - 1
        pOPF.lpstrFileTitle = pOPF.lpstrFile
        pOPF.nMaxFileTitle = pOPF.nMaxFile
        If Len(sPath) > 1 Then
            pOPF.lpstrInitialDir = sPath
        Else
            pOPF.lpstrInitialDir = CurDir()
        End If
        pOPF.lpstrTitle = ""
        pOPF.FLAGS = OFN_FILEMUSTEXIST

        If bMultiSelect = True Then pOPF.FLAGS = pOPF.FLAGS Or OFN_ALLOWMULTISELECT
        lRtn = GetOpenFileName(pOPF)

        If lRtn = 0 Then
            GetFileToOpen = ""
        Else
            sStr = pOPF.lpstrFile
            Call ReturnWOEndNull(sStr)
            GetFileToOpen = sStr
        End If
        Exit Function
L0:
        ' Resume Next continues after any failing line; if the dialog call itself throws, lRtn
        ' stays 0 and the function returns "".
        Resume Next
    End Function

    ''' <summary>
    ''' Truncates sString in place at its first null. With no null the loop ends at Len+1 and the
    ''' whole string is kept, and an empty string stays empty. Strings longer than 32767 characters
    ''' overflow the Short counter, and the handler leaves them unchanged.
    ''' </summary>
    Public Sub ReturnWOEndNull(ByRef sString As String)
        On Error GoTo L0
        Dim sChar As String
        Dim iCount As Short
        For iCount = 1 To Len(sString)
            sChar = Mid(sString, iCount, 1)
            If sChar = Chr(0) Then Exit For
        Next iCount
        sString = Mid(sString, 1, iCount - 1)
        Exit Sub
L0:

    End Sub

    ''' <summary>
    ''' Shows the comdlg32 save dialog and returns the chosen path, or "" on cancel. The dialog asks
    ''' before overwriting an existing file and appends sDefExtention when the typed name has no
    ''' extension. sDefaultPath is reduced to its folder by FileDir, so it only sets the starting
    ''' directory and no name is prefilled.
    ''' </summary>
    Public Function GetFileToSave(Optional ByRef sDefaultPath As String = "", Optional ByRef sDefExtention As String = "", Optional ByRef sFilter As String = "", Optional ByRef lOwnerHwnd As Object = Nothing) As String
        'function to get file to save

        Dim pOPF As OPENFILENAME
        Dim sStr As String
        Dim lTemp As Integer
        Dim sPath As String
        Dim lRtn As Integer

        On Error GoTo L0
        ' FileDir returns Nothing for a name without a folder, so Len(sPath) is 0 and the dialog
        ' starts in CurDir().
        If Len(sDefaultPath) > 1 Then sPath = FileDir(sDefaultPath)

        pOPF.lStructSize = Len(pOPF)
        If Not IsNothing(lOwnerHwnd) Then
            pOPF.hwndOwner = lOwnerHwnd
        End If

        pOPF.hInstance = Microsoft.VisualBasic.Compatibility.VB6.Support.GetHInstance().ToInt32()
        pOPF.lpstrFilter = sFilter
        pOPF.nFilterIndex = 1
        pOPF.lpstrFile = New String(Chr(0), 257)
        pOPF.nMaxFile = Len(pOPF.lpstrFile) - 1
        pOPF.lpstrFileTitle = pOPF.lpstrFile
        pOPF.nMaxFileTitle = pOPF.nMaxFile
        If Len(sPath) > 1 Then
            pOPF.lpstrInitialDir = sPath
        Else
            pOPF.lpstrInitialDir = CurDir()
        End If
        pOPF.lpstrTitle = ""
        If Len(sDefExtention) > 0 Then pOPF.lpstrDefExt = sDefExtention
        pOPF.FLAGS = OFN_OVERWRITEPROMPT

        lRtn = GetSaveFileName(pOPF)

        If lRtn = 0 Then
            GetFileToSave = ""
        Else
            sStr = pOPF.lpstrFile
            Call ReturnWOEndNull(sStr)
            GetFileToSave = sStr
        End If
        Exit Function
L0:
        ' As in GetFileToOpen, any error resumes on the next line; a failure in the API call
        ' leaves lRtn at 0 and yields "".
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the text before the last backslash, so "C:\data\in.txt" gives "C:\data" and a
    ''' trailing backslash is dropped the same way. A backslash at position 3 keeps the root, so
    ''' "C:\in.txt" gives "C:\". With no backslash, or one only at position 1, the function returns
    ''' Nothing.
    ''' </summary>
    Public Function FileDir(ByRef sPath As String) As String
        'function to return dir of file path

        Dim lPos As Short
        Dim iStart As Short
        Dim sChar As String
        Dim sTemp As String

        On Error GoTo L0

        For lPos = Len(sPath) To 1 Step -1
            sChar = Mid(sPath, lPos, 1)    'get a character only
            If sChar = "\" Then Exit For
        Next lPos

        iStart = lPos
        If iStart = 3 Then
            FileDir = Mid(sPath, 1, 3)
        ElseIf iStart > 1 Then
            FileDir = Mid(sPath, 1, iStart - 1)
        Else
            Exit Function
        End If
        Exit Function
L0:
        Exit Function
    End Function

    ''' <summary>
    ''' GetTempPath returns the temp folder followed by a null, which ReturnWOTrails cuts off; the
    ''' folder keeps the trailing backslash that Path.GetTempPath gives it.
    ''' </summary>
    Public Function GetTempDirectory() As String
        'function to find temporary directory
        On Error Resume Next
        Dim lBufLen As Short
        Dim sTemp As String

        sTemp = Space(255)
        lBufLen = GetTempPath(Len(sTemp), sTemp)
        GetTempDirectory = ReturnWOTrails(sTemp)
    End Function

    ''' <summary>
    ''' Applies the same cut at the first null as ReturnWOEndNull but returns a new string. On an
    ''' error, such as a Short overflow past 32767 characters, it returns Nothing.
    ''' </summary>
    Private Function ReturnWOTrails(ByRef sString As String) As String
        On Error GoTo L0
        Dim sChar As String
        Dim iCount As Short
        For iCount = 1 To Len(sString)
            sChar = Mid(sString, iCount, 1)
            If sChar = Chr(0) Then Exit For
        Next iCount
        ReturnWOTrails = Mid(sString, 1, iCount - 1)
        Exit Function
L0:
    End Function


    ''' <summary>
    ''' Opens the file as an Access geodatabase through ArcGIS and compacts it only when the
    ''' workspace supports and allows compaction. Otherwise it is left alone without notice. Any
    ''' exception, including a failed open, is shown in an "ArcSWAT" message box instead of reaching
    ''' the caller.
    ''' </summary>
    Public Sub CompactDB(ByVal strDatabase As String)
        'Compact the database.
        Try
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWorkspaceFactory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory

            pWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory

            pWorkspace = pWorkspaceFactory.OpenFromFile(strDatabase, Nothing)

            If TypeOf pWorkspace Is IDatabaseCompact Then
                Dim pComp = CType(pWorkspace, IDatabaseCompact)
                If pComp.CanCompact Then
                    pComp.Compact()
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ArcSWAT")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when an explicit or inherited rule grants a write right to the current user or
    ''' one of its groups, and no such rule denies one. GetAccessControl sits outside any handler,
    ''' so a missing or unreadable folder throws to the caller.
    ''' </summary>
    Public Function CheckWritePermission(ByVal strDir As String) As Boolean
        Dim bRet As Boolean = False
        Dim accessList As DirectorySecurity = System.IO.Directory.GetAccessControl(strDir)
        If accessList Is Nothing Then Return bRet

        ' Rules come back with NTAccount identities, which RuleAppliesToCurrentUser translates to
        ' SIDs before comparing.
        Dim accessRules As AuthorizationRuleCollection = accessList.GetAccessRules(True, True, Type.GetType("System.Security.Principal.NTAccount"))


        For Each r As AuthorizationRule In accessRules
            Dim rule As FileSystemAccessRule = CType(r, FileSystemAccessRule)
            ' Each rule's account and Allow or Deny type are written to the console as a trace.
            Console.WriteLine(r.IdentityReference.Value)
            Console.WriteLine(rule.AccessControlType.ToString())
            ' FileSystemRights.Write combines several write bits. A rule holding any of them for the
            ' current user or one of its groups sets the result, and a Deny rule returns False.
            If ((rule.FileSystemRights And FileSystemRights.Write) <> 0) AndAlso RuleAppliesToCurrentUser(rule) Then
                If rule.AccessControlType = AccessControlType.Deny Then Return False
                ' An Allow does not end the loop, so a later Deny rule can still make the result
                ' False.
                bRet = True
            End If

        Next

        Return bRet

    End Function

    ''' <summary>
    ''' Compares the rule's account with the current Windows user's SID first, then checks the
    ''' user's group memberships through WindowsPrincipal.IsInRole. An account that cannot be
    ''' translated to a SID raises an exception and counts as not matching.
    ''' </summary>
    Private Function RuleAppliesToCurrentUser(ByVal rule As AuthorizationRule) As Boolean
        Try
            Dim sid As SecurityIdentifier = CType(rule.IdentityReference.Translate(GetType(SecurityIdentifier)), SecurityIdentifier)
            Dim user As WindowsIdentity = WindowsIdentity.GetCurrent()
            If sid.Equals(user.User) Then Return True
            Return New WindowsPrincipal(user).IsInRole(sid)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Tests write access by appending "Permission Check" to log.txt in the folder, so each
    ''' successful call leaves that file behind and adds one line to it. Any failure to open or
    ''' write, such as missing rights, a missing folder or a locked file, returns False.
    ''' </summary>
    Public Function CheckPermission(ByVal strFolder As String) As Boolean
        'check write permission of a folder
        Dim oWrite As Security.Permissions.FileIOPermission
        oWrite = New Security.Permissions.FileIOPermission(Security.Permissions.FileIOPermissionAccess.Write, strFolder & "\log.txt")

        ' Assert stops code-access checks for writing log.txt at this method, instead of walking
        ' up to its callers.
        oWrite.Assert()
        Try
            ' FileMode.Append creates log.txt when it is missing, and otherwise adds the text at
            ' the end of the file.
            Dim oWrite2 As New IO.StreamWriter(IO.File.Open(strFolder & "\log.txt", IO.FileMode.Append))

            oWrite2.WriteLine("Permission Check")
            oWrite2.Flush()
            oWrite2.Close()
            oWrite2 = Nothing
            Return True
        Catch ex As Exception
            Console.WriteLine(ex.Message)
            Return False
        End Try
    End Function

End Module
