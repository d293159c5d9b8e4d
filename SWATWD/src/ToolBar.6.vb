' Defines a COM-registered ArcGIS toolbar holding one item, the menu with ID "SWAT_WD.SWMenu". The
' host reads ItemCount, then calls GetItemInfo for each position from zero to that count minus
' one.
Imports ESRI.ArcGIS.SystemUI

Imports System.Runtime.InteropServices

'''-------------------------------------------------------------------------
''' <summary>Defines the buttons and menus contained in the custom toolbar.</summary>
'''-------------------------------------------------------------------------
<ComClass(ToolBar.ClassId, ToolBar.InterfaceId, ToolBar.EventsId), _
 Guid("B8EAA515-F954-453F-85DC-6A8C56AFA6D4"), _
 ProgId("SWAT_WD.ToolBar")> _
Partial Public Class ToolBar
    Implements IToolBarDef

#Region "GUIDs"
    ''' <summary>
    ''' Must equal the Guid attribute on the class, because ComClass registers the class under this
    ''' ID.
    ''' </summary>
    Public Const ClassId As String = "B8EAA515-F954-453F-85DC-6A8C56AFA6D4"
    Public Const InterfaceId As String = "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4"
    Public Const EventsId As String = "559E1E8F-861C-49DC-90C5-F36CF526BE22"
#End Region

    ''' <summary>
    ''' COM activation needs a public parameterless constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#Region "IToolBarDef"
    Public Sub IToolBarDef_GetItemInfo(pos As Integer, itemDef As IItemDef) Implements IToolBarDef.GetItemInfo
        ' Only position 0 is handled; any other position leaves itemDef unchanged.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_WD.SWMenu"
                ' False means no group separator is drawn before the menu.
                itemDef.Group = False
        End Select
    End Sub

    ''' <summary>Gets the displayed command caption.</summary>
    Public ReadOnly Property IToolBarDef_Caption() As String Implements IToolBarDef.Caption
        Get
            Return COMMAND_CAPTION
        End Get
    End Property

    ''' <summary>Gets the name of the toolbar.</summary>
    Public ReadOnly Property IToolBarDef_Name() As String Implements IToolBarDef.Name
        Get
            Return "Toolbar"
        End Get
    End Property

    ''' <summary>The number of items on the toolbar.</summary>
    Public ReadOnly Property IToolBarDef_ItemCount() As Integer Implements IToolBarDef.ItemCount
        Get
            ' Must match the number of positions handled in GetItemInfo.
            Return 1
        End Get
    End Property
#End Region

End Class
