''' <summary>
''' Checks that sfBackGroundWork's start calls hold back DoWork until cmdWork is set, and that
''' Run(1), Run(2) and RunWorker raise the expected DoWork events and end boxes. Check counts events
''' with interlocked increments because handlers may run on other threads. It then compares the
''' collected box texts after sorting them.
''' </summary>
<Collection("zip")>
Public Class BgTests
    ''' <summary>Runs start, waits until cmdWork is set, and checks which DoWork events came and
    ''' which end boxes were shown.</summary>
    Private Sub Check(ByVal oStart As Action(Of sfBackGroundWork), ByVal bOne As Boolean, ByVal bTwo As Boolean)
        Dim oBG As New sfBackGroundWork
        Dim nOne = 0, nTwo = 0
        AddHandler oBG.EventObjBG.DoWork, Sub() Threading.Interlocked.Increment(nOne)
        AddHandler oBG.EventObjBG2.DoWork, Sub() Threading.Interlocked.Increment(nTwo)
        Using oBoxes As New ZipBoxes
            oStart(oBG)
            ' The pause gives a worker that ignored cmdWork time to fire, so the zero count that
            ' follows is meaningful.
            Threading.Thread.Sleep(300)
            Assert.Equal(0, nOne + nTwo)
            oBG.cmdWork = "go"
            Dim aEnds = {If(bOne, "End1", Nothing), If(bTwo, "End2", Nothing)}.Where(Function(c) c IsNot Nothing).ToArray()
            Assert.True(oBoxes.WaitFor(Function() oBoxes.Texts.Count = aEnds.Length))
            Assert.Equal(aEnds, oBoxes.Texts.OrderBy(Function(c) c))
        End Using
        Assert.Equal(If(bOne, 1, 0), nOne)
        Assert.Equal(If(bTwo, 1, 0), nTwo)
    End Sub

    <Fact>
    Public Sub RunOneWorker()
        Check(Sub(o) o.Run(1), True, False)
        Check(Sub(o) o.Run(2), False, True)
    End Sub

    <Fact>
    Public Sub RunWorkerRunsBoth()
        Check(Sub(o) o.RunWorker(), True, True)
    End Sub
End Class
