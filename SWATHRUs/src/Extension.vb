' Registers an ArcMap extension that prepares shared state for the SWAT HRU commands. At startup
' it stores the hosting application in the shared m_pApp, which HRUsCom and LUSoils read for the
' project path and pass to their forms. Startup also creates a fresh dictionary for HRU basin
' numbers. The extension state is only held for the framework, and the persistence members read
' and write nothing, so nothing from this class is saved with a map document.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

<ComClass("1FC27342-758E-4EEA-835E-3DF27186AB18", _
            "EC01B8A5-138D-42ED-829E-3FF9820BF827", _
            "6A3ED678-344A-4E62-8674-D55977127AA2"), _
    ProgId("SWAT_HRUs.Extension")> _
Public Class Extension
    Implements ESRI.ArcGIS.esriSystem.IExtension
    Implements ESRI.ArcGIS.esriSystem.IExtensionConfig
    Implements ESRI.ArcGIS.esriSystem.IPersistVariant


    ''begin declaration
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Implementation
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private m_state As esriExtensionState

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Component Category Registration
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Runs during COM registration; MxExtension adds the class to the ArcMap extensions
        ' component category so ArcMap loads it at startup.
        MxExtension.Register(regKey)
    End Sub
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxExtension.Unregister(regKey)
    End Sub

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            Name = "SWAT HRU Delineator"

        End Get
    End Property

    ''' <summary>
    ''' Does nothing, so the application reference and the basin dictionary stay in place until the
    ''' process ends.
    ''' </summary>
    Public Sub Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        '-----------------------------------------------------------------------------
        'procedure : Shutdown()
        'purpose : Called when application is shutting down
        '-----------------------------------------------------------------------------
    End Sub

    Public Sub Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        '-----------------------------------------------------------------------------
        'procedure : Startup()
        'purpose : Called when application is starting up.
        '  Initializes private variables
        'inputs : hosting application for the extention
        '-----------------------------------------------------------------------------
        If TypeOf initializationData Is IMxApplication Then
            m_pApp = initializationData
        End If
        '
        'Initialize the dictionary for the HRU basin numbers
        '
        gxdicHru = New Scripting.Dictionary
    End Sub

    Public ReadOnly Property Description() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.Description
        Get
            Description = "This extension prepaes HRU data for the SWAT model."

        End Get
    End Property

    Public ReadOnly Property ProductName() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.ProductName
        Get
            ProductName = "SWAT HRU Delineator"

        End Get
    End Property

    ''' <summary>
    ''' Set by the framework when the user turns the extension on or off; nothing here reads it to
    ''' block the commands.
    ''' </summary>
    Public Property State() As ESRI.ArcGIS.esriSystem.esriExtensionState Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.State
        Get
            Return m_state
        End Get
        Set(ByVal Value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            m_state = Value
        End Set
    End Property

    ''begin IPersistVariant
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Persistance
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Load(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Load
    End Sub
    ''' <summary>
    ''' Like Load, ignores the stream, so neither saving nor loading a document carries any state
    ''' for this extension.
    ''' </summary>
    Public Sub Save(ByVal Stream As ESRI.ArcGIS.esriSystem.IVariantStream) Implements ESRI.ArcGIS.esriSystem.IPersistVariant.Save
    End Sub
    Public ReadOnly Property ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IPersistVariant.ID
        Get
            ' A new UID is built on every read, carrying the identifier string for this class in a
            ' persisted stream.
            Dim uid As ESRI.ArcGIS.esriSystem.UID
            uid = New ESRI.ArcGIS.esriSystem.UIDClass
            uid.Value = "SWAT_HRUs.extension"
            ID = uid
        End Get
    End Property

End Class
