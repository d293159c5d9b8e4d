' Defines a root-level ArcMap menu captioned "Open SWAT Project ..." with two commands, each named
' by its ProgID. ArcGIS reads ItemCount and then asks GetItemInfo for the command at each
' position. COM registration and unregistration only add the class to, or remove it from, the
' ArcMap command bars category.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices

<ComClass("A4559644-CFD9-47F3-9CF3-74B6944A9BBA", "AF4B4598-788D-4029-9E6F-F45270F76B42", "7AA8F317-F2AC-43D6-8EE3-090E87F5B21E"), _
ProgId("SWAT_PM2.mnuOpen")> _
Public Class mnuOpen
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements ESRI.ArcGIS.Framework.IRootLevelMenu

    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

#Region "IMenuDef Members"

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Open SWAT Project ..."
        End Get
    End Property

    ''' <summary>
    ''' Positions 0 and 1 map to the two commands in that order. Any other pos leaves itemDef
    ''' untouched, which holds up only while ItemCount returns 2.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Select Case pos
            Case 0 : itemDef.ID = "SWAT_PM2.comMxdOpen" : itemDef.Group = False
            Case 1 : itemDef.ID = "SWAT_PM2.comProjectOpen" : itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ItemCount = 2
        End Get
    End Property

    ''' <summary>
    ''' Identifies the menu to ArcGIS and is separate from the Caption text shown to users.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Name = "OpenSWATProjectMnu"
        End Get
    End Property

#End Region

End Class
