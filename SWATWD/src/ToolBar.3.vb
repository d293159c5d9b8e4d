' Defines a COM-visible ArcGIS toolbar that holds a single item, the SWAT_WD.SWMenu menu. ArcGIS
' reads ItemCount, then calls GetItemInfo once for each position from zero up to that count.
Imports ESRI.ArcGIS.SystemUI
<ComClass("B8EAA515-F954-453F-85DC-6A8C56AFA6D4", "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4", "559E1E8F-861C-49DC-90C5-F36CF526BE22")> _
<System.Runtime.InteropServices.ProgId("SWAT_WD.ToolBar")> _
Partial Public Class ToolBar
    Implements IToolBarDef

    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, _
                                       ByVal itemDef As IItemDef) _
                                       Implements IToolBarDef.GetItemInfo

        ' Only position 0 is handled, and any other position leaves itemDef as passed in.
        Select Case pos

            Case 0
                itemDef.ID = "SWAT_WD.SWMenu"
                ' False means no group separator is drawn before this item.
                itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property IToolBarDef_Caption() As String Implements IToolBarDef.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_ItemCount() As Integer _
                                             Implements IToolBarDef.ItemCount
        Get
            ' This must match the positions handled in GetItemInfo.
            Return 1
        End Get
    End Property

    Public ReadOnly Property IToolBarDef_Name() As String Implements IToolBarDef.Name
        Get
            Return "Toolbar"
        End Get
    End Property
End Class
