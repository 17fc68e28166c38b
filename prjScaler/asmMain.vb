Option Strict On
Option Explicit On 

Imports System.Runtime.InteropServices 'needed for pointer functions.

Public Module asmMain

    ''' <summary>
    ''' Pixels are copied with GDI BitBlt between the device contexts of the control and the new
    ''' bitmap; &amp;HCC0020 is the plain copy raster operation.
    ''' </summary>
    Private Declare Auto Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, _
            ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, _
            ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, _
            ByVal nYSrc As Integer, ByVal dwRop As Integer) As Boolean
    'this function snapshots the pictureobjects' canvas and returns a bitmap
    'of the same size and quality. Useful when programming interactivly.
    '------------------------------------------------------------
    Public Function ToBitmap(ByVal pctBox As PictureBox) As Bitmap
        Dim bmScreenshot As Bitmap 'bitmap to store snapshot.
        Dim gfxScreenshot, gfxImage As Graphics 'graphic objects to hold copies.

        '---------------------------
        Dim iWidth As Integer 'width of object.
        Dim iHeight As Integer 'height of object.
        '---------------------------

        Dim hSDC As IntPtr 'screen device context.
        Dim hDDC As IntPtr 'destination device context.

        'get the relevant parameters
        iWidth = pctBox.Width
        iHeight = pctBox.Height

        ' This reads what the control currently shows on screen, so a stretched image comes back
        ' at the control's size, not at the image's own size.
        gfxScreenshot = pctBox.CreateGraphics() 'create a graphics object from the target
        'initialize
        bmScreenshot = New Bitmap(iWidth, iHeight, gfxScreenshot)
        gfxImage = Graphics.FromImage(bmScreenshot)

        'get the handle device context
        hSDC = gfxScreenshot.GetHdc()
        ' While these handles are held, neither Graphics may be used for drawing.
        hDDC = gfxImage.GetHdc()

        'copy the screen to the targer canvas.
        BitBlt(hDDC, 0, 0, iWidth, iHeight, hSDC, 0, 0, _
        &HCC0020)

        ' Each handle goes back to the Graphics that issued it, before that Graphics is disposed
        ' and before the bitmap is read, so the copied pixels are in it.
        gfxScreenshot.ReleaseHdc(hSDC)
        gfxImage.ReleaseHdc(hDDC)
        gfxScreenshot.Dispose() : gfxImage.Dispose()

        'clone the bitmap cause we'dll be discarding it when we dipose of the graphic
        Dim bmOutput As Bitmap = CType(bmScreenshot.Clone(), Bitmap)

        'cleanup all of the used objects.
        bmScreenshot.Dispose()

        Return bmOutput 'return the object.
    End Function
End Module
