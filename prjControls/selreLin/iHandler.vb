' Implementers expose a read-only error flag and three routines, each taking sSrc and sText
' strings.
Namespace selreLin
    Public Interface iHandler
        ReadOnly Property errExists() As Boolean
        Sub errAssert(ByVal sSrc As String, ByVal sText As String)
        Sub errClear(ByVal sSrc As String, ByVal sText As String)
        Sub dbgDisplay(ByVal sSrc As String, ByVal sText As String)
    End Interface
End Namespace
