' Adds an ArcMap command, grouped under SWAT Tools, that writes the watershed general (.bsn) input
' when clicked. The host creates the class through COM and calls OnCreate with the application
' hook. It then polls Enabled to decide whether the button can be pressed, and calls OnClick on a
' press. OnClick hands the stored hook to mWriteInputFiles.init before calling
' mWriteInputFiles.bsn, so OnCreate has to run before any click.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesOleDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports System

Namespace SWAT_InputFileGen
''' <summary>
''' The Guid value must equal the first GUID in ComClass, which is the class ID; the other two are
''' the interface and events IDs. Changing any of them makes COM see a class different from the one
''' registered before.
''' </summary>
<Runtime.InteropServices.Guid("740087D4-2DB1-4D1C-B521-EE6F4AC0F3CF")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("740087D4-2DB1-4D1C-B521-EE6F4AC0F3CF", "DE8D2D82-05D0-45E4-AAD0-8AEFC23F1E8C", "BE8FC6CC-ADE8-4020-BC8D-052561DFCF97")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdBsn")> _
Public Class cmdBsn
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Runs when the assembly is registered for COM and adds the class to the ArcMap commands
    ''' category so the host can list it.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub



    ''' <summary>
    ''' Undoes Reg at unregistration by taking the class out of that category.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Zero supplies no bitmap handle, so the command carries no icon.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdBsn_Bitmap_Vbtmp As Integer
            _cmdBsn_Bitmap_Vbtmp = 0
            Return _cmdBsn_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' Assigning to the property name sets the value the getter returns.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Watershed General Data (.bsn)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdBsn_Checked_Vbtmp As Boolean
            _cmdBsn_Checked_Vbtmp = False
            Return _cmdBsn_Checked_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And and Or evaluate both sides here. For example, bSwq True, bWeat False and
            ' bWritesEnabled False give False, while bWritesEnabled True enables the command
            ' whatever the other two hold.
            If (bSwq And bWeat) Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdBsn_HelpContextID_Vbtmp As Integer
            _cmdBsn_HelpContextID_Vbtmp = 0
            Return _cmdBsn_HelpContextID_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The local is never assigned, so the getter returns Nothing; Message and Tooltip below do the
    ''' same.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdBsn_HelpFile_Vbtmp As String
            Return _cmdBsn_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdBsn_Message_Vbtmp As String
            Return _cmdBsn_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Write Watershed General Data (.BSN)"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init comes first so that bsn works against the hook that OnCreate stored.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.bsn()
        ' The result of bsn is not checked, so this message appears whenever bsn returns without
        ' raising.
        MsgBox("Finished writing BSN table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' m_pApp is declared outside this class, so any other code that assigns it changes what
        ' OnClick passes to init.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdBsn_Tooltip_Vbtmp As String
            Return _cmdBsn_Tooltip_Vbtmp
        End Get
    End Property
End Class
End Namespace
