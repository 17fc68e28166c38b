Imports System
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports LANLAVIO

''' <summary>
''' Hosts a capture child window inside pctAVI. While active, each timer tick checks that the image
''' is visible and still changing.
''' </summary>
<ToolboxBitmap(GetType(ColorDialog))> Public Class AVICapControl
  Implements LANLAVIO.selreLin.iGenerator

  Private Const WS_CHILD As Integer = &H40000000
  Private Const WS_VISIBLE As Integer = &H10000000
  ''' <summary>
  ''' Capture messages are offsets from WM_USER (&amp;H400). For example, WM_CAP_DRIVER_CONNECT =
  ''' &amp;H400 + 10 = &amp;H40A.
  ''' </summary>
  Private Const WM_CAP As Short = &H400S
  Private Const WM_CAP_DRIVER_CONNECT As Integer = WM_CAP + 10
  Private Const WM_CAP_DRIVER_DISCONNECT As Integer = WM_CAP + 11
  Private Const WM_CAP_DRIVER_GET_NAME As Integer = WM_CAP + 12
  Private Const WM_CAP_DRIVER_GET_VERSION As Integer = WM_CAP + 13
  Private Const WM_CAP_DRIVER_GET_CAPS As Integer = WM_CAP + 14
  Private Const WM_CAP_SET_CALLBACK_ERROR As Integer = WM_CAP + 2
  Private Const WM_CAP_SET_CALLBACK_STATUS As Integer = WM_CAP + 3
  Private Const WM_CAP_EDIT_COPY As Integer = WM_CAP + 30
  Private Const WM_CAP_SET_PREVIEW As Integer = WM_CAP + 50
  Private Const WM_CAP_SET_PREVIEWRATE As Integer = WM_CAP + 52
  Private Const WM_CAP_SET_SCALE As Integer = WM_CAP + 53
  Private Const WM_CAP_DLG_VIDEOFORMAT As Integer = WM_CAP + 41
  Private Const WM_CAP_DLG_VIDEOSOURCE As Integer = WM_CAP + 42
  Private Const WM_CAP_DLG_VIDEOCOMPRESSION As Integer = WM_CAP + 46

  'switchSetWindowPos() convids for windows position...
  Private Const HWND_TOP As Integer = 0
   Private Const HWND_BOTTOM As Integer = 1
   Private Const HWND_NOTOPMOST As Integer = -2
  Private Const HWND_TOPMOST As Integer = -1

  'flags for Window sizing
  Private Const SWP_FRAMECHANGED As Integer = &H20       ' The frame changed: send WM_NCCALCSIZE
   Private Const SWP_DRAWFRAME As Integer = SWP_FRAMECHANGED
   Private Const SWP_HIDEWINDOW As Integer = &H80
   Private Const SWP_NOACTIVATE As Integer = &H10
   Private Const SWP_NOCOPYBITS As Integer = &H100
   Private Const SWP_NOMOVE As Integer = &H2
   Private Const SWP_NOOWNERZORDER As Integer = &H200     '  Don't do owner Z ordering
   Private Const SWP_NOREDRAW As Integer = &H8
   Private Const SWP_NOREPOSITION As Integer = SWP_NOOWNERZORDER
   Private Const SWP_NOSIZE As Integer = &H1
   Private Const SWP_NOZORDER As Integer = &H4
   Private Const SWP_SHOWWINDOW As Integer = &H40

   'Cameras status message.
   Private Const IDS_CAP_STAT_LIVE_MODE As Integer = 500
   'video preview fix
   Private Const SRCCOPY As Integer = &HCC0020

   'cameras checksum
   Private Const CAMERA_CHECKSUM As Integer = &H48CB
   ''' <summary>
   ''' Created with the instance, before the constructor body runs, so New can already report state.
   ''' </summary>
   Private omHandlers As New LANLAVIO.selreLin.HandlerCollection

   'Casts the "capCreateCaptureWindowA" found in "AVICAP32.DLL" to something "VB.NET" can understand.
   Private Declare Function capCreateCaptureWindowA Lib "avicap32.dll" _
      (ByVal sWindowName As String, ByVal iStyle As Integer, ByVal iX As Integer, ByVal iY As Integer, _
      ByVal iWidth As Integer, ByVal iHeight As Short, ByVal hWndParent As Integer, ByVal iID As Integer) As Integer

   'Fills a string with the value of the driver name, version, and string
   Private Declare Function capGetDriverDescriptionA Lib "avicap32.dll" (ByVal iDriver As Short, _
      ByVal sName As String, ByVal iName As Integer, ByVal sVer As String, ByVal iVer As Integer) As Boolean

   'This is needed to send message to the CreateWindow... so we will get data from it.
   Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
      (ByVal iHWnd As Integer, ByVal iMsg As Integer, ByVal iParam As Integer, ByVal lParam As Integer) As Integer

   'Variant used in readiing the capStatusCallback
   Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
      (ByVal iHWnd As Integer, ByVal iMsg As Integer, ByVal wParam As Short, ByVal oProcD As cameraStatusDelegate) As Integer

   'Variant used in reading the capErrorCallback
   Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
      (ByVal iHWnd As Integer, ByVal iMsg As Integer, ByVal wParam As Short, ByVal oProcD As cameraErrorDelegate) As Integer

   'Sets the size of the created window
   Private Declare Function SetWindowPos Lib "user32" (ByVal iHWnd As Integer, ByVal iWndInsertAfter As Integer, _
      ByVal iX As Integer, ByVal iY As Integer, ByVal iCX As Integer, ByVal iCY As Integer, ByVal iFlags As Integer) As Integer

   'Releases the capture window, so the computers memory is not used.
   Private Declare Function DestroyWindow Lib "user32" (ByVal iHWnd As Integer) As Boolean

   'Copies strings (not in use)
   Private Declare Function lStrCpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpString1 As Integer, ByVal lpString2 As Integer) As Integer

   'Copies strings
   Private Declare Function lStrCpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpString1 As String, ByVal lpString2 As String) As Integer

   'two procedures used in getting the current image from the camera.
   Private Declare Auto Function BitBlt Lib "gdi32.dll" Alias "BitBlt" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
   Private Declare Auto Function GetPixel Lib "gdi32" Alias "GetPixel" (ByVal hDC As IntPtr, ByVal iX As Integer, ByVal iY As Integer) As Integer

   Private smDevice As String = ""
   ''' <summary>
   ''' These sizes are used when autoScale is off. They match the 640x480 window that Connect
   ''' creates.
   ''' </summary>
   Private igXScale As Integer = 640
   Private igYScale As Integer = 480
   Private igXOffset As Integer = 0
   Private igYOffset As Integer = 0
   ''' <summary>
   ''' Handle of the capture window. It is 0 until Connect first runs.
   ''' </summary>
   Private imHWnd As Integer
   Private bmAutoScale As Boolean = True
   ''' <summary>
   ''' Starts at 0, so the first sampled image with a nonzero checksum counts as a change.
   ''' </summary>
   Private lmImgChecksum As Long = 0
   Private imImgChecks As Integer = 0
   Private smID As String = "AVI Capture Control"

   'keeps the callbacks alive while the capture window uses them
   Private omStatusCallback As cameraStatusDelegate
   Private omErrorCallback As cameraErrorDelegate


   ''' <summary>
   ''' The initial state is a Fault in olive until a connect succeeds.
   ''' </summary>
   Public Sub New()
      MyBase.New()

      'This call is required by the Windows.Forms Form Designer.
      InitializeComponent()

      'Add any initialization after the InitializeComponent() call

      'Inform the user that the device is initializing.
      Handlers.State.Change(ID, selreLin.State.Fault, Color.Olive, "Device is initializing...")
   End Sub
   Public Property ID() As String Implements LANLAVIO.selreLin.iGenerator.ID
      Get
         Return smID
      End Get
      Set(ByVal Value As String)
         smID = Value
      End Set
   End Property
   Public ReadOnly Property Handlers() As LANLAVIO.selreLin.HandlerCollection Implements LANLAVIO.selreLin.iGenerator.Handlers
      Get
         Return omHandlers
      End Get
   End Property
   Public Function Devices() As Hashtable
      Dim bExist As Boolean
      ' Preallocated buffers that the ANSI call writes into. The buffer sizes are passed as 255.
      Dim sName As String = Space(255)
      Dim sVer As String = Space(255)
      Dim iDriver As Integer = 0
      Dim sCleanName As String
      Dim iCounter As Integer
      Dim oDevices As New Hashtable()

      'Get the name, and version of each device
      Try
         ' Indices are probed from 0 upward. The loop stops at the first index with no driver
         ' description, so no later indices are checked.
         Do
            bExist = capGetDriverDescriptionA(iDriver, sName, 255, sVer, 255)

            If bExist Then
               ' The driver fills the space-padded buffer with a null-terminated name. For "USB
               ' Cam" followed by Chr(0), iCounter stops at 8 and Mid keeps 7 characters. If there
               ' is no null, iCounter ends at 256 and all 255 characters are kept.
               For iCounter = 1 To sName.Length
                  If Asc(Mid(sName, iCounter, 1)) = 0 Then Exit For
               Next
               sCleanName = Mid(sName, 1, iCounter - 1)
               ' Hashtable.Add throws on a duplicate key. Two drivers with the same trimmed name
               ' therefore fall into the Catch, and the result is an empty table.
               oDevices.Add(sCleanName.Trim, iDriver)
            End If

            iDriver = iDriver + 1
         Loop While bExist = True

         Devices = oDevices

      Catch xpt As Exception
         ' There was an error initializing the list of video capture devices
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Error initializing video capture devices: " & xpt.Message)
         Devices = New Hashtable()
      End Try
   End Function
   Public ReadOnly Property Device() As String
      Get
         Device = smDevice
      End Get
   End Property
   '+---------------------------------------------------------------------------
   'Name: showVideoFormatDialog
   'Inputs: none
   'Returns: none
   'Process: display the built-in video format dialog
   '+---------------------------------------------------------------------------
   Public Sub showVideoFormatDialog()

      If Not Active Then
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot show video format dialog for an inactive video capture device.")
         Exit Sub
      End If

      ' The dialogs are messages to the capture window, so they need an active connection.
      SendMessage(imHWnd, WM_CAP_DLG_VIDEOFORMAT, 0, 0)

   End Sub
   '+---------------------------------------------------------------------------
   'Name: scanPicture()
   'Inputs: The Bitmap to be anaylized
   'Returns: Long (the check sum)
   'Process: Using the size of a square bitmap, 
   '         sample the pixel's color on an
   '         array of pixels along a diagonal
   '         from TLC to BRC.  returns a check sum
   '+---------------------------------------------------------------------------
   Private Function scanPicture(ByVal bCur As Bitmap) As Long
      Dim iItem As Integer, iSize As Integer, iX As Integer, iY As Integer
      Dim oColor As Color, lChksum As Long = 0

      ' iSize is the larger dimension, so the diagonal gets one sample per column or row along the
      ' longer side.
      If bCur.Width > bCur.Height Then
         iSize = bCur.Width
      Else
         iSize = bCur.Height
      End If

      lChksum = 0

      For iItem = 0 To iSize - 1
         ' VB's / is floating division, so iItem / iSize lies in [0, 1) and the indices stay
         ' inside the bitmap. For 640x480 and iItem 320, this gives x = 320 and y = floor(0.5 *
         ' 480) = 240.
         iX = Math.Floor(iItem / iSize * bCur.Width)
         iY = Math.Floor(iItem / iSize * bCur.Height)
         oColor = bCur.GetPixel(iX, iY)
         ' Each sample adds at most 765. The sum is a Long, so even very large bitmaps do not
         ' overflow.
         lChksum = lChksum + oColor.R
         lChksum = lChksum + oColor.G
         lChksum = lChksum + oColor.B
      Next

      Return lChksum
   End Function
   '+---------------------------------------------------------------------------
   'Genaric Subroutine used to Make a Bitmap out of VideoCapture.
   'Doesn't Work on Full Screen.
   '+---------------------------------------------------------------------------
   Public Function ToBitmap() As Bitmap
      Dim nWidth As Integer
      Dim nHeight As Integer
      Dim Temp As Bitmap
      Dim GFX As Graphics
      Dim hDC As IntPtr

      '  Find the picture height, width, and create an empty Bitmap
      nWidth = Me.Width
      nHeight = Me.Height
      GFX = Me.CreateGraphics
      Temp = New Bitmap(nWidth, nHeight, GFX)

      '  Create a graphics object from the blank bitmap
      Dim canvas As Graphics = Graphics.FromImage(Temp)

      Dim hdcParam2 As IntPtr = GFX.GetHdc
      hDC = canvas.GetHdc
      ' Copies whatever is drawn on screen in the control's area, including the capture child
      ' window. The result therefore depends on the image being visible, which is what the timer
      ' check relies on.
      BitBlt(hDC, 0, 0, nWidth, nHeight, hdcParam2, 0, 0, SRCCOPY)
      ' The caller owns the returned clone and must dispose it. The timer handler does this on
      ' every exit path.
      Dim Final As Bitmap = CType(Temp.Clone, Bitmap)
      Temp.Dispose()
      GFX.ReleaseHdc(hdcParam2)
      canvas.ReleaseHdc(hDC)
      GFX.Dispose()
      canvas.Dispose()

      Return Final
   End Function
   '+---------------------------------------------------------------------------
   'Name: showVideoSourceDialog
   'Inputs: none
   'Returns: none
   'Process: display the built-in video source
   '         dialog
   '+---------------------------------------------------------------------------
   Public Sub showVideoSourceDialog()

      If Not Active Then
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot show video source dialog for an inactive video capture device.")
         Exit Sub
      End If

      SendMessage(imHWnd, WM_CAP_DLG_VIDEOSOURCE, 0, 0)

   End Sub
   '+---------------------------------------------------------------------------
   'Name: showVideoCompressionDialog
   'Inputs: none
   'Returns: none
   'Process: display the built-in video compression
   '         dialog
   '+---------------------------------------------------------------------------
   Public Sub showVideoCompressionDialog()

      If Not Active Then
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot show video compression dialog for an inactive video capture device.")
         Exit Sub
      End If

      SendMessage(imHWnd, WM_CAP_DLG_VIDEOCOMPRESSION, 0, 0)

   End Sub
   '+---------------------------------------------------------------------------
   'Name: setDevice
   'Inputs: See Below
   'Returns: none
   'Process: assign the capture device to use
   '         sValue   String  the name of the device
   '+---------------------------------------------------------------------------
   Public Sub setDevice(ByVal sValue As String)

      ' Disconnect looks up the driver index by smDevice, so the device cannot be changed while
      ' connected.
      If Active Then
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot change video capture device while video capture is active.")
         Exit Sub
      End If

      ' Devices enumerates the drivers again on every call. Any enumeration failure yields an
      ' empty table, and the name is then reported as not existing.
      If Devices.Contains(sValue) Then
         smDevice = sValue
      Else
         ' The requested capture device doesn't appear in the list of devices
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "The video capture device [" & sValue & "] does not exist.")
      End If

   End Sub
   '+---------------------------------------------------------------------------
   'Name: Active
   'Returns: Boolean
   'Process: returns if the video display is active
   '+---------------------------------------------------------------------------
   Public ReadOnly Property Active() As Boolean
      Get
         ' There is no separate connected flag. A failed Connect leaves the timer off, so Active
         ' stays False.
         Active = tmrActive.Enabled
      End Get
   End Property
   '+---------------------------------------------------------------------------
   'Name: verInterval
   'Returns: Double
   'Process: gets/sets the verification interval.
   '+---------------------------------------------------------------------------
   Public Property verInterval() As Double
      Get
         ' The interval of the connection verification
         verInterval = tmrActive.Interval
      End Get
      Set(ByVal Value As Double)
         ' The interval is in milliseconds. It also sets the time shown in the static-image
         ' warning.
         tmrActive.Interval = Value
      End Set
   End Property
   '+---------------------------------------------------------------------------
   'Name: xScale
   'Returns: Integer
   'Process: gets/sets the scale of the control.
   '+---------------------------------------------------------------------------
   Public Property xScale() As Integer
      Get
         ' The scale of the control
         If autoScale Then
            ' With autoScale on, the stored scale is ignored and the control's own size is
            ' returned. The offsets then read as 0.
            xScale = Me.Width
         Else
            xScale = igXScale
         End If
      End Get
      Set(ByVal Value As Integer)
         ' The scale and offset are only applied in Connect, so changes are refused while capture
         ' is active.
         If Active Then
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot change property while video capture is active.")
            Exit Property
         End If

         igXScale = Value
      End Set
   End Property
   '+---------------------------------------------------------------------------
   'Name: yScale
   'Returns: Integer
   'Process: gets/sets the scale of the control.
   '+---------------------------------------------------------------------------
   Public Property yScale() As Integer
      Get
         ' The scale of the control
         If autoScale Then
            yScale = Me.Height
         Else
            yScale = igYScale
         End If
      End Get
      Set(ByVal Value As Integer)
         If Active Then
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot change property while video capture is active.")
            Exit Property
         End If

         igYScale = Value
      End Set
   End Property
   '+---------------------------------------------------------------------------
   'Name: xOffset
   'Returns: Integer
   'Process: gets/sets the scale of the control.
   '+---------------------------------------------------------------------------
   Public Property xOffset() As Integer
      Get
         ' The offset of the control
         If autoScale Then
            xOffset = 0
         Else
            xOffset = igXOffset
         End If
      End Get
      Set(ByVal Value As Integer)
         If Active Then
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot change property while video capture is active.")
            Exit Property
         End If

         igXOffset = Value
      End Set
   End Property
   '+---------------------------------------------------------------------------
   'Name: yOffset
   'Returns: Integer
   'Process: gets/sets the scale of the control.
   '+---------------------------------------------------------------------------
   Public Property yOffset() As Integer
      Get
         ' The offset of the control
         If autoScale Then
            yOffset = 0
         Else
            yOffset = igYOffset
         End If
      End Get
      Set(ByVal Value As Integer)
         If Active Then
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot change property while video capture is active.")
            Exit Property
         End If

         igYOffset = Value
      End Set
   End Property
   '+---------------------------------------------------------------------------
   'Name: autoScale
   'Returns: Boolean
   'Process: gets/sets the auto-scaling of the control
   '+---------------------------------------------------------------------------
   Public Property autoScale() As Boolean
      Get
         ' The boolean autoScale value
         autoScale = bmAutoScale
      End Get
      Set(ByVal Value As Boolean)
         If Active Then
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Cannot change property while video capture is active.")
            Exit Property
         End If

         bmAutoScale = Value
      End Set
   End Property
   '+---------------------------------------------------------------------------
   'Name: Connect
   'Inputs: none
   'Returns: none
   'Process: connect to a capture device
   '+---------------------------------------------------------------------------
   Public Sub Connect()
      Dim iDriver As Integer, iX As Integer, iY As Integer

      Try
         ' A name missing from the table yields Nothing, which converts to driver index 0. The
         ' default empty device name therefore connects to driver 0.
         iDriver = Devices.Item(smDevice)

         ' Integer division centres the window, then applies the offset. For example, a 416-wide
         ' control with autoScale off and xScale 640 gives (416 - 640) \ 2 = -112 before the
         ' offset.
         iX = (Me.Width - xScale) \ 2 + xOffset
         iY = (Me.Height - yScale) \ 2 + yOffset

         ' The capture window is a child of pctAVI and is created at 640x480. SetWindowPos resizes
         ' it to xScale by yScale after a successful connect.
         imHWnd = capCreateCaptureWindowA(Me.Text, WS_VISIBLE Or WS_CHILD, iX, iY, 640, 480, pctAVI.Handle.ToInt32, 0)

         '****************************************************

         omStatusCallback = New cameraStatusDelegate(AddressOf cameraStatus)
         omErrorCallback = New cameraErrorDelegate(AddressOf cameraError)
         SendMessage(imHWnd, WM_CAP_SET_CALLBACK_STATUS, 0, omStatusCallback)
         SendMessage(imHWnd, WM_CAP_SET_CALLBACK_ERROR, 0, omErrorCallback)

       '****************************************************
        If SendMessage(imHWnd, WM_CAP_DRIVER_CONNECT, iDriver, 0) Then
            'Preview gets images from the camera
            SendMessage(imHWnd, WM_CAP_SET_SCALE, 1, 0)
            SendMessage(imHWnd, WM_CAP_SET_PREVIEWRATE, 30, 0)
            SendMessage(imHWnd, WM_CAP_SET_PREVIEW, 1, 0)
            SendMessage(imHWnd, WM_CAP_SET_SCALE, 1, 0)

            ' Active is simply the timer's Enabled state. Enabling it here is what locks the
            ' scale, offset and device setters.
            tmrActive.Enabled = True

            Handlers.State.Change(ID, selreLin.State.Nominal, Color.DarkGreen, "Camera communications active.")

            ' Fit the Image to the Size of the Control
            SetWindowPos(imHWnd, HWND_BOTTOM, 0, 0, xScale, yScale, SWP_NOMOVE)
         Else
            ' Unable to establish a connection to the capture device
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Attempt to open a connection to video capture device [" & smDevice & "] failed.")
            'If we can't connect, get rid of window
            DestroyWindow(imHWnd)
         End If
    
      Catch xpt As Exception
         ' There was an error connecting to a capture device
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Error attempting to open a connection to video capture device [" & smDevice & "]: " & xpt.Message)
      End Try
   End Sub
   '+---------------------------------------------------------------------------
   'Name: Disconnect
   'Inputs: none
   'Returns: none
   'Process: disconnect from a capture device
   '+---------------------------------------------------------------------------
   Public Sub Disconnect()
      Dim iDriver As Integer

      Try
         iDriver = Devices.Item(smDevice)
         ' The driver is disconnected before its window is destroyed. The timer is turned off
         ' last, which ends Active.
         SendMessage(imHWnd, WM_CAP_DRIVER_DISCONNECT, iDriver, 0)
         DestroyWindow(imHWnd)
         tmrActive.Enabled = False

         ' A deliberate disconnect is still reported as a Fault state.
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "The vision window has been software disconnected from the camera.")

      Catch xpt As Exception
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Error attempting to close a connection to video capture device [" & smDevice & "]: " & xpt.Message)
      End Try
   End Sub

#Region "Camera callback delegates"
   ''' <summary>
   ''' Both signatures must match the Integer-based SendMessage overloads used to register them. The
   ''' handlers never assign a result, so they return 0.
   ''' </summary>
   Private Delegate Function cameraStatusDelegate(ByVal iHWnd As Integer, ByVal iID As Integer, ByVal ipstrStatusText As Integer) As Integer
   Private Delegate Function cameraErrorDelegate(ByVal iHWnd As Integer, ByVal iID As Integer, ByVal ipstrStatusText As Integer) As Integer
#End Region

#Region "camera reporting on wait states"
   '+---------------------------------------------------------------------------
   Private Function cameraStatus(ByVal iHWnd As Integer, ByVal iID As Integer, ByVal ipstrStatusText As Integer) As Integer
      'Needed for CameraError Function
      If iID = 0 Then
         '(do nothing?)
      Else
         Dim ptr As IntPtr
         Dim sStat As String

         ' The status text arrives as a pointer to a null-terminated ANSI string, passed as a
         ' 32-bit Integer.
         ptr = New IntPtr(ipstrStatusText)
         sStat = Marshal.PtrToStringAnsi(ptr)
         ' Only the live-mode status changes the state to Nominal. All other IDs go to debug text
         ' only.
         If iID = IDS_CAP_STAT_LIVE_MODE Then
            Handlers.State.Change(ID, selreLin.State.Nominal, Color.DarkGreen, sStat)
         Else
            Handlers.debugText("Status message " & iID & ": " & sStat)
         End If
      End If
   End Function
   '+---------------------------------------------------------------------------
   Private Function cameraError(ByVal iHWnd As Integer, ByVal iID As Integer, ByVal ipstrStatusText As Integer) As Integer
      Dim ptr As IntPtr
      Dim sStat As String

      ptr = New IntPtr(ipstrStatusText)
      sStat = Marshal.PtrToStringAnsi(ptr)
      Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Error " & iID & ": " & sStat)
   End Function
#End Region
   Protected Overrides Sub OnResize(ByVal eX As System.EventArgs)
      MyBase.OnResize(eX)

      ' Resizing follows the control only while active with autoScale on. SWP_NOMOVE keeps the
      ' centred position, and SWP_NOZORDER keeps the stacking set in Connect.
      If Active And autoScale Then SetWindowPos(imHWnd, HWND_BOTTOM, 0, 0, Me.Width, Me.Height, SWP_NOMOVE Or SWP_NOZORDER)

   End Sub
   ''' <summary>
   ''' SynchronizingObject is set to Me, so this handler runs on the control's UI thread. That lets
   ''' it call CreateGraphics and the handlers directly.
   ''' </summary>
   Private Sub tmrActive_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrActive.Elapsed
      Dim bCur As Bitmap
      Dim lChksum As Long = 0
      Dim oColor As Color
      Dim iX As Integer

      bCur = ToBitmap()

      ' The loop below reads up to pixel (31,31), so any image narrower or shorter than 32 pixels
      ' is rejected before sampling. Exactly 32 is accepted.
      If bCur.Width < 32 Or bCur.Height < 32 Then
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "Camera image window must have a width and height creater than 32 pixels.")
         bCur.Dispose()
         Exit Sub
      End If

      ' Samples the diagonal pixels (0,0) to (31,31) and adds up R, G and B for each. The largest
      ' possible sum is 32 * 3 * 255 = 24480.
      For iX = 0 To 31
         oColor = bCur.GetPixel(iX, iX)
         lChksum = lChksum + oColor.R
         lChksum = lChksum + oColor.G
         lChksum = lChksum + oColor.B
      Next

      ' The 32 sampled pixels must sum to exactly CAMERA_CHECKSUM. Any other sum is reported as
      ' the image not being visible, and the static-image check below is skipped for this tick.
      If lChksum <> CAMERA_CHECKSUM Then
         Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "The camera image is not visible on the screen. To store images, the camera image must be visible.")
         bCur.Dispose()
         Exit Sub
      End If

      lChksum = scanPicture(bCur)

      bCur.Dispose()

      ' An unchanged checksum counts as a static tick. Any change resets the counter and stores
      ' the new checksum as the baseline.
      If lChksum = lmImgChecksum Then
         imImgChecks = imImgChecks + 1
         ' The warning starts on the 4th consecutive unchanged tick and repeats on every tick
         ' after that until the image changes.
         If imImgChecks > 3 Then
            ' Elapsed static time is the interval times the count. For example, 1000 ms * 4 / 1000
            ' gives "4.0".
            Dim sSec As String = Format(tmrActive.Interval * imImgChecks / 1000, "0.0")
            Handlers.State.Change(ID, selreLin.State.Fault, Color.DarkRed, "The visible camera image has been static for " & sSec & " seconds. This may be caused by a malfunctioning camera.")
         End If
      Else
         imImgChecks = 0
         lmImgChecksum = lChksum
         If Active Then Handlers.State.Change(ID, selreLin.State.Nominal, Color.DarkGreen, "Camera is active and transmitting images.")
      End If
   End Sub
   Private Sub pctAVI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pctAVI.Click
      If Active Then
         Disconnect()
      Else
         Connect()
      End If
   End Sub
End Class
