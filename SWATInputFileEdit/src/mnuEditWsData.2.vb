' Defines the Watershed Data menu, which lists three commands for editing watershed-level SWAT
' data. The host reads ItemCount and then calls GetItemInfo for positions 0 to 2. The parent Edit
' SWAT Input menu embeds this menu through its ProgId, so that string must stay equal to the
' ProgId attribute on this class.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
<ComClass("923E2F5B-8A47-43E4-8D03-490A401B6C67", "29962715-AC04-4FF8-A6F7-0A0EAD4AB5B5", "03DF72DD-D880-4EBD-A8B5-4A4D57D09700")> <ProgId("SWAT_InputFileEdit.mnuEditWsData")> Public Class mnuEditWsData
    Implements IMenuDef
    Implements IRootLevelMenu

    '----------------------------------------------------------------------------
    ' create menu for data modifier GUIs
    '----------------------------------------------------------------------------


#Region "COM Registration Function(s)"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        ' Registers the class in the ArcMap command bars category, which the parent menu's
        ' reference to this ProgId depends on.
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        MxCommandBars.Unregister(regKey)
    End Sub

#End Region

#Region "_mnuEditWsData Interface Implementation"

    ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "Watershed Data"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' All three items have Group set to False, so no separators appear; any other position
        ' leaves itemDef untouched.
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

    ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Kept equal to the three Case branches of GetItemInfo, so every position the host
            ' asks for gets an ID.
            Return 3
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "Watershed Data"
        End Get
    End Property

#End Region

End Class
End Namespace
