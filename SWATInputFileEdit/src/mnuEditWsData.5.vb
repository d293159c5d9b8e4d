Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileEdit
''' <summary>
''' mnuEditInputTables uses this ProgId at position 6 to nest this menu.
''' </summary>
<ComClass("923E2F5B-8A47-43E4-8D03-490A401B6C67", "29962715-AC04-4FF8-A6F7-0A0EAD4AB5B5", "03DF72DD-D880-4EBD-A8B5-4A4D57D09700"), _
 ProgId("SWAT_InputFileEdit.mnuEditWsData")> _
Public Class mnuEditWsData

    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "WSS MxCommandBar SubMenu Registration"
''' <summary>
''' Runs when the assembly is registered for COM and adds this class's key to the ArcMap command-bar
''' category, which is what lets ArcMap find and load the menu.
''' </summary>
<ComRegisterFunction()> _
Public Shared Sub Reg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Register(regKey)
End Sub

''' <summary>
''' Runs when the assembly is unregistered and removes the key from the same category that Reg used.
''' </summary>
<ComUnregisterFunction()> _
Public Shared Sub Unreg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Unregister(regKey)
End Sub
#End Region

#Region "MCP Menu Properties"
    ''' <summary>
    ''' Displayed menu text; it holds the same string as Name.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Watershed Data"
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Only positions 0 and 1 are filled, matching ItemCount; any other pos leaves itemDef unset.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

        Select Case pos
            Case 0
                ' Each ID is the ProgId of a command class that ArcMap looks up when it builds the
                ' menu, so renaming that class means changing it here too. Group = False puts no
                ' separator line above the item.
                itemDef.ID = "SWAT_InputFileEdit.cmdBsnData"
                itemDef.Group = False

            Case 1
                ' This is the last item. Adding another needs a new case here and a higher
                ' ItemCount.
                itemDef.ID = "SWAT_InputFileEdit.cmdWwqData"
                itemDef.Group = False
        End Select
    End Sub

#Region "MCP Menu Properties"
    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of cases in GetItemInfo.
            ItemCount = 2
        End Get
    End Property

    ''' <summary>
    ''' Internal name of the menu, separate from the displayed Caption.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "Watershed Data"
        End Get
    End Property
#End Region

End Class
End Namespace
