Imports LANLAVIO.caldaVan

''' <summary>
''' Runs daqBoard on the MccDaq stand-in, whose board 0 wires each output back to its input. The
''' board is shared, so these tests stay in one class and run one at a time.
''' </summary>
Public Class daqBoardTests
    Private ReadOnly rec As New Recorder
    Private ReadOnly daq As New daqBoard

    Public Sub New()
        daq.Handlers.Add(rec)
    End Sub

    <Fact>
    Public Sub OutputsReadBackAsCounts()
        daq.outputVoltage(0, 1000)
        Assert.Equal(1000, daq.getPoint(0))
        ' Above 32767 the count travels as a negative Short and comes back whole.
        daq.outputVoltage(0, 40000)
        Assert.Equal(40000, daq.getPoint(0))
        daq.outputVoltage(0, 70000)
        Assert.Equal(65535, daq.getPoint(0))
        daq.outputVoltage(0, -5)
        Assert.Equal(0, daq.getPoint(0))
        Assert.Empty(rec.Asserted)
        ' Only the first success clears the error that Handlers starts with.
        Assert.Equal({"daqBoard: Analog output sent to channel 0. Magnitude: 1000 counts."}, rec.Cleared)
    End Sub

    <Fact>
    Public Sub AScanGivesEachChannelItsOwnSamples()
        daq.outputVoltage(2, 10) : daq.outputVoltage(3, 20) : daq.outputVoltage(4, 30)
        daq.scanCreateBuffer(60)
        daq.scanStart(2, 4, 1000, MccDaq.ScanOptions.Background)
        Assert.True(daq.scanRunning())

        Assert.Equal(Enumerable.Repeat(20, 20), daq.scanInterpret(3))
        ' From 57 round to 5: channel 2 has samples 57, 0 and 3, channel 4 has 59, 2 and 5.
        Assert.Equal({10, 10, 10}, daq.scanInterpret(2, 57, 5))
        Assert.Equal({30, 30, 30}, daq.scanInterpret(4, 57, 5))

        ' While the scan runs, getPoint reads the buffer rather than the input.
        daq.outputVoltage(3, 99)
        Assert.Equal(20, daq.getPoint(3))
        daq.scanStop()
        Assert.False(daq.scanRunning())
        Assert.Equal(99, daq.getPoint(3))
        Assert.Empty(rec.Asserted)
    End Sub

    <Fact>
    Public Sub GetPointReadsEveryChannelOfAWideScan()
        ' Of 34 scanned channels, the 33 samples before the index would miss channel 1.
        daq.outputVoltage(1, 77)
        daq.scanCreateBuffer(68)
        daq.scanStart(0, 33, 1000, MccDaq.ScanOptions.Background)
        Assert.Equal(77, daq.getPoint(1))
        Assert.True(daq.scanRunning())
        Assert.Empty(rec.Asserted)
    End Sub

    <Fact>
    Public Sub AScanOfUnevenSamplesIsReportedAndHalts()
        daq.scanCreateBuffer(10)
        daq.scanStart(0, 2, 1000, MccDaq.ScanOptions.Background)
        Assert.Contains("must be evenly divisible by the number of scanned channels (3)", rec.Asserted.Single)
        Assert.False(daq.scanRunning())
        Assert.False(daq.testObj(New Hashtable From {{"busy", True}}))
    End Sub

    <Fact>
    Public Sub AChannelOutsideARunningScanIsReportedAndHalts()
        daq.scanCreateBuffer(40)
        daq.scanStart(0, 1, 1000, MccDaq.ScanOptions.Background)
        Assert.True(daq.testObj(New Hashtable From {{"busy", False}}))
        Assert.False(daq.testObj(New Hashtable))

        Assert.Equal(0, daq.getPoint(5))
        Assert.Contains("A background scan is running between channels 0 and 1", rec.Asserted.Single)
        Assert.False(daq.scanRunning())
    End Sub

    <Fact>
    Public Sub BoardErrorsReachTheHandlers()
        daq.Board = 3
        daq.outputVoltage(0, 5)
        Assert.Equal("daqBoard: Analog output error 1: Invalid board number 3.", rec.Asserted.Single)
        Assert.Equal(0, daq.getPoint(0))
        Assert.Equal("daqBoard: Analog input error 1: Invalid board number 3.", rec.Asserted(1))
    End Sub
End Class
