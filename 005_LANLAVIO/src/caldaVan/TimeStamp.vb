' Measures wall-clock time since Start was last called; before the first Start, Elapsed returns a
' zero TimeSpan.
Namespace caldaVan
Public Class TimeStamp
	Private tmStart As Date
	Private bmStarted As Boolean
	ReadOnly Property Elapsed() As TimeSpan
        Get
            If bmStarted Then
                Return Now.Subtract(tmStart)
            Else
                Return New TimeSpan(0)
            End If
        End Get
	End Property
	Sub Start()
		tmStart = Now
		bmStarted = True
	End Sub
End Class
End Namespace
