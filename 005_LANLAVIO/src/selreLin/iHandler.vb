Namespace selreLin
''' <summary>
''' Contract for anything exposing a State and accepting debug text.
''' </summary>
Public Interface iHandler
	ReadOnly Property State() As State
	Sub debugText(ByVal sText As String)
End Interface
End Namespace
