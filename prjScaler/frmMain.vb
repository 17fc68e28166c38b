' Runs a color-blob analysis of the image shown in pctAibo. Process snapshots it, median-filters
' each YUV plane and classifies pixels against four fuzzy color definitions into an IntensityMap.
' It then shows the filtered, shaded-classification, region-circle and segmented views. Regions
' come from Regionalize, are ordered by sortRegions and listed in txtColors. A mouse press and
' release on pctAibo set the two corners handed to a ColorCalibrator, so a release needs an
' earlier press to have created cmCal.
Imports System.Math
Imports LANLAVIO
Imports telbeLor.Basic


Public Class frmMain
    Inherits System.Windows.Forms.Form

    'software variables
    Private cmCal As ColorCalibrator

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    Private Sub cmdProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProcess.Click
        Process()
    End Sub

    Public Sub Process()
        Dim iX, iY As Integer
        Dim ioStar As New YUVImage(1, 1)
        Dim oFSM As YUVImage
        Dim icYUV As YUVImage
        Dim icRGB As RGBImage
        Dim clrX As FuzzyColor
        Dim lIntensity As Double
        Dim bmAll As Bitmap
        Dim gfxColorMap As Graphics
        Dim rsT As LANLAVIO.Region
        Dim imIM As IntensityMap
        Dim icceFSM As RGBImage
        Dim icMedTest As RGBImage
        Dim cRegions As New Collection
        Dim cRegionsSorted As Collection

        icMedTest = New RGBImage(16, 16)

        icMedTest.FromBitmap(asmMain.ToBitmap(pctAibo))
        oFSM = icMedTest.ToYUV


        ' The YUV image is four pixels smaller per side than the source, e.g. 100×80 becomes
        ' 96×76, and its planes are replaced by the median outputs below.
        icYUV = New YUVImage(oFSM.Width - 3 - 1, oFSM.Height - 3 - 1)

        icYUV.Y = MedianFilter(oFSM.Y, 3)
        icYUV.U = MedianFilter(oFSM.U, 3)
        icYUV.V = MedianFilter(oFSM.V, 3)

        pctMedian.Image = icYUV.ToRGB.ToBitmap

        bmAll = New Bitmap(icYUV.Width, icYUV.Height)

        clrX = New FuzzyColor(1, "Orange", 16)
        clrX.SetColor(130, 65, 190)
        clrX.Y.Relevance = 0
        clrX.U.Relevance = 2
        clrX.V.Relevance = 1
        ' Keys go in as 1 to 4 in order, and later code passes the map's integer color to Item,
        ' which Collection treats as a 1-based position. The insertion order must therefore match
        ' each definition's first constructor argument.
        cRegions.Add(clrX, 1)

        clrX = New FuzzyColor(2, "Pink", 8)
        clrX.SetColor(152, 108, 187)
        clrX.Y.Relevance = 0
        clrX.U.Relevance = 1.5
        clrX.V.Relevance = 1
        cRegions.Add(clrX, 2)

        clrX = New FuzzyColor(3, "Yellow", 8)
        clrX.SetColor(170, 41, 153)
        clrX.Y.Relevance = 0
        clrX.U.Relevance = 1
        clrX.V.Relevance = 2
        cRegions.Add(clrX, 3)

        clrX = New FuzzyColor(4, "Aqua", 8)
        clrX.SetColor(116, 135, 87)
        clrX.Y.Relevance = 0
        clrX.U.Relevance = 2
        clrX.V.Relevance = 1
        cRegions.Add(clrX, 4)


        imIM = New IntensityMap(icYUV.Width, icYUV.Height)
        icceFSM = New RGBImage(icYUV.Width, icYUV.Height)

        imIM.FromYUV(icYUV, cRegions)


        For iX = 0 To imIM.Width - 1
            For iY = 0 To imIM.Height - 1
                ' Zero marks an unclassified pixel, drawn white. A classified pixel gets its
                ' definition's color, converted from YUV to RGB through the single-pixel ioStar
                ' image.
                If imIM.Color(iX, iY) <> 0 Then
                    ioStar.Y(0, 0) = cRegions.Item(imIM.Color(iX, iY)).Y.Value
                    ioStar.U(0, 0) = cRegions.Item(imIM.Color(iX, iY)).U.Value
                    ioStar.V(0, 0) = cRegions.Item(imIM.Color(iX, iY)).V.Value

                    icRGB = ioStar.ToRGB
                    ' The intensity is inverted before being scaled for Translate, e.g. an
                    ' intensity of 0.8 gives 0.2 × 255 = 51.
                    lIntensity = 1 - imIM.Intensity(iX, iY)

                    icceFSM.R(iX, iY) = ColorImage.Translate(CByte(icRGB.R(0, 0)), lIntensity * 255)
                    icceFSM.G(iX, iY) = ColorImage.Translate(CByte(icRGB.G(0, 0)), lIntensity * 255)
                    icceFSM.B(iX, iY) = ColorImage.Translate(CByte(icRGB.B(0, 0)), lIntensity * 255)

                Else
                    icceFSM.R(iX, iY) = 255
                    icceFSM.G(iX, iY) = 255
                    icceFSM.B(iX, iY) = 255
                End If
            Next

        Next

        pctAnalyzed.Image = icceFSM.ToBitmap



        cRegionsSorted = imIM.Regionalize(4, imIM.Color, imIM.Intensity)
        cRegionsSorted = sortRegions(cRegionsSorted)
        ' Circles are drawn on a clone, so pctMedian's image stays unmarked; the Graphics is
        ' disposed after the loop.
        pctColorMap.Image = pctMedian.Image.Clone
        gfxColorMap = Graphics.FromImage(pctColorMap.Image)

        txtColors.Text = ""

        For Each rsT In cRegionsSorted
            ' Only regions with Strength above 100 are listed and drawn, in descending Count
            ' order.
            If rsT.Strength > 100 Then
                txtColors.Text &= cRegions.Item(rsT.Color).Name & ": " & _
                    rsT.Color & ": (" & Format(rsT.X, "0.0") & ", " & _
                    Format(rsT.Y, "0.0") & "), Area " & rsT.Count & ", Density " & Format(rsT.Density, "0.000") & vbCrLf

                ioStar.Y(0, 0) = cRegions.Item(rsT.Color).Y.Value
                ioStar.U(0, 0) = cRegions.Item(rsT.Color).U.Value
                ioStar.V(0, 0) = cRegions.Item(rsT.Color).V.Value

                icRGB = ioStar.ToRGB
                lIntensity = 1 - rsT.Density

                icRGB.R(0, 0) = ColorImage.Translate(CByte(icRGB.R(0, 0)), lIntensity * 255)
                icRGB.G(0, 0) = ColorImage.Translate(CByte(icRGB.G(0, 0)), lIntensity * 255)
                icRGB.B(0, 0) = ColorImage.Translate(CByte(icRGB.B(0, 0)), lIntensity * 255)

                ' The radius makes the circle's area equal the region's pixel count, e.g. Count
                ' 314 gives a radius of about 10 and a 20×20 ellipse centred on X, Y.
                lIntensity = Sqrt(rsT.Count / PI)
                Using brRegion As New SolidBrush(Color.FromArgb(icRGB.R(0, 0), icRGB.G(0, 0), icRGB.B(0, 0)))
                    gfxColorMap.FillEllipse(brRegion, _
                        CInt(rsT.X - lIntensity), CInt(rsT.Y - lIntensity), CInt(lIntensity * 2), CInt(lIntensity * 2))
                End Using

                Using pnRegion As New Pen(Color.Black, 1)
                    gfxColorMap.DrawEllipse(pnRegion, CInt(rsT.X - lIntensity), CInt(rsT.Y - lIntensity), _
                        CInt(lIntensity * 2), CInt(lIntensity * 2))
                End Using


            End If

        Next

        gfxColorMap.Dispose()

        ' This rewrites the map's labels in place, so it must come after Regionalize and the
        ' listing that read them. Index c becomes c × 2 + 128 before Constrain, e.g. 3 gives 134,
        ' while 0 stays 0.
        For iX = 0 To imIM.Color.GetLength(0) - 1
            For iY = 0 To imIM.Color.GetLength(1) - 1
                If imIM.Color(iX, iY) > 0 Then
                    imIM.Color(iX, iY) = ColorImage.Constrain(imIM.Color(iX, iY) * 2 + 128)
                End If
            Next
        Next


        pctSegmented.Image = ColorImage.ToIntensityBitmap(imIM.Color)

    End Sub

    ''' <summary>
    ''' Selection sort by Count, largest first. Each pass appends the largest unmarked region and
    ''' marks it so later passes skip it, until the output holds as many items as the source.
    ''' Because the comparison is strict, ties keep the earlier item.
    ''' </summary>
    Function sortRegions(ByRef oSrc As Collection) As Collection
        Dim tSRs As LANLAVIO.Region
        Dim rsMax As LANLAVIO.Region
        Dim oReturn As New Collection

        While oSrc.Count <> oReturn.Count

            rsMax = New LANLAVIO.Region(0)

            For Each tSRs In oSrc
                If tSRs.Count > rsMax.Count And Not tSRs.Marked Then
                    rsMax = tSRs
                End If
            Next
            oReturn.Add(rsMax)
            rsMax.Marked = True

        End While
        Return oReturn
    End Function

    Private Sub pctAibo_MouseDown(ByVal oSender As Object, ByVal eX As System.Windows.Forms.MouseEventArgs) Handles pctAibo.MouseDown
        'open containers for calibration data.
        cmCal = Nothing
        ' The snapshot is taken at press time, with the press point as the first corner; any
        ' earlier calibrator is replaced.
        cmCal = New ColorCalibrator(asmMain.ToBitmap(pctAibo))
        cmCal.X1 = eX.X
        cmCal.Y1 = eX.Y

    End Sub

    Private Sub pctAibo_MouseUp(ByVal oSender As Object, ByVal eX As System.Windows.Forms.MouseEventArgs) Handles pctAibo.MouseUp
        'add the color calibration points for the color calibrator.
        cmCal.X2 = eX.X
        cmCal.Y2 = eX.Y
        ' The release point completes the pair, and the calibrator's text result replaces
        ' txtColors.
        txtColors.Text = cmCal.ProcessSet()
    End Sub
End Class
