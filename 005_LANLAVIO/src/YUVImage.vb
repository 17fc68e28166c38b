Imports telbeLor

Public Class YUVImage
    Inherits ColorImage
    ' Arrays to hold color values
    Public Y(,) As Int32 ' Brightness
    Public U(,) As Int32 ' Blueness
    Public V(,) As Int32 ' Redness

    ' Constructors
    ' ***************************************************
    Public Sub New(ByVal iWidth As Int32, ByVal iHeight As Int32)
        MyBase.New(iWidth, iHeight)
    End Sub

    ' Methods
    ' ***************************************************
    Protected Overrides Sub Resize()
        ' Resize the image data array
        ReDim Y(imWidth - 1, imHeight - 1)
        ReDim U(imWidth - 1, imHeight - 1)
        ReDim V(imWidth - 1, imHeight - 1)
    End Sub

    ' Convert each pixel from its YUV to RGB value
    Public Function ToRGB() As RGBImage
        Dim X, Y As Int32
        Dim rgbImage As New RGBImage(Width, Height)

        For X = 0 To Width - 1
            For Y = 0 To Height - 1
                ' The inverse of RGBImage.ToYUV: Y runs from 16 to 235 and U and V are stored with
                ' 128 as zero, so each is re-centred and scaled back to the full range.
                ' Constrain clamps each channel to 0..255, so out-of-gamut combinations saturate
                ' rather than wrap.
                rgbImage.R(X, Y) = Constrain(1.164 * (Me.Y(X, Y) - 16) + (1.596 * (Me.V(X, Y) - 128)))
                rgbImage.G(X, Y) = Constrain(1.164 * (Me.Y(X, Y) - 16) - (0.391 * (Me.U(X, Y) - 128)) - (0.813 * (Me.V(X, Y) - 128)))
                rgbImage.B(X, Y) = Constrain(1.164 * (Me.Y(X, Y) - 16) + (2.018 * (Me.U(X, Y) - 128)))
            Next Y
        Next X

        Return rgbImage
    End Function

End Class
