' Adds an ArcMap command in SWAT Tools that writes the groundwater (.gw) input. COM creates the
' class, and the host then supplies the application through OnCreate and polls Enabled for the
' button state. A press runs mWriteInputFiles.init with the saved hook, then mWriteInputFiles.gw,
' and then reports that it has finished. The hook saved in OnCreate is what makes the init call in
' OnClick meaningful, so creation must come first.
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

Namespace SWAT_InputFileGen
''' <summary>
''' The class ID in Guid must match the first ComClass GUID, which sits beside the interface and
''' events IDs. The ProgId uses cmdGW while the class is named cmdGw. Changing any GUID gives COM a
''' new class identity.
''' </summary>
<Runtime.InteropServices.Guid("7D99B162-A586-49D5-B260-05DB71079506")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("7D99B162-A586-49D5-B260-05DB71079506", "4E878C5E-B337-4253-B5B5-D92B72DB3577", "DF678E08-F52E-4368-818D-0D4733EB2BE3")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdGW")> _
Public Class cmdGw
    Implements ESRI.ArcGIS.SystemUI.ICommand


#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Invoked on COM registration to register the class in the ArcMap commands category.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub


    ''' <summary>
    ''' Reverses Reg on unregistration, dropping the category entry.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region


    Public Sub New()
    End Sub

    ''' <summary>
    ''' A zero handle provides no icon for the command.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdGw_Bitmap_Vbtmp As Integer
            _cmdGw_Bitmap_Vbtmp = 0
            Return _cmdGw_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the value assigned to its own name.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Groundwater Data (.gw)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdGw_Checked_Vbtmp As Boolean
            _cmdGw_Checked_Vbtmp = False
            Return _cmdGw_Checked_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' And and Or evaluate both sides. For example, bRte True with bWeat True enables the
            ' command, bRte False with bWritesEnabled False disables it, and bWritesEnabled True
            ' enables it on its own.
            If (bRte And bWeat) Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The local is never set, so Nothing is returned; Message and Tooltip match this.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdGw_HelpFile_Vbtmp As String
            Return _cmdGw_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdGw_HelpContextID_Vbtmp As Integer
            _cmdGw_HelpContextID_Vbtmp = 0
            Return _cmdGw_HelpContextID_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdGw_Message_Vbtmp As String
            Return _cmdGw_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Groundwater Data"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init receives the stored hook before gw runs, so gw works against the application set by
        ' OnCreate.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.gw()
        ' The message does not depend on gw's result and appears whenever gw returns without
        ' raising.
        MsgBox("Finished writing GW table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' m_pApp is declared outside this class, so the value here can be replaced by other code
        ' before OnClick reads it.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdGw_Tooltip_Vbtmp As String
            Return _cmdGw_Tooltip_Vbtmp
        End Get
    End Property

End Class
End Namespace
