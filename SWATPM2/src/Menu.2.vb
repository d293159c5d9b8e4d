' Defines a root-level menu whose caption and contents the host reads through IMenuDef. The host
' asks for ItemCount, then calls GetItemInfo once per position from zero upward to learn each
' command's ProgID. Registration in the command-bars category makes the menu available to the
' host's customize tools.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices 'for DllImport attribute
Imports Microsoft.Win32

<ComClass("35970C19-AE66-4A5B-8972-A20885CE0FF0", "A068D628-4E58-46B7-BBC7-B8BD86750583", "FD3A00C8-7FA6-4F86-ACF8-29439609DA41"), ProgId("SWAT_PM2.Menu")> _
Public Class Menu
    Implements IMenuDef
    Implements IRootLevelMenu

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Inherited Com Registration Code"
    ''' <summary>
    ''' Registers in the MxCommandBars category so the menu appears among the host's available
    ''' command bars.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Register(regKey)

    End Sub
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)

        ESRI.ArcGIS.ADF.CATIDs.MxCommandBars.Unregister(regKey)

    End Sub
#End Region

    Public ReadOnly Property IMenuDef_Caption() As String Implements IMenuDef.Caption
        Get
            Return "SWAT Project Setup"
        End Get
    End Property

    Public ReadOnly Property IMenuDef_ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' Must match the cases in IMenuDef_GetItemInfo: positions 0 through 6 give seven
            ' items, and a position with no case leaves itemDef unset.
            Return 7
        End Get
    End Property

    Public ReadOnly Property IMenuDef_Name() As String Implements IMenuDef.Name
        Get
            Return "SWATProjectSetup"
        End Get
    End Property

    Public Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements IMenuDef.GetItemInfo
        Select Case pos

            Case 0
                itemDef.ID = "SWAT_PM2.comProjectNew"
                itemDef.Group = False

            Case 1
                itemDef.ID = "SWAT_PM2.comMxdOpen"
                itemDef.Group = False


            Case 2
                itemDef.ID = "SWAT_PM2.comSaveProj"
                itemDef.Group = False

            Case 3
                itemDef.ID = "SWAT_PM2.comProjectCopy"
                itemDef.Group = False

            Case 4
                itemDef.ID = "SWAT_PM2.comProjectDelete"
                itemDef.Group = False

            Case 5
                itemDef.ID = "SWAT_PM2.cmdHelp"
                ' Group True starts a new group, so the host draws a separator above the help
                ' item, dividing the project commands from help and about.
                itemDef.Group = True

            Case 6
                itemDef.ID = "SWAT_PM2.comAbout"
                itemDef.Group = False


        End Select
    End Sub

  
End Class
