' Groups handlers so that one shared State fans out to all of them: any edge or level transition
' raised by the collection's own State is forwarded to every member, copying its device, state,
' colour and text. Add first forces the newcomer into the current state, and adding a duplicate
' returns its existing index.
Namespace selreLin
Public Class HandlerCollection
	Inherits CollectionBase
	Implements iHandler

	Default Public Property Item(ByVal iIndex As Integer) As iHandler
		Get
			Item = list.Item(iIndex)
		End Get
		Set(ByVal Value As iHandler)
			list.Item(iIndex) = Value
		End Set
	End Property

	Public Function Add(ByVal oValue As iHandler) As Integer
		' Runs even when oValue is already present, so re-adding a handler resynchronizes it.
		oValue.State.ForceEdgeTransition(omState)
		If list.Contains(oValue) Then
			Dim iIndex As Integer
			For iIndex = 0 To Me.Count - 1
				If Me.Item(iIndex) Is oValue Then
					Add = iIndex
					Exit For
				End If
			Next
		Else
			Add = list.Add(oValue)
		End If
	End Function

	Public Sub Concatenate(ByRef oHnd As HandlerCollection)
		Dim oItem As iHandler
		' Skips duplicates but, unlike Add, does not force the added handlers' State.
		For Each oItem In oHnd
			If Not list.Contains(oItem) Then list.Add(oItem)
		Next
	End Sub
	
	Public Sub Remove(ByVal oValue As iHandler)
		list.Remove(oValue)
	End Sub

	Public Function Contains(ByVal oValue As iHandler) As Boolean
		Return list.Contains(oValue)
	End Function

	Private WithEvents omState As New State
	Public ReadOnly Property State() As State Implements iHandler.State
		Get
			State = omState
		End Get
	End Property

	Public Sub debugText(ByVal sText As String) Implements iHandler.debugText
		Dim oItem As iHandler
		For Each oItem In list
			oItem.debugText(sText)
		Next
	End Sub

    Private Sub omStateEdgeTransition(ByVal oSender As Object, ByVal eArgs As System.EventArgs) Handles omState.EdgeTransition
        Dim oItem As iHandler
        For Each oItem In list
            ' A member that is itself a HandlerCollection passes the transition on to its own
            ' members.
            oItem.State.ForceEdgeTransition(State)
        Next
    End Sub

    Private Sub omStateLevelTransition(ByVal oSender As Object, ByVal eArgs As System.EventArgs) Handles omState.LevelTransition
        Dim oItem As iHandler
        For Each oItem In list
            oItem.State.ForceLevelTransition(State)
        Next
    End Sub
End Class
End Namespace
