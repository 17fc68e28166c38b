Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Hosts the control in a form under the test display, on the capture driver stand-in.
''' </summary>
Public Class AVICapControlTests
    Implements IDisposable

    Private ReadOnly frm As New Form
    Private ReadOnly cap As New SYBERIO.AVICapControl
    Private ReadOnly rec As New Recorder

    Public Sub New()
        frm.Controls.Add(cap)
        frm.Show()
        Pump(200)
        cap.Handlers.Add(rec)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ListsTheDriverAndRefusesAnUnknownOne()
        Dim oDevices As Hashtable = cap.Devices()
        Assert.Equal(1, oDevices.Count)
        Assert.Equal(0, oDevices("Stand-in Capture Driver"))

        cap.setDevice("Stand-in Capture Driver")
        Assert.Equal("Stand-in Capture Driver", cap.Device)
        cap.setDevice("No Such Camera")
        Assert.Equal("Fault: The video capture device [No Such Camera] does not exist.", rec.States.Last)
        Assert.Equal("Stand-in Capture Driver", cap.Device)
    End Sub

    <Fact>
    Public Sub ConnectsAndDisconnectsAlsoByClickingThePicture()
        cap.Connect()
        Assert.True(cap.Active)
        Assert.Equal("Nominal: Camera communications active.", rec.States.Last)
        cap.Disconnect()
        Assert.False(cap.Active)
        Assert.Equal("Fault: The vision window has been software disconnected from the camera.", rec.States.Last)

        Dim onClick As MethodInfo = GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        onClick.Invoke(cap.pctAVI, {EventArgs.Empty})
        Assert.True(cap.Active)
        onClick.Invoke(cap.pctAVI, {EventArgs.Empty})
        Assert.False(cap.Active)
    End Sub

    <Fact>
    Public Sub SettingsAreRefusedWhileActive()
        cap.autoScale = False
        cap.Connect()
        Dim iStates As Integer = rec.States.Count
        cap.xScale = 100 : cap.yScale = 100 : cap.xOffset = 5 : cap.yOffset = 5 : cap.autoScale = True
        Assert.Equal(5, rec.States.Count - iStates)
        Assert.Equal("Fault: Cannot change property while video capture is active.", rec.States.Last)
        Assert.Equal({640, 480, 0, 0}, {cap.xScale, cap.yScale, cap.xOffset, cap.yOffset})
        Assert.False(cap.autoScale)

        ' Dialogs go to the driver while active.
        iStates = rec.States.Count
        cap.showVideoFormatDialog() : cap.showVideoSourceDialog() : cap.showVideoCompressionDialog()
        Assert.Equal(iStates, rec.States.Count)
        cap.Disconnect()
    End Sub

    <Fact>
    Public Sub DialogsAreRefusedWhileInactive()
        cap.showVideoSourceDialog()
        Assert.Equal("Fault: Cannot show video source dialog for an inactive video capture device.", rec.States.Last)
        cap.showVideoFormatDialog()
        Assert.Equal("Fault: Cannot show video format dialog for an inactive video capture device.", rec.States.Last)
    End Sub

    <Fact>
    Public Sub ToBitmapHasTheControlsSize()
        Using bm As Bitmap = cap.ToBitmap()
            Assert.Equal(cap.Size, bm.Size)
        End Using
    End Sub

    <Fact>
    Public Sub ATimerTickOnAnotherPictureReportsItNotVisible()
        cap.verInterval = 50
        cap.Connect()
        Pump(800)
        cap.Disconnect()
        Assert.Contains("Fault: The camera image is not visible on the screen. To store images, the camera image must be visible.", rec.States)
    End Sub
End Class
