Imports LANLAVIO.selreLin

Public Class StateTests
    <Fact>
    Public Sub ChangesPassThroughNestedCollections()
        Dim outer As New HandlerCollection, inner As New HandlerCollection, rec As New Recorder
        inner.Add(rec)
        outer.Add(inner)
        ' Each Add brings the new member to the collection's state with an edge.
        Assert.Equal(2, rec.Edges)

        outer.State.Change("camera", State.Nominal, Color.DarkGreen, "up")
        Assert.Equal(3, rec.Edges)
        Assert.Equal({"camera", "Nominal", "up"}, {rec.State.Device, rec.State.Current, rec.State.Text})
        Assert.Equal(Color.DarkGreen, rec.State.Color)

        ' The same state name again is a level transition, with the new text.
        outer.State.Change("camera", State.Nominal, "still up")
        Assert.Equal({3, 1}, {rec.Edges, rec.Levels})
        Assert.Equal("still up", rec.State.Text)
        Assert.Equal(Color.DarkGreen, rec.State.Color)

        outer.debugText("hello")
        Assert.Equal({"hello"}, rec.Texts)
    End Sub

    <Fact>
    Public Sub AddingAMemberAgainKeepsOneCopy()
        Dim hc As New HandlerCollection, rec As New Recorder, other As New Recorder
        Assert.Equal(0, hc.Add(rec))
        Assert.Equal(1, hc.Add(other))
        Assert.Equal(0, hc.Add(rec))
        Assert.Equal(2, hc.Count)
        hc.Remove(rec)
        Assert.False(hc.Contains(rec))
    End Sub
End Class

Public Class TimeStampTests
    <Fact>
    Public Sub ElapsedIsZeroUntilStartAndThenGrows()
        Dim ts As New LANLAVIO.caldaVan.TimeStamp
        Assert.Equal(TimeSpan.Zero, ts.Elapsed)
        ts.Start()
        Threading.Thread.Sleep(60)
        Dim tFirst As TimeSpan = ts.Elapsed
        Assert.True(tFirst.TotalMilliseconds >= 50)
        ts.Start()
        Assert.True(ts.Elapsed < tFirst)
    End Sub
End Class
