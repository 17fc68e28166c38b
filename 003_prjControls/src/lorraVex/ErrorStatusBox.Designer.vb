Namespace lorraVex
  Partial Class ErrorStatusBox

#Region " Windows Designer-Generated Stuff "

    Friend WithEvents tmrFlash As Timers.Timer
    Private components As System.ComponentModel.IContainer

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
