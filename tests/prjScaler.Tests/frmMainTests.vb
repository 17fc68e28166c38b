Imports System.Reflection
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the program's own form, shown under the test display: the picture is read back from the
''' screen by Process and by the calibration drag, as when a user clicks.
''' </summary>
Public Class frmMainTests
    ' Blob centres in the 160 by 120 picture of frmMain.resx.
    Private Shared ReadOnly Blobs As New Dictionary(Of String, Point) From {
        {"Orange", New Point(38, 34)}, {"Pink", New Point(122, 34)},
        {"Yellow", New Point(38, 86)}, {"Aqua", New Point(122, 86)}}

    Private Shared Function ShowForm() As frmMain
        Dim frm As New frmMain
        frm.Show()
        Pump(500)
        Return frm
    End Function

    ' Where a picture point lands on the stretched picture box.
    Private Shared Function OnScreen(ByVal frm As frmMain, ByVal pt As Point) As PointF
        Return New PointF(pt.X * frm.pctAibo.ClientSize.Width / 160.0F, pt.Y * frm.pctAibo.ClientSize.Height / 120.0F)
    End Function

    Private Shared Sub Mouse(ByVal frm As frmMain, ByVal sEvent As String, ByVal pt As PointF)
        GetType(Control).GetMethod(sEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm.pctAibo,
            New Object() {New MouseEventArgs(MouseButtons.Left, 1, CInt(pt.X), CInt(pt.Y), 0)})
    End Sub

    <Fact>
    Public Sub OpensShowingTheCameraPicture()
        Using frm As frmMain = ShowForm()
            Dim bm As Bitmap = CType(frm.pctAibo.Image, Bitmap)
            Assert.Equal(New Size(160, 120), bm.Size)
            Assert.Equal(Color.FromArgb(232, 106, 4).ToArgb, bm.GetPixel(38, 34).ToArgb)
            Assert.Equal(Color.FromArgb(128, 128, 128).ToArgb, bm.GetPixel(80, 60).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub SegmentListsEachColourOnceAtItsBlob()
        Using frm As frmMain = ShowForm()
            frm.cmdProcess.PerformClick()

            Dim oLines() As String = frm.txtColors.Text.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(4, oLines.Length)
            For Each sName As String In Blobs.Keys
                Dim sLine As String = Array.Find(oLines, Function(l) l.StartsWith(sName & ":"))
                Assert.NotNull(sLine)
                Dim m As Match = Regex.Match(sLine, "\(([\d.]+), ([\d.]+)\), Area (\d+)")
                ' The median filter drops a one pixel border, which shifts the centres by one.
                Dim ptWant As PointF = OnScreen(frm, Blobs(sName))
                Assert.InRange(CDbl(m.Groups(1).Value), ptWant.X - 4, ptWant.X + 2)
                Assert.InRange(CDbl(m.Groups(2).Value), ptWant.Y - 4, ptWant.Y + 2)
                Assert.True(CInt(m.Groups(3).Value) > 500)
            Next

            For Each pct As PictureBox In {frm.pctMedian, frm.pctAnalyzed, frm.pctColorMap, frm.pctSegmented}
                Assert.NotNull(pct.Image)
            Next
            ' The segmented view is grey on the regions, which Regionalize has relabelled, and black
            ' elsewhere.
            Dim bmSeg As Bitmap = CType(frm.pctSegmented.Image, Bitmap)
            Dim ptOrange As PointF = OnScreen(frm, Blobs("Orange"))
            Assert.InRange(CInt(bmSeg.GetPixel(CInt(ptOrange.X), CInt(ptOrange.Y)).R), 130, 255)
            Assert.Equal(0, CInt(bmSeg.GetPixel(2, 2).R))
        End Using
    End Sub

    <Fact>
    Public Sub DraggingOverABlobPrintsItsStatistics()
        Using frm As frmMain = ShowForm()
            Dim ptCentre As PointF = OnScreen(frm, Blobs("Orange"))
            ' Dragged up and to the left, so the corners come out sorted.
            Mouse(frm, "OnMouseDown", New PointF(ptCentre.X + 4, ptCentre.Y + 3))
            Mouse(frm, "OnMouseUp", New PointF(ptCentre.X - 4, ptCentre.Y - 3))

            Dim sText As String = frm.txtColors.Text
            Assert.Contains("Coordinates:   (" & CInt(ptCentre.X - 4) & ", " & CInt(ptCentre.Y - 3) & ") to (" &
                            CInt(ptCentre.X + 4) & ", " & CInt(ptCentre.Y + 3) & ")", sText)
            Assert.Contains("Mean:   (130.00, 65.00, 190.00)", sText)
            Assert.Contains("StDev:  (0.00, 0.00, 0.00)", sText)
            Assert.Contains("Median: (130.00, 65.00, 190.00)", sText)
        End Using
    End Sub

    <Fact>
    Public Sub RegionizeJoinsANeighbourOfTheSameColour()
        ' The second pixel takes the label of the first, its neighbour of the same colour.
        Assert.Equal(New Integer(,) {{1, 1}}, deadCode.Regionize(3, New Integer(,) {{1, 1}}))
    End Sub
End Class
