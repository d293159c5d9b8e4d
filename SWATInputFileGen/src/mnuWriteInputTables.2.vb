' Defines the "Write Input Tables" menu that gathers the command for each SWAT input table under
' one root-level ArcMap menu. ArcGIS reads ItemCount, then calls GetItemInfo once for each
' position from 0 to ItemCount minus 1, and each call fills the item definition with the ProgID of
' the command shown at that position. Because the commands are found by ProgID, each string must
' match the ProgId attribute of a registered command class, as cmdWwq does. Reg and Unreg add or
' remove the menu from the ArcMap command bar category during COM registration.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.SystemUI
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Utility.CATIDs

Namespace SWAT_InputFileGen
<ComClass("3E7F55E9-904D-46E4-8F28-B62644722F2F", "F9DC55A0-6557-4CE9-9BFB-0BB04154F621", "033D1A21-DFC8-4EAD-A9C0-3DFC372E42A7"), _
 Runtime.InteropServices.ProgId("SWAT_InputFileGen.mnuWriteInputTables")> _
Public Class mnuWriteInputTables
    Implements ESRI.ArcGIS.SystemUI.IMenuDef
    Implements IRootLevelMenu

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' Each position maps to one command ProgID, and a position outside 0 to 16 leaves itemDef
        ' untouched.
        Select Case pos
            Case 0
                itemDef.ID = "SWAT_InputFileGen.cmdWeather"
                ' Group True makes an item start a new group, so a separator appears above
                ' cmdWriteAll at position 1, while the weather command at position 0 has nothing
                ' above it.
                itemDef.Group = True
            Case 1
                itemDef.ID = "SWAT_InputFileGen.cmdWriteAll"
                itemDef.Group = True
            Case 2
                itemDef.ID = "SWAT_InputFileGen.cmdFig"
                ' From here on Group is False, so cmdFig through cmdCio stay in the same group as
                ' cmdWriteAll.
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_InputFileGen.cmdSol"
                itemDef.Group = False
            Case 4
                itemDef.ID = "SWAT_InputFileGen.cmdWgn"
                itemDef.Group = False
            Case 5
                itemDef.ID = "SWAT_InputFileGen.cmdSub"
                itemDef.Group = False
            Case 6
                itemDef.ID = "SWAT_InputFileGen.cmdHru"
                itemDef.Group = False
            Case 7
                itemDef.ID = "SWAT_InputFileGen.cmdRte"
                itemDef.Group = False
            Case 8
                itemDef.ID = "SWAT_InputFileGen.cmdGw"
                itemDef.Group = False
            Case 9
                itemDef.ID = "SWAT_InputFileGen.cmdWus"
                itemDef.Group = False
            Case 10
                itemDef.ID = "SWAT_InputFileGen.cmdMgt"
                itemDef.Group = False
            Case 11
                itemDef.ID = "SWAT_InputFileGen.cmdChm"
                itemDef.Group = False
            Case 12
                itemDef.ID = "SWAT_InputFileGen.cmdPnd"
                itemDef.Group = False
            Case 13
                itemDef.ID = "SWAT_InputFileGen.cmdSwq"
                itemDef.Group = False
            Case 14
                itemDef.ID = "SWAT_InputFileGen.cmdBsn"
                itemDef.Group = False
            Case 15
                ' This ProgID matches the ProgId declared on the cmdWwq class, which is how the
                ' menu finds that command.
                itemDef.ID = "SWAT_InputFileGen.cmdWwq"
                itemDef.Group = False
            Case 16
                itemDef.ID = "SWAT_InputFileGen.cmdCio"
                itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' Must equal the number of cases in GetItemInfo, 17 for positions 0 through 16, or
            ' items are dropped or left without an ID.
            ItemCount = 17
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            ' Name is the menu's internal identifier, while Caption is the text shown on the menu
            ' bar.
            Name = "Input"
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "Write Input Tables"
        End Get
    End Property

    ' The following 2 functions are added by ArcGIS Developer Kit and are required for registering with ArcGIS Menus and Toolbars
    <Runtime.InteropServices.ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the MxCommandBars category is what lets ArcMap offer this menu.
        MxCommandBars.Register(regKey)
    End Sub
    <Runtime.InteropServices.ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub

End Class
End Namespace
