' Supplies ArcGIS with a COM-registered toolbar definition that reports a caption, a fixed
' internal name and an item count. The host reads ItemCount and then asks GetItemInfo to fill each
' position, where position 0 points at the "SWAT_WD.SWMenu" menu.
Imports System.Runtime.InteropServices

<ClassInterface(ClassInterfaceType.None)> _
<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22")> _
<Guid("B8EAA515-F954-453F-85DC-6A8C56AFA6D4")> _
<ProgId("SWAT_WD.ToolBar")> _
Partial Public Class ToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

    Public ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            IToolBarDef_Caption = ToolBar.COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' This must match the positions GetItemInfo fills; raising it without adding a Case
            ' leaves those item definitions unset.
            IToolBarDef_ItemCount = 1
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            IToolBarDef_Name = "Toolbar"
        End Get
    End Property

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo

        ' Any position other than 0 leaves itemDef untouched. Group = False places no separator
        ' before the menu.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_WD.SWMenu" : itemDef.Group = False
        End Select
    End Sub

End Class
