' Defines the root-level Edit SWAT Input menu for the host. The host reads ItemCount and then
' calls GetItemInfo once for each position from 0 to ItemCount - 1. Each call fills the item
' definition with a ProgId and a group flag, so the menu order is the order of the Case branches.
' Reg and Unreg register the class in the host's command-bars category, not the commands category
' that the command classes use.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices

Namespace SWAT_InputFileEdit
<ComClass("7093185D-53F8-4C4A-9351-E27015D0FEF7", "7BF82207-93BA-433C-81D4-EAB8D35E28EE", "D51427C4-F410-4B5A-8240-567392F2AC82"), _
 ProgId("SWAT_InputFileEdit.mnuEditInputTables")> _
Public Class mnuEditInputTables

    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "WSS MxCommandBar SubMenu Registration"
<ComRegisterFunction()> _
Public Shared Sub Reg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Register(regKey)
End Sub

<ComUnregisterFunction()> _
Public Shared Sub Unreg(ByVal regKey As String)
    ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Unregister(regKey)
End Sub
#End Region

#Region "MCP Menu Properties"
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Edit SWAT Input"
        End Get
    End Property
#End Region

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

        ' A position with no matching Case leaves itemDef untouched, so ItemCount and these cases
        ' must change together.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileEdit.cmdDatabases"
                itemDef.Group = False

            Case 1
                itemDef.ID = "SWAT_InputFileEdit.cmdEditStatsgo"
                itemDef.Group = False

            Case 2
                itemDef.ID = "SWAT_InputFileEdit.cmdPointSource"
                ' Setting Group to True starts a new group, which places a separator above Point
                ' Source Discharges.
                itemDef.Group = True

            Case 3
                itemDef.ID = "SWAT_InputFileEdit.cmdInlet"
                itemDef.Group = False

            Case 4
                itemDef.ID = "SWAT_InputFileEdit.cmdReservoirs"
                itemDef.Group = False


            Case 5
                itemDef.ID = "SWAT_InputFileEdit.cmdSubbasinsData"
                itemDef.Group = False

            Case 6
                itemDef.ID = "SWAT_InputFileEdit.mnuEditWsData"
                itemDef.Group = False

            Case 7
                itemDef.ID = "SWAT_InputFileEdit.cmdWriteInputFiles"
                itemDef.Group = False

        End Select
    End Sub

#Region "MCP Menu Properties"
    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Matches the eight cases, 0 through 7; a higher count would ask for positions that
            ' GetItemInfo does not fill.
            ItemCount = 8
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "Edit SWAT Input"
        End Get
    End Property
#End Region

End Class
End Namespace
