''' <summary>
''' Abstract base for the per-pixel images: it holds the width and height and calls the derived
''' Resize from the constructor and from each property setter, so every size change reallocates the
''' channel arrays, which the shown subclasses do with ReDim and so clear. Constrain clamps a Double
''' to 0..255 and rounds through CByte, so 300 gives 255 and -4 gives 0; Translate adds and Scale
''' multiplies before clamping, as Scale(200, 1.5) = 300 gives 255. ToIntensityBitmap writes each
''' value as an equal grey with the first index as x, and FromArgb needs every value in 0..255.
''' </summary>
Public MustInherit Class ColorImage
    Protected imWidth As Int32 = 0                ' Width of the pixel map
    Protected imHeight As Int32 = 0               ' Height of the pixel map

    ' Constructor
    ' ***************************************************
    Public Sub New(ByVal iWidth As Int32, ByVal iHeight As Int32)
        imWidth = iWidth
        imHeight = iHeight
        Resize()
    End Sub

    ' Properties
    ' ***************************************************
    Public Property Width() As Int32
        Get
            Return imWidth
        End Get
        Set(ByVal Value As Int32)
            imWidth = Value
            Resize()
        End Set
    End Property

    Public Property Height() As Int32
        Get
            Return imHeight
        End Get
        Set(ByVal Value As Int32)
            imHeight = Value
            Resize()
        End Set
    End Property

    ' Methods
    ' ***************************************************
    Public Shared Function Constrain(ByVal dVal As Double) As Byte
        If dVal > 255 Then
            Return 255
        ElseIf dVal < 0 Then
            Return 0
        Else
            Return CByte(dVal)
        End If
    End Function

    Public Shared Function Translate(ByVal bColor As Byte, ByVal dOffset As Double) As Byte
        Return Constrain(bColor + dOffset)
    End Function

    Public Shared Function Scale(ByVal bColor As Byte, ByVal dOffset As Double) As Byte
        Return Constrain(bColor * dOffset)
    End Function

    Public Shared Function ToIntensityBitmap(ByVal yArray(,) As Int32) As Bitmap
        Dim bmRTn As New Bitmap(yArray.GetLength(0), yArray.GetLength(1))
        Dim X, Y As Int32

        For X = 0 To yArray.GetLength(0) - 1
            For Y = 0 To yArray.GetLength(1) - 1
                bmRTn.SetPixel(X, Y, Color.FromArgb(yArray(X, Y), yArray(X, Y), yArray(X, Y)))
            Next Y
        Next X

        Return bmRTn
    End Function

    Protected MustOverride Sub Resize()
End Class
