' Defines the main toolbar, which the host builds by reading ItemCount and calling
' IToolBarDef_GetItemInfo for each position. Each position names a menu by ProgID, including menus
' supplied by other components, so the toolbar only assembles them. Reg and Unreg add or remove
' the class in the command-bars category and also create or delete a per-user registry subkey
' named after the class key. Errors in the properties are reported through HandleError at FATAL
' level.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices 'for DllImport attribute
Imports Microsoft.Win32

<ComClass("A57FCDE1-4AC9-4F00-951A-0D865AF1A82D", "CF59BC51-A7E4-4FD8-AF0C-E1D432CB166A", "397B7507-9F2F-429A-B2CE-89F131B15E72"), ProgId("SWAT_PM2.Toolbar")> _
Partial Public Class ToolBar
    Implements IToolBarDef

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Inherited Com Registration Code"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Register(regKey)

        'Make Toolbar docked by default
        Dim mySubKeyString, myToolbarName As String
        ' The toolbar name is the last segment of the registration key path: for a key ending in
        ' \CLSID\{X} it is {X}; if the path has no backslash, LastIndexOf gives -1 and the whole
        ' key is used.
        myToolbarName = regKey.Substring(regKey.LastIndexOf("\") + 1)
        mySubKeyString = "Software\ESRI\ArcCatalog\Settings\PremierToolbars\"
        ' Opened writable because a subkey is added below; when the path does not exist yet,
        ' CreateSubKey builds it, intermediate keys included.
        Dim regKey2 As RegistryKey = Registry.CurrentUser.OpenSubKey(mySubKeyString, True)
        If regKey2 Is Nothing Then
            regKey2 = Registry.CurrentUser.CreateSubKey(mySubKeyString)
        End If
        ' CreateSubKey returns Nothing if it fails, hence the check; the key is closed after use
        ' so the handle is not held past registration.
        If Not regKey2 Is Nothing Then
            regKey2.CreateSubKey(myToolbarName) 'Default docked state when added in the future.
            regKey2.Close()
        End If

    End Sub
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Unregister(regKey)

        'Remove setting from registry
        Dim mySubKeyString, myToolbarName As String
        myToolbarName = regKey.Substring(regKey.LastIndexOf("\") + 1)
        mySubKeyString = "Software\ESRI\ArcCatalog\Settings\PremierToolbars\"
        ' Nothing here means the settings path was never created, so there is no toolbar entry to
        ' remove.
        Dim regKey2 As RegistryKey = Registry.CurrentUser.OpenSubKey(mySubKeyString, True)
        If Not regKey2 Is Nothing Then
            ' DeleteSubKey with False does not throw when that subkey does not exist.
            regKey2.DeleteSubKey(myToolbarName, False)
            regKey2.Close()
        End If

    End Sub
#End Region


    Public ReadOnly Property IToolBarDef_Caption() As String Implements IToolBarDef.Caption
        Get
            On Error GoTo ErrorHandler
            IToolBarDef_Caption = "ArcSWAT"
            Exit Property

ErrorHandler:
            HandleError(True, "IToolBarDef_Caption C:\watershed\" & _
                                         "SWATToolBar.cls " & _
                                         GetErrorLineNumberString(Erl), _
                                         Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements IToolBarDef.ItemCount
        Get
            On Error GoTo ErrorHandler
            ' Must equal the number of cases in IToolBarDef_GetItemInfo, positions 0 through 5; a
            ' larger count would ask for positions that leave itemDef unset.
            IToolBarDef_ItemCount = 6
            Exit Property

ErrorHandler:
            HandleError(True, "IToolBarDef_ItemCount C:\watershed\" & _
                                         "SWATToolBar.cls " & _
                                         GetErrorLineNumberString(Erl), _
                                         Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements IToolBarDef.Name
        Get
            On Error GoTo ErrorHandler
            IToolBarDef_Name = "ToolBar"
            Exit Property

ErrorHandler:
            HandleError(True, "IToolBarDef_Name C:\watershed\" & _
                                         "SWATToolBar.cls " & _
                                         GetErrorLineNumberString(Erl), _
                                         Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements IToolBarDef.GetItemInfo
        On Error GoTo ErrorHandler

        Select Case pos

            Case 0
                itemDef.ID = "SWAT_PM2.Menu"
                itemDef.Group = False

            Case 1
                ' From here on the IDs carry prefixes other than SWAT_PM2, the prefix of this
                ' assembly's ProgIds, so these menus are defined by other components and only
                ' placed here.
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
        HandleError(True, "IToolBarDef_GetItemInfo C:\watershed\" & _
                                     "SWATToolBar.cls " & _
                                     GetErrorLineNumberString(Erl), _
                                     Err.Number, Err.Source, Err.Description, LOG_LEVELS.FATAL, m_ParentHWND)

    End Sub

End Class
