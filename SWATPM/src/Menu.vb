' Defines the "SWAT Project Setup" root-level menu, which lists seven project commands by ProgID.
' ArcMap reads ItemCount and then calls GetItemInfo once for each position from 0 to 6 to fill the
' menu. Registration adds the class to the ArcMap command bar category.
Namespace SWAT_PM
<Microsoft.VisualBasic.ComClassAttribute("35970C19-AE66-4A5B-8972-A20885CE0FF0", "A068D628-4E58-46B7-BBC7-B8BD86750583", "FD3A00C8-7FA6-4F86-ACF8-29439609DA41")> _
<System.Runtime.InteropServices.ProgId("SWAT_PM.Menu")> Public Class Menu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef, _
         ESRI.ArcGIS.Framework.IRootLevelMenu

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Adds the menu to the ArcMap command bar category at COM registration; Unreg removes it.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
        Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Register(regKey)

    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
   Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Unregister(regKey)

    End Sub


    Public ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = "SWAT Project Setup"
        End Get
    End Property

    Public ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of positions handled in GetItemInfo, or entries will be
            ' dropped or left empty.
            IMenuDef_ItemCount = 7
        End Get
    End Property

    Public ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "SWATProjectSetup"
        End Get
    End Property

    ''' <summary>
    ''' Each position maps to a command ProgID. Only Help, at position 5, sets Group to True, which
    ''' starts a new group and draws a separator above it. A position outside 0 to 6 leaves itemDef
    ''' unchanged.
    ''' </summary>
    Public Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

        Select Case pos
            Case 0
                itemDef.ID = "SWAT_PM.comProjectNew"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_PM.comMxdOpen"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_PM.comSaveProj"
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_PM.comProjectCopy"
                itemDef.Group = False
            Case 4
                itemDef.ID = "SWAT_PM.comProjectDelete"
                itemDef.Group = False
            Case 5
                itemDef.ID = "SWAT_PM.cmdHelp"
                itemDef.Group = True
            Case 6
                itemDef.ID = "SWAT_PM.comAbout"
                itemDef.Group = False
        End Select
    End Sub
End Class
End Namespace
