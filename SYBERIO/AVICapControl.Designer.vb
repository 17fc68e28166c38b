Partial Class AVICapControl
   Inherits System.Windows.Forms.UserControl

   'Required by the Windows.Forms Form Designer
   Private components As System.ComponentModel.IContainer

   Friend WithEvents tmrActive As System.Timers.Timer
   Friend WithEvents pctAVI As System.Windows.Forms.PictureBox

   Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
      If disposing Then
         If Not components Is Nothing Then
            components.Dispose()
         End If
      End If
      MyBase.Dispose(disposing)
   End Sub

   'NOTE: The following procedure is required by the Windows.Forms Form Designer
   'It can be modified using the Windows.Forms Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
      Me.tmrActive = New System.Timers.Timer
      Me.pctAVI = New System.Windows.Forms.PictureBox
      CType(Me.tmrActive, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'tmrActive
      '
      Me.tmrActive.Interval = 1000
      Me.tmrActive.SynchronizingObject = Me
      '
      'pctAVI
      '
      Me.pctAVI.Dock = System.Windows.Forms.DockStyle.Fill
      Me.pctAVI.Location = New System.Drawing.Point(0, 0)
      Me.pctAVI.Name = "pctAVI"
      Me.pctAVI.Size = New System.Drawing.Size(416, 264)
      Me.pctAVI.TabIndex = 2
      Me.pctAVI.TabStop = False
      '
      'AVICapControl
      '
      Me.Controls.Add(Me.pctAVI)
      Me.Name = "AVICapControl"
      Me.Size = New System.Drawing.Size(416, 264)
      CType(Me.tmrActive, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)

   End Sub

End Class
