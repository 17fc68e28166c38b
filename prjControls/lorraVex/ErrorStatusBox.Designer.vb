Namespace lorraVex
  Partial Class ErrorStatusBox

#Region " Windows Designer-Generated Stuff "

    Friend WithEvents tmrFlash As Timers.Timer
    Private components As System.ComponentModel.IContainer

    ' The flash timer is a component of its own, so it is stopped and released with the control.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
      If Disposing Then
        If Not tmrFlash Is Nothing Then tmrFlash.Dispose()
      End If
      MyBase.Dispose(Disposing)
    End Sub

    Private Sub InitializeComponent()
      Me.tmrFlash = New System.Timers.Timer
      CType(Me.tmrFlash, System.ComponentModel.ISupportInitialize).BeginInit()
      '
      'lblTitle
      '
      Me.lblTitle.Name = "lblTitle"
      '
      'txtDesc
      '
      Me.txtDesc.Name = "txtDesc"
      '
      'tmrFlash
      '
      Me.tmrFlash.SynchronizingObject = Me
      '
      'statusError
      '
      Me.Name = "statusError"
      CType(Me.tmrFlash, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
#End Region

  End Class
End Namespace
