' Exposes a one-item ArcGIS toolbar to COM under the SWAT_WD.ToolBar ProgId. The framework reads
' the caption, name and item count, then calls GetItemInfo for each position, which fills in the
' SWAT_WD.SWMenu item.
<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22")> _
<System.Runtime.InteropServices.ProgId("SWAT_WD.ToolBar")> _
Partial Public Class ToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

#Region "IToolBarDef Members"
    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            'set the caption of the toolbar
            Return COMMAND_CAPTION
        End Get
    End Property

    ''' <summary>
    ''' This count must match the positions GetItemInfo handles, because any position other than 0
    ''' leaves itemDef unset.
    ''' </summary>
    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            'specify the number of items on the toolbar
            Return 1
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            'set the name of the toolbar
            Return "Toolbar"
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                ' The item is identified by its ProgId string; Group False puts no separator
                ' before it.
                itemDef.ID = "SWAT_WD.SWMenu"
                itemDef.Group = False
        End Select
    End Sub
#End Region


End Class
