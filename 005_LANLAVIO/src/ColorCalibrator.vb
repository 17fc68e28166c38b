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
        Dim iArea As Int32         ' Current area in pixels
        Dim iYValues As Integer() ' Array of Y values
        Dim iUValues As Integer() ' Array of U values
        Dim iVValues As Integer() ' Array of V values
        Dim iLeft As Int32         ' Left boundary
        Dim iRight As Int32        ' Right boundary
        Dim iTop As Int32          ' Up boundary
        Dim iBottom As Int32       ' Bottom boundary
        Dim rTn As String              ' Return value
        Dim yColor As YUVImage     ' Current YUV color
        ' One 1x1 image is reused so that each pixel goes through the same ToYUV formula as full
        ' images.
        Dim rColor As New RGBImage(1, 1)   ' Current RGB color

        ' Get the relavant useful data
        If X1 <= X2 Then    ' Get the left/right boundaries
            iLeft = X1
            iRight = X2
        Else
            iLeft = X2
            iRight = X1
        End If
        If Y1 <= Y2 Then    ' Get the top/bottom boundaries
            iTop = Y1
            iBottom = Y2
        Else
            iTop = Y2
            iBottom = Y1
        End If
        ' Both ends are inclusive. For example, X from 2 to 4 and Y from 0 to 1 gives 3 * 2 = 6
        ' pixels.
        iArea = (iRight - iLeft + 1) * (iBottom - iTop + 1)
        ReDim iYValues(iArea - 1)
        ReDim iUValues(iArea - 1)
        ReDim iVValues(iArea - 1)
        ' Loop through the selection and get the YUV colors
        For X = iLeft To iRight        ' Looping variables
            ' X is the outer loop, so the arrays are filled column by column and i ends equal to
            ' iArea.
            For Y = iTop To iBottom
                cCur = bmImage.GetPixel(X, Y)
                rColor.R(0, 0) = cCur.R
                rColor.G(0, 0) = cCur.G
                rColor.B(0, 0) = cCur.B
                ' Each call allocates a new 1x1 YUVImage.
                yColor = rColor.ToYUV
                iYValues(i) = yColor.Y(0, 0)    ' Set the Y value
                iUValues(i) = yColor.U(0, 0)    ' Set the U value
                iVValues(i) = yColor.V(0, 0)    ' Set the V value
                i += 1
            Next Y
        Next X

        rTn = "Coordinates:   (" & iLeft & ", " & iTop _
        & ") to (" & iRight & ", " & iBottom & ")" & vbNewLine & vbNewLine
        ' YUV Stats
        rTn += "Stat:   (Y, U, V)" & vbNewLine
        rTn += "Mean:   (" & Format(Basic.Average(iYValues), "0.00") _
        & ", " & Format(Basic.Average(iUValues), "0.00") _
        & ", " & Format(Basic.Average(iVValues), "0.00") & ")" & vbNewLine
        rTn += "StDev:  (" & Format(Basic.StandardDeviation(iYValues), "0.00") _
        & ", " & Format(Basic.StandardDeviation(iUValues), "0.00") _
        & ", " & Format(Basic.StandardDeviation(iVValues), "0.00") & ")" & vbNewLine
        ' The median is the middle of each channel once sorted.
        Basic.QuickSort(iYValues)
        Basic.QuickSort(iUValues)
        Basic.QuickSort(iVValues)
        rTn += "Median: (" & Format(iYValues(iArea \ 2), "0.00") _
        & ", " & Format(iUValues(iArea \ 2), "0.00") _
        & ", " & Format(iVValues(iArea \ 2), "0.00") & ")" & vbNewLine
        Return rTn
    End Function
End Class
