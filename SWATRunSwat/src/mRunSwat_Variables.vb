Imports ESRI.ArcGIS.Framework

Namespace SWAT_RunSwat
''' <summary>
''' Shared state of the simulation commands and forms. The project paths, the application and the
''' database connections are the input table writer's (SWAT_InputFileGen.Module1), whose text
''' writers the forms call: one state for both parts.
''' </summary>
Public Module mRunSwat_Variables

    ''' <summary>
    ''' The getter and setter keep no value of their own. They read and write the same-named member
    ''' of SWAT_InputFileGen.Module1, so a value set through either module is seen by both. Clearing
    ''' a member on Module1, as the tests' Dispose does, also makes the property here return
    ''' Nothing.
    ''' </summary>
    Public Property m_pApp() As IApplication
        Get
            Return SWAT_InputFileGen.Module1.m_pApp
        End Get
        Set(ByVal value As IApplication)
            SWAT_InputFileGen.Module1.m_pApp = value
        End Set
    End Property
    Public Property strSWATAppPath() As String
        Get
            Return SWAT_InputFileGen.Module1.strSWATAppPath
        End Get
        Set(ByVal value As String)
            SWAT_InputFileGen.Module1.strSWATAppPath = value
        End Set
    End Property
    Public Property m_wsnProject() As String
        Get
            Return SWAT_InputFileGen.Module1.m_wsnProject
        End Get
        Set(ByVal value As String)
            SWAT_InputFileGen.Module1.m_wsnProject = value
        End Set
    End Property
    Public Property m_wsnOutGDB() As String
        Get
            Return SWAT_InputFileGen.Module1.m_wsnOutGDB
        End Get
        Set(ByVal value As String)
            SWAT_InputFileGen.Module1.m_wsnOutGDB = value
        End Set
    End Property
    Public Property m_wsnSwatGDB() As String
        Get
            Return SWAT_InputFileGen.Module1.m_wsnSwatGDB
        End Get
        Set(ByVal value As String)
            SWAT_InputFileGen.Module1.m_wsnSwatGDB = value
        End Set
    End Property
    Public Property m_wsnTextInOut() As String
        Get
            Return SWAT_InputFileGen.Module1.m_wsnTextInOut
        End Get
        Set(ByVal value As String)
            SWAT_InputFileGen.Module1.m_wsnTextInOut = value
        End Set
    End Property
    ''' <summary>
    ''' OleDbConnection is a reference type, so getter and setter pass the one connection object
    ''' Module1 holds. Closing or replacing it through this module changes the connection the input
    ''' writers use.
    ''' </summary>
    Public Property cnSwatInput() As OleDb.OleDbConnection
        Get
            Return SWAT_InputFileGen.Module1.cnSwatInput
        End Get
        Set(ByVal value As OleDb.OleDbConnection)
            SWAT_InputFileGen.Module1.cnSwatInput = value
        End Set
    End Property
    Public Property cnSwatParam() As OleDb.OleDbConnection
        Get
            Return SWAT_InputFileGen.Module1.cnSwatParam
        End Get
        Set(ByVal value As OleDb.OleDbConnection)
            SWAT_InputFileGen.Module1.cnSwatParam = value
        End Set
    End Property

    'Project progress, read from MasterProgress by cmdRunSwat.Enabled
    Public bSetup As Boolean
    Public bSwatRun As Boolean
    'Analysis folders found by cmdReports/cmdReRunSwat.Enabled
    Public bSwatAutoCal As Boolean
    ''' <summary>
    ''' Going by the tests, a Sensitivity folder under a scenario's TxtInOut goes with the reports
    ''' command being enabled, and an AutoCal folder goes with ReRun being enabled.
    ''' </summary>
    Public bSensitivity As Boolean
    'The scenario's project database and analysis folder (frmReRunSwat, frmSa)
    Public strSimDBase As String
    Public strSimText As String

    ''' <summary>
    ''' Each form field holds at most one instance of its form, and nothing in this module creates
    ''' them. helpwin is Friend, so only this assembly can reach it.
    ''' </summary>
    Friend helpwin As frmHelpMain
    Public frmRunSwatForm As frmRunSwat
    Public frmSwatOutputForm As frmSwatOutput
    Public frmSetDefaultSimForm As frmSetDefault
    Public frmManualCalForm As frmManualCal
    Public frmReRunSwatForm As frmReRunSwat
    Public frmReportsForm As frmReports
    Public frmSaForm As frmSa
    Public frmAutoCalForm As frmAutoCal

End Module
End Namespace
