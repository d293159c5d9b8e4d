Friend Class SWTxtFileHandler

    Private Const VSS_ID As String = "$Header: FileHandler Class module"

    Public Enum FileOpen_Renamed
        vbWrite = 0
        vbRead = 1
        vbAppend = 2
        vbOverWrite = 3
    End Enum

    Public Enum WriteType
        AppendData = 0
        InsertData = 1
        ReplaceData = 2
    End Enum

    Private m_iFileID As Short
    Private m_strFilePath As String
    Private m_strFileName As String
    Private m_lCurrentRow As Integer
    Private m_lRowCount As Integer

    Public ReadOnly Property FileNumber() As Short
        Get
            FileNumber = m_iFileID
        End Get
    End Property
    Public ReadOnly Property FileLocation() As String
        Get
            FileLocation = m_strFilePath
        End Get
    End Property
    Public ReadOnly Property FileName() As String
        Get
            FileName = m_strFileName
        End Get
    End Property
    Public ReadOnly Property RowCount() As Object
        Get
            RowCount = m_lRowCount
        End Get
    End Property
    Public ReadOnly Property CurrentRow() As Integer
        Get
            CurrentRow = m_lCurrentRow
        End Get
    End Property

    ' *****************************************************************************************
    ' *
    ' *	Name:		Class_Initialize
    ' *
    ' *	Abstract:	Sets the variables to zero
    ' *
    ' *****************************************************************************************
    Private Sub Class_Initialize_Renamed()
        m_iFileID = 0
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Function OpenTextFile(Optional ByRef strFileLocation As String = Nothing, Optional ByRef StrFileName As String = Nothing, Optional ByRef vbWriteRead As FileOpen_Renamed = FileOpen_Renamed.vbRead) As Boolean

        On Error GoTo ErrorHandler

        '	Check to see if the file location and name are set Yet
        '	if the name is empty and there is a file open then this is fine
        If strFileLocation <> vbNullString And StrFileName <> vbNullString Then

            m_iFileID = FreeFile()

            'Make sure the path terminates with a "\"
            If Right(strFileLocation, 1) = "\" Then
                m_strFilePath = strFileLocation
            Else
                m_strFilePath = strFileLocation + "\"
            End If
            m_strFileName = StrFileName

        End If

        ' Only vbWrite and vbRead open a file; other values open nothing.
        Select Case vbWriteRead

            ' If it is write then delete any file with this name and
            ' Create the file
            Case FileOpen_Renamed.vbWrite
                OpenTextFile = True
                If FileExist(m_strFilePath & m_strFileName) Then
                    Kill(m_strFilePath & m_strFileName)
                End If
                m_iFileID = FreeFile()
                FileOpen(m_iFileID, m_strFilePath & m_strFileName, OpenMode.Output)

            Case FileOpen_Renamed.vbRead
                OpenTextFile = True
                FileOpen(m_iFileID, m_strFilePath & m_strFileName, OpenMode.Input)
                SetRowCount()

        End Select

        Exit Function

' Resume Next carries on after the failing statement, so a failed open still returns to the
' caller.
ErrorHandler:
        MsgBox("OpenTextFile:" & Err.Description)
        OpenTextFile = False
        Resume Next
    End Function

    Public Function CloseTextFile() As Object

        Dim lFileNum(0) As Integer

        '  Reset all the parameters
        lFileNum(0) = m_iFileID
        FileClose(lFileNum)
        m_strFilePath = vbNullString
        m_strFileName = vbNullString
        m_lCurrentRow = 0
        m_lRowCount = 0
    End Function

    Public Function FileExist(ByRef FilePath As String) As Boolean
        On Error GoTo ErrorHandler
        Dim lFileID As Short

        lFileID = FreeFile()
        ' Any failure to open, not only a missing file, yields False.
        FileOpen(lFileID, FilePath, OpenMode.Input)
        FileExist = True
        FileClose(lFileID)

        Exit Function

ErrorHandler:
        FileExist = False
        FileClose(lFileID)
    End Function

    Public Sub MoveFirst()

        Dim lFileNum(0) As Integer

        '  Closing the file and opening it again always moves to the first
        '  record
        lFileNum(0) = m_iFileID
        FileClose(lFileNum)
        ' A zero file number means nothing was opened, so there is nothing to reopen.
        If m_iFileID > 0 Then

            FileOpen(m_iFileID, m_strFilePath & m_strFileName, OpenMode.Input)

        End If

        m_lCurrentRow = 0

    End Sub

    Private Sub SetRowCount()

        Dim strBuf As String

        '  Set the rowcount by reading thru the file
        On Error GoTo ErrorHandler

        m_lRowCount = 0
        Do While Not EOF(m_iFileID)
            strBuf = LineInput(m_iFileID)
            m_lRowCount = m_lRowCount + 1
        Loop

        ' Counting reads to end of file, so the file is rewound before returning.
        Call MoveFirst()

        Exit Sub

        'If there is an Error just make sure it is at zero
ErrorHandler:
        m_lRowCount = 0

    End Sub
    ' *****************************************************************************************
    ' *
    ' *	Name:		MoveToRow
    ' *	Inputs:	    Line count
    ' *	Returns:	Nothing
    ' *	Abstract:	Moves the file read pointer to line inputted
    ' *
    ' *****************************************************************************************
    Public Sub MoveToRow(ByRef lRow As Integer)

        Dim lCount As Integer
        Dim strBuf As String

        ' Does nothing past the last row or with no file open. A row of 0 or less ends at row
        ' 0.
        If lRow > m_lRowCount Or m_iFileID = 0 Then Exit Sub

        ' According to MS KB Q171419, LOC watches for 128 bytes to
        ' be read from the file.  Therefore, it does not work reliably
        ' for records that are less than 128 bytes.
        lCount = 0

        '  First set the pointer to the first row
        Call MoveFirst()

        ' EOF also stops the loop if the file is shorter than the counted rows.
        Do While (Not EOF(m_iFileID) And lCount < lRow)
            strBuf = LineInput(m_iFileID)
            lCount = lCount + 1
        Loop

        m_lCurrentRow = lCount

    End Sub
    ' *****************************************************************************************
    ' *
    ' *	Name:		MoveNext
    ' *	Inputs:	    Nothing
    ' *	Returns:	Nothing
    ' *	Abstract:	Moves the file read pointer to next line 
    ' *
    ' *****************************************************************************************
    Public Sub MoveNext()

        MoveToRow(m_lCurrentRow + 1)

    End Sub
    ' *****************************************************************************************
    ' *
    ' *	Name:		MovePrevious
    ' *	Inputs:	    Nothing
    ' *	Returns:	Nothing
    ' *	Abstract:	Moves the file read pointer to previous line 
    ' *
    ' *****************************************************************************************
    Public Sub MovePrevious()

        ' From row 0 this asks for row -1, which MoveToRow treats as row 0.
        MoveToRow(m_lCurrentRow - 1)

    End Sub
    ' *****************************************************************************************
    ' *
    ' *	Name:		MoveLast
    ' *	Inputs:	    Nothing
    ' *	Returns:	Nothing
    ' *	Abstract:	Moves the file read pointer to last line 
    ' *
    ' *****************************************************************************************
    Public Sub MoveLast()

        MoveToRow(m_lRowCount)

    End Sub
    ' *****************************************************************************************
    ' *
    ' *	Name:		GetDataFromRow
    ' *	Inputs:	    line number if provided else current line
    ' *	Returns:	Contents of the line
    ' *	Abstract:	returns the contents of the line being inputed
    ' *
    ' *****************************************************************************************
    Public Function GetDataFromRow(Optional ByRef lRowID As Integer = 0) As String

        Dim StrBuf As String

        ' Returns Nothing when the row is past the end or no file is open.
        If lRowID > m_lRowCount Or m_iFileID = 0 Then Exit Function
        '
        ' If rowid is supplied then go to the row and input it
        ' else give the current row
        '
        m_lCurrentRow = lRowID + Math.Abs(m_lCurrentRow * CShort(lRowID = 0))
        '  Move to the row to be edited
        Call MoveToRow(m_lCurrentRow - 1)

        StrBuf = LineInput(m_iFileID)

        ' After the read the pointer sits past the line just read.
        m_lCurrentRow = m_lCurrentRow + 1

        GetDataFromRow = StrBuf

    End Function
    ' *****************************************************************************************
    ' *
    ' *	Name:		DeleteRow
    ' *	Inputs:	    line number 
    ' *	Returns:	Nothing
    ' *	Abstract:	deletes the line requested
    ' *
    ' *****************************************************************************************
    Public Sub DeleteRow(Optional ByRef lRowID As Integer = 0)
        ' An empty file has no line to delete.
        If m_lRowCount = 0 Then Exit Sub
        '
        ' Move to the requested line before we call Write Routine with empty
        ' string and line to be deleted.
        '
        WriteData(WriteType.ReplaceData, "", lRowID)

        ' When the current row minus one is 0, the first term adds 1, so the target is never
        ' row 0. For example, current row 1 moves to 1, and current row 6 moves to 5.
        MoveToRow(Math.Abs(CShort(m_lCurrentRow - 1 = 0)) + (m_lCurrentRow - 1))

    End Sub
    ' *****************************************************************************************
    ' *
    ' *	Name:		WriteData
    ' *	Inputs:	    Type of write to be done viz., AppendData, InsertData or ReplaceData
    ' *          line number
    ' *	Returns:	Nothing
    ' *	Abstract:	Writes data into the desired line
    ' *
    ' *****************************************************************************************
    Public Sub WriteData(ByRef iWriteType As WriteType, ByRef strData As String, Optional ByRef lRowID As Integer = 0)

        '
        '  Check the bounds
        '
        If lRowID > m_lRowCount Or m_iFileID = 0 Then Exit Sub
        ' A row past the end, or no open file, leaves the file untouched.
        Dim iCount As Integer = 0
        Dim iFN As Short
        Dim strData1 As String
        Dim iUpperBound As Integer


        iFN = FreeFile()

        ' Open a new file
        FileOpen(iFN, (m_strFilePath & "tmp" & m_strFileName), OpenMode.Output)

        ' Get the uper bound of the loop
        If iWriteType = WriteType.AppendData Then
            ' For Append every existing line is copied first, so the data goes last.
            iUpperBound = m_lRowCount
        Else
            iUpperBound = lRowID + Math.Abs(m_lCurrentRow * CShort(lRowID = 0)) - 1
        End If

        ' Go to the line to be written
        Call MoveFirst()

        ' Write the Data lines upto RowID into the tmp file
        Do While iCount < iUpperBound
            strData1 = LineInput(m_iFileID)
            PrintLine(iFN, strData1)
            iCount = iCount + 1
        Loop

        ' Insert the data through strData Only if it is not empty string.
        If Len(Trim(strData)) > 0 Then PrintLine(iFN, strData)

        If iWriteType = WriteType.ReplaceData Then

            ' Skip one line if it is Replcae type
            strData1 = LineInput(m_iFileID)
        End If

        ' Copy the rest of the data in the file
        Do While Not EOF(m_iFileID)
            strData1 = LineInput(m_iFileID)
            PrintLine(iFN, strData1)
        Loop

        ' Close the temp file and the original
        FileClose(iFN, m_iFileID)

        ' The original must be gone before the temp copy can take its name.
        Kill(m_strFilePath & m_strFileName)

        Rename((m_strFilePath & "tmp" & m_strFileName), (m_strFilePath & m_strFileName))

        ' Reopening for read recounts the rows, so RowCount reflects the inserted or removed
        ' line.
        OpenTextFile(m_strFilePath, m_strFileName, FileOpen_Renamed.vbRead)

        ' Set the current row that is used
        m_lCurrentRow = iUpperBound + 1
        MoveToRow(iUpperBound + 1)

    End Sub


    Private Sub Class_Terminate_Renamed()
        CloseTextFile()
    End Sub
    ''' <summary>
    ''' Closes the file when the object is collected.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
End Class
