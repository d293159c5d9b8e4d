' Defines the "ArcSWAT" toolbar, which places six menus side by side by ProgID: this project's own
' menu and five menus from other SWAT assemblies. Registration adds the class to the ArcMap
' command bar category. It also creates a subkey named after the class under the current user's
' ArcCatalog PremierToolbars key, and Unreg removes both entries. The Registry import lets
' CurrentUser be written without qualification. ArcMap reads ItemCount and then asks GetItemInfo
' for each position.
Imports Microsoft.Win32.Registry

Namespace SWAT_PM
<Microsoft.VisualBasic.ComClassAttribute("A57FCDE1-4AC9-4F00-951A-0D865AF1A82D", "CF59BC51-A7E4-4FD8-AF0C-E1D432CB166A", "397B7507-9F2F-429A-B2CE-89F131B15E72")> <System.Runtime.InteropServices.ProgId("SWAT_PM.Toolbar")> Partial Public Class ToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

#Region "COM Registration Function(s)"


    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Register(regKey)

        'Must make ArcCatalog aware of the toolbar
        Dim name As String = regKey.Substring(regKey.LastIndexOf("\") + 1)
        Dim key As String
        Dim skey As Microsoft.Win32.RegistryKey

        key = "Software\ESRI\ArcCatalog\Settings\PremierToolbars\"
        ' Opens the parent key for writing and creates it if this user has never had it.
        skey = CurrentUser.OpenSubKey(key, True)
        If skey Is Nothing Then
            skey = CurrentUser.CreateSubKey(key)
        End If
        ' Guards against the parent key still being missing, for example when it could not be
        ' created.
        If (Not skey Is Nothing) Then
            ' CreateSubKey opens the subkey if it already exists, so registering twice leaves a
            ' single entry.
            skey.CreateSubKey(name)
            skey.Close()
        End If
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Unregister(regKey)

        'Must remove from ArcCatalog
        Dim name As String = regKey.Substring(regKey.LastIndexOf("\") + 1)
        Dim key As String
        Dim skey As Microsoft.Win32.RegistryKey
        key = "Software\ESRI\ArcCatalog\Settings\PremierToolbars\"
        ' The parent key is only opened here, never created, so nothing happens if it is absent.
        skey = CurrentUser.OpenSubKey(key, True)
        If (Not skey Is Nothing) Then
            ' Passing False means a missing subkey is ignored instead of raising an error.
            skey.DeleteSubKey(name, False)
            skey.Close()
        End If
    End Sub

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "IToolBarDef Members"
    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            On Error GoTo ErrorHandler

            ' Toolbar title shown to the user; the internal name returned by IToolBarDef_Name is
            ' separate.
            IToolBarDef_Caption = "ArcSWAT"

            Exit Property
ErrorHandler:
            HandleError(True, "IToolBarDef_Caption C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get

    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            On Error GoTo ErrorHandler

            ' Must match the six positions handled in IToolBarDef_GetItemInfo.
            IToolBarDef_ItemCount = 6

            Exit Property
ErrorHandler:
            HandleError(True, "IToolBarDef_ItemCount C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get

    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            On Error GoTo ErrorHandler

            IToolBarDef_Name = "ToolBar"

            Exit Property
ErrorHandler:
            HandleError(True, "IToolBarDef_Name C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                    Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
        End Get

    End Property

    ''' <summary>
    ''' Position sets the left-to-right order of the menus. Group is False for all six, so no
    ''' separators are drawn. Positions outside 0 to 5 leave itemDef unchanged.
    ''' </summary>
    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        On Error GoTo ErrorHandler

        Select Case pos
            Case 0
                itemDef.ID = "SWAT_PM.Menu"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_WD.Menu"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_HRUs.LuLcMenu"
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_InputFileGen.mnuWriteInputTables"
                itemDef.Group = False
            Case 4
                itemDef.ID = "SWAT_InputFileEdit.mnuEditInputTables"
                itemDef.Group = False
            Case 5
                itemDef.ID = "SWAT_RunSWAT.mnuSimulation"
                itemDef.Group = False
        End Select

        Exit Sub
ErrorHandler:
        HandleError(True, "IToolBarDef_GetItemInfo C:\watershed\SWATToolBar.cls " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, _
                Err.Source, Err.Description, 4, m_ParentHWND, 0, 0, 0)
    End Sub
#End Region

End Class
End Namespace
