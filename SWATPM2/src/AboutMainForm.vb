''' <summary>
''' Holds a parent window handle that callers store and read back through ParentHWND, with no other
''' behavior.
''' </summary>
Public Class AboutMainForm
    Private parentHndl As Long
    Public Property ParentHWND() As Long
        Get
            Return parentHndl
        End Get
        Set(ByVal value As Long)
            parentHndl = value
        End Set
    End Property

End Class
