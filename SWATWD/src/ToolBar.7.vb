' Defines a one-item ArcMap toolbar captioned SWAT, which the application queries through
' IToolBarDef for its name, caption, item count and the identity of the single menu placed on it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.ADF

''' <summary>
''' The ProgID and ComClass GUIDs are the COM identity ArcMap uses to find and create this toolbar
''' definition.
''' </summary>
<System.Runtime.InteropServices.ProgId("SWAT_WD.ToolBar")> _
<ComClass(ToolBar.ClassId, ToolBar.InterfaceId, ToolBar.EventsId)> _
Public Class ToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "B8EAA515-F954-453F-85DC-6A8C56AFA6D4"
    Public Const InterfaceId As String = "75E9B0F0-5682-4B38-A0C8-975A0D04FDC4"
    Public Const EventsId As String = "559E1E8F-861C-49DC-90C5-F36CF526BE22"
#End Region

    Const COMMAND_CAPTION As String = "SWAT"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called for each position below ItemCount; only position 0 is filled, and any other position
    ''' leaves itemDef unchanged.
    ''' </summary>
    Public Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0 'Menu
                itemDef.ID = "SWAT_WD.SWMenu"
                ' Group = False means no separator is drawn before this item.
                itemDef.Group = False
        End Select

    End Sub

    ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' Must stay in step with the cases in GetItemInfo, so adding a button means raising
            ' this count and adding a matching Case.
            IToolBarDef_ItemCount = 1
        End Get
    End Property

    ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            IToolBarDef_Name = "Toolbar"
        End Get
    End Property

    ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            IToolBarDef_Caption = COMMAND_CAPTION
        End Get
    End Property
End Class
