Imports LANLAVIO.selreLin

''' <summary>
''' Keeps each state change that reaches it, as "state: text", and the debug text.
''' </summary>
Public Class Recorder
    Implements iHandler
    Private WithEvents omState As New State
    Public Edges, Levels As Integer
    Public States As New List(Of String), Texts As New List(Of String)

    Public ReadOnly Property State() As State Implements iHandler.State
        Get
            Return omState
        End Get
    End Property

    Public Sub debugText(ByVal sText As String) Implements iHandler.debugText
        Texts.Add(sText)
    End Sub

    Private Sub OnEdge(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles omState.EdgeTransition
        Edges += 1
        States.Add(omState.Current & ": " & omState.Text)
    End Sub

    Private Sub OnLevel(ByVal oSender As Object, ByVal eArgs As EventArgs) Handles omState.LevelTransition
        Levels += 1
        States.Add(omState.Current & ": " & omState.Text)
    End Sub
End Class
