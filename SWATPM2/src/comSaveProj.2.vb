' Saves the current ArcMap document as an .mxd file named after the file shown in the application
' caption. Enabled and OnClick both read m_pApp.Caption, which OnCreate makes available. Enabled
' allows the command only while the caption ends in mdb. OnClick swaps that suffix for mxd to
' build the save path.
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms

<ComClass("CFD78E5E-CF43-45CA-84A2-30F116A78CDC", "6D522C53-E3AB-457C-A9D4-8F324B01C536", "B4242F81-B68E-461C-BBF3-578BC519E55B"), _
 Guid("CFD78E5E-CF43-45CA-84A2-30F116A78CDC"), _
 ClassInterface(ClassInterfaceType.None), _
 ProgId("SWAT_PM2.comSaveProj")> _
Public Class comSaveProj
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    'Bitmaps can have a width and height of 16 pixels.
    'They can have up to 256 colors.
    'They have BMP file format.
    'They must be linked as embedded resources with the build action set to "Embedded Resource".
    'The icon is specified in the format: <default namespace>.<bitmap filename>

    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Save SWAT Project ..."
        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "SWAT Project Manager"
        End Get
    End Property
    ''' <summary>
    ''' A Get block with no Return yields the default value: False, 0 or Nothing.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    ''' <summary>
    ''' ArcMap polls Enabled, so the check follows the caption as it changes. For a caption ending
    ''' in demo.mdb, Right returns mdb and the command is enabled; any other ending greys it out.
    ''' </summary>
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            Dim myFilename As String
            myFilename = Right(m_pApp.Caption, 3)
            If myFilename = "mdb" Then
                Return True
            Else
                Return False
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
            Return "Save current ArcSWAT Map Doc"
        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "Save_Project"
        End Get
    End Property
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim myfilename As String

        ' Drops the last three characters and appends mxd, so demo.mdb becomes demo.mxd. While the
        ' command is enabled, the caption ends in mdb and so has at least three characters, which
        ' keeps the length passed to Left non-negative.
        myfilename = Left(m_pApp.Caption, Len(m_pApp.Caption) - 3) & "mxd"

        ' Passing a path makes SaveDocument write the document to that file, which can differ from
        ' the file the document was opened from.
        m_pApp.SaveDocument(myfilename)


    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' CType throws InvalidCastException if the hook does not implement IApplication; Enabled
        ' and OnClick both rely on m_pApp being set here.
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)

    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
End Class
