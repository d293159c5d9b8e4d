' Defines a one-item toolbar that carries the HRU Analysis menu, so the three SWAT HRU commands
' appear on it. ArcMap takes ItemCount as 1 and asks GetItemInfo only for position 0.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

<ComClass("077D22D5-10DB-48DD-B7A0-931AA9B4058B", "42D37ED9-952E-4B59-A679-1D37F6000FBD", "9DFE1339-19A2-4A87-A012-17CED7F81E48"), _
 System.Runtime.InteropServices.ProgId("SWAT_HRIs.LuToolbar")> _
Public Class LuToolbar
    Implements IToolBarDef

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Caption = "SWAT_HRUs HRU Delineator"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            Case 0
                ' The ID is the ProgId of LuLcMenu, so the whole drop-down menu is placed on the
                ' toolbar as a single item.
                itemDef.ID = "SWAT_HRUs.LuLcMenu"
                itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' This count must match the single Case in GetItemInfo.
            ItemCount = 1
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            Name = "Toolbar"
        End Get
    End Property
End Class
