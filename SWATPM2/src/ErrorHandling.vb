''' <summary>
''' The error handler the members call from their On Error handlers: the top procedure shows the
''' error to the user, a lower one passes it on to its caller.
''' </summary>
Public Module ErrorHandling

    Public Enum LOG_LEVELS
        DEBUG = 0
        INFO = 1
        WARNING = 2
        [ERROR] = 3
        FATAL = 4
    End Enum

    Public Enum gResponse
        Warning = LOG_LEVELS.WARNING
    End Enum

    Public Function GetErrorLineNumberString(ByVal lLineNumber As Integer) As String
        If lLineNumber = 0 Then Return ""
        Return "(line " & lLineNumber & ")"
    End Function

    Public Sub HandleError(ByVal bTopProcedure As Boolean, ByVal sProcedureName As String, ByVal lErrNumber As Integer, _
                           ByVal sErrSource As String, ByVal sErrDescription As String, Optional ByVal lLevel As Integer = LOG_LEVELS.ERROR, _
                           Optional ByVal lParentHWND As Integer = 0, Optional ByVal lHelpContextID As Integer = 0, _
                           Optional ByVal lReserved1 As Integer = 0, Optional ByVal lReserved2 As Integer = 0)
        If Not bTopProcedure Then Err.Raise(lErrNumber, sErrSource, sProcedureName & ": " & sErrDescription)
        MsgBox("Error " & lErrNumber & " in " & sProcedureName & vbCrLf & sErrDescription, _
               If(lLevel >= LOG_LEVELS.ERROR, MsgBoxStyle.Critical, MsgBoxStyle.Exclamation), "ArcSWAT")
    End Sub

End Module
