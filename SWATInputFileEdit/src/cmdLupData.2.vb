' Adds the Land Use Update (.LUP) command, which opens frmLupEdit modally from the SWAT Tools
' category. Its enabled state comes only from the shared bSetup flag. It keeps no reference to the
' application, so OnCreate does nothing.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports SWAT_InputFileGen.mSwatFunctions

Namespace SWAT_InputFileEdit
<ProgId("SWAT_InputFileEdit.cmdLupData"), _
 ComClass("f0ba946c-c7f7-4247-abe5-efba0227740a", "5ab16eac-996e-4a0e-9485-7f22f04310f1", "6f42e1a8-69f7-472e-845b-5f79e63d4108")> _
Public Class cmdLupData
    Implements ICommand

#Region "ICommand Members"

    Public ReadOnly Property Bitmap() As Integer Implements ICommand.Bitmap
        Get
            ' Returning Nothing from an Integer property yields 0, meaning no bitmap.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ICommand.Caption
        Get
            Caption = "Land Use Update (.LUP)"

        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ICommand.Checked
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ICommand.Enabled
        Get
            ' Reads the shared flag that cmdPointSource.Enabled sets from the project database;
            ' False greys the command out.
            If bSetup = True Then
                Enabled = True
            Else
                Enabled = False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ICommand.HelpContextID
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ICommand.HelpFile
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ICommand.Message
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ICommand.Name
        Get
            Name = "Land Use Update (.LUP)"
        End Get
    End Property

    Public Sub OnClick() Implements ICommand.OnClick
        ' A fresh form on each click, stored in the shared frmLupEditForm field and shown modally.
        frmLupEditForm = New frmLupEdit
        frmLupEditForm.ShowDialog()
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ICommand.OnCreate

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ICommand.Tooltip
        Get
            Return Nothing
        End Get
    End Property

#End Region
End Class
End Namespace
