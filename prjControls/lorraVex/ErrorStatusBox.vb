' Shows error state on a status box. errAssert puts the message in the description, turns it dark
' red and starts tmrFlash, whose ticks pulse the title's red background. errClear turns the box
' dark green, makes the title transparent and stops the timer. errExists reports whether the timer
' runs, so it stays true from an assert until the next clear.
Imports System.Timers

Namespace lorraVex
  Public Class ErrorStatusBox
    Inherits lorraVex.StatusBox
    Implements selreLin.iHandler

    Public Sub New()
      InitializeComponent()
      Me.SetStyle(ControlStyles.DoubleBuffer, True)
      Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
      Me.SetStyle(ControlStyles.UserPaint, True)
      Me.UpdateStyles()
    End Sub
    Private lmFlash As Long = 0

    Public Sub errClear( _
    ByVal sSrc As String _
    , ByVal sText As String) _
    Implements prjControls.selreLin.iHandler.errClear
      txtDesc.BackColor = Drawing.Color.DarkGreen
      Me.BackColor = Drawing.Color.DarkGreen
      lblTitle.BackColor = Drawing.Color.Transparent
      Me.textDesc = sText
      tmrFlash.Enabled = False
    End Sub

    Public Sub errAssert( _
    ByVal sSrc As String _
    , ByVal sText As String) _
    Implements prjControls.selreLin.iHandler.errAssert
      Me.textDesc = sText
      txtDesc.BackColor = Drawing.Color.DarkRed
      If tmrFlash IsNot Nothing Then tmrFlash.Enabled = True
    End Sub

    Public ReadOnly Property errExists() _
    As Boolean _
    Implements prjControls.selreLin.iHandler.errExists
      Get
        Return (tmrFlash.Enabled)
      End Get
    End Property

    Public Sub dbgDisplay( _
    ByVal sSrc As String, ByVal sText As String) _
    Implements prjControls.selreLin.iHandler.dbgDisplay
    End Sub

    Private Sub tmrFlash_Elapsed( _
    ByVal sender As System.Object,
    ByVal e As System.Timers.ElapsedEventArgs) _
    Handles tmrFlash.Elapsed
      ' The title's red channel follows a sine of the tick count. At lmFlash 0, i is 128, and each
      ' tick advances the phase by half a radian, so one pulse spans about 12.6 ticks.
      Dim i As Integer = 128 * Math.Sin(lmFlash / 2) + 128
      lmFlash += 1
      Me.lblTitle.BackColor = ColorTranslator.FromOle(RGB(i, 0, 0))
    End Sub
  End Class
End Namespace
