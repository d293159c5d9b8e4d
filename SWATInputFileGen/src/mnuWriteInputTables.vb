' Defines the top-level Write Input Tables menu in ArcMap. The framework asks ItemCount for the
' number of entries and then calls GetItemInfo once per position. Each position is filled with the
' ProgID of one command class. The Weather and Write All commands come first, followed by the
' single-file writers in the order Write All calls them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports System
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileGen
''' <summary>
''' IRootLevelMenu marks the menu as one that can sit at the root of the menu bar.
''' </summary>
<ComClass("3E7F55E9-904D-46E4-8F28-B62644722F2F", "F9DC55A0-6557-4CE9-9BFB-0BB04154F621", "033D1A21-DFC8-4EAD-A9C0-3DFC372E42A7"), ProgIdAttribute("SWAT_InputFileGen.mnuWriteInputTables")> _
Public Class mnuWriteInputTables
    Implements IMenuDef
    Implements IRootLevelMenu

#Region "Component Category Registration"
    ''' <summary>
    ''' Registers the menu in the ArcMap command bars category, not the commands category used by
    ''' the command classes.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

Public ReadOnly Property Caption() As String Implements IMenuDef.Caption
    Get
        Caption = "Write Input Tables"
    End Get
End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        ' Group True begins a new group, so a separator comes before Weather and before Write All,
        ' and the remaining entries share the Write All group. A position with no matching Case
        ' leaves itemDef untouched.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileGen.cmdWeather"
                itemDef.Group = True
            Case 1
                itemDef.ID = "SWAT_InputFileGen.cmdWriteAll"
                itemDef.Group = True
            Case 2
                itemDef.ID = "SWAT_InputFileGen.cmdFig"
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_InputFileGen.cmdSol"
                itemDef.Group = False
            Case 4
                itemDef.ID = "SWAT_InputFileGen.cmdWgn"
                itemDef.Group = False
            Case 5
                itemDef.ID = "SWAT_InputFileGen.cmdSub"
                itemDef.Group = False
            Case 6
                itemDef.ID = "SWAT_InputFileGen.cmdHru"
                itemDef.Group = False
            Case 7
                itemDef.ID = "SWAT_InputFileGen.cmdRte"
                itemDef.Group = False
            Case 8
                itemDef.ID = "SWAT_InputFileGen.cmdGw"
                itemDef.Group = False
            Case 9
                itemDef.ID = "SWAT_InputFileGen.cmdWus"
                itemDef.Group = False
            Case 10
                itemDef.ID = "SWAT_InputFileGen.cmdMgt"
                itemDef.Group = False
            Case 11
                itemDef.ID = "SWAT_InputFileGen.cmdChm"
                itemDef.Group = False
            Case 12
                itemDef.ID = "SWAT_InputFileGen.cmdPnd"
                itemDef.Group = False
            Case 13
                itemDef.ID = "SWAT_InputFileGen.cmdSwq"
                itemDef.Group = False
            Case 14
                itemDef.ID = "SWAT_InputFileGen.cmdSep"
                itemDef.Group = False
            Case 15
                itemDef.ID = "SWAT_InputFileGen.cmdOps"
                itemDef.Group = False
            Case 16
                itemDef.ID = "SWAT_InputFileGen.cmdBsn"
                itemDef.Group = False
            Case 17
                itemDef.ID = "SWAT_InputFileGen.cmdWwq"
                itemDef.Group = False
            Case 18
                itemDef.ID = "SWAT_InputFileGen.cmdCio"
                itemDef.Group = False

        End Select
    End Sub


    ''' <summary>
    ''' Must equal the number of Case positions, 0 to 18. Raising it without adding a Case would
    ''' give entries with no command ID.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ItemCount = 19
        End Get
    End Property


    Public ReadOnly Property Name() As String Implements IMenuDef.Name
        Get
            Name = "Input"
        End Get
    End Property
End Class
End Namespace
