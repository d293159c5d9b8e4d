' Defines the root-level HRU Analysis menu that holds the three SWAT HRU commands. The framework
' reads ItemCount and then calls GetItemInfo once for each position. Each position receives the
' ProgID of a command class, so these strings must match the ProgId attributes on LUSoils, HRUsCom
' and ComHruReports.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

<Guid("D9AF2405-8D03-4206-9AB6-C16F49F6FD6F"), ClassInterface(ClassInterfaceType.None), ComClass("D9AF2405-8D03-4206-9AB6-C16F49F6FD6F", "3B53B273-CC56-425F-A550-59411363F023", "459F1DC4-2D59-41E6-B7D0-A0C46BD6A60F"), _
  ProgId("SWAT_HRUs.LuLcMenu")> Public Class LuLcMenu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the menu in the ArcMap command bars category so toolbars such as LuToolbar can
        ' host it.
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region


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

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' The position sets the screen order: land use and soil first, HRU definition second,
        ' reports last. Positions beyond 2 leave itemDef unchanged, so ItemCount must stay in step
        ' with these cases.
        Select Case pos
            Case 0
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

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "SWAT_HRUs"
        End Get
    End Property
End Class
