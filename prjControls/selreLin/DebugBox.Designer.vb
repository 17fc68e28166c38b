Namespace selreLin
  Partial Class DebugBox

#Region " Windows Form Designer generated code "

    Private WithEvents tmrFlash As System.Timers.Timer
    Private Sub InitializeComponent()
      Me.tmrFlash = New System.Timers.Timer
      CType(Me.tmrFlash, System.ComponentModel.ISupportInitialize).BeginInit()
      '
      'tmrFlash
      '
      Me.tmrFlash.AutoReset = False
      Me.tmrFlash.Interval = 500
      Me.tmrFlash.SynchronizingObject = Me
      CType(Me.tmrFlash, System.ComponentModel.ISupportInitialize).EndInit()
      '
      'DebugBox
      '
      Me.ForeColor = System.Drawing.Color.White
      Me.BackColor = System.Drawing.Color.Black
      Me.Font = New System.Drawing.Font("Courier New", 8.0!)
      Me.Multiline = True
      Me.Text = ""

    End Sub
#End Region

  End Class
End Namespace
