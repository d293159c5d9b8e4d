' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (VB6 compatibility library): the members and
' the control array the parts call, on .NET.

Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Enum FormShowConstants
        Modeless = 0
        Modal = 1
    End Enum

    Partial Public Module Support

        ''' <summary>Shows a form modal (style 1) or modeless, owned by the given form.</summary>
        Public Sub ShowForm(ByVal Form As Form, Optional ByVal Modal As Object = Nothing, Optional ByVal OwnerForm As Object = Nothing)
            If CInt(If(Modal, 0)) = FormShowConstants.Modal Then
                Form.ShowDialog(TryCast(OwnerForm, IWin32Window))
            Else
                Form.Show(TryCast(OwnerForm, IWin32Window))
            End If
        End Sub

        ''' <summary>VB6's Format: the expression formatted by the VB format string.</summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style)
        End Function

        ''' <summary>The text of a list or combo box's item.</summary>
        Public Function GetItemString(ByVal lst As Control, ByVal Item As Integer) As String
            If TypeOf lst Is ComboBox Then Return CType(lst, ComboBox).GetItemText(CType(lst, ComboBox).Items(Item))
            Return CType(lst, ListBox).GetItemText(CType(lst, ListBox).Items(Item))
        End Function

        ''' <summary>A shallow copy of an array (VB6 assigned arrays by value).</summary>
        Public Function CopyArray(ByVal SourceArray As Array) As Array
            If SourceArray Is Nothing Then Return Nothing
            Return CType(SourceArray.Clone(), Array)
        End Function

    End Module

    ''' <summary>A control array of radio buttons: the buttons by index, and their CheckedChanged
    ''' events raised as one.</summary>
    Public Class RadioButtonArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_Items As New SortedDictionary(Of Short, RadioButton)

        Public Event CheckedChanged As EventHandler

        Public Sub New(ByVal Container As IContainer)
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As RadioButton
            Get
                Return m_Items(Index)
            End Get
        End Property

        Public Sub SetIndex(ByVal o As RadioButton, ByVal Index As Short)
            m_Items(Index) = o
            AddHandler o.CheckedChanged, Sub(sender, e) RaiseEvent CheckedChanged(sender, e)
        End Sub

        Public Function GetIndex(ByVal o As RadioButton) As Short
            For Each kv As KeyValuePair(Of Short, RadioButton) In m_Items
                If kv.Value Is o Then Return kv.Key
            Next
            Return -1
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
