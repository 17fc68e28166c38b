' Exception type derived from ApplicationException, so callers can catch it apart from other
' errors; each constructor only forwards its message and any inner exception.
Option Strict On
Option Explicit On 

Namespace selreLin

Public Class ConversionException : Inherits ApplicationException

    Public Sub New()
        MyBase.New()
    End Sub 'New

    Public Sub New(ByVal sMessage As String)
        MyBase.New(sMessage)
    End Sub 'New

    Public Sub New(ByVal sMessage As String, ByVal eInner As Exception)
        MyBase.New(sMessage, eInner)
    End Sub 'New

End Class

End Namespace
