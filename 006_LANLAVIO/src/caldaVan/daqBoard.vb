' Drives one MccDaq acquisition board for analog input and output, either one reading at a time or
' through a background scan into a memory buffer allocated by the library. Callers allocate the
' buffer with scanCreateBuffer, start a scan over a channel span with scanStart, then read
' interleaved samples back with scanInterpret or getPoint while scanRunning reports progress. The
' buffer handle, its size and the scanned span are shared fields that every scan method reads.
' Each method catches its own errors and reports them to Handlers, and most failures also call
' eHalt, which stops the scan and frees the buffer.
Option Explicit On 

Imports MccDaq

Imports LANLAVIO.selreLin

Namespace caldaVan

Public Class daqBoard
    Implements LANLAVIO.selreLin.iGenerator
    Implements LANLAVIO.naTest.iTestable

    ''' <summary>
    ''' Board 0 until the Board property or the numbered constructor replaces it.
    ''' </summary>
    Private omBoard As New MccDaq.MccBoard(0)
    Private omHandlers As New LANLAVIO.selreLin.Handlers
    ''' <summary>
    ''' lmMemHandle is 0 when no scan buffer is allocated, and the scan methods test for that;
    ''' lmNumPoints is the buffer size in samples, counted across all channels.
    ''' </summary>
    Private lmMemHandle As Integer, lmNumPoints As Integer
    ''' <summary>
    ''' First scanned channel and number of channels of the current scan; scanInterpret subtracts
    ''' imStart to turn a board channel into a position within each sweep.
    ''' </summary>
    Private imStart As Short, imChannels As Short

    Public Property Board() As Integer
        Get
            Board = omBoard.BoardNum
        End Get
        Set(ByVal Value As Integer)
            ' Stops and frees any scan on the old board before the board object is swapped, since
            ' the buffer and scan state belong to that board.
            eHalt()
            omBoard = New MccDaq.MccBoard(Value)
        End Set
    End Property

    Public ReadOnly Property Handlers() As LANLAVIO.selreLin.Handlers Implements LANLAVIO.selreLin.iGenerator.Handlers
        Get
            Return omHandlers
        End Get
    End Property

    ''' <summary>
    ''' Channel position of a buffer index in interleaved data, e.g. 4 channels and point 10 give 2.
    ''' </summary>
    Private Function chanCurrent(ByVal iChannels As Integer, ByVal lPoint As Integer, Optional ByVal iOffset As Integer = 0) As Integer
        chanCurrent = ((lPoint + iOffset) Mod iChannels)
    End Function

    ''' <summary>
    ''' Number of samples at position iSeekChannel among iPoints interleaved samples: with 2
    ''' channels, seek 0 and 32 points, 32 \ 2 is 16, and remainder 0 &gt;= 0 adds 1, giving 17.
    ''' </summary>
    Private Function chanPoints(ByVal iChannels As Integer, ByVal iSeekChannel As Integer, ByVal iPoints As Integer) As Integer
        chanPoints = iPoints \ iChannels
        If iPoints Mod iChannels >= iSeekChannel Then chanPoints += 1
    End Function

    Public Function testObj(ByRef oPrms As Hashtable) As Boolean Implements LANLAVIO.naTest.iTestable.testObj
        testObj = False
        ' True only when the caller passes a busy key and a background scan is running; any other
        ' request answers False.
        If oPrms.Contains("busy") Then If scanRunning(0, 0) Then testObj = True
    End Function

    Public Function getPoint(ByVal iChannel As Short) As Integer
        Dim iData As Short, iCenter As Integer, iBuffer() As Integer

        Try
            ' iCenter receives the board's current buffer index from the status query.
            If scanRunning(, iCenter) Then
                ' While a scan is running, only channels inside its span can be read, and they are
                ' read from the buffer.
                If iChannel < imStart Or iChannel >= (imStart + imChannels) Then
                    Throw New System.OverflowException("A background scan is running between channels " & imStart & " and " & (imStart + imChannels - 1) & ". A single request from channel " & iChannel & " cannot be completed")
                End If
                ' Takes the 33 samples ending at the board's current index, or one sample per
                ' channel where more channels are scanned, and returns the first one for this
                ' channel; a negative start wraps to the buffer's end.
                iBuffer = scanInterpret(iChannel, iCenter - Math.Max(32, imChannels - 1), iCenter)
                getPoint = iBuffer(0)
            Else
                ' With no scan running, takes one direct reading at plus or minus 10 volts.
                Dim eStatus As ErrorInfo = omBoard.AIn(iChannel, MccDaq.Range.Bip10Volts, iData)
                If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
                ' Raw counts come back as a signed Short; negatives are shifted into 0..65535, so
                ' -1 becomes 65535.
                If iData < 0 Then getPoint = iData + 65536 Else getPoint = iData
            End If
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Analog input error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
            ' After any failure the function returns 0, and the scan and buffer are torn down.
            eHalt()
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
    End Function

    Public Sub scanCreateBuffer(ByVal Size As Integer)
        Try
            scanStop()
            ' An existing buffer is released first through eHalt, which also clears the stored
            ' span, so the handle is never overwritten while it is still allocated.
            If lmMemHandle <> 0 Then eHalt()
            lmMemHandle = MccService.WinBufAlloc(Size)
            ' Size counts samples across all channels; scanStart later requires it to divide
            ' evenly by the channel count.
            lmNumPoints = Size
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
    End Sub

    Public Sub scanDestroyBuffer()
        Try
            scanStop()
            If lmMemHandle <> 0 Then
                Dim eStatus As ErrorInfo = MccService.WinBufFree(lmMemHandle)
                If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
                ' Zeroing the handle makes scanRunning answer False without querying the board.
                lmMemHandle = 0
                lmNumPoints = 0
                imStart = 0
                imChannels = 0
            End If
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Board service error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
        End Try
    End Sub

    Public Sub scanStart(ByVal iLowChan As Short, ByVal iHighChan As Short, ByRef lRate As Integer, ByVal iOptions As MccDaq.ScanOptions, Optional ByVal iRange As MccDaq.Range = MccDaq.Range.Bip10Volts)
        Dim eStatus As ErrorInfo, sText As String
        Try
            imStart = iLowChan
            imChannels = (iHighChan - iLowChan + 1)
            ' Requires the buffer to divide evenly by the channel count (1000 samples over 3
            ' channels throws); this keeps buffer index mod channel count equal to the channel
            ' position that scanInterpret relies on.
            If lmNumPoints / imChannels <> Int(lmNumPoints / imChannels) Then Throw New System.ArgumentOutOfRangeException("The number of total samples (" & lmNumPoints & ") must be evenly divisible by the number of scanned channels (" & imChannels & ").")
            ' Any running scan is stopped before a new one is started into the same buffer.
            scanStop()
            ' lRate is passed on by reference, so the caller sees whatever value the board call
            ' leaves in it, and the message below reports that value.
            eStatus = omBoard.AInScan(iLowChan, iHighChan, lmNumPoints, lRate, iRange, lmMemHandle, iOptions)
            If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
            ' A success message is sent only while an error is outstanding, to clear it; the other
            ' methods follow the same pattern.
            If Handlers.errExists Then
                sText = "Successfully initiated a background scan from channel " & iLowChan & " to " & iHighChan & " at a rate of "
                ' lRate is per channel, so 10000 over 4 channels reports 10KHz per channel and
                ' 40KHz in total.
                sText &= CType(lRate / 1000, String) & "KHz per channel (total board rate "
                sText &= "of " & CType((lRate * (iHighChan - iLowChan + 1)) / 1000, String) & "KHz)."
                Handlers.errClear("daqBoard", sText)
            End If
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Analog input error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
            eHalt()
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
    End Sub

    Public Function scanRunning(Optional ByRef lCurCount As Integer = 0, Optional ByRef lCurIndex As Integer = 0) As Boolean
        Try
            ' Without a buffer no scan can run, so the board is not queried and the ByRef count
            ' and index keep the values passed in.
            If lmMemHandle <> 0 Then
                Dim iStatus As Short, eStatus As ErrorInfo
                ' Fills the caller's count and index; a nonzero status means the background input
                ' is still active.
                eStatus = omBoard.GetStatus(iStatus, lCurCount, lCurIndex, FunctionType.AiFunction)
                If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
                If iStatus <> 0 Then
                    scanRunning = True
                Else
                    scanRunning = False
                End If
            Else
                scanRunning = False
            End If
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Analog input error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
            ' After a failure the function returns False.
            eHalt()
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
    End Function

    Public Sub scanStop()
        Try
            Dim eStatus As ErrorInfo = omBoard.StopBackground(FunctionType.AiFunction)
            If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Analog input error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
        End Try
    End Sub

    Public Function scanInterpret(ByVal iChannel As Short, Optional ByVal iStart As Integer = 0, Optional ByVal iEnd As Integer = 0) As Integer()
        Dim iBuffer() As Integer, I As Integer, iR1() As Short, iPoints2 As Integer
        Dim eStatus As ErrorInfo, sText As String, iPoints As Integer, iR0() As Short
        Try
            ' Converts the board channel to its position within a sweep.
            iChannel -= imStart
            ' A range that wraps past the buffer end is unwrapped, e.g. start 990 and end 5 in
            ' 1000 samples becomes end 1005, which is 16 points.
            If iEnd < iStart Then iEnd += lmNumPoints
            iPoints = (iEnd - iStart + 1)
            ' Start and end both 0 read the whole buffer.
            If iEnd = 0 And iStart = 0 Then iPoints = lmNumPoints
            ' A negative start counts back from the end, e.g. -22 in 1000 samples becomes 978.
            If iStart < 0 Then iStart = (lmNumPoints + iStart)
            ReDim iR0((iPoints - 1))
            If iPoints > lmNumPoints Then Throw New System.OverflowException("Memory buffer overflow detected (" & iPoints & " points were requested from a buffer which only contains " & lmNumPoints & "points). Aborting this read.")
            ' A read that crosses the buffer end is split: with start 978 and 33 points, 22
            ' samples come from 978..999 and 11 from the buffer's start, and the second part is
            ' appended to the first.
            If iPoints + iStart > lmNumPoints Then
                Dim iRange As Integer
                iRange = (lmNumPoints - iStart)
                eStatus = MccService.WinBufToArray(lmMemHandle, iR0(0), iStart, iRange)
                If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
                iPoints2 = iPoints - iRange
                ReDim iR1(iPoints2 - 1)
                eStatus = MccService.WinBufToArray(lmMemHandle, iR1(0), 0, iPoints2)
                If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
                For I = iRange To iPoints - 1
                    iR0(I) = iR1(I - iRange)
                Next I
            Else
                eStatus = MccService.WinBufToArray(lmMemHandle, iR0(0), iStart, iPoints)
                If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
            End If

            ' Steps from the first sample read to the first sample of the wanted channel, then
            ' makes that index relative to the copied array.
            I = iStart
            While chanCurrent(imChannels, I) <> iChannel
                I += 1
            End While
            I -= iStart
            ' Upper bound of the result, counted from the samples left after the first one; from
            ' getPoint, 33 points from index 68 over 2 channels at position 0 give I = 0 and 17
            ' values.
            iPoints2 = (chanPoints(imChannels, I, (iPoints - 1)) - 1)
            ReDim iBuffer(iPoints2)
            For C As Integer = 0 To (iPoints2)
                ' Takes every imChannels-th sample and shifts negative Shorts into 0..65535, as
                ' getPoint does.
                If iR0(I) < 0 Then iBuffer(C) = iR0(I) + 65536 Else iBuffer(C) = iR0(I)
                I += imChannels
            Next C
            If Handlers.errExists Then
                sText = "Background scan from channel " & iChannel
                sText &= " interpreted successfully, with " & iBuffer.Length & " points retrieved."
                Handlers.errClear("daqBoard", sText)
            End If
            scanInterpret = iBuffer
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Board service error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
            eHalt()
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
    End Function

    Public Sub outputVoltage(ByVal iChannel As Integer, ByVal iCounts As Integer)
        Try
            ' Clamps to the unsigned 16-bit range, then re-expresses values above 32767 as the
            ' Short with the same bits, e.g. 40000 becomes -25536.
            If iCounts > 65535 Then iCounts = 65535
            If iCounts < 0 Then iCounts = 0
            If iCounts > 32767 Then iCounts = iCounts - 65536
            Dim iData As Short = CType(iCounts, Short)
            Dim eStatus As ErrorInfo = omBoard.AOut(iChannel, MccDaq.Range.Bip10Volts, iData)
            If eStatus.Value <> 0 Then Throw New LANLAVIO.selreLin.MCCException(eStatus)
            If Handlers.errExists Then
                Dim sText As String = "Analog output sent to channel " & iChannel
                sText &= ". Magnitude: " & iCounts & " counts."
                Handlers.errClear("daqBoard", sText)
            End If
        Catch eX As LANLAVIO.selreLin.MCCException
            Handlers.errAssert("daqBoard", "Analog output error " & eX.ErrInfo.Value & ": " & eX.ErrInfo.Message)
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the scan and frees the buffer, resetting the span; most error paths call it, and so
    ''' does the Board setter before switching boards.
    ''' </summary>
    Private Sub eHalt()
        scanStop()
        scanDestroyBuffer()
    End Sub

    Sub New()
        Try
            Dim fRevision As Single = 5.41
            ' Declares the library revision and makes the library return error codes without
            ' printing or stopping, which is why every board call checks eStatus.Value.
            MccDaq.MccService.DeclareRevision(fRevision)
            MccDaq.MccService.ErrHandling(MccDaq.ErrorReporting.DontPrint, MccDaq.ErrorHandling.DontStop)
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
    End Sub

    Sub New(ByVal iBoard As Integer)
        Try
            Dim fRevision As Single = 5.41
            MccDaq.MccService.DeclareRevision(fRevision)
            MccDaq.MccService.ErrHandling(MccDaq.ErrorReporting.DontPrint, MccDaq.ErrorHandling.DontStop)
        Catch eX As System.Exception
            Handlers.errAssert("daqBoard", "Visual Basic runtime error: " & eX.Message)
            eHalt()
        End Try
        ' Made once errors come back as codes. A new object has no scan or buffer of its own, so
        ' the Board setter's halt, which would stop board 0, is not needed.
        omBoard = New MccDaq.MccBoard(iBoard)
    End Sub
End Class

End Namespace
