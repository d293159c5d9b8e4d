' Defines the top-level ArcMap menu captioned "Watershed Delineator", which holds two commands.
' The menu is added to the MxCommandBars component category when the assembly is registered for
' COM, and removed from it when the assembly is unregistered. ArcMap reads ItemCount, then asks
' GetItemInfo for each position to learn which command ProgId to place there.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework

<ComClass("3AB3119D-3359-4E39-ACDE-93C960E468AF", "E9552495-1344-49C8-BB73-23FCFB34D14A", "8F65ACFC-57FB-49EE-B6AD-929C5843D521")> _
<ProgId("SWAT_WD.Menu")> _
Public Class Menu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

    Const COMMAND_CAPTION As String = "Watershed Delineator"

#Region "Component Category Registration"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region
    Public ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = COMMAND_CAPTION
        End Get
    End Property
    Public ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of Case branches in IMenuDef_GetItemInfo; a position with no
            ' branch leaves itemDef unset.
            IMenuDef_ItemCount = 2
        End Get
    End Property
    Public ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            ' ArcMap identifies the menu by this name, so it must not clash with other menu names.
            IMenuDef_Name = "SWAT_WD" 'unique id
        End Get
    End Property
    Public Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0
                ' Each ID must be the ProgId of a registered command class, or ArcMap cannot place
                ' it on the menu.
                itemDef.ID = "SWAT_WD.comAutoDelin"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_WD.comWdReports"
                itemDef.Group = False
        End Select
    End Sub
End Class
