' Defines a six-item ArcSWAT toolbar that ArcGIS builds by reading its caption, name and item
' count, then asking GetItemInfo for the item at each position. Each item is another component's
' menu, named by its ProgID string. COM registration adds the class to the ArcMap command bars
' category and also creates a key named after the class GUID under the current user's ArcCatalog
' PremierToolbars settings. Unregistration removes the class from the category and deletes that
' GUID key. Each member sends runtime errors to ErrorHandling.HandleError with level FATAL.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("A57FCDE1-4AC9-4F00-951A-0D865AF1A82D", "CF59BC51-A7E4-4FD8-AF0C-E1D432CB166A", "397B7507-9F2F-429A-B2CE-89F131B15E72")> _
<ProgId("SWAT_PM2.Toolbar")> _
Public Class ToolBar
    Implements IToolBarDef
    Private m_ParentHWND As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs when the assembly is registered for COM and receives the class's registry key path. The
    ''' path is split on backslashes and the last segment is taken as the GUID, so a path ending in
    ''' \CLSID\{X} yields {X}.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)

        Dim temp() As String
        Dim keyPath As String
        temp = Split(regKey, "\")
        Dim guid As String
        guid = temp(temp.Length - 1)

        keyPath = "Software\ESRI\ArcCatalog\Settings\PremierToolbars\"
        Dim key As RegistryKey
        ' The key is opened writable so a subkey can be added under it. If it does not exist yet
        ' it is created, and CreateSubKey leaves an existing GUID key in place, so registering
        ' twice does no harm.
        key = Registry.CurrentUser.OpenSubKey(keyPath, True)
        If key Is Nothing Then
            key = Registry.CurrentUser.CreateSubKey(keyPath)
        End If
        If Not (key Is Nothing) Then
            key.CreateSubKey(guid)
            key.Close()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors Reg by extracting the GUID the same way. The GUID subkey is deleted only when the
    ''' PremierToolbars key can be opened.
    ''' </summary>
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)

        Dim temp() As String
        Dim keyPath As String
        temp = Split(regKey, "\")
        Dim guid As String
        guid = temp(temp.Length - 1)

        keyPath = "Software\ESRI\ArcCatalog\Settings\PremierToolbars\"
        Dim key As RegistryKey
        key = Registry.CurrentUser.OpenSubKey(keyPath, True)
        If Not (key Is Nothing) Then
            key.DeleteSubKey(guid)
            key.Close()
        End If
    End Sub

#Region "IToolbarDef Members"
    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            On Error GoTo EH
            IToolBarDef_Caption = "ArcSWAT"
            Exit Property
EH:         ErrorHandling.HandleError(True, "IToolBarDef_Caption C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            On Error GoTo EH
            ' Must equal the number of positions GetItemInfo fills, 0 through 5, or ArcGIS will
            ' ask for positions that get no item.
            IToolBarDef_ItemCount = 6
            Exit Property
EH:         ErrorHandling.HandleError(True, "IToolBarDef_ItemCount C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            On Error GoTo EH
            IToolBarDef_Name = "ToolBar"
            Exit Property
EH:         ErrorHandling.HandleError(True, "IToolBarDef_Name C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        On Error GoTo EH
        ' ArcGIS calls this once for each position below ItemCount. A pos with no matching Case
        ' leaves itemDef unchanged. Setting Group to False puts no separator before the item.
        Select Case pos
            Case 0 : itemDef.ID = "SWAT_PM2.Menu" : itemDef.Group = False
            Case 1 : itemDef.ID = "SWAT_WD.Menu" : itemDef.Group = False
            Case 2 : itemDef.ID = "SWAT_HRUs.LuLcMenu" : itemDef.Group = False
            Case 3 : itemDef.ID = "SWAT_InputFileGen.mnuWriteInputTables" : itemDef.Group = False
            Case 4 : itemDef.ID = "SWAT_InputFileEdit.mnuEditInputTables" : itemDef.Group = False
            Case 5 : itemDef.ID = "SWAT_RunSWAT.mnuSimulation" : itemDef.Group = False
        End Select

        Exit Sub
EH:     ErrorHandling.HandleError(True, "IToolBarDef_GetItemInfo C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl()), Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND, 0, 0, 0)
    End Sub

#End Region
End Class
