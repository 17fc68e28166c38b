Namespace selreLin
''' <summary>
''' Contract for an object with a settable ID and its handlers.
''' </summary>
Public Interface iGenerator
    Property ID() As String
    ReadOnly Property Handlers() As HandlerCollection
End Interface
End Namespace
