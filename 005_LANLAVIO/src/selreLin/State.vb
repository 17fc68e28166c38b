' Holds a device's status as a state name plus a colour and text, and reports every change through
' two events: EdgeTransition when the state name differs from the previous one, LevelTransition
' when it repeats. The Change overloads update only the fields they take and leave the others as
' they were, while the Force methods copy every field from another State and raise the chosen
' event without comparing. Nominal, Fault and Init supply the state names.
Imports System.Drawing

Namespace selreLin
Public Class State
	Event LevelTransition(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
	Event EdgeTransition(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

	Private smDevice As String = ""
	Public ReadOnly Property Device() As String
		Get
			Device = smDevice
		End Get
	End Property

	Private smCurrent As String = ""
	Public ReadOnly Property Current() As String
		Get
			Current = smCurrent
		End Get
	End Property

	Private cmColor As Color = Color.Black
	Public ReadOnly Property Color() As Color
		Get
			Color = cmColor
		End Get
	End Property

	Private smText As String = ""
	Public ReadOnly Property Text() As String
		Get
			Text = smText
		End Get
	End Property

    Public Sub Change(ByVal sDevice As String, ByVal sState As String, ByVal cColor As Color)
        smDevice = sDevice
        cmColor = cColor
        CheckNotification(sState)
    End Sub
    Public Sub Change(ByVal sDevice As String, ByVal sState As String, ByVal sText As String)
        smDevice = sDevice
        smText = sText
        CheckNotification(sState)
    End Sub
    Public Sub Change(ByVal sDevice As String, ByVal sState As String, ByVal cColor As Color, ByVal sText As String)
        smDevice = sDevice
        cmColor = cColor
        smText = sText
        CheckNotification(sState)
    End Sub
    ''' <summary>
    ''' Goes through the comparison, unlike ForceEdgeTransition, so copying a State with the same
    ''' name raises LevelTransition.
    ''' </summary>
    Public Sub Change(ByVal oState As State)
        smDevice = oState.Device
        cmColor = oState.Color
        smText = oState.Text
        CheckNotification(oState.Current)
    End Sub

    ''' <summary>
    ''' The comparison is a case-sensitive Equals; e.g. with Current at "Nominal", Change(...,
    ''' "Nominal", ...) raises LevelTransition, then "Fault" raises EdgeTransition.
    ''' </summary>
    Private Sub CheckNotification(ByVal sState As String)
        Dim sCurrent As String = smCurrent
        ' Updated before the event fires, so handlers reading Current see the new state.
        smCurrent = sState
        If sState.Equals(sCurrent) Then 'If the state did not actually change.
            RaiseEvent LevelTransition(Me, EventArgs.Empty)
        Else
            RaiseEvent EdgeTransition(Me, EventArgs.Empty)
        End If
    End Sub
    Public Sub ForceEdgeTransition(ByVal oState As State)
        smDevice = oState.Device
        cmColor = oState.Color
        smText = oState.Text
        smCurrent = oState.Current
        RaiseEvent EdgeTransition(Me, EventArgs.Empty)
    End Sub
    Public Sub ForceLevelTransition(ByVal oState As State)
        smDevice = oState.Device
        cmColor = oState.Color
        smText = oState.Text
        smCurrent = oState.Current
        RaiseEvent LevelTransition(Me, EventArgs.Empty)
    End Sub

	Public Shared ReadOnly Property Nominal() As String
		Get
			Return "Nominal"
		End Get
	End Property
	Public Shared ReadOnly Property Fault() As String
		Get
			Return "Fault"
		End Get
	End Property
	Public Shared ReadOnly Property Init() As String
		Get
			Return "Init"
		End Get
	End Property
End Class
End Namespace
