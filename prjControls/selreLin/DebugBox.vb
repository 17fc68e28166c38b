' A text box that serves as a running log for the error handler interface. Clears, asserts and
' debug messages are each appended on their own lines through textScroll, which also bounds the
' text length. An assert also swaps the background to FlashColor, and tmrFlash's Elapsed handler
' puts the saved color back. FlashTime is the timer's interval, and both properties raise their
' change event when set.
Imports System.ComponentModel 

Namespace selreLin
  <ToolboxBitmap(GetType(System.Diagnostics.Process))> _
  Public Class DebugBox
    Inherits System.Windows.Forms.TextBox
    Implements prjControls.selreLin.iHandler

#Region " Class Definitions "
    'The two events defined below provide notification when changes in color
    'and time for this control's error flash feature occur:

    Public Delegate Sub FlashColorChangedEventHandler( _
      ByVal oSender As Object, _
      ByVal eArgs As EventArgs)

    Public Delegate Sub FlashTimeChangedEventHandler( _
      ByVal oSender As Object, _
      ByVal eArgs As EventArgs)

#End Region

#Region " Member Variables "

    Public Event FlashColorChanged As FlashColorChangedEventHandler
    Public Event FlashTimeChanged As FlashTimeChangedEventHandler
    Private cmOldBackColor As System.Drawing.Color = Color.Black
    Private cmFlashColor As System.Drawing.Color = Color.DarkRed

#End Region

    Public Sub New()
      InitializeComponent()
    End Sub

    <CategoryAttribute("Appearance"), _
    DescriptionAttribute("Sets the color the debug box will flash when an " & _
    "error is asserted.")> _
    Public Property FlashColor() As System.Drawing.Color
      Get
        Return cmFlashColor
      End Get
      Set(ByVal value As System.Drawing.Color)
        cmFlashColor = value
        RaiseEvent FlashColorChanged( _
        Me, EventArgs.Empty)
      End Set
    End Property

    <CategoryAttribute("Behavior"), _
    DescriptionAttribute("Controls the length of the flash (in milliseconds) " & _
    "when an error is asserted.")> _
    Public Property FlashTime() As Double
      Get
        Return Me.tmrFlash.Interval
      End Get
      Set(ByVal value As Double)
        Me.tmrFlash.Interval = value
        RaiseEvent FlashTimeChanged( _
        Me, EventArgs.Empty)
      End Set
    End Property

    Public Sub textScroll(ByVal sScroll As String)
      ' Putting the caret at the end and replacing the empty selection appends sScroll without
      ' reassigning the whole Text.
      Me.SelectionStart = Len(Me.Text)
      Me.SelectionLength = 0
      Me.SelectedText = sScroll
      ' Once the text passes 32500 characters, the first 16250 are deleted and the newest entries
      ' are kept. For example, a 33000-character log drops to 16750.
      If Len(Me.Text) > 32500 Then
        Me.SelectionStart = 0
        Me.SelectionLength = 16250
        Me.SelectedText = ""
      End If
      ' The caret returns to the end after any trim, so the box shows the latest line.
      Me.SelectionStart = Len(Me.Text)
    End Sub

    Public Sub errClear(ByVal sSrc As String, ByVal sText As String) Implements iHandler.errClear
      Me.textScroll( _
      vbCrLf & "[Error Cleared from " & sSrc & "]-->" & sText & vbCrLf)
    End Sub

    Public Sub errAssert(ByVal sSrc As String, ByVal sText As String) Implements iHandler.errAssert
      Me.textScroll( _
      vbCrLf & "[Error Raised from " & sSrc & "]-->" & sText & vbCrLf)
      ' While tmrFlash is enabled, a further assert only logs. This leaves cmOldBackColor holding
      ' the color saved before the first flash rather than the flash color.
      If tmrFlash.Enabled Then Exit Sub
      tmrFlash.Enabled = True
      cmOldBackColor = BackColor
      BackColor = FlashColor
    End Sub

    Public Sub dbgDisplay(ByVal sSrc As String, ByVal sText As String) Implements prjControls.selreLin.iHandler.dbgDisplay
      textScroll(vbCrLf & "[Debug]-->" & sText & vbCrLf)
    End Sub

    Public ReadOnly Property errExists() As Boolean Implements iHandler.errExists
      Get
        Return False
      End Get
    End Property

    Private Sub timerElapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrFlash.Elapsed
      Me.BackColor = Me.cmOldBackColor
    End Sub
  End Class
End Namespace
