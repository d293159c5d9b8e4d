' Defines an ArcMap toolbar whose single item is the command registered under the ProgId
' "SWAT_WD.SWMenu". ArcMap reads ItemCount and then asks GetItemInfo for each position, so the
' count and the Case branches must agree.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI

<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22")> _
<ProgId("SWAT_WD.ToolBar")> _
Public Class ToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            IToolBarDef_Caption = COMMAND_CAPTION
        End Get
    End Property
    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' Matches the single Case 0 branch; GetItemInfo leaves itemDef unset for any other
            ' position.
            IToolBarDef_ItemCount = 1
        End Get
    End Property
    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            IToolBarDef_Name = "Toolbar" 'unique id
        End Get
    End Property
    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                ' The ID must be the ProgId of a registered command or menu, or ArcMap cannot
                ' place the item.
                itemDef.ID = "SWAT_WD.SWMenu"
                itemDef.Group = False
        End Select
    End Sub
End Class
