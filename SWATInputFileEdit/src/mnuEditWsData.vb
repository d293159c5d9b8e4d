Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

Namespace SWAT_InputFileEdit
''' <summary>
''' The ProgId is the ID mnuEditInputTables uses at position 6 to nest this menu, so the two strings
''' must stay identical.
''' </summary>
<ComClass("923E2F5B-8A47-43E4-8D03-490A401B6C67", "29962715-AC04-4FF8-A6F7-0A0EAD4AB5B5", "03DF72DD-D880-4EBD-A8B5-4A4D57D09700")> _
<ProgId("SWAT_InputFileEdit.mnuEditWsData")> _
Public Class mnuEditWsData
    Implements IRootLevelMenu
    Implements IMenuDef

#Region "Component Category Registration"
    ''' <summary>
    ''' This registers the class in the ArcMap command bars category, which is how the application
    ''' finds it as a menu.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

    ' Return the name of the menu
    ReadOnly Property Name() As String Implements IMenuDef.Name
        Get
            Name = "Watershed Data"
        End Get
    End Property

    ' Return the number of items in the UI
    ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' This must equal the number of cases in GetItemInfo, since positions 0 to 2 are
            ' requested.
            ItemCount = 3
        End Get
    End Property

    ReadOnly Property Caption() As String Implements IMenuDef.Caption
        Get
            Caption = "Watershed Data"
        End Get
    End Property


    ' Specify the Name and Group status for item at the given position
    Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        ' Each position returns the ProgId of a command. For example, position 1 gives
        ' SWAT_InputFileEdit.cmdWwqData, the ProgId declared on the cmdWwqData class. None of
        ' these items starts a new group.
        Select Case pos

            Case 0
                itemDef.ID = "SWAT_InputFileEdit.cmdBsnData"
                itemDef.Group = False

            Case 1
                itemDef.ID = "SWAT_InputFileEdit.cmdWwqData"
                itemDef.Group = False

            Case 2
                itemDef.ID = "SWAT_InputFileEdit.cmdLupData"
                itemDef.Group = False

        End Select
    End Sub

End Class
End Namespace
