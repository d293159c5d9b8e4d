Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices

Namespace SWAT_RunSwat
''' <summary>
''' Root-level menu that lists the SWAT commands by ProgId.
''' </summary>
<ComClass(mnuSimulation.ClassId, mnuSimulation.InterfaceId, mnuSimulation.EventsId), _
 ProgId("SWAT_RunSWAT.mnuSimulation")> _
Public Class mnuSimulation
    Implements ESRI.ArcGIS.SystemUI.IMenuDef, ESRI.ArcGIS.Framework.IRootLevelMenu
#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "3110B998-DE0F-462B-800F-69608A192E01"
    Public Const InterfaceId As String = "C93768D5-7A9B-4800-B02B-6FC00668921A"
    Public Const EventsId As String = "09CE5DB5-0BEA-4199-8C90-BCB2DB90439E"
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

#Region "Component Category Registration"

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)

        ' Adds the menu to ArcMap's command bars category so ArcMap can find it.
        MxCommandBars.Register(regKey)

    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)

        MxCommandBars.Unregister(regKey)

    End Sub

#End Region

    '  Implement readonly property to pass back desired caption
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Caption = "SWAT Simulation" ' Force the caption

        End Get
    End Property

    '  Implement sub to identify ProgID's and group to put them in
    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        ' ArcMap calls this for pos 0 to ItemCount - 1. Each ID must equal a command's ProgId, or
        ' ArcMap has no command to create for that item.
        Select Case pos
            Case 0
                'Command 1 is in group 0 , (index=0) 
                itemDef.ID = "SWAT_RunSWAT.cmdRunSwat"
                ' False means the item starts no new group, so no separator is drawn before it.
                itemDef.Group = False

            Case 1
                'Command 2 is in group 0 , (index=1)
                itemDef.ID = "SWAT_RunSWAT.cmdSwatOutput"
                itemDef.Group = False
            Case 2
                itemDef.ID = "SWAT_RunSWAT.cmdSetDefaultSim"
                itemDef.Group = False
            Case 3
                itemDef.ID = "SWAT_RunSWAT.cmdManualCal"
                itemDef.Group = False
        End Select
    End Sub

    '  Implement readonly property to pass back number of
    '  commands to appear as sub menu items
    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' This must equal the number of Case branches; a larger count leaves items with no ID.
            ItemCount = 4
        End Get
    End Property

    '  Implement readonly property returnning the root level menu name
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            'Name of menu in the templates
            Name = "SWAT Simulation" ' Force a specific name
        End Get
    End Property

End Class
End Namespace
