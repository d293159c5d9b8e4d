' Shows error and validation messages as critical message boxes. Both functions only display text,
' and their Object results are never assigned.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace SWAT_PM
Module mErrorHandler
    '----------------------------------------------------------------------------------------
    ' Procedure : ErrHandler
    ' DateTime  : 5/17/2004 1pm
    ' Purpose   : Gets called in error handler routines
    '             Shows error number, message, module, function and procedure
    '----------------------------------------------------------------------------------------
    Public ErrNum As Integer
    Public ErrMsg As String
    Public mvarIsConnected As Boolean
    ''' <summary>
    ''' Callers pass the error details in themselves; nothing here reads the Err object.
    ''' </summary>
    Public Function ErrHandler(ByVal ErrorNumber As Integer, ByVal ErrorMessage As String, ByVal ModuleName As String, ByVal FunctionName As String, Optional ByRef ErrProcedure As String = "") As Object

        Dim sMsg As String

        ' Each part goes on its own line; an omitted procedure name leaves the last line as just
        ' its label.
        sMsg = "Error Number:" & ErrorNumber & vbCrLf & _
               "Error Message:" & ErrorMessage & vbCrLf & _
               "Module:" & ModuleName & vbCrLf & _
               "Function:" & FunctionName & vbCrLf & _
               "Procedure:" & ErrProcedure

        Call MsgBox(sMsg, MsgBoxStyle.Critical)

        Exit Function
    End Function
    Public Function InvalidHandler(ByVal strBrokenRules As String) As Object

        ' The caller supplies the list of unfilled fields already formatted, and it is appended as
        ' given.
        Call MsgBox("The following fields must be filled With: " & strBrokenRules, MsgBoxStyle.Critical)

    End Function
End Module
End Namespace
