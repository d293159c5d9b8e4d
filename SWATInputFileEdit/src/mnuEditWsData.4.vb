' Builds a root-level ArcMap menu captioned "Watershed Data" with two command entries. The host
' reads ItemCount, then calls GetItemInfo for each position from zero to get the command ProgID
' shown there.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.CATIDs


Namespace SWAT_InputFileEdit
<Guid("923E2F5B-8A47-43E4-8D03-490A401B6C67"), ClassInterface(ClassInterfaceType.None), _
 ComClass("923E2F5B-8A47-43E4-8D03-490A401B6C67", "29962715-AC04-4FF8-A6F7-0A0EAD4AB5B5", "03DF72DD-D880-4EBD-A8B5-4A4D57D09700"), _
 ProgId("SWAT_InputFileEdit.mnuEditWsData")> _
Public Class mnuEditWsData
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements IRootLevelMenu

    ''' <summary>
    ''' Runs during COM registration and files the class under the ArcMap command bar category, so
    ''' the menu can be found.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub

    Public Sub New()
    End Sub

    Public ReadOnly Property Caption() As String Implements IMenuDef.Caption
        Get
            Caption = "Watershed Data"

        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo


        ' Positions other than 0 and 1 leave itemDef untouched.
        Select Case pos

        Case 0: itemDef.ID = "SWAT_InputFileEdit.cmdBsnData"
        ' False keeps the item in the same group, so no separator line is drawn above it.
        itemDef.Group = False
        Case 1: itemDef.ID = "SWAT_InputFileEdit.cmdWwqData"
        itemDef.Group = False
        End Select

    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' Must match the number of cases handled in GetItemInfo.
            ItemCount = 2

        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IMenuDef.Name
        Get
            Name = "Watershed Data"

        End Get
    End Property
End Class
End Namespace
