Imports LANLAVIO

Public Class FuzzyColorTests
    <Fact>
    Public Sub ThreeChannelMembershipWeighsEachChannelByItsRelevance()
        Dim c As New FuzzyColor(1, "Orange", 16)
        c.SetColor(130, 65, 190)
        c.Y.Relevance = 0 : c.U.Relevance = 2 : c.V.Relevance = 1

        ' Relevance 0 ignores Y altogether.
        Assert.Equal(1.0, c.Probability(0, 65, 190))
        ' 8 off in U weighs 16, one Deviation; so does 16 off in V.
        Assert.Equal(Math.Exp(-0.5), c.Probability(130, 73, 190), 12)
        Assert.Equal(Math.Exp(-0.5), c.Probability(130, 65, 206), 12)
        c.Y.Relevance = 1
        Assert.Equal(Math.Exp(-0.5), c.Probability(114, 65, 190), 12)
    End Sub

    <Fact>
    Public Sub TwoChannelMembershipUsesUAndVOnly()
        Dim c As New FuzzyColor(2, "Pink", 152, 108, 187, 8)
        c.U.Relevance = 0
        Assert.Equal(1.0, c.Probability(108, 187))
        Assert.Equal(Math.Exp(-0.5), c.Probability(116, 187), 12)
        Assert.Equal(Math.Exp(-2), c.Probability(108, 171), 12)
    End Sub
End Class

Public Class IntensityMapTests
    Private Shared Function Colours() As Collection
        Dim cColors As New Collection
        Dim a As New FuzzyColor(1, "A", 10) : a.SetColor(100, 100, 100) : a.Y.Relevance = 0
        Dim b As New FuzzyColor(2, "B", 10) : b.SetColor(100, 150, 100) : b.Y.Relevance = 0
        cColors.Add(a) : cColors.Add(b)
        Return cColors
    End Function

    <Fact>
    Public Sub FromYUVKeepsTheStrongestColourFromOneFifthUp()
        Dim yuv As New YUVImage(4, 1)
        ' 17 from A is 0.235, 18 from A is 0.198, 25 from both is 0.044, 10 from B is 0.607.
        Dim iU() As Integer = {117, 118, 125, 140}
        For iX As Integer = 0 To 3
            yuv.Y(iX, 0) = 40 : yuv.U(iX, 0) = iU(iX) : yuv.V(iX, 0) = 100
        Next
        Dim im As New IntensityMap(4, 1)
        im.FromYUV(yuv, Colours())
        Assert.Equal({1, 0, 0, 2}, {im.Color(0, 0), im.Color(1, 0), im.Color(2, 0), im.Color(3, 0)})
        Assert.Equal(Math.Exp(-17 ^ 2 / 200), im.Intensity(0, 0), 12)
        Assert.Equal(0.0, im.Intensity(1, 0))
        Assert.Equal(Math.Exp(-0.5), im.Intensity(3, 0), 12)
    End Sub

    <Fact>
    Public Sub RegionalizeSeparatesRegionsOfOneColour()
        ' Two regions of colour 1 apart from each other, and one of colour 2.
        Dim iColor(,) As Integer = New Integer(4, 2) {}
        For Each pt As Point In {New Point(0, 0), New Point(1, 0), New Point(0, 1), New Point(3, 0), New Point(4, 0), New Point(4, 1)}
            iColor(pt.X, pt.Y) = 1
        Next
        iColor(2, 2) = 2 : iColor(3, 2) = 2
        Dim dIntensity(,) As Double = New Double(4, 2) {}
        For iX As Integer = 0 To 4
            For iY As Integer = 0 To 2
                dIntensity(iX, iY) = 1
            Next
        Next
        dIntensity(1, 0) = 0.5

        Dim cRegions As Collection = New IntensityMap(5, 3).Regionalize(2, iColor, dIntensity)

        Assert.Equal(3, cRegions.Count)
        Dim rLeft As LANLAVIO.Region = cRegions(1), rTwo As LANLAVIO.Region = cRegions(2), rRight As LANLAVIO.Region = cRegions(3)
        Assert.Equal({1, 2, 1}, {rLeft.Color, rTwo.Color, rRight.Color})
        Assert.Equal({3, 2, 3}, {rLeft.Count, rTwo.Count, rRight.Count})
        ' The centre is weighted by intensity.
        Assert.Equal(0.2, rLeft.X, 12)
        Assert.Equal(0.4, rLeft.Y, 12)
        Assert.Equal(2.5 / 3, rLeft.Density, 12)
        Assert.Equal({0.0, 0.0}, {rLeft.hiX, rLeft.hiY})
        Assert.Equal(2.5, rTwo.X, 12)
        Assert.Equal(11 / 3, rRight.X, 12)
        ' Each region keeps its own label: colour plus the colour count times its number.
        Assert.Equal({3, 5, 4}, {iColor(0, 0), iColor(4, 1), iColor(3, 2)})

        ' A region far larger than a recursive fill's call stack allows is filled whole.
        Dim iLarge(,) As Integer = New Integer(499, 499) {}
        For iX As Integer = 0 To 499
            For iY As Integer = 0 To 499
                iLarge(iX, iY) = 1
            Next
        Next
        cRegions = New IntensityMap(500, 500).Regionalize(1, iLarge, New Double(499, 499) {})
        Assert.Equal(250000, CType(cRegions(1), LANLAVIO.Region).Count)
    End Sub
End Class

Public Class SegmenterTests
    <Fact>
    Public Sub MapThenSegmentGivesTheRegions()
        Dim seg As New Segmenter
        seg.Colors.Add(New FuzzyColor(1, "A", 0, 100, 100, 10))
        seg.Colors.Add(New FuzzyColor(2, "B", 0, 150, 100, 10))
        ' U by column: A, A, B; V 100 everywhere but the bottom left, which is far from both.
        Dim dU(,) As Double = {{100, 100}, {100, 100}, {150, 150}}
        Dim dV(,) As Double = {{100, 1000}, {100, 100}, {100, 100}}

        seg.Map(dU, dV)
        Assert.Equal(1.0, dU(0, 0))
        Assert.Equal(2.0, dU(2, 1))
        Assert.Equal(1.0, dV(1, 1))
        Assert.Equal(0.0, dU(0, 1))

        Dim cRegions As Collection = seg.Segment(dU)
        Assert.Equal(2, cRegions.Count)
        Dim rA As LANLAVIO.Region = cRegions(1), rB As LANLAVIO.Region = cRegions(2)
        Assert.Equal({1, 3}, {rA.Color, rA.Count})
        Assert.Equal(2 / 3, rA.X, 12)
        Assert.Equal(1 / 3, rA.Y, 12)
        Assert.Equal({2, 2}, {rB.Color, rB.Count})
        Assert.Equal(2.0, rB.X, 12)

        ' A corner pixel has only its two neighbours, x + 1 then y + 1.
        Assert.Equal({3.0, 2.0}, Segmenter.getNeighbors({{1, 2}, {3, 4}}, 0, 0))
    End Sub

    <Fact>
    Public Sub MapWithNoColoursClearsEveryPixel()
        Dim dU(,) As Double = {{100}}, dV(,) As Double = {{100}}
        Call New Segmenter().Map(dU, dV)
        Assert.Equal({0.0, 0.0}, {dU(0, 0), dV(0, 0)})
    End Sub
End Class

Public Class ColorCalibratorTests
    <Fact>
    Public Sub ReportsTheStatisticsOfTheDraggedRectangle()
        Dim bm As New Bitmap(3, 3)
        For Each pt As Point In {New Point(0, 0), New Point(0, 1), New Point(1, 0), New Point(2, 1)}
            bm.SetPixel(pt.X, pt.Y, Color.Black)
        Next
        bm.SetPixel(1, 1, Color.White) : bm.SetPixel(2, 0, Color.White)
        ' Dragged from the bottom right, so the corners are swapped.
        Dim cal As New ColorCalibrator(bm)
        cal.X1 = 2 : cal.Y1 = 1 : cal.X2 = 0 : cal.Y2 = 0

        Dim sText As String = cal.ProcessSet()

        ' Y is 16 for black and 235 for white; U and V stay 128.
        Assert.Contains("Coordinates:   (0, 0) to (2, 1)", sText)
        Assert.Contains("Mean:   (89.00, 128.00, 128.00)", sText)
        Assert.Contains("StDev:  (113.09, 0.00, 0.00)", sText)
        ' Column by column the middle value is white; sorted, it is black.
        Assert.Contains("Median: (16.00, 128.00, 128.00)", sText)
    End Sub
End Class
