' Defines a two-item root-level menu that groups the open-project commands; the host reads
' ItemCount and calls GetItemInfo for positions 0 and 1 to get each command's ProgID.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

<ComClass("A4559644-CFD9-47F3-9CF3-74B6944A9BBA", "AF4B4598-788D-4029-9E6F-F45270F76B42", "7AA8F317-F2AC-43D6-8EE3-090E87F5B21E"), _
ProgId("SWAT_PM2.mnuOpen")> _
Public Class mnuOpen
    Implements ESRI.ArcGIS.SystemUI.IMenuDef, ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "Inherited Com Registration Code"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Register(regKey)

    End Sub
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Unregister(regKey)

    End Sub
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption

        Get
            Caption = "Open SWAT Project ..."
            Exit Property

        End Get
    End Property

    ''' <summary>
    ''' Positions other than 0 and 1 match no case and leave itemDef untouched, so ItemCount must
    ''' stay at 2.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

        Select Case pos

            Case 0
                ' The same command ID also appears in the project setup menu, so this item reuses
                ' that command instead of defining a separate one.
                itemDef.ID = "SWAT_PM2.comMxdOpen"
                itemDef.Group = False

            Case 1
                itemDef.ID = "SWAT_PM2.comProjectOpen"
                itemDef.Group = False

        End Select

    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount

        Get
            ItemCount = 2
            Exit Property

        End Get
    End Property

    ''' <summary>
    ''' The internal menu name, distinct from the caption shown to users.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name

        Get
            Name = "OpenSWATProjectMnu"
            Exit Property

        End Get
    End Property
End Class
