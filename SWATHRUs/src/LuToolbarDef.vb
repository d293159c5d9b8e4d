' Defines a toolbar whose single item is the HRU Analysis menu, referenced by the ProgID of
' LuLcMenu. ItemCount and GetItemInfo must agree, because with a count of 1 the framework asks
' only for position 0, which fills in that ID.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

<Guid("077D22D5-10DB-48DD-B7A0-931AA9B4058B"), ClassInterface(ClassInterfaceType.None), ComClass("077D22D5-10DB-48DD-B7A0-931AA9B4058B", "42D37ED9-952E-4B59-A679-1D37F6000FBD", "9DFE1339-19A2-4A87-A012-17CED7F81E48"), _
    ProgId("SWAT_HRIs.LuToolbar")> Public Class LuToolbar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Return "SWAT_HRUs HRU Delineator"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo
        Select Case pos
            ' Any other position leaves itemDef untouched.
            Case 0
                itemDef.ID = "SWAT_HRUs.LuLcMenu"
                itemDef.Group = False
        End Select
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            Return 1
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            ' Name identifies the toolbar to the framework, while Caption is the text users see.
            Return "Toolbar"
        End Get
    End Property
End Class
