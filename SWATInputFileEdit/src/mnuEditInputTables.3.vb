' Defines the top-level "Edit SWAT Input" menu in ArcMap, registered as a COM class so the ArcGIS
' host can create it. When the host builds the menu, it reads ItemCount and then calls GetItemInfo
' once for each position from 0 to ItemCount - 1. Each call fills in the ProgID of the command or
' submenu shown at that position. Position 6 names the Watershed Data menu, so that menu appears
' nested inside this one.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit

<ComClass("7093185D-53F8-4C4A-9351-E27015D0FEF7", "7BF82207-93BA-433C-81D4-EAB8D35E28EE", "D51427C4-F410-4B5A-8240-567392F2AC82"), _
  ProgId("SWAT_InputFileEdit.mnuEditInputTables")> _
Public Class mnuEditInputTables
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "Component Category Registration"

    ''' <summary>
    ''' Runs when the assembly is registered for COM. It adds this class to the ArcMap command bars
    ''' category under the given registry key, so the host lists it among its available menus.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        MxCommandBars.Register(regKey)

    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        MxCommandBars.Unregister(regKey)

    End Sub

#End Region

    Public Sub New()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Edit SWAT Input"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "Edit SWAT Input"
        End Get
    End Property

    ''' <summary>
    ''' A position with no Case leaves itemDef untouched, so ItemCount must stay equal to the number
    ''' of cases here; adding an item means changing both.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileEdit.cmdDatabases"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_InputFileEdit.cmdEditStatsgo"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_InputFileEdit.cmdPointSource"
                ' True makes this item begin a new group, so a separator is drawn above the point
                ' source entry, dividing it from the first two entries.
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
            Case 8
                itemDef.ID = "SWAT_InputFileEdit.cmdIntegrateApex"
                itemDef.Group = False

        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ItemCount = 9
        End Get
    End Property
End Class

End Namespace
