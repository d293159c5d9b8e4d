' Defines a toolbar whose single item is the LuLcMenu menu, referenced by its ProgID, so the HRU
' commands are reached through that menu.
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

<ComClass("077D22D5-10DB-48DD-B7A0-931AA9B4058B", "42D37ED9-952E-4B59-A679-1D37F6000FBD", "9DFE1339-19A2-4A87-A012-17CED7F81E48"), _
 ProgId("SWAT_HRIs.LuToolbar")> _
  Public Class LuToolbar
    Implements IToolBarDef

#Region "IToolBarDef"

    Public ReadOnly Property Caption() As String Implements IToolBarDef.Caption
        Get
            Caption = "SWAT_HRUs HRU Delineator"
        End Get
    End Property

    Public Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef) Implements IToolBarDef.GetItemInfo

        'pos: is 0-based
        Select Case pos

            Case 0
                itemDef.ID = "SWAT_HRUs.LuLcMenu"
                itemDef.Group = False

        End Select

    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements IToolBarDef.ItemCount
        Get
            ' Matches the single case in GetItemInfo; any other position would leave itemDef
            ' unset.
            ItemCount = 1
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements IToolBarDef.Name
        Get
            Name = "Toolbar"
        End Get
    End Property


#End Region

End Class
