' Defines the SWAT Simulation menu, marked as root level so it can sit on the main menu bar. The
' host reads ItemCount, then calls GetItemInfo once for each position from 0 to 6. Each call fills
' in the ProgId of the command shown at that slot, so the branch order there is the menu's
' top-to-bottom order.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

Namespace SWAT_RunSwat
<ComClass("3110B998-DE0F-462B-800F-69608A192E01", "C93768D5-7A9B-4800-B02B-6FC00668921A", "09CE5DB5-0BEA-4199-8C90-BCB2DB90439E"), ProgId("SWAT_RunSWAT.mnuSimulation")> _
Public Class mnuSimulation
    Implements ESRI.ArcGIS.SystemUI.IMenuDef, ESRI.ArcGIS.Framework.IRootLevelMenu

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Adds the menu to the Mx command bars category during COM registration; Unreg removes it
    ''' again.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommandBars.Unregister(regKey)
    End Sub

#End Region

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            Return "SWAT Simulation"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo

                ' Each ID must match a command's ProgId, as the cmdSwatOutput and cmdSensitivity
                ' entries do. Setting Group to False on every item means no separator is drawn
                ' between items. A pos outside 0 to 6 leaves itemDef unchanged.
                If pos = 0 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdRunSwat"
                    itemDef.Group = False
                ElseIf pos = 1 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdSwatOutput"
                    itemDef.Group = False
                ElseIf pos = 2 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdManualCal"
                    itemDef.Group = False
                ElseIf pos = 3 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdSensitivity"
                    itemDef.Group = False
                ElseIf pos = 4 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdAutoCal"
                    itemDef.Group = False
                ElseIf pos = 5 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdReRunSwat"
                    itemDef.Group = False
                ElseIf pos = 6 Then
                    itemDef.ID = "SWAT_RunSWAT.cmdReports"
                    itemDef.Group = False
                End If
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' This must equal the number of positions handled in GetItemInfo; raising it without
            ' adding a branch would leave the extra slot with no ID.
            Return 7
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            Return "SWAT Simulation"
        End Get
    End Property
End Class
End Namespace
