Imports telbeLor

''' <summary>
''' Reports Y, U and V statistics for a rectangle of a bitmap, to help set fuzzy colour ranges.
''' </summary>
Public Class ColorCalibrator
    ' Allows the user to obtain basic information on colors
    ' across users to help them calibrate their fuzzy colors.

    ' Variables
    ' *****************************************************
    ' Properties
    Public X1 As Int32             ' First x in the range
    Public Y1 As Int32             ' First y in the range
    Public X2 As Int32             ' Last x in the range
    Public Y2 As Int32             ' Last y in the range
    ' Private worker variables
    Private bmImage As Bitmap  ' Current image

    ' Constructor
    ' *****************************************************
    Public Sub New(ByRef bImage As Bitmap)
        bmImage = bImage      ' Set the working image file
    End Sub

    ' Methods
    ' *****************************************************
    Public Function ProcessSet() As String
        Dim cCur As Color      ' Current color
        Dim X As Int32             ' Pixel location
        Dim Y As Int32             ' Pixel location
        Dim i As Int32             ' Convenient counter
        Dim cArea As Int32         ' Current area in pixels
        Dim yUp As Integer()       ' Array of Y values
        Dim sUp As Integer()       ' Array of U values
        Dim brUp As Integer()      ' Array of V values
        Dim sLeft As Int32         ' Left boundary
        Dim sRight As Int32        ' Right boundary
        Dim [sTop] As Int32          ' Up boundary
        Dim sBottom As Int32       ' Bottom boundary
        Dim rTn As String              ' Return value
        Dim yBright As YUVImage    ' Current YUV color
        ' One 1x1 image is reused so that each pixel goes through the same ToYUV formula as full
        ' images.
        Dim rColor As New RGBImage(1, 1)   ' Current RGB color

        ' Get the relavant useful data
        If X1 <= X2 Then    ' Get the left/right boundaries
            sLeft = X1
            sRight = X2
        Else
            sLeft = X2
            sRight = X1
        End If
        If Y1 <= Y2 Then    ' Get the top/bottom boundaries
            [sTop] = Y1
            sBottom = Y2
        Else
            [sTop] = Y2
            sBottom = Y1
        End If
        ' Both ends are inclusive. For example, X from 2 to 4 and Y from 0 to 1 gives 3 * 2 = 6
        ' pixels.
        cArea = (sRight - sLeft + 1) * (sBottom - [sTop] + 1)
        ReDim yUp(cArea - 1)
        ReDim sUp(cArea - 1)
        ReDim brUp(cArea - 1)
        ' Loop through the selection and get the YUV colors
        For X = sLeft To sRight        ' Looping variables
            ' X is the outer loop, so the arrays are filled column by column and i ends equal to
            ' cArea.
            For Y = [sTop] To sBottom
                cCur = bmImage.GetPixel(X, Y)
                rColor.R(0, 0) = cCur.R
                rColor.G(0, 0) = cCur.G
                rColor.B(0, 0) = cCur.B
                ' Each call allocates a new 1x1 YUVImage.
                yBright = rColor.ToYUV
                yUp(i) = yBright.Y(0, 0)               ' Set the Y value
                sUp(i) = yBright.U(0, 0)               ' Set the U value
                brUp(i) = yBright.V(0, 0)               ' Set the V value
                i += 1
            Next Y
        Next X

        rTn = "Coordinates:   (" & sLeft & ", " & [sTop] _
        & ") to (" & sRight & ", " & sBottom & ")" & vbNewLine & vbNewLine
        ' YUV Stats
        rTn += "Stat:   (Y, U, V)" & vbNewLine
        rTn += "Mean:   (" & Format(Basic.Average(yUp), "0.00") _
        & ", " & Format(Basic.Average(sUp), "0.00") _
        & ", " & Format(Basic.Average(brUp), "0.00") & ")" & vbNewLine
        rTn += "StDev:  (" & Format(Basic.StandardDeviation(yUp), "0.00") _
        & ", " & Format(Basic.StandardDeviation(sUp), "0.00") _
        & ", " & Format(Basic.StandardDeviation(brUp), "0.00") & ")" & vbNewLine
        ' The median is the middle of each channel once sorted.
        Basic.QuickSort(yUp)
        Basic.QuickSort(sUp)
        Basic.QuickSort(brUp)
        rTn += "Median: (" & Format(yUp(cArea \ 2), "0.00") _
        & ", " & Format(sUp(cArea \ 2), "0.00") _
        & ", " & Format(brUp(cArea \ 2), "0.00") & ")" & vbNewLine
        Return rTn
    End Function
End Class
