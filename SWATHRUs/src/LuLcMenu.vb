' Defines the top-level "HRU Analysis" menu, which lists three SWAT HRU commands by ProgID in
' workflow order: land use and soil definition, then HRU definition, then reports. Registration
' places it in the ArcMap command bars category, and IRootLevelMenu lets it appear as a menu of
' its own.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("D9AF2405-8D03-4206-9AB6-C16F49F6FD6F", "3B53B273-CC56-425F-A550-59411363F023", "459F1DC4-2D59-41E6-B7D0-A0C46BD6A60F"), _
 ProgId("SWAT_HRUs.LuLcMenu")> _
  Public Class LuLcMenu
    Implements IMenuDef
    Implements IRootLevelMenu

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Register and unregister the Extension category ID
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

#Region "ICommand implementation"

    Public ReadOnly Property Caption() As String Implements IMenuDef.Caption
        Get
            Caption = "HRU Analysis"
        End Get
    End Property

    Public ReadOnly Property ItemCount() As Integer Implements IMenuDef.ItemCount
        Get
            ' Must match the cases in GetItemInfo, because ArcMap asks for positions 0 up to
            ' ItemCount minus 1.
            ItemCount = 3
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IMenuDef.Name
        Get
            Name = "SWAT_HRUs"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IMenuDef.GetItemInfo
        'pos: is 0-based
        Select Case pos
            Case 0

                ' Each ID is the ProgID of a command class, so a ProgID renamed there must be
                ' changed here too.
                itemDef.ID = "SWAT_HRUs.LUSoils"
                itemDef.Group = False
            Case 1
                itemDef.ID = "SWAT_HRUs.HRUsCom"
                itemDef.Group = False
            ' Any position other than 0 to 2 leaves itemDef untouched.
            Case 2
                itemDef.ID = "SWAT_HRUs.ComHruReports"
                itemDef.Group = False
        End Select
    End Sub

#End Region
End Class
