' String helpers for file names and paths: taking or dropping an extension, dropping the last path
' segment, surrounding quotes, trailing backslashes or text after a null character, checking for a
' drive, and adding a final backslash. Most of them scan the string from the end one character at
' a time and rebuild the result with Mid. Several of them keep a trailing quote so that quoted
' names stay quoted.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace SWAT_PM
Module mStringsUtil
    Public Function FileExtension(ByVal sFileName As String) As String

        On Error GoTo Err_Handler
        Dim i As Short
        Dim sChar As String
        ' Quotes are stripped first, so a quoted 'soil.dbf' yields DBF rather than DBF'.
        sFileName = RemoveQuotes(sFileName)

        For i = Len(sFileName) To 1 Step -1
            sChar = Mid(sFileName, i, 1)
            If sChar = "." Then
                Exit For
            End If
        Next
        ' When no dot is found the loop leaves i at 0, so the result stays empty.
        FileExtension = ""
        If i > 0 Then FileExtension = UCase(Mid(sFileName, i + 1))
        Exit Function

Err_Handler:
    End Function
    Public Function RemoveExtension(ByVal sFile As String) As String

        Dim sChar As String
        Dim i As Short
        Dim IsQuoted As Boolean
        Dim sQuotes As String
        On Error GoTo Err_Handler

        'Is name quoted?
        IsQuoted = Right(Trim(sFile), 1) = "'" Or Right(Trim(sFile), 1) = Chr(34)
        ' Only the last character is checked, so a leading quote stays in the text and only the
        ' closing one needs restoring.
        If IsQuoted Then sQuotes = Right(Trim(sFile), 1)

        For i = Len(sFile) To 1 Step -1
            sChar = Mid(sFile, i, 1)
            If sChar = "." Then
                Exit For
            End If
        Next

        'If no extension exists get out
        If i < 1 Then
            RemoveExtension = sFile
            Exit Function
        End If

        ' Keeps the first i - 1 characters, everything before the last dot. For 'soil.dbf' with
        ' its quotes this gives 'soil, and the saved quote is then appended back.
        RemoveExtension = Mid(sFile, 1, Len(sFile) - (Len(sFile) - i + 1))

        'If quoted, add quotes again
        If IsQuoted Then RemoveExtension = Trim(RemoveExtension) & sQuotes

        Exit Function

Err_Handler:
        RemoveExtension = Mid(sFile, 1, Len(sFile) - (Len(sFile) - i + 1))
    End Function
    Public Function RemoveQuotes(ByVal sTempExp As Object) As String
        'Purpose: Removes single/double quotes from given string

        On Error GoTo Err_Handler

        sTempExp = Trim(CStr(sTempExp))

        RemoveQuotes = sTempExp

        ' A string that is only one quote character skips to the empty result below; an empty
        ' string also comes back empty.
        If sTempExp <> Chr(34) And sTempExp <> "'" Then

            If VB.Left(Trim(sTempExp), 1) = Chr(34) Or VB.Left(Trim(sTempExp), 1) = "'" Or Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = "'" Then

                ' At most one quote is removed from each end, and the two need not match, so "abc'
                ' becomes abc.
                If VB.Left(Trim(sTempExp), 1) = Chr(34) Or VB.Left(Trim(sTempExp), 1) = "'" Then sTempExp = Mid(sTempExp, 2)
                If Right(Trim(sTempExp), 1) = Chr(34) Or Right(Trim(sTempExp), 1) = "'" Then sTempExp = Mid(sTempExp, 1, Len(sTempExp) - 1)
                Return sTempExp

            Else

                Return sTempExp

            End If
        End If
        'RemoveQuotes is ZERO-LENGTH string
        Return ""

Err_Handler:
        RemoveQuotes = sTempExp
    End Function

    Public Function RemoveTableFromPath(ByRef sPath As String) As String
        'Purpose removes table name from path string
        Dim sChar As String
        Dim sString As String
        Dim i As Short
        Dim IsQuoted As Boolean
        Dim sQuotes As String

        On Error GoTo Err_Handler

        'Is name quoted?
        IsQuoted = Right(Trim(sPath), 1) = "'" Or Right(Trim(sPath), 1) = Chr(34)
        If IsQuoted Then sQuotes = Right(Trim(sPath), 1)

        For i = Len(sPath) To 1 Step -1
            sChar = Mid(sPath, i, 1)
            If sChar = "\" Then
                Exit For
            End If
        Next i

        ' i is 0 when there is no backslash and 1 when the only one starts the string; both cases
        ' return sString, which has not been set.
        If i > 1 Then
            ' Everything before the last backslash is kept, so C:\ws\soil.dbf gives C:\ws; a
            ' closing quote is appended back if the input ended with one.
            sString = Mid(sPath, 1, i - 1)
            If IsQuoted Then
                RemoveTableFromPath = Trim(sString) & sQuotes
            Else
                RemoveTableFromPath = sString
            End If
        Else
            RemoveTableFromPath = sString
        End If

        Exit Function


Err_Handler:
        RemoveTableFromPath = sString

    End Function
    Public Function RemoveFileFromPath(ByRef sPath As String) As String
        'Purpose removes file name from path string
        Dim sChar As String
        Dim sString As String
        Dim i As Short
        Dim IsQuoted As Boolean
        Dim sQuotes As String

        On Error GoTo Err_Handler

        'Is name quoted?
        IsQuoted = Right(Trim(sPath), 1) = "'" Or Right(Trim(sPath), 1) = Chr(34)
        If IsQuoted Then sQuotes = Right(Trim(sPath), 1)

        For i = Len(sPath) To 1 Step -1
            sChar = Mid(sPath, i, 1)
            If sChar = "\" Then
                Exit For
            End If
        Next i

        ' Same steps as RemoveTableFromPath: the text before the last backslash with any closing
        ' quote restored, or nothing when no backslash lies past the first character.
        If i > 1 Then
            sString = Mid(sPath, 1, i - 1)
            If IsQuoted Then
                RemoveFileFromPath = Trim(sString) & sQuotes
            Else
                RemoveFileFromPath = sString
            End If
        Else
            RemoveFileFromPath = sString
        End If

        Exit Function


Err_Handler:
        RemoveFileFromPath = sString

    End Function
    Public Sub ReturnWOEndNull(ByRef sString As String)
        'Purpose: Returns a string w/o end NULL (ASCII 0)
        Dim sChar As String
        Dim iIndex As Short

        On Error GoTo Err_Handler

        ' If no null character is found, the loop ends with iIndex one past the end, so the whole
        ' string is kept.
        For iIndex = 1 To Len(sString)
            sChar = Mid(sString, iIndex, 1)
            If sChar = vbNullChar Then
                Exit For
            End If
        Next
        ' Truncates the caller's variable in place: abc, a null, then xyz leaves abc.
        sString = Mid(sString, 1, iIndex - 1)
        Exit Sub

Err_Handler:

    End Sub
    Public Function ReturnPathWOFinalSlash(ByRef sPath As String) As String
        'Purpose: Returns String w/o "\" at end of path

        Dim iIndex As Short
        Dim iPathLen As Short

        On Error GoTo Err_Handler

        iPathLen = Len(sPath)

        ' Every trailing backslash is dropped, not just one, so C:\data\\ becomes C:\data, and a
        ' path made only of backslashes becomes empty.
        For iIndex = Len(sPath) To 1 Step -1
            If Mid(sPath, iIndex, 1) = "\" Then
                iPathLen = iIndex - 1
            Else
                Exit For
            End If
        Next iIndex
        ReturnPathWOFinalSlash = Mid(sPath, 1, iPathLen)
        Exit Function

Err_Handler:
        ReturnPathWOFinalSlash = sPath
    End Function
    Public Function HasDriveInPath(ByRef sPath As String) As Boolean
        'Checks if there is a drive specified in path (returns TRUE)
        Dim sTemp As String
        Dim i As Short

        On Error GoTo Err_Handler

        ' Looks for :\ anywhere, not just at the start; strings shorter than two characters skip
        ' the loop and return False.
        For i = 0 To Len(sPath) - 2
            sTemp = Mid(sPath, i + 1, 2)
            If sTemp = ":\" Then
                HasDriveInPath = True
                Exit Function
            End If
        Next
        Exit Function

Err_Handler:
        Resume Next
    End Function
    Public Function EnsureBackslash(ByRef sPath As String) As String
        On Error Resume Next
        ' This also changes the caller's variable because sPath is ByRef; an empty path becomes a
        ' single backslash.
        If Right(sPath, 1) <> "\" Then sPath = sPath + "\"
        EnsureBackslash = sPath
    End Function
End Module
End Namespace
