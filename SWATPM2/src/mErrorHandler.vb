Option Strict Off
Option Explicit On
Module mErrorHandler


    Public ErrNum As Integer
    Public ErrMsg As String
    Public mvarIsConnected As Boolean

    'purpose: show a standard error message
    Public Function ErrHandler(ByVal ErrorNumber As Integer, ByVal ErrorMessage As String, ByVal ModuleName As String, ByVal FunctionName As String, Optional ByRef ErrProcedure As String = "")

        ' Modal box blocks until dismissed; without a procedure argument the Procedure line shows
        ' blank.
        MsgBox("Error Number:" & ErrorNumber & vbCrLf & "Error Message:" & ErrorMessage & vbCrLf & "Module:" & ModuleName & vbCrLf & "Function:" & FunctionName & vbCrLf & "Procedure:" & ErrProcedure, MsgBoxStyle.Critical)

    End Function

    'function:InvalidHandler
    'purpose: error message thrown when required fields are missed on form

    Public Function InvalidHandler(ByVal strBrokenRules As String)
        ' The field list is shown exactly as passed; an empty string still raises the box.
        MsgBox("The following fields must be filled With: " & strBrokenRules, MsgBoxStyle.Critical)
    End Function

End Module
