' Adds an ArcMap command under SWAT Tools that writes the configuration (.fig) input. The host
' builds the class through COM, hands it the application hook in OnCreate, reads Enabled to grey
' or enable the button, and calls OnClick on a press. OnClick passes the stored hook to
' mWriteInputFiles.init, then calls mWriteInputFiles.fig, then shows a completion message. Unlike
' the other commands here, its enabled state depends on a single flag rather than a pair joined by
' And.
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
''' Guid must repeat the first ComClass GUID, the class ID; the next two are the interface and
''' events IDs. New values make COM treat this as a different class.
''' </summary>
<Runtime.InteropServices.Guid("45930305-60CD-4CD6-BD56-E3D3893F8965")> _
<Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.None)> _
<ComClass("45930305-60CD-4CD6-BD56-E3D3893F8965", "4FF038BB-2FC0-4D1A-9B99-53E0A4A281DF", "64AE6235-4853-4569-9B38-144AFA651A6F")> _
<Runtime.InteropServices.ProgId("SWAT_InputFileGen.cmdFig")> _
Public Class cmdFig
    Implements ESRI.ArcGIS.SystemUI.ICommand

#Region "COM Registration Function(s)"

    ''' <summary>
    ''' Run during COM registration to add the class to the ArcMap commands category.
    ''' </summary>
    <Runtime.InteropServices.ComRegisterFunction()> _
          Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)
    End Sub

   
    ''' <summary>
    ''' Mirrors Reg, removing the class from that category on unregistration.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)
    End Sub


#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Zero supplies no bitmap, leaving the command without an icon.
    ''' </summary>
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            Dim _cmdFig_Bitmap_Vbtmp As Integer
            _cmdFig_Bitmap_Vbtmp = 0
            Return _cmdFig_Bitmap_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' Assigning to Caption inside its own getter sets the returned text.
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "Write Configuration File (.fig)"
        End Get
    End Property

    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "SWAT Tools"
        End Get
    End Property

    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            Dim _cmdFig_Checked_Vbtmp As Boolean
            _cmdFig_Checked_Vbtmp = False
            Return _cmdFig_Checked_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' Both operands of Or are evaluated. For example, bWeat True with bWritesEnabled False
            ' enables the command, and only both False disable it.
            If bWeat Or bWritesEnabled Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            Dim _cmdFig_HelpContextID_Vbtmp As Integer
            _cmdFig_HelpContextID_Vbtmp = 0
            Return _cmdFig_HelpContextID_Vbtmp
        End Get
    End Property

    ''' <summary>
    ''' The local is never assigned, so Nothing comes back; Message and Tooltip below do the same.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            Dim _cmdFig_HelpFile_Vbtmp As String
            Return _cmdFig_HelpFile_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Dim _cmdFig_Message_Vbtmp As String
            Return _cmdFig_Message_Vbtmp
        End Get
    End Property

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "configuration file"
        End Get
    End Property

    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' init has to precede fig so that fig runs after the hook from OnCreate has been handed
        ' over.
        Call mWriteInputFiles.init(m_pApp)
        Call mWriteInputFiles.fig()
        ' fig's outcome is not checked, so this message follows any run of fig that does not
        ' raise.
        MsgBox("Finished writing FIG table.", MsgBoxStyle.Information, "ArcSWAT")
    End Sub

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Stored in m_pApp, which is declared outside the class, so other code assigning it
        ' affects what OnClick passes on.
        m_pApp = hook
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Dim _cmdFig_Tooltip_Vbtmp As String
            Return _cmdFig_Tooltip_Vbtmp
        End Get
    End Property
End Class
End Namespace
