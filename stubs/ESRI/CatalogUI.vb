' Stand-in for ArcObjects (ESRI.ArcGIS.CatalogUI): the catalog dialog, here a plain window in which
' the user types or browses to the path of what the dialog's filter lets them choose.

Imports System.Windows.Forms
Imports ESRI.ArcGIS.Catalog

Namespace ESRI.ArcGIS.CatalogUI

    Public Interface IGxDialog
        Property AllowMultiSelect() As Boolean
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean
        Function DoModalSave(ByVal parentWindow As Integer) As Boolean
        ReadOnly Property FinalLocation() As IGxObject
        ReadOnly Property Name() As String
        Property ObjectFilter() As IGxObjectFilter
        Property StartingLocation() As Object
        Property Title() As String
        Property ButtonCaption() As String
        Property RememberLocation() As Boolean
    End Interface

    Public Class GxDialog
        Implements IGxDialog, IGxObjectFilterCollection

        Private ReadOnly m_Filters As New List(Of IGxObjectFilter)

        Public Property ButtonCaption() As String Implements IGxDialog.ButtonCaption
        ''' <summary>
        ''' RememberLocation is only stored and has no effect here, whereas ArcObjects reopens the
        ''' dialog at its last location when it is set.
        ''' </summary>
        Public Property RememberLocation() As Boolean Implements IGxDialog.RememberLocation

        ''' <summary>Adds a filter; the default one becomes ObjectFilter.</summary>
        Public Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean) Implements IGxObjectFilterCollection.AddFilter
            m_Filters.Add(filter)
            If defaultFilter OrElse ObjectFilter Is Nothing Then ObjectFilter = filter
        End Sub

        Public Sub RemoveAllFilters() Implements IGxObjectFilterCollection.RemoveAllFilters
            m_Filters.Clear()
            ObjectFilter = Nothing
        End Sub

        ''' <summary>With several filters, the one that accepts the path becomes ObjectFilter (the
        ''' default first); False when none accepts it.</summary>
        Private Function ChooseFilter(ByVal sPath As String) As Boolean
            If m_Filters.Count = 0 Then Return ObjectFilter Is Nothing OrElse ObjectFilter.CanChooseObject(sPath)
            If ObjectFilter IsNot Nothing AndAlso ObjectFilter.CanChooseObject(sPath) Then Return True
            For Each pFilter As IGxObjectFilter In m_Filters
                If pFilter.CanChooseObject(sPath) Then
                    ObjectFilter = pFilter
                    Return True
                End If
            Next
            Return False
        End Function

        Private m_Name As String
        Private m_FinalLocation As IGxObject

        Public Property AllowMultiSelect() As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ObjectFilter() As IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property StartingLocation() As Object Implements IGxDialog.StartingLocation
        Public Property Title() As String Implements IGxDialog.Title

        Public ReadOnly Property FinalLocation() As IGxObject Implements IGxDialog.FinalLocation
            Get
                Return m_FinalLocation
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IGxDialog.Name
            Get
                Return m_Name
            End Get
        End Property

        ''' <summary>Asks for a path; True when the user chose one the filter accepts (its folder
        ''' becomes FinalLocation). A cancelled dialog gives an empty selection.</summary>
        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            ' parentWindow and AllowMultiSelect are ignored, and one typed path is returned at
            ' most; ArcObjects owns its catalog window by parentWindow and, with AllowMultiSelect
            ' set, lets several items be picked.
            Dim sPath As String = Ask(False)
            If sPath Is Nothing Then
                selection = New EnumGxObject
                Return False
            End If
            Dim pEnum As New EnumGxObject
            m_FinalLocation = CType(New GxObject(sPath).Parent(), IGxObject)
            If TypeOf ObjectFilter Is GxDatasetFilter Then
                pEnum.Add(New GxDataset(sPath))
            Else
                pEnum.Add(New GxObject(sPath))
            End If
            selection = pEnum
            Return True
        End Function

        ''' <summary>Asks for a new path; its folder becomes FinalLocation and its file Name.</summary>
        Public Function DoModalSave(ByVal parentWindow As Integer) As Boolean Implements IGxDialog.DoModalSave
            Dim sPath As String = Ask(True)
            If sPath Is Nothing Then Return False
            Dim pObject As New GxObject(sPath)
            m_Name = pObject.Name
            m_FinalLocation = New GxObject(pObject.FullName.Substring(0, Math.Max(0, pObject.FullName.Length - m_Name.Length)))
            Return True
        End Function

        Private Function Ask(ByVal bSave As Boolean) As String
            Using frm As New Form, txt As New TextBox, lbl As New Label, btnOK As New Button, btnCancel As New Button
                frm.Text = If(Title, "")
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ClientSize = New Drawing.Size(460, 90)
                lbl.SetBounds(10, 8, 440, 18)
                lbl.Text = If(ObjectFilter Is Nothing, "Path", ObjectFilter.Description) & ":"
                txt.SetBounds(10, 28, 440, 20)
                txt.Name = "txtPath"
                If StartingLocation IsNot Nothing Then txt.Text = CStr(StartingLocation)
                btnOK.SetBounds(290, 58, 75, 24)
                ' ButtonCaption is not used, so the button always reads Open or Save; ArcObjects
                ' shows ButtonCaption on it.
                btnOK.Text = If(bSave, "Save", "Open")
                btnCancel.SetBounds(375, 58, 75, 24)
                btnCancel.Text = "Cancel"
                btnCancel.DialogResult = DialogResult.Cancel
                frm.Controls.AddRange(New Control() {lbl, txt, btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                AddHandler btnOK.Click, Sub()
                                            If bSave OrElse ChooseFilter(txt.Text) Then
                                                frm.DialogResult = DialogResult.OK
                                            Else
                                                MessageBox.Show(frm, "Not found: " & txt.Text, frm.Text)
                                            End If
                                        End Sub
                If frm.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return txt.Text
            End Using
        End Function
    End Class

    Public Class GxDialogClass
        Inherits GxDialog
    End Class

    Public Interface IGxView
    End Interface

End Namespace
