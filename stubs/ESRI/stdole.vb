' Stand-in for the OLE automation type library (stdole): the COM base interface the parts name.

Namespace stdole

    Public Interface IUnknown
    End Interface

End Namespace
