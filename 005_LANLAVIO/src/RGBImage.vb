''' <summary>
''' Holds red, green and blue as Int32 arrays indexed (x, y), reallocated by Resize. FromBitmap sets
''' the size fields directly and calls Resize once, then copies each pixel's channels from the
''' bitmap. Intensity is one minus the channel sum over 765, so white gives 0 and black gives 1.
''' ToYUV uses integer fixed-point weights scaled by 256, where adding 128 rounds and the shift
''' divides, then offsets Y by 16 and centres U and V on 128; for white, ((220 * 255 + 128) &gt;&gt;
''' 8) + 16 = 219 + 16 = 235. Constrain clamps each result. ToBitmap passes the channels to
''' FromArgb, which needs each in 0..255.
''' </summary>
Public Class RGBImage
    Inherits ColorImage
    ' Arrays to hold color values
    Public R(,) As Int32 ' Redness
    Public G(,) As Int32 ' Greenness
    Public B(,) As Int32 ' Blueness

    ' Constructors
    ' ***************************************************
    Public Sub New(ByVal iWidth As Int32, ByVal iHeight As Int32)
        MyBase.New(iWidth, iHeight)
    End Sub

    ' Methods
    ' ***************************************************
    Protected Overrides Sub Resize()
        ReDim R(imWidth - 1, imHeight - 1)
        ReDim G(imWidth - 1, imHeight - 1)
        ReDim B(imWidth - 1, imHeight - 1)
    End Sub

    Public Function Intensity(ByVal I As Int32, ByVal J As Int32) As Double
        Return 1 - ((R(I, J) + G(I, J) + B(I, J)) / 765)
    End Function

    Public Sub FromBitmap(ByRef bImg As Bitmap)
        Dim X, Y As Int32

        ' Get the image manually
        imWidth = bImg.Width
        imHeight = bImg.Height
        Resize()
        For X = 0 To Width - 1
            For Y = 0 To Height - 1
                R(X, Y) = bImg.GetPixel(X, Y).R
                G(X, Y) = bImg.GetPixel(X, Y).G
                B(X, Y) = bImg.GetPixel(X, Y).B
            Next Y
        Next X
    End Sub

    Public Function ToYUV() As YUVImage
        Dim X, Y As Int32
        Dim yImg As New YUVImage(Width, Height)

        ' Manual YUV conversion
        For X = 0 To Width - 1
            For Y = 0 To Height - 1
                yImg.Y(X, Y) = Constrain(((66 * R(X, Y) + 129 * G(X, Y) + 25 * B(X, Y) + 128) >> 8) + 16)
                yImg.U(X, Y) = Constrain(((-38 * R(X, Y) - 74 * G(X, Y) + 112 * B(X, Y) + 128) >> 8) + 128)
                yImg.V(X, Y) = Constrain(((112 * R(X, Y) - 94 * G(X, Y) - 18 * B(X, Y) + 128) >> 8) + 128)
            Next Y
        Next X

        Return yImg
    End Function

    Public Function ToBitmap() As Bitmap
        Dim rTn As New Bitmap(Width, Height)
        Dim X, Y As Int32

        For X = 0 To Width - 1
            For Y = 0 To Height - 1
                rTn.SetPixel(X, Y, Color.FromArgb(R(X, Y), G(X, Y), B(X, Y)))
            Next Y
        Next X
        Return rTn
    End Function
End Class
