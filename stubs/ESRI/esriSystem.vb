' Stand-in for ArcObjects (ESRI.ArcGIS.esriSystem): UIDs, extensions, persistence streams,
' arrays, property sets, progressors.

Namespace ESRI.ArcGIS.esriSystem

    Public Enum esriExtensionState
        esriESEnabled = 1
        esriESDisabled = 2
        esriESUnavailable = 4
    End Enum

    Public Interface IUID
        Property Value() As Object
        Sub Generate()
    End Interface

    ''' <summary>Names a class by its ProgId or by a GUID in braces.</summary>
    Public Class UID
        Implements IUID
        Public Property Value() As Object Implements IUID.Value
        Public Sub Generate() Implements IUID.Generate
            Value = "{" & Guid.NewGuid().ToString().ToUpperInvariant() & "}"
        End Sub
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IExtension
        ReadOnly Property Name() As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    Public Interface IExtensionConfig
        ReadOnly Property Description() As String
        ReadOnly Property ProductName() As String
        Property State() As esriExtensionState
    End Interface

    Public Interface IVariantStream
        Function Read() As Object
        Sub Write(ByVal value As Object)
    End Interface

    Public Interface IPersistVariant
        ReadOnly Property ID() As UID
        Sub Load(ByVal Stream As IVariantStream)
        Sub Save(ByVal Stream As IVariantStream)
    End Interface

    ''' <summary>A stream of values in the order they were written.</summary>
    Public Class VariantStream
        Implements IVariantStream
        Private ReadOnly m_Values As New List(Of Object)
        Private m_Pos As Integer

        Public ReadOnly Property Values() As List(Of Object)
            Get
                Return m_Values
            End Get
        End Property

        Public Function Read() As Object Implements IVariantStream.Read
            If m_Pos >= m_Values.Count Then Return Nothing
            m_Pos += 1
            Return m_Values(m_Pos - 1)
        End Function

        Public Sub Write(ByVal value As Object) Implements IVariantStream.Write
            m_Values.Add(value)
        End Sub
    End Class

    Public Interface IStepProgressor
        Property MinRange() As Integer
        Property MaxRange() As Integer
        Property StepValue() As Integer
        Property Position() As Integer
        Property Message() As String
        Sub [Step]()
        Sub Show()
        Sub Hide()
    End Interface

    ''' <summary>Keeps its range and position; draws nothing.</summary>
    Public Class StepProgressor
        Implements IStepProgressor
        Public Property MinRange() As Integer Implements IStepProgressor.MinRange
        Public Property MaxRange() As Integer = 100 Implements IStepProgressor.MaxRange
        Public Property StepValue() As Integer = 1 Implements IStepProgressor.StepValue
        Public Property Position() As Integer Implements IStepProgressor.Position
        Public Property Message() As String Implements IStepProgressor.Message
        Public Property Visible() As Boolean
        Public Sub [Step]() Implements IStepProgressor.Step
            Position = Math.Min(MaxRange, Position + StepValue)
        End Sub
        Public Sub Show() Implements IStepProgressor.Show
            Visible = True
        End Sub
        Public Sub Hide() Implements IStepProgressor.Hide
            Visible = False
        End Sub
    End Class

    Public Interface IStatusBar
        Property Message(ByVal pane As Integer) As String
        ReadOnly Property ProgressBar() As IStepProgressor
        Sub StepProgressBar()
    End Interface

    ''' <summary>The host's status bar: pane texts and one progress bar.</summary>
    Public Class StatusBar
        Implements IStatusBar
        Private ReadOnly m_Messages As New Dictionary(Of Integer, String)
        Private ReadOnly m_Progress As New StepProgressor

        Public Event MessageChanged(ByVal pane As Integer, ByVal text As String)

        Public Property Message(ByVal pane As Integer) As String Implements IStatusBar.Message
            Get
                Dim s As String = Nothing
                m_Messages.TryGetValue(pane, s)
                Return s
            End Get
            Set(ByVal value As String)
                m_Messages(pane) = value
                RaiseEvent MessageChanged(pane, value)
            End Set
        End Property

        Public ReadOnly Property ProgressBar() As IStepProgressor Implements IStatusBar.ProgressBar
            Get
                Return m_Progress
            End Get
        End Property

        Public Sub StepProgressBar() Implements IStatusBar.StepProgressBar
            m_Progress.Step()
        End Sub
    End Class

    Public Interface ITrackCancel
        Property CancelOnClick() As Boolean
        Property CheckTime() As Integer
    End Interface

    Public Class Array
    End Class

    Public Class ExtensionManager
    End Class

    Public Class PropertySet
        Implements IPropertySet
        Private ReadOnly m_Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public Sub SetProperty(ByVal name As String, ByVal value As Object) Implements IPropertySet.SetProperty
            m_Values(name) = value
        End Sub
        Public Function GetProperty(ByVal name As String) As Object Implements IPropertySet.GetProperty
            Return m_Values(name)
        End Function
    End Class

    Public Interface IArray
        Sub Add(Optional ByVal p1 As Object = Nothing)
        ReadOnly Property Count() As Object
        Function Element(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IClone
        ReadOnly Property Clone() As Object
    End Interface

    Public Interface IEnumExtension
    End Interface

    Public Interface IEnumUID
    End Interface

    Public Interface IExtensionManager
        Function FindExtension(Optional ByVal p1 As Object = Nothing) As Object
    End Interface

    Public Interface IExtensionManagerAdmin
        Sub AddExtension(Optional ByVal p1 As Object = Nothing, Optional ByVal p2 As Object = Nothing)
    End Interface

    Public Interface IName
        ReadOnly Property NameString() As Object
        Function Open() As Object
    End Interface

    Public Interface IObjectFactory
    End Interface

    Public Interface IPropertySet
        Sub SetProperty(ByVal name As String, ByVal value As Object)
        Function GetProperty(ByVal name As String) As Object
    End Interface

    Public Interface IVariant
    End Interface

End Namespace
