' Declares the Save SWAT Project command, which works from the application caption. Enabled is
' True only when the caption ends in mdb. OnClick saves the map document under the same name with
' mxd in place of mdb. OnCreate must run before either, as both read m_pApp.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs
Imports System.Runtime.InteropServices

Namespace SWAT_PM
<ComClass("CFD78E5E-CF43-45CA-84A2-30F116A78CDC", "6D522C53-E3AB-457C-A9D4-8F324B01C536", "B4242F81-B68E-461C-BBF3-578BC519E55B")> _
<ProgId("SWAT_PM.comSaveProj")> _
   Public Class comSaveProj
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
        End Get
    End Property

    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Save SWAT Project ..."
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Project Manager"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Right compares the last three characters case-sensitively under the default Option
            ' Compare Binary, so a caption ending in MDB leaves the command disabled.
            If Right(m_pApp.Caption, 3) = "mdb" Then
                Enabled = True
            Else
                Enabled = False
            End If

        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
        End Get
    End Property

    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Message = "Save current ArcSWAT Map Doc"
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Save_Project"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim tmpFile As String

        ' Drops the last three characters and appends mxd, so a caption C:\SWAT\Proj.mdb becomes
        ' C:\SWAT\Proj.mxd. When Enabled was True the caption ends in mdb, so Len - 3 is not
        ' negative.
        tmpFile = Left(m_pApp.Caption, Len(m_pApp.Caption) - 3) & "mxd"
        ' SaveDocument with a path writes the current document to that file.
        m_pApp.SaveDocument(tmpFile)

    End Sub

    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
End Namespace
