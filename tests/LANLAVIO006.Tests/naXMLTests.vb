Imports System.IO
Imports LANLAVIO.naXML
Imports LANLAVIO.selreLin

Public Class DocumentTests
    Private Shared Function NewLimit(ByVal sMin As String, ByVal sMax As String) As Limit
        Dim lim As New Limit("range")
        lim.Min.Value = sMin : lim.Max.Value = sMax : lim.Units.Value = "V"
        Return lim
    End Function

    <Fact>
    Public Sub SaveThenLoadKeepsParametersLimitsAndArrays()
        Dim sFile As String = Path.GetTempFileName()
        Dim doc As New Document("settings")
        Dim gain As New Parameter("gain")
        gain.Value = "2.5" : gain.Enabled = False
        Dim nested As New LANLAVIO.naXML.Array("motor")
        Dim speed As New Parameter : speed.Value = "12"
        nested.Add("speed", speed)
        doc.Add("gain", gain)
        doc.Add("range", NewLimit("0", "10"))
        doc.Add("motor", nested)
        doc.xmlSave(sFile)

        Dim loaded As New Document, rec As New Recorder
        loaded.Handlers.Add(rec)
        loaded.xmlLoad(sFile)
        File.Delete(sFile)

        Assert.Equal(3, loaded.Count)
        Assert.Equal(2.5, loaded("gain").ToDouble())
        Assert.False(loaded("gain").Enabled)
        Dim lim As Limit = loaded("range")
        Assert.Equal({"0", "10", "V"}, {lim.Min.ToString, lim.Max.ToString, lim.Units.ToString})
        Assert.Equal(12, loaded("motor")("speed").ToInteger())
        Assert.StartsWith("XML settings file recorded", loaded.Text)
        Assert.Equal("document: Global settings file [" & sFile & "] successfully loaded.", rec.Cleared.Single)
    End Sub

    <Fact>
    Public Sub CommentsInAFileArePassedOver()
        Dim sFile As String = Path.GetTempFileName()
        File.WriteAllText(sFile, "<document id=""s""><!-- set by hand --><parameter id=""gain""><!-- volts --><value>2.5</value></parameter></document>")
        Dim doc As New Document
        doc.Handlers.Add(New Recorder)
        doc.xmlLoad(sFile)
        File.Delete(sFile)
        Assert.Equal(2.5, doc("gain").ToDouble())
    End Sub

    <Fact>
    Public Sub LoadFailuresGoToTheHandlersOrAreThrown()
        Dim sFile As String = Path.GetTempFileName()
        File.WriteAllText(sFile, "<document><parameter id=""a""></document>")
        Dim doc As New Document, rec As New Recorder
        doc.Handlers.Add(rec)
        doc.xmlLoad(sFile)
        doc.xmlLoad(sFile & ".missing")
        File.Delete(sFile)
        Assert.StartsWith("document: XML validation exception at line 1", rec.Asserted(0))
        Assert.StartsWith("document: IO file load exception: ", rec.Asserted(1))

        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() Call New Document().xmlLoad(sFile & ".missing"))
        Assert.StartsWith("[document]-->IO file load exception: ", ex.Message)
    End Sub

    <Fact>
    Public Sub ParameterConversionsKeepToTheirBounds()
        Dim p As New Parameter("p")
        p.Value = "7"
        Assert.Equal(7, p.ToInteger(7, 7))
        Assert.Equal(7.0, p.ToDouble(0, 7))
        Assert.Throws(Of ConversionException)(Function() p.ToInteger(8))
        Assert.Throws(Of ConversionException)(Function() p.ToDouble(0, 6.5))
        p.Value = "seven"
        Assert.Throws(Of ConversionException)(Function() p.ToInteger())
        Assert.Throws(Of ConversionException)(Function() p.ToDouble())
        Assert.True(p.Altered)
    End Sub

    <Fact>
    Public Sub LimitStateAndItsTest()
        Dim lim As Limit = NewLimit("0", "10")
        Dim inLimits As New Hashtable From {{"inlimits", True}}
        lim.Value = 10
        Assert.True(lim.State)
        Assert.True(lim.testObj(inLimits))
        lim.Value = 10.5
        Assert.False(lim.State)
        Assert.False(lim.testObj(inLimits))
        ' A disabled bound is not checked.
        lim.Max.Enabled = False
        Assert.True(lim.State)
        lim.Value = -1
        Assert.False(lim.State)
    End Sub

    <Fact>
    Public Sub ArrayCloneAndUpdate()
        Dim arr As New LANLAVIO.naXML.Array("a"), nested As New LANLAVIO.naXML.Array
        Dim p As New Parameter : p.Value = "1"
        Dim q As New Parameter : q.Value = "2"
        arr.Add("p", p)
        nested.Add("q", q)
        arr.Add("nested", nested)

        Dim copy As LANLAVIO.naXML.Array = arr.Clone()
        p.Value = "changed"
        Assert.Equal("1", copy("p").ToString)
        Assert.Equal("2", copy("nested")("q").ToString)

        ' Update replaces p, merges into the nested array and adds r.
        Dim changes As New LANLAVIO.naXML.Array, nestedChanges As New LANLAVIO.naXML.Array
        Dim q2 As New Parameter : q2.Value = "22"
        Dim r As New Parameter : r.Value = "3"
        nestedChanges.Add("q", q2)
        changes.Add("nested", nestedChanges)
        changes.Add("p", copy("p"))
        changes.Add("r", r)
        arr.Update(changes)
        Assert.Equal({"1", "22", "3"}, {arr("p").ToString, arr("nested")("q").ToString, arr("r").ToString})
        Assert.Same(nested, arr("nested"))
        Assert.Same(r, arr("r"))

        Assert.True(arr.testObj(New Hashtable From {{"variable", "r"}, {"value", "3"}}))
        Assert.False(arr.testObj(New Hashtable From {{"variable", "none"}}))
    End Sub
End Class

Public Class HandlersTests
    <Fact>
    Public Sub ForwardsToEveryMemberAndThrowsWithNone()
        Dim hs As New Handlers, a As New Recorder, b As New Recorder
        hs.Add(a) : hs.Add(b)
        hs.errAssert("src", "broken")
        hs.dbgDisplay("src", "note")
        Assert.True(hs.errExists)
        hs.errClear("src", "fixed")
        Assert.False(hs.errExists)
        For Each rec As Recorder In {a, b}
            Assert.Equal({"src: broken"}, rec.Asserted)
            Assert.Equal({"src: fixed"}, rec.Cleared)
            Assert.Equal({"src: note"}, rec.Debug)
        Next

        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() Call New Handlers().errAssert("src", "alone"))
        Assert.Equal("[src]-->alone", ex.Message)
    End Sub
End Class
