' Defines a COM-visible ArcGIS toolbar whose caption, name, item count and item details are read
' by the host through IToolBarDef, placing one command on it.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI

<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22"), _
 ProgId("SWAT_WD.ToolBar")> _
Partial Public Class ToolBar
    Implements IToolBarDef

    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    ''' <summary>
    ''' This count must stay in step with GetItemInfo, which fills itemDef only for position 0.
    ''' </summary>
    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            'Return the number of toolbar items
            Return 1
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        ' Any position other than 0 leaves itemDef untouched.
        Select Case pos
            ' The command is identified by its ProgID string.
            Case 0 : itemDef.ID = "SWAT_WD.SWMenu" 'command id 
                itemDef.Group = False 'flag if the item is to be in a group
        End Select
    End Sub

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            'Return the Toolbar name
            Return "Toolbar"
        End Get
    End Property
End Class
