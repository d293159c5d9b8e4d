' Opens an Access personal geodatabase file as an ArcGIS workspace, reporting any failure in a
' message box.
Option Explicit

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB

Namespace SWAT_InputFileEdit
Module mInputFileEdit_Functions
    Function openAccessWorkspace(ByVal connString As String) As IWorkspace

        On Error GoTo errHandle
        'declare variables
        Dim pWSF As IWorkspaceFactory
        ' Set first so that an error jumping to errHandle leaves the function returning Nothing
        ' after the message.
        openAccessWorkspace = Nothing
        'open the workspace
        pWSF = New AccessWorkspaceFactory
        ' The 0 is the parent window handle passed to OpenFromFile.
        Return pWSF.OpenFromFile(connString, 0)

errHandle:
        MsgBox(Err.Description, MsgBoxStyle.Information, "openAccessWorkspace")

    End Function


End Module
End Namespace
