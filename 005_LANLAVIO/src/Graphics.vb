''' <summary>
''' Running totals filled in by FloodFill. X and Y hold intensity-weighted sums until Regionalize
''' divides them by Strength, after which they are the weighted centre.
''' </summary>
Public Class Region
    ' Variables
    ' **********************************************
    Public Color As Int32        ' Color of the region
    Public X As Double = 0       ' Sum of the X locations of each pixel scaled by intensity
    Public Y As Double = 0       ' Sum of the Y locations of each pixel scaled by intensity
    Public Marked As Boolean = False ' If it is marked
    ' Looping variables
    Public Count As Int32    ' # of pixels in a region
    Public Strength As Double = 0   ' Sum of intensities of each pixel
    Public hiX As Double = 0      ' X of highest intensity pixel
    Public hiY As Double = 0      ' Y of highest intensity pixel
    Public hiStrength As Double = 0 ' Intensity of highest intensity pixel

    ' Constructor
    ' **********************************************
    Public Sub New(ByVal iColor As Integer)
        Color = iColor
    End Sub

    ' Properties
    ' **********************************************
    Public ReadOnly Property Density() As Double
        Get
            ' A fresh region has Count 0, so testing Strength first keeps Density at 0 instead of
            ' dividing by zero.
            If Strength = 0 Then
                Return 0
            Else
                Return (Strength / Count)
            End If
        End Get
    End Property
End Class

Public Class IntensityMap
    ' Variables
    ' **********************************************
    Inherits ColorImage
    Public Color(,) As Int32     ' Color of each pixel
    Public Intensity(,) As Double    ' Intensity of each pixel

    ' Constructor
    ' **********************************************
    Public Sub New(ByVal iWidth As Int32, ByVal iHeight As Int32)
        MyBase.New(iWidth, iHeight)
    End Sub

    ' Methods
    ' **********************************************
    Protected Overrides Sub Resize()
        ' Resize the pixel map data array
        ReDim Color(imWidth - 1, imHeight - 1)
        ReDim Intensity(imWidth - 1, imHeight - 1)
    End Sub

    ''' <summary>
    ''' Each pixel takes the ID of the colour with the highest probability. Because the comparison
    ''' is strict, ties keep the earlier colour in collection order. A pixel with no positive
    ''' probability keeps ID 0 and intensity 0.
    ''' </summary>
    Public Sub FromYUV(ByVal fYUV As YUVImage, ByRef cColors As Collection)
        Dim dCur As Double                  ' Current intensity value
        Dim dVal As Double                  ' Current return value
        Dim fzCur As FuzzyColor             ' Current fuzzy color
        Dim iVal As Int32                   ' Current return value
        Dim X, Y As Int32                   ' Looping variables

        ' Resize the array to the new image size
        ReDim Color(fYUV.Width - 1, fYUV.Height - 1)
        ReDim Intensity(fYUV.Width - 1, fYUV.Height - 1)

        ' Color each pixel
        For X = 0 To fYUV.Width - 1
            For Y = 0 To fYUV.Height - 1
                iVal = 0            ' Initialize intensity / color values
                dVal = 0

                ' Find the strongest color associated with the current pixel
                For Each fzCur In cColors
                    dCur = fzCur.Probability(fYUV.Y(X, Y), fYUV.U(X, Y), fYUV.V(X, Y))
                    If dCur > dVal Then
                        iVal = fzCur.ID
                        dVal = dCur
                    End If
                Next

                ' Matches weaker than 0.2 count as no colour. ID 0 is treated as background by
                ' Regionalize.
                If dVal < 0.2 Then
                    Color(X, Y) = 0
                    Intensity(X, Y) = 0
                Else
                    Color(X, Y) = iVal
                    Intensity(X, Y) = dVal
                End If
            Next Y
        Next X
    End Sub

    ' Group connected pixels of the same color into regions
    Public Function Regionalize(ByVal iMaxColor As Int32, ByRef iColor(,) As Int32, ByVal dIntensity(,) As Double) As Collection
        Dim X, Y As Int32                   ' Looping variables
        Dim iCount() As Int32               ' Number of regions found per color
        Dim cRegions As New Collection      ' Return value
        Dim rCur As Region                  ' Current region

        ' Index is colour ID minus 1.
        ReDim iCount(iMaxColor - 1)

        For X = 0 To iColor.GetLength(0) - 1
            For Y = 0 To iColor.GetLength(1) - 1
                If iColor(X, Y) > 0 And iColor(X, Y) <= iMaxColor Then
                    iCount(iColor(X, Y) - 1) += 1
                    rCur = New Region(iColor(X, Y))
                    FloodFill(rCur, iColor, dIntensity, iColor(X, Y), iColor(X, Y) + iMaxColor * iCount(iColor(X, Y) - 1), X, Y)
                    ' Turn the weighted sums into the weighted center
                    rCur.X /= rCur.Strength
                    rCur.Y /= rCur.Strength
                    cRegions.Add(rCur)
                End If
            Next Y
        Next X

        Return cRegions
    End Function

    ' Label every connected pixel of the given color and accumulate its data. The pixels still to
    ' visit wait on a stack of their own, so a large region cannot overflow the call stack; they
    ' are taken in the same order as a recursive fill would take them.
    Protected Sub FloodFill(ByRef rCur As Region, ByRef iImage(,) As Int32, ByRef dIntensity(,) As Double, ByVal iColor As Int32, ByVal iLabel As Int32, ByVal X As Int32, ByVal Y As Int32)
        Dim stPending As New Stack(Of Point), ptCur As Point
        stPending.Push(New Point(X, Y))
        While stPending.Count > 0
            ptCur = stPending.Pop()
            X = ptCur.X : Y = ptCur.Y
            If X > -1 And X < iImage.GetLength(0) And Y > -1 And Y < iImage.GetLength(1) Then
                If iImage(X, Y) = iColor Then
                    ' Relabel before the neighbours are queued so this pixel no longer equals
                    ' iColor and is never counted twice.
                    iImage(X, Y) = iLabel
                    rCur.X += X * dIntensity(X, Y)
                    rCur.Y += Y * dIntensity(X, Y)
                    rCur.Strength += dIntensity(X, Y)
                    rCur.Count += 1
                    ' Strict comparison keeps the first pixel visited when intensities tie.
                    If rCur.hiStrength < dIntensity(X, Y) Then
                        rCur.hiX = X
                        rCur.hiY = Y
                        rCur.hiStrength = dIntensity(X, Y)
                    End If
                    ' Pushed in reverse, so X + 1 is visited first and Y - 1 last.
                    stPending.Push(New Point(X, Y - 1))
                    stPending.Push(New Point(X - 1, Y))
                    stPending.Push(New Point(X, Y + 1))
                    stPending.Push(New Point(X + 1, Y))
                End If
            End If
        End While
    End Sub
End Class
