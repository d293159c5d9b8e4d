' Defines the "Watershed Data" menu, a COM-registered ArcMap menu whose ProgID is the one the Edit
' SWAT Input menu lists at position 6, so it appears there as a submenu. The host reads ItemCount,
' then asks GetItemInfo for positions 0 to 2 and receives one command ProgID for each.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit

<ComClass("923E2F5B-8A47-43E4-8D03-490A401B6C67", "29962715-AC04-4FF8-A6F7-0A0EAD4AB5B5", "03DF72DD-D880-4EBD-A8B5-4A4D57D09700"), _
  ProgId("SWAT_InputFileEdit.mnuEditWsData")> _
Public Class mnuEditWsData
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "Component Category Registration"

    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        MxCommandBars.Register(regKey)

    End Sub

    ''' <summary>
    ''' Runs when the assembly is unregistered for COM. It removes the class from the ArcMap command
    ''' bars category, so the host stops offering it.
    ''' </summary>
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        MxCommandBars.Unregister(regKey)

    End Sub

#End Region

    Public Sub New()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Watershed Data"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "Watershed Data"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileEdit.cmdBsnData"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_InputFileEdit.cmdWwqData"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_InputFileEdit.cmdLupData"
                itemDef.Group = False

        End Select
    End Sub

    ''' <summary>
    ''' Must match the three cases in GetItemInfo; a larger count would produce positions whose
    ''' itemDef is never filled in.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ItemCount = 3
        End Get
    End Property
End Class

End Namespace
