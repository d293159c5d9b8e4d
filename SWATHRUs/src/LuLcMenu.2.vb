' Describes the HRU Analysis root menu, whose three entries are the land use and soil, Define HRUs
' and reports commands, looked up by ProgId. ArcMap reads ItemCount, then calls GetItemInfo once
' per position from 0 upward, so the count and the Case branches must stay in step.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs

<ComClass("D9AF2405-8D03-4206-9AB6-C16F49F6FD6F", "3B53B273-CC56-425F-A550-59411363F023", "459F1DC4-2D59-41E6-B7D0-A0C46BD6A60F"), _
 System.Runtime.InteropServices.ProgId("SWAT_HRUs.LuLcMenu")> _
Public Class LuLcMenu
    Implements IMenuDef
    Implements IRootLevelMenu

#Region "ESRI Component Category Registration"
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the command bar category is what lets ArcMap list this menu.
        MxCommandBars.Register(regKey)
    End Sub
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "HRU Analysis"
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            Return 3
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "SWAT_HRUs"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' Positions outside 0 to 2 leave itemDef untouched, and Group False puts no separator
        ' before an item.
        Select Case pos
            Case 0
                ' This ID points at LUSoils, not LUSoils_CL, so the menu shows the LUSoils
                ' command.
                itemDef.ID = "SWAT_HRUs.LUSoils"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_HRUs.HRUsCom"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_HRUs.ComHruReports"
                itemDef.Group = False
        End Select

    End Sub
End Class
