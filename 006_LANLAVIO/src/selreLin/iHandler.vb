' Reporting contract keyed by a source name: callers such as daqBoard raise errors, clear them
' with a success note, and check whether one is outstanding.
Option Strict On
Option Explicit On 

Namespace selreLin

Public Interface iHandler

    ReadOnly Property errExists() As Boolean

    Sub errAssert(ByVal sSrc As String, ByVal sText As String)
    Sub errClear(ByVal sSrc As String, ByVal sText As String)
    Sub dbgDisplay(ByVal sSrc As String, ByVal sText As String)

End Interface

End Namespace
