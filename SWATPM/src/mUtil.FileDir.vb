' Returns the folder of a backslash path by scanning back to its last backslash; for "C:\a\b.txt"
' the scan stops at 5 and returns "C:\a".
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto


Namespace SWAT_PM
Partial Module mUtil
    Public Function FileDir(ByRef sPath As String) As String
        On Error GoTo ehFileDir

        Dim iPos As Short
        Dim sChar As String

        iPos = Len(sPath)
        Do While iPos >= 1
            sChar = Mid(sPath, iPos, 1)
            If sChar = "\" Then Exit Do
            iPos = iPos - 1
        Loop
        ' No backslash, a backslash only at position 1, or an overflowing Short returns Nothing.
        If iPos > 1 Then
            FileDir = Mid(sPath, 1, iPos - 1)
        End If
        Exit Function
ehFileDir:
        Exit Function

    End Function

End Module
End Namespace
