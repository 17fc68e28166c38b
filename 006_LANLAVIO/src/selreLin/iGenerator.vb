Option Strict On
Option Explicit On 

Namespace selreLin

''' <summary>
''' Implemented by sources that report their errors and debug text to the handlers in Handlers.
''' </summary>
Public Interface iGenerator

    ReadOnly Property Handlers() As Handlers

End Interface

End Namespace
