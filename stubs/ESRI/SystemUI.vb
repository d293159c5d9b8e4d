' Stand-in for ArcObjects (ESRI.ArcGIS.SystemUI): the command, menu, toolbar and tool interfaces
' that the parts implement and the host (stubs/ArcMap) calls.

Namespace ESRI.ArcGIS.SystemUI

    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
        esriCmdBarTypeShortcutMenu = 2
    End Enum

    Public Interface ICommand
        ReadOnly Property Bitmap() As Integer
        ReadOnly Property Caption() As String
        ReadOnly Property Category() As String
        ReadOnly Property Checked() As Boolean
        ReadOnly Property Enabled() As Boolean
        ReadOnly Property HelpContextID() As Integer
        ReadOnly Property HelpFile() As String
        ReadOnly Property Message() As String
        ReadOnly Property Name() As String
        ReadOnly Property Tooltip() As String
        Sub OnClick()
        Sub OnCreate(ByVal hook As Object)
    End Interface

    Public Interface ITool
        ReadOnly Property Cursor() As Integer
        Function Deactivate() As Boolean
        Function OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean
        Sub OnDblClick()
        Sub OnKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer)
        Sub OnKeyUp(ByVal KeyCode As Integer, ByVal Shift As Integer)
        Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Sub Refresh(ByVal hDC As Integer)
    End Interface

    ''' <summary>One item of a menu or toolbar: the ProgId of a command or menu, and whether a
    ''' separator comes before it.</summary>
    Public Interface IItemDef
        ''' <summary>
        ''' In this stub the interface has only ID and Group; the ArcObjects IItemDef also has a
        ''' SubType property, which an item sets to pick one subtype of a command that has several.
        ''' </summary>
        Property ID() As String
        Property Group() As Boolean
    End Interface

    Public Class ItemDef
        Implements IItemDef
        Public Property ID() As String Implements IItemDef.ID
        Public Property Group() As Boolean Implements IItemDef.Group
    End Class

    Public Interface IMenuDef
        ReadOnly Property Caption() As String
        ReadOnly Property ItemCount() As Integer
        ReadOnly Property Name() As String
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface

    Public Interface IToolBarDef
        ReadOnly Property Caption() As String
        ReadOnly Property ItemCount() As Integer
        ReadOnly Property Name() As String
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface

End Namespace
