' Holds one reservoir's values as private fields that callers can fill but not read back through
' this class, since every property is write-only and only stores its argument in the matching
' field. No code in the class reads the fields, and there is no constructor or validation, so any
' value is stored as given, including a negative number or Nothing for RType.
Option Strict Off
Option Explicit On

Namespace SWAT_InputFileEdit
Public Class clsReservoirs

    ''' <summary>
    ''' Each field keeps its .NET default of 0, 0.0, Nothing or False until its setter is called.
    ''' </summary>
    Private m_RESsubbasin As Integer
    Private m_RESmon As Integer
    Private m_RESinit As Integer
    Private m_RESurh As Integer
    ''' <summary>
    ''' The RESsa, RESvol and RESdep values are kept as Single, unlike the other numeric fields,
    ''' which are Integer.
    ''' </summary>
    Private m_RESsa As Single
    Private m_RESvol As Single
    Private m_RESdep As Single
    Private m_IVOL As Integer
    Private m_RType As String
    Private m_ndcrs As Boolean

    Public WriteOnly Property RESsubbasin() As Integer
        Set(ByVal Value As Integer)
            m_RESsubbasin = Value
        End Set
    End Property

    Public WriteOnly Property RESmon() As Integer
        Set(ByVal Value As Integer)
            m_RESmon = Value
        End Set
    End Property

    Public WriteOnly Property RESinit() As Integer
        Set(ByVal Value As Integer)
            m_RESinit = Value
        End Set
    End Property

    Public WriteOnly Property RESurh() As Integer
        Set(ByVal Value As Integer)
            m_RESurh = Value
        End Set
    End Property

    Public WriteOnly Property RESsa() As Single
        Set(ByVal Value As Single)
            m_RESsa = Value
        End Set
    End Property

    Public WriteOnly Property RESvol() As Single
        Set(ByVal Value As Single)
            m_RESvol = Value
        End Set
    End Property

    Public WriteOnly Property RESdep() As Single
        Set(ByVal Value As Single)
            m_RESdep = Value
        End Set
    End Property

    Public WriteOnly Property IVOL() As Integer
        Set(ByVal Value As Integer)
            m_IVOL = Value
        End Set
    End Property

    Public WriteOnly Property RType() As String
        Set(ByVal Value As String)
            m_RType = Value
        End Set
    End Property

    Public WriteOnly Property ndcrs() As Boolean
        Set(ByVal Value As Boolean)
            m_ndcrs = Value
        End Set
    End Property
End Class
End Namespace
