Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' This class defines a menu rather than a command. Its ProgId is how it is placed on a menu bar,
''' and it is registered as a root-level menu.
''' </summary>
<ComClass("7093185D-53F8-4C4A-9351-E27015D0FEF7", "7BF82207-93BA-433C-81D4-EAB8D35E28EE", "D51427C4-F410-4B5A-8240-567392F2AC82")> _
<ProgId("SWAT_InputFileEdit.mnuEditInputTables")> _
Public Class mnuEditInputTables
    Implements IRootLevelMenu
    Implements IMenuDef

#Region "Component Category Registration"
    ''' <summary>
    ''' MxCommandBars.Register files the class under the ArcMap command bars category, so it can be
    ''' offered as a menu rather than as a command.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

    ' Return the name of the menu
    ReadOnly Property Name() As String Implements IMenuDef.Name
        Get
            ' Assigning to the property's own name sets the value the getter returns.
            Name = "Edit SWAT Input"
        End Get
    End Property

    ' Return the number of items in the UI
    ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' The framework asks GetItemInfo for each position from 0 to ItemCount minus 1. This
            ' count must therefore equal the nine cases below, 0 through 8.
            ItemCount = 9
        End Get
    End Property

    ReadOnly Property Caption() As String Implements IMenuDef.Caption
        Get
            Caption = "Edit SWAT Input"
        End Get
    End Property


    ' Specify the Name and Group status for item at the given position
    Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        ' Each position maps to a ProgId. For example, position 4 yields
        ' SWAT_InputFileEdit.cmdReservoirs, which must match that class's ProgId attribute
        ' exactly. A position outside 0 to 8 leaves itemDef unchanged.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileEdit.cmdDatabases"
                itemDef.Group = False

            Case 1
                itemDef.ID = "SWAT_InputFileEdit.cmdEditStatsgo"
                itemDef.Group = False

            Case 2
                itemDef.ID = "SWAT_InputFileEdit.cmdPointSource"
                ' Setting Group to True starts a new group at this item. The first two items are
                ' separated from the rest.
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
                ' This ID names a menu class, not a command, so the entry opens the Watershed Data
                ' items as a nested menu.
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

End Class
End Namespace
