Imports LANLAVIO.selreLin

''' <summary>
''' Keeps every error and debug message that reaches it.
''' </summary>
Public Class Recorder
    Implements iHandler
    Public Asserted As New List(Of String), Cleared As New List(Of String), Debug As New List(Of String)

    Public ReadOnly Property errExists() As Boolean Implements iHandler.errExists
        Get
            Return Asserted.Count > Cleared.Count
        End Get
    End Property

    Public Sub errAssert(ByVal sSrc As String, ByVal sText As String) Implements iHandler.errAssert
        Asserted.Add(sSrc & ": " & sText)
    End Sub

    Public Sub errClear(ByVal sSrc As String, ByVal sText As String) Implements iHandler.errClear
        Cleared.Add(sSrc & ": " & sText)
    End Sub

    Public Sub dbgDisplay(ByVal sSrc As String, ByVal sText As String) Implements iHandler.dbgDisplay
        Debug.Add(sSrc & ": " & sText)
    End Sub
End Class
