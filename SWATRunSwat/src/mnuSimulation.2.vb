Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System
Imports System.Runtime.InteropServices

Namespace SWAT_RunSwat
<Guid("3110B998-DE0F-462B-800F-69608A192E01"), _
ClassInterface(ClassInterfaceType.None), _
ProgId("SWAT_RunSWAT.mnuSimulation"), Microsoft.VisualBasic.ComClass("3110B998-DE0F-462B-800F-69608A192E01", "C93768D5-7A9B-4800-B02B-6FC00668921A", "09CE5DB5-0BEA-4199-8C90-BCB2DB90439E")> Public Class mnuSimulation

    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

    'Registration method for COM. This call will add an entry to the ESRI
    'MxCommandBars key, causing the menu to be automatically loaded into 
    'ArcMap on startup.
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' This registers the class under MxCommandBars so the menu is loaded as a root-level menu.
        MxCommandBars.Register(regKey)
    End Sub

    'Unregistration method for COM. This call will remove the menu from the
    'ESRI MxCommandBars key, so that it is no longer loaded into ArcMap
    'on startup.
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.Framework.IRootLevelMenu.Caption
        Get
            Caption = "SWAT Simulation"
        End Get
    End Property
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' Positions run 0 to 3 and must stay in step with ItemCount. Each ID must match a command
        ' class's ProgId exactly, or that menu item cannot be resolved.
        Select Case pos
            Case 0
                ' Run SWAT comes first. Its Enabled getter loads the project flags that the items
                ' below rely on.
                itemDef.ID = "SWAT_RunSWAT.cmdRunSwat"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_RunSWAT.cmdSwatOutput"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_RunSWAT.cmdSetDefaultSim"
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_RunSWAT.cmdManualCal"
                itemDef.Group = False
        End Select
    End Sub
    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Raising this without adding a matching Case leaves the extra item's definition
            ' unset.
            ItemCount = 4
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "SWAT Simulation"
        End Get
    End Property

End Class
End Namespace
