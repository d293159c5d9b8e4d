''' <summary>
''' Shows run-time and validation errors to the user in critical message boxes. Neither function
''' logs or rethrows, and both return Nothing.
''' </summary>
Module mErrorHandler
    ''' <summary>The level HandleError is given (as 002's ErrorHandling.LOG_LEVELS).</summary>
    Public Enum glErrorLevel
        ES_ERROR = 3
    End Enum

    Public ErrNum As Integer
    Public ErrMsg As String
    Public mvarIsConnected As Boolean
    ''' <summary>
    ''' Puts each detail on its own line, split by CR LF, so an empty ErrProcedure still shows its
    ''' label.
    ''' </summary>
    Function ErrHandler(ByVal ErrorNumber As Integer, ByVal ErrorMessage As String, _
                             ByVal ModuleName As String, ByVal FunctionName As String, _
                             Optional ByVal ErrProcedure As String = "") As Object
        'This function handles errors
        MsgBox("Error Number:" & ErrorNumber & Chr(13) & Chr(10) & _
                "Error Message:" & ErrorMessage & Chr(13) & Chr(10) & _
                "Module:" & ModuleName & Chr(13) & Chr(10) & _
                "Function:" & FunctionName & Chr(13) & Chr(10) & _
                "Procedurure:" & ErrProcedure, vbCritical)
        Return Nothing
    End Function
    ''' <summary>
    ''' The caller supplies the list of unfilled fields as one string, which is appended as given.
    ''' </summary>
    Function InvalidHandler(ByVal strBrokenRules As String) As Object

        MsgBox("The following fields must be filled With: " & _
          strBrokenRules, vbCritical)
        Return Nothing

    End Function

End Module
