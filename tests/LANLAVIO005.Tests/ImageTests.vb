Imports LANLAVIO

Public Class ImageTests
    <Fact>
    Public Sub RgbAndYuvConvertBothWays()
        Dim bm As New Bitmap(2, 1)
        bm.SetPixel(0, 0, Color.White)
        bm.SetPixel(1, 0, Color.FromArgb(232, 106, 4))
        Dim rgb As New RGBImage(1, 1)
        rgb.FromBitmap(bm)
        Assert.Equal(2, rgb.Width)

        Dim yuv As YUVImage = rgb.ToYUV
        Assert.Equal({235, 128, 128}, {yuv.Y(0, 0), yuv.U(0, 0), yuv.V(0, 0)})
        Assert.Equal({130, 65, 190}, {yuv.Y(1, 0), yuv.U(1, 0), yuv.V(1, 0)})

        Dim back As Bitmap = yuv.ToRGB.ToBitmap
        Assert.Equal(Color.White.ToArgb, back.GetPixel(0, 0).ToArgb)
        Assert.Equal(0.0, rgb.Intensity(0, 0))
    End Sub

    <Fact>
    Public Sub ConversionsClampToTheByteRange()
        Dim yuv As New YUVImage(2, 1)
        yuv.Y(0, 0) = 255 : yuv.U(0, 0) = 255 : yuv.V(0, 0) = 255
        yuv.Y(1, 0) = 0 : yuv.U(1, 0) = 0 : yuv.V(1, 0) = 0
        Dim rgb As RGBImage = yuv.ToRGB
        Assert.Equal({255, 125, 255}, {rgb.R(0, 0), rgb.G(0, 0), rgb.B(0, 0)})
        Assert.Equal({0, 135, 0}, {rgb.R(1, 0), rgb.G(1, 0), rgb.B(1, 0)})

        Assert.Equal(CByte(255), ColorImage.Constrain(300))
        Assert.Equal(CByte(0), ColorImage.Constrain(-4))
        Assert.Equal(CByte(2), ColorImage.Constrain(2.5))
        Assert.Equal(CByte(4), ColorImage.Constrain(3.5))
        Assert.Equal(CByte(255), ColorImage.Translate(200, 100))
        Assert.Equal(CByte(50), ColorImage.Scale(100, 0.5))
    End Sub

    <Fact>
    Public Sub ResizingReallocatesThePixels()
        Dim rgb As New RGBImage(2, 2)
        rgb.R(1, 1) = 9
        rgb.Width = 3
        Assert.Equal(2, rgb.R.GetUpperBound(0))
        Assert.Equal(0, rgb.R(1, 1))
    End Sub
End Class
