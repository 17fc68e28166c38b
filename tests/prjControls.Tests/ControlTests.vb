Imports System.Reflection
Imports prjControls.lorraVex
Imports prjControls.selreLin

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each control is hosted in a form shown under the test display.
''' </summary>
Public Class ControlTests
    Implements IDisposable

    ''' <summary>
    ''' Shows the title and description boxes that StatusBox keeps to itself.
    ''' </summary>
    Private Class Box
        Inherits ErrorStatusBox
        Public ReadOnly Property Title() As Label
            Get
                Return lblTitle
            End Get
        End Property
        Public ReadOnly Property Desc() As TextBox
            Get
                Return txtDesc
            End Get
        End Property
    End Class

    Private ReadOnly frm As New Form With {.ClientSize = New Size(500, 400)}

    Private Function Host(Of T As Control)(ByVal ctl As T) As T
        frm.Controls.Add(ctl)
        frm.Show()
        Pump(100)
        Return ctl
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub DebugBoxLogsAndFlashesOnAnError()
        Dim log As DebugBox = Host(New DebugBox With {.Size = New Size(300, 100)})
        log.dbgDisplay("src", "hello")
        log.errClear("cam", "fixed")
        Assert.Equal(vbCrLf & "[Debug]-->hello" & vbCrLf & vbCrLf & "[Error Cleared from cam]-->fixed" & vbCrLf, log.Text)
        Assert.False(log.errExists)

        log.errAssert("cam", "lost")
        Assert.Equal(log.FlashColor, log.BackColor)
        Assert.EndsWith("[Error Raised from cam]-->lost" & vbCrLf, log.Text)
        Pump(log.FlashTime + 700)
        Assert.Equal(Color.Black, log.BackColor)
    End Sub

    <Fact>
    Public Sub DebugBoxCutsTheOldestHalfPast32500Characters()
        Dim log As DebugBox = Host(New DebugBox)
        log.textScroll(New String("a"c, 32000))
        log.textScroll(New String("b"c, 600))
        Assert.Equal(16350, log.Text.Length)
        Assert.EndsWith(New String("b"c, 600), log.Text)
    End Sub

    <Fact>
    Public Sub StatusBoxShowsTitleAndDescriptionAndScalesItsFonts()
        Dim status As Box = Host(New Box With {.Size = New Size(160, 40)})
        status.textTitle = "Camera"
        status.textDesc = "Tracking"
        Assert.True(status.Title.Visible)
        Assert.Equal("Tracking", status.Desc.Text)
        Assert.Equal(status.Title.Height, status.Desc.Top)

        ' 160 by 40 against the 80 by 80 set points scales by (2 + 0.5) / 2: 10 and 5 points.
        status.scaleFontSize = 8
        status.Scalable = True
        Assert.Equal(10.0F, status.Title.Font.Size)
        Assert.Equal(5.0F, status.Desc.Font.Size)
        ' After a resize the description starts under the title measured in its new font.
        status.Size = New Size(320, 80)
        Assert.Equal(status.Title.Bottom, status.Desc.Top)
        ' Neither font goes below 2 points.
        status.Size = New Size(8, 8)
        Assert.Equal({2.0F, 2.0F}, {status.Title.Font.Size, status.Desc.Font.Size})

        status.textTitle = ""
        Assert.False(status.Title.Visible)
        Assert.Equal(0, status.Desc.Top)
    End Sub

    <Fact>
    Public Sub ErrorStatusBoxAssertsPulsesAndClears()
        Dim errors As Box = Host(New Box With {.Size = New Size(300, 100)})
        errors.errAssert("plc", "no answer")
        Assert.True(errors.errExists)
        Assert.Equal("no answer", errors.textDesc)
        Assert.Equal(Color.DarkRed, errors.Desc.BackColor)
        Pump(700)
        Assert.Equal(0, CInt(errors.Title.BackColor.G))
        Assert.NotEqual(Color.Transparent, errors.Title.BackColor)

        errors.errClear("plc", "answering")
        Assert.False(errors.errExists)
        Assert.Equal("answering", errors.textDesc)
        Assert.Equal(Color.DarkGreen, errors.Desc.BackColor)
        Assert.Equal(Color.Transparent, errors.Title.BackColor)

        ' The pulse stops when the box is disposed while an error is asserted.
        errors.errAssert("plc", "no answer")
        errors.Dispose()
        Assert.False(errors.errExists)
    End Sub

    <Fact>
    Public Sub ScopeWrapsItsBufferAndClampsItsSettings()
        Dim scope As ASCScope = Host(New ASCScope)
        Dim iEvents As Integer
        AddHandler scope.xRangeChanged, Sub() iEvents += 1
        scope.xRange = 3
        For Each d As Double In {1, 2, 3, 4}
            scope.addPoint(d)
        Next
        ' The fourth point overwrites the oldest slot.
        Dim dBuffer As Double() = GetType(ASCScope).GetField("dmRealTime", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(scope)
        Assert.Equal({4.0, 2.0, 3.0}, dBuffer)

        scope.xRange = -1
        Assert.Equal(3, scope.xRange)
        Assert.Equal(1, iEvents)
        scope.yRange = 0 : scope.xDivisions = 0 : scope.yDivisions = -2
        Assert.Equal({1, 1, 1}, {scope.yRange, scope.xDivisions, scope.yDivisions})

        ' Units per division round to the nearest, halves to even.
        scope.xRange = 200 : scope.xDivisions = 15
        scope.yRange = 100 : scope.yDivisions = 8
        Assert.Equal({13S, 12S}, {scope.xUPD, scope.yUPD})
    End Sub

    <Fact>
    Public Sub ScopeDrawsItsGridAndTraceOnRefresh()
        Dim scope As ASCScope = Host(New ASCScope With {.Size = New Size(200, 120), .xDivisions = 5, .yDivisions = 4})
        ' A trace whose average is negative is centred all the same.
        For i As Integer = 0 To scope.xRange - 1
            scope.addPoint(40 * Math.Sin(i / 10) - 30)
        Next
        scope.Refresh()

        Dim bm As New Bitmap(scope.Width, scope.Height)
        Using g As Graphics = Graphics.FromImage(bm)
            g.CopyFromScreen(scope.PointToScreen(Point.Empty), Point.Empty, scope.Size)
        End Using
        ' Inside the two bevel rings the sine spans most rows, where a flat trace would cover one.
        Dim oTraceRows As New HashSet(Of Integer)
        Dim iGridColumn(bm.Width - 1), iGridRow(bm.Height - 1) As Integer
        For iX As Integer = 2 To bm.Width - 3
            For iY As Integer = 2 To bm.Height - 3
                Dim c As Color = bm.GetPixel(iX, iY)
                If c.ToArgb = scope.PlotColor.ToArgb Then oTraceRows.Add(iY)
                If c.ToArgb = scope.ForeColor.ToArgb Then iGridColumn(iX) += 1 : iGridRow(iY) += 1
            Next
        Next
        Assert.True(oTraceRows.Count > 60, "rows with trace: " & oTraceRows.Count)
        Assert.InRange((oTraceRows.Min + oTraceRows.Max) / 2, 55, 65)
        ' 5 columns and 4 rows of divisions: lines at x 40, 80, 120, 160 and y 30, 60, 90.
        Assert.Equal({40, 80, 120, 160}, Enumerable.Range(0, bm.Width).Where(Function(iX) iGridColumn(iX) > bm.Height / 2))
        Assert.Equal({30, 60, 90}, Enumerable.Range(0, bm.Height).Where(Function(iY) iGridRow(iY) > bm.Width / 2))
    End Sub
End Class
