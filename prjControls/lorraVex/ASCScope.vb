Imports System.ComponentModel

Namespace lorraVex
'*******************************************************************************
'PURPOSE:   This is an owner drawn control that allows the graphical
'           display of real-time data.
'
<ToolboxBitmapAttribute(GetType(PerformanceCounter))> _
Public Class ASCScope

	''' <summary>
	''' Each change event is raised after the redraw, on every accepted assignment, even when the
	''' value is unchanged.
	''' </summary>
	Event yDivisionsChanged(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
	Event xDivisionsChanged(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
	Event yRangeChanged(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
	Event xRangeChanged(ByVal oSender As Object, ByVal eArgs As System.EventArgs)
	Event PlotColorChanged(ByVal oSender As Object, ByVal eArgs As System.EventArgs)

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

		'Allocate a graphics buffer
		ReGrid()

	End Sub

	'The color of the oscilloscope traces
	Private lmPlotColor As System.Drawing.Color = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)

	'The maximum number of horizontal volts, divisions, and pixels
	Private imXRange As Integer = 200
	Private imYRange As Integer = 100
	Private imXDivisions As Short = 10
	Private imYDivisions As Short = 10

	'Drawing utility flags
	Private bmDrawing As Boolean = False
	Private bmGridding As Boolean = False

	'Double buffer bitmap
	Private bmBuffer As System.Drawing.Bitmap

	<Description("Defines the color of the plotted oscilloscope trace line."), _
	Category("Appearance")> Public Property PlotColor() As Color
		Get
			Return lmPlotColor
		End Get
		Set(ByVal Value As Color)
			lmPlotColor = Value
			' Only the trace uses this colour, so a repaint over the existing grid buffer is
			' enough.
			Me.Refresh()
			RaiseEvent PlotColorChanged(Me, System.EventArgs.Empty)
		End Set
	End Property

	<Description("Defines the number of points that will be displayed. Higher domains result in higher resolutions."), _
	Category("Scope")> Public Property xRange() As Integer
		Get
			Return imXRange
		End Get
		Set(ByVal Value As Integer)
			' Values below 1 are ignored and raise no event, since addPoint needs at least one slot.
			If Value < 1 Then
				'Do nothing
			Else
				imXRange = Value

				'Reallocate the RealTime array and initialize the sequence variable
				ReDim dmRealTime(imXRange - 1)
				' The sample array is resized before ReGrid because ReGrid ends in Refresh, which
				' reads samples up to index imXRange - 1.
				imCurrent = 0

				'Redraw the grid and blow away the old data
				ReGrid()

				RaiseEvent xRangeChanged(Me, System.EventArgs.Empty)
			End If
		End Set
	End Property

	<Description("Defines the range of data to display along the Y axis."), _
	Category("Scope")> Public Property yRange() As Integer
		Get
			Return imYRange
		End Get
		Set(ByVal Value As Integer)
			'Set the variables and redraw the grid
			If Value < 1 Then Value = 1
			' The minimum of 1 keeps the vertical scale in Refresh from dividing by zero.
			imYRange = Value
			ReGrid()
			RaiseEvent yRangeChanged(Me, System.EventArgs.Empty)
		End Set
	End Property

	<Description("Defines the number of divisions along the horizontal (X) axis."), _
	Category("Scope")> Public Property xDivisions() As Short
		Get
			Return imXDivisions
		End Get
		Set(ByVal Value As Short)
			'Set the variables and redraw the grid
			If Value < 1 Then Value = 1
			' With 1 division no interior grid lines are drawn.
			imXDivisions = Value
			ReGrid()
			RaiseEvent xDivisionsChanged(Me, System.EventArgs.Empty)
		End Set
	End Property

	<Description("Defines the number of divisions along the vertical (Y) axis."), _
	Category("Scope")> Public Property yDivisions() As Short
		Get
			Return imYDivisions
		End Get
		Set(ByVal Value As Short)
			'Set the variables and redraw the grid
			If Value < 1 Then Value = 1
			imYDivisions = Value
			ReGrid()
			RaiseEvent yDivisionsChanged(Me, System.EventArgs.Empty)
		End Set
	End Property

	<Description("The number of horizontal units per division."), _
	Category("Scope")> ReadOnly Property xUPD() As Short
		Get
			' Floating division rounded by CShort, so 200 / 15 gives 13. A result above 32767
			' throws OverflowException.
			xUPD = CShort(xRange / xDivisions)
		End Get
	End Property

	<Description("The number of vertical units per division."), _
	Category("Scope")> ReadOnly Property yUPD() As Short
		Get
			yUPD = CShort(yRange / yDivisions)
		End Get
	End Property

	Private Sub ReGrid()

		'Make sure that we should draw
		If bmGridding = True Then Exit Sub

		'Signal to other repaint window messages that we are indeed drawing
		bmGridding = True

		'Erase the buffer if it exists
		If Not bmBuffer Is Nothing Then bmBuffer.Dispose()
		' Refresh clones this buffer, so it must exist before the first paint.
		bmBuffer = Nothing

		'Create a new buffer
		bmBuffer = New System.Drawing.Bitmap(Me.Width, Me.Height)

        'Declare Buffer Graphic Object And This Pen Object
        Dim gView As System.Drawing.Graphics, pGrid As System.Drawing.Pen

        'Declare The Temp Double Variables, X And Y Scales
        Dim dScaleY As Double, dScaleX As Double
        Dim im As Integer

        'Set The Graphics Object To The Bitmap Buffer,
        'Clear The Grid Of Any Editing, And Set Background Color
		gView = Drawing.Graphics.FromImage(bmBuffer)
		gView.Clear(Me.BackColor)

		'Create The Pen For Plotting Into The Bitmap Buffer
		pGrid = New Drawing.Pen(Me.ForeColor)

		'Set The X (In Time) And Y (Data Range) Scales
		dScaleY = Me.Height / imYDivisions
		dScaleX = Me.Width / imXDivisions

		'Draw The Horizontal Grid System
		For im = 1 To (imYDivisions - 1)
			' Lines start at 1 so they do not cover the outer bevel column.
			gView.DrawLine(pGrid, 1, CInt(dScaleY * im), Me.Width, CInt(dScaleY * im))
        Next

        'Draw The Vertical Grid System With The Draw Line Statement
		For im = 1 To (imXDivisions - 1)
			gView.DrawLine(pGrid, CInt(dScaleX * im), 1, CInt(dScaleX * im), Me.Height)
        Next

        'Draw The Outline Rectangle
		pGrid.Color = System.Drawing.SystemColors.ControlDark
		' A dark top and left edge with a light bottom and right edge, drawn in two rings, gives a
		' sunken look.
		gView.DrawLine(pGrid, 0, Me.Height - 1, 0, 0)
		gView.DrawLine(pGrid, 0, 0, Me.Width - 1, 0)
		pGrid.Color = System.Drawing.SystemColors.ControlLightLight
		gView.DrawLine(pGrid, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
		gView.DrawLine(pGrid, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
		pGrid.Color = System.Drawing.SystemColors.ControlDarkDark
		gView.DrawLine(pGrid, 1, Me.Height - 2, 1, 1)
		gView.DrawLine(pGrid, 1, 1, Me.Width - 2, 1)
		pGrid.Color = System.Drawing.SystemColors.ControlLight
		gView.DrawLine(pGrid, Me.Width - 2, 1, Me.Width - 2, Me.Height - 2)
		gView.DrawLine(pGrid, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)

		'Delete The Drawing Object
		pGrid.Dispose()
		gView.Dispose()

		'Signal to other redraw events that we are done gridding
		bmGridding = False

		'Plot the new grid
		Me.Refresh()

	End Sub 'ReGrid()

	Private dmRealTime(imXRange) As Double
	Private imCurrent As Integer = 0

	''' <summary>
	''' Each frame draws onto a clone, so the grid buffer stays free of trace lines.
	''' </summary>
	Public Overrides Sub Refresh()

		Dim bmTemp As System.Drawing.Bitmap
        Dim im As Integer, dAvg As Double
        Dim dXScale As Double, dYScale As Double, dBase As Double

		'Make sure that we should draw
		If bmDrawing = True Then Exit Sub

		'Signal to other repaint window messages that we are indeed drawing
		bmDrawing = True

		'Declare temporary graphics object and pen
		Dim gView As System.Drawing.Graphics, pData As System.Drawing.Pen

		'Clone a new bitmap from the grid buffer
		bmTemp = CType(bmBuffer.Clone, System.Drawing.Bitmap)

		'Get a graphics object to paint into the grid buffer
		gView = Drawing.Graphics.FromImage(bmTemp)

		'Create the pen for plotting into the bitmap
		pData = New Drawing.Pen(Me.PlotColor)

		'Find the baseline average
		dAvg = 0
		For im = 0 To dmRealTime.GetUpperBound(0)
			dAvg += dmRealTime(im)
		Next
		dAvg /= dmRealTime.Length

		'Find the X and Y scales
		dXScale = (Me.Width - 4) / (imXRange - 1)
		dYScale = -(Me.Height - 4) / imYRange
		' With Height 224 and yRange 100 the scale is -2.2. An average of 10 gives a base of 132,
		' so a sample of 10 lands at 110, mid-height, and 60 reaches the top.
		dBase = -dAvg * dYScale + (Me.Height - 4) / 2

		'Draw the data points in the bitmap grid
		For im = 0 To imXRange - 2
			' Samples are drawn in slot order, so the newest sample sits just left of imCurrent,
			' not at the right edge.
			gView.DrawLine(pData, CInt(dXScale * im) + 2, (CInt(dmRealTime(im) * dYScale + dBase) + 2), CInt(dXScale * (im + 1)) + 2, CInt(dmRealTime(im + 1) * dYScale + dBase) + 2)
		Next

		'Draw the exterior frame/border
		pData.Color = SystemColors.ControlDark
		' Only the top and bottom bevel lines are painted again over the trace.
		gView.DrawLine(pData, 0, 0, Me.Width - 1, 0)
		pData.Color = SystemColors.ControlLightLight
		gView.DrawLine(pData, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
		pData.Color = SystemColors.ControlDarkDark
		gView.DrawLine(pData, 1, 1, Me.Width - 2, 1)
		pData.Color = SystemColors.ControlLight
		gView.DrawLine(pData, Me.Width - 2, Me.Height - 2, 1, Me.Height - 2)
		pData.Dispose()
		gView.Dispose()

		'Refresh the screen from the bitmap
		gView = Me.CreateGraphics()
		gView.DrawImage(bmTemp, 0, 0, Me.Width, Me.Height)
		gView.Dispose()

		'Dispose of the temporary bitmap
		bmTemp.Dispose()

		'Let other events finish up
		Application.DoEvents()

		'Signal to other redraw events that we are done drawing
		bmDrawing = False

	End Sub

	''' <summary>
	''' This only stores the value. The screen changes on the next Refresh.
	''' </summary>
	Public Sub addPoint(ByVal dCurY As Double)

		'Add a point to the current available segment
		dmRealTime(imCurrent) = dCurY
		imCurrent = imCurrent + 1

		' The buffer wraps, overwriting the oldest slot after imXRange points.
		If imCurrent >= imXRange Then imCurrent = 0

	End Sub

	Protected Overrides Sub OnPaint(ByVal eventArgs As System.Windows.Forms.PaintEventArgs)
		Me.Refresh()
	End Sub

	Protected Overrides Sub OnResize(ByVal eventArgs As System.EventArgs)
		' The 6-pixel minimum keeps the inner width and height (size minus 4) positive and the two
		' bevel rings apart.
		If Me.Width < 6 Then Me.Width = 6
		If Me.Height < 6 Then Me.Height = 6
		ReGrid()
	End Sub


End Class
End Namespace
