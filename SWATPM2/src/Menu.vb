' Defines the root-level ArcMap menu "SWAT Project Setup", whose seven entries point to project
' commands by their ProgID strings. The shared Reg and Unreg methods add the class to or remove it
' from ArcMap's command bar category during COM registration. ArcMap asks for ItemCount and then
' calls GetItemInfo once for each position from zero.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework

<ComClass("35970C19-AE66-4A5B-8972-A20885CE0FF0", "A068D628-4E58-46B7-BBC7-B8BD86750583", "FD3A00C8-7FA6-4F86-ACF8-29439609DA41")> <System.Runtime.InteropServices.ProgIdAttribute("SWAT_PM2.Menu")> Public Class Menu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

    'The Register method is called when your menu is registered with ArcObjects.
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    'The Unregister method is called when your menu is unregistered with ArcObjects.
    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub

    Public ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = "SWAT Project Setup"
        End Get
    End Property

    Public ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of Case branches in IMenuDef_GetItemInfo, which are positions
            ' 0 to 6; a larger count would leave the extra items undefined.
            IMenuDef_ItemCount = 7
        End Get
    End Property

    Public ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "SWATProjectSetup"
        End Get
    End Property

    ''' <summary>
    ''' Fills in the command ProgID for each menu position. Setting Group to True starts a new
    ''' group, so a separator appears above the help entry, between the project commands and the
    ''' help and about entries.
    ''' </summary>
    Public Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_PM2.comProjectNew"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_PM2.comMxdOpen"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_PM2.comSaveProj"
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_PM2.comProjectCopy"
                itemDef.Group = False
            Case 4
                itemDef.ID = "SWAT_PM2.comProjectDelete"
                itemDef.Group = False
            Case 5
                itemDef.ID = "SWAT_PM2.cmdHelp"
                itemDef.Group = True
            Case 6
                itemDef.ID = "SWAT_PM2.comAbout"
                itemDef.Group = False
        End Select
    End Sub

End Class
