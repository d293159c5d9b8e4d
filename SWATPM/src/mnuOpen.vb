' Defines the "Open SWAT Project ..." root-level menu with two open commands, one at position 0
' and one at position 1. It follows the same contract as the other menus: ArcMap reads ItemCount
' and then calls GetItemInfo for each position. Its members implement IMenuDef through Implements
' clauses under plain names, and registration adds the menu to the ArcMap command bar category.
Imports System.Runtime.InteropServices
Namespace SWAT_PM
<ComClass("A4559644-CFD9-47F3-9CF3-74B6944A9BBA", "AF4B4598-788D-4029-9E6F-F45270F76B42", "7AA8F317-F2AC-43D6-8EE3-090E87F5B21E"), ProgId("SWAT_PM.mnuOpen")> _
    Public Class mnuOpen
    Implements ESRI.ArcGIS.SystemUI.IMenuDef, _
            ESRI.ArcGIS.Framework.IRootLevelMenu

    <System.Runtime.InteropServices.ComRegisterFunctionAttribute()> _
        Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Register(regKey)

    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute()> _
   Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Unregister(regKey)

    End Sub


    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Open SWAT Project ..."
        End Get
    End Property
    ''' <summary>
    ''' Position 0 is the map-document open command and position 1 is the project open command; any
    ''' other position leaves itemDef unchanged.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_PM.comMxdOpen"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_PM.comProjectOpen"
                itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the two positions handled in GetItemInfo.
            ItemCount = 2
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "OpenSWATProjectMnu"
        End Get
    End Property

End Class
End Namespace
