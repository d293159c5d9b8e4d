' Describes an ArcGIS toolbar for COM registration, giving the host its caption, a fixed internal
' name and one item that refers to the SWAT_WD.SWMenu entry by ProgID.
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22"), _
 ProgId("SWAT_WD.ToolBar")> _
Partial Public Class ToolBar
    Implements IToolBarDef

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' This count must match GetItemInfo, which fills only position 0; any other position
            ' leaves itemDef unchanged.
            Return 1
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            Return "Toolbar"
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            ' Group False starts no new group, so no separator comes before this item.
            Case 0 : itemDef.ID = "SWAT_WD.SWMenu" : itemDef.Group = False
        End Select
    End Sub
End Class
