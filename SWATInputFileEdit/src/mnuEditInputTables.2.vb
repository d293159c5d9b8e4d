' Defines a root-level ArcMap menu that lists nine SWAT input editing entries by their ProgIDs.
' The host reads ItemCount and then calls GetItemInfo once for each position from 0 to ItemCount
' minus 1 to fill in each item's ID and grouping. The COM registration functions place the class
' in the ArcMap command bar category so the host can find it. Position 6 points at the Watershed
' Data submenu defined by mnuEditWsData.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs


Namespace SWAT_InputFileEdit
<ComClass("7093185D-53F8-4C4A-9351-E27015D0FEF7", "7BF82207-93BA-433C-81D4-EAB8D35E28EE", "D51427C4-F410-4B5A-8240-567392F2AC82")> _
<ProgId("SWAT_InputFileEdit.mnuEditInputTables")> _
Public Class mnuEditInputTables
    Implements IMenuDef
    Implements IRootLevelMenu


    '------------------------------------------------------------------------
    ' mnuEditInputTables: create menu for GUIs that modify SWAT input data(poor farmers edition) 
    '------------------------------------------------------------------------

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)

        ' Runs during COM registration; adding the class to the ArcMap command bars category is
        ' what makes the menu available to the host.
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)

        ' Removes that category entry, so the menu disappears from the host once the assembly is
        ' unregistered.
        MxCommandBars.Unregister(regKey)
    End Sub

#End Region

#Region "_mnuEditInputTables Interface Implementation"

    Public ReadOnly Property Caption() As String Implements IMenuDef.Caption
        Get
            Return "Edit SWAT Input"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        ' Each ID must match the ProgId of a registered command or menu class, or the host cannot
        ' create that item; a pos outside 0 to 8 leaves itemDef unchanged.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileEdit.cmdDatabases"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_InputFileEdit.cmdEditStatsgo"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_InputFileEdit.cmdPointSource"
                ' True starts a new group, so a separator is drawn above the point source command,
                ' setting it apart from the first two items.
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
                ' This is a menu ProgId rather than a command, so this entry shows as a cascading
                ' submenu.
                itemDef.ID = "SWAT_InputFileEdit.mnuEditWsData"
                itemDef.Group = False
            Case 7
                itemDef.ID = "SWAT_InputFileEdit.cmdWriteInputFiles"
                itemDef.Group = False
            Case 8
                itemDef.ID = "SWAT_InputFileEdit.cmdIntegrateApex"
                itemDef.Group = False

        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' Must equal the number of Case branches in GetItemInfo; raising it without a matching
            ' case yields an item with no ID.
            Return 9
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IMenuDef.Name
        Get
            Return "Edit SWAT Input"
        End Get
    End Property


#End Region

End Class
End Namespace
