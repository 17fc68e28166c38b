Partial Class frmMain

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.pctMedian = New System.Windows.Forms.PictureBox
        Me.cmdProcess = New System.Windows.Forms.Button
        Me.pctAibo = New System.Windows.Forms.PictureBox
        Me.txtColors = New System.Windows.Forms.TextBox
        Me.pctAnalyzed = New System.Windows.Forms.PictureBox
        Me.pctSegmented = New System.Windows.Forms.PictureBox
        Me.pctColorMap = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'pctMedian
        '
        Me.pctMedian.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctMedian.Location = New System.Drawing.Point(176, 8)
        Me.pctMedian.Name = "pctMedian"
        Me.pctMedian.Size = New System.Drawing.Size(160, 120)
        Me.pctMedian.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctMedian.TabIndex = 9
        Me.pctMedian.TabStop = False
        Me.pctMedian.Tag = "Median Filtered"
        '
        'cmdProcess
        '
        Me.cmdProcess.Location = New System.Drawing.Point(8, 264)
        Me.cmdProcess.Name = "cmdProcess"
        Me.cmdProcess.Size = New System.Drawing.Size(160, 48)
        Me.cmdProcess.TabIndex = 14
        Me.cmdProcess.Text = "Segment"
        '
        'pctAibo
        '
        Me.pctAibo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctAibo.Image = CType(resources.GetObject("pctAibo.Image"), System.Drawing.Image)
        Me.pctAibo.Location = New System.Drawing.Point(8, 8)
        Me.pctAibo.Name = "pctAibo"
        Me.pctAibo.Size = New System.Drawing.Size(160, 120)
        Me.pctAibo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pctAibo.TabIndex = 25
        Me.pctAibo.TabStop = False
        Me.pctAibo.Tag = "Original Image"
        '
        'txtColors
        '
        Me.txtColors.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtColors.Location = New System.Drawing.Point(176, 136)
        Me.txtColors.Multiline = True
        Me.txtColors.Name = "txtColors"
        Me.txtColors.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtColors.Size = New System.Drawing.Size(496, 176)
        Me.txtColors.TabIndex = 27
        Me.txtColors.Text = ""
        '
        'pctAnalyzed
        '
        Me.pctAnalyzed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctAnalyzed.Location = New System.Drawing.Point(344, 8)
        Me.pctAnalyzed.Name = "pctAnalyzed"
        Me.pctAnalyzed.Size = New System.Drawing.Size(160, 120)
        Me.pctAnalyzed.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctAnalyzed.TabIndex = 28
        Me.pctAnalyzed.TabStop = False
        Me.pctAnalyzed.Tag = "Median Filtered"
        '
        'pctSegmented
        '
        Me.pctSegmented.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctSegmented.Location = New System.Drawing.Point(512, 8)
        Me.pctSegmented.Name = "pctSegmented"
        Me.pctSegmented.Size = New System.Drawing.Size(160, 120)
        Me.pctSegmented.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctSegmented.TabIndex = 29
        Me.pctSegmented.TabStop = False
        Me.pctSegmented.Tag = "Median Filtered"
        '
        'pctColorMap
        '
        Me.pctColorMap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pctColorMap.Location = New System.Drawing.Point(8, 136)
        Me.pctColorMap.Name = "pctColorMap"
        Me.pctColorMap.Size = New System.Drawing.Size(160, 120)
        Me.pctColorMap.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pctColorMap.TabIndex = 30
        Me.pctColorMap.TabStop = False
        Me.pctColorMap.Tag = "Median Filtered"
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 318)
        Me.Controls.Add(Me.pctColorMap)
        Me.Controls.Add(Me.pctSegmented)
        Me.Controls.Add(Me.pctAnalyzed)
        Me.Controls.Add(Me.txtColors)
        Me.Controls.Add(Me.pctAibo)
        Me.Controls.Add(Me.cmdProcess)
        Me.Controls.Add(Me.pctMedian)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pctAibo As System.Windows.Forms.PictureBox
    Friend WithEvents txtColors As System.Windows.Forms.TextBox
    Friend WithEvents cmdProcess As System.Windows.Forms.Button
    Friend WithEvents pctMedian As System.Windows.Forms.PictureBox
    Friend WithEvents pctAnalyzed As System.Windows.Forms.PictureBox
    Friend WithEvents pctSegmented As System.Windows.Forms.PictureBox
    Friend WithEvents pctColorMap As System.Windows.Forms.PictureBox

End Class
