Imports System.IO
Imports System.Threading
Imports BusStandIn

''' <summary>
''' Drives RS_485 as it is against the bus stand-in over a socat pseudo-terminal pair: RS_485
''' opens one end and the stand-in, playing two receivers, the other.
''' </summary>
Public Class RS485Tests
    Implements IDisposable
    ''' <summary>
    ''' Each test gets a unique prefix, and socat links its two ends as Link &amp; "A" and Link
    ''' &amp; "B".
    ''' </summary>
    Private ReadOnly Link As String = Path.Combine(Path.GetTempPath(), "rs485-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Socat As Process
    Private ReadOnly Heard As New StringWriter
    ''' <summary>
    ''' The Bus writes lines from its serial thread while Lines reads Heard from the test thread;
    ''' Lines takes SyncLock on this writer while it reads.
    ''' </summary>
    Private ReadOnly BusOut As TextWriter = TextWriter.Synchronized(Heard)
    Private ReadOnly Bus As Bus
    Private WithEvents RS As New RS_485
    Private ReadOnly Events As New List(Of String)

    Public Sub New()
        ' With few cores the pool is slow to add threads for the timer and both ports' events,
        ' so a reply could come late enough for RS_485 to read two replies as one.
        ThreadPool.SetMinThreads(16, 16)
        ' raw and echo=0 pass bytes unchanged and echo nothing back, so each side sees only what
        ' the other wrote.
        Socat = Process.Start("socat", $"pty,raw,echo=0,link={Link}A pty,raw,echo=0,link={Link}B")
        ' socat creates the links some time after it starts, so both ports are opened only once
        ' both links exist.
        WaitFor(Function() File.Exists(Link & "A") AndAlso File.Exists(Link & "B"))
        Bus = New Bus(Link & "B", 2, BusOut)
        RS.ADD_RCV_ENABLE = True
        RS.PortOpen(Link & "A", 9600)
    End Sub

    ''' <summary>
    ''' Polls every 20 ms. On timeout the assert fails and lists the events so far, which shows how
    ''' far RS_485 got.
    ''' </summary>
    Private Sub WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 10)
        Dim Until = Now.AddSeconds(Seconds)
        While Not Condition()
            Assert.True(Now < Until, "timed out; events: " & Join(Events.ToArray(), ", "))
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>The lines that the bus got so far.</summary>
    Private Function Lines() As String()
        SyncLock BusOut
            ' Each entry is one CRLF-ended line that RS_485 sent, as the Bus logged it with
            ' WriteLine.
            Return Heard.ToString().Split(Environment.NewLine, StringSplitOptions.RemoveEmptyEntries)
        End SyncLock
    End Function

    Private Function Said(ByVal Text As String) As Boolean
        SyncLock Events
            Return Events.Contains(Text)
        End SyncLock
    End Function

    Private Sub Note(ByVal Text As String)
        SyncLock Events
            Events.Add(Text)
        End SyncLock
    End Sub

    Private Sub RS_NewRcvAdded(ByVal NRcv As UShort) Handles RS.NewRcvAdded
        Note("added " & NRcv)
    End Sub

    Private Sub RS_ReceiverMissed(ByVal PortN As String, ByVal Receiver0 As UShort) Handles RS.ReceiverMissed
        ' Counts the polls of receiver 2 up to the moment of the miss, which
        ' UnpluggedReceiverIsMissedAfterFourPollsAndReportedBack compares exactly.
        Note("missed " & Receiver0 & " after " & Lines().Count(Function(L) L.StartsWith("$002TS")) & " polls of 2")
    End Sub

    Private Sub RS_NewDataReceived(ByVal PortN As String, ByVal PartN As UShort) Handles RS.NewDataReceived
        Note(If(RS.Part.NEW_KB, $"key {RS.Part.Code} at {RS.Part.Address}", "data " & RS.InString.Replace(Chr(0), "")))
    End Sub

    Private Sub Joined()
        ' The Bus lets a receiver join only while fewer than two have joined, so "added 2" means
        ' both are in.
        WaitFor(Function() Said("added 2"))
    End Sub

    <Fact>
    Public Sub ReceiversJoinAndGetTheClock()
        Joined()
        Assert.Equal({"added 1", "added 2"}, Events)
        ' Once receiver 2 has been polled, receiver 1 must have been polled as well.
        WaitFor(Function() Lines().Any(Function(L) L.StartsWith("$002TS")))
        Assert.Contains(Lines(), Function(L) L.StartsWith("$001TS"))
    End Sub

    <Fact>
    Public Sub KeyReadReachesPartAndNewDataReceived()
        Joined()
        ' Address 02 is hex. The next TS or SS poll of receiver 2 is answered "$002OK ", then the
        ' code padded to 16 characters, then "R00".
        Bus.Command("02 ABCDEF0123456789")
        WaitFor(Function() Said("key ABCDEF0123456789 at 2"))
    End Sub

    <Fact>
    Public Sub QueuedCommandLeavesOnOkAndBroadcastWithNoReply()
        Joined()
        ' Target 1 sends "$001SS1", which is answered OK. Target 0 is a broadcast, "$000SS1",
        ' which the Bus never answers.
        RS.PostWrite(0, 1, "SS1")
        RS.PostWrite(0, 0, "SS1")
        WaitFor(Function() Lines().Contains("$000SS1"))
        ' Two more sweeps: a command still queued would be sent again after each.
        Dim Sweeps = Lines().Count(Function(L) L.StartsWith("$002TS")) + 2
        WaitFor(Function() Lines().Count(Function(L) L.StartsWith("$002TS")) >= Sweeps)
        Assert.Equal(1, Lines().Count(Function(L) L = "$001SS1"))
        Assert.Equal(1, Lines().Count(Function(L) L = "$000SS1"))
        Assert.True(Lines().ToList().IndexOf("$001SS1") < Lines().ToList().IndexOf("$000SS1"))
    End Sub

    <Fact>
    Public Sub RefusedCommandRaisesNewDataReceivedWithoutAKeyRead()
        Joined()
        ' "XX" is neither TS nor SS, so the Bus replies "$001NOK" and NewDataReceived fires with
        ' no key read.
        RS.PostWrite(0, 1, "XX")
        WaitFor(Function() Said("data $001NOK"))
        Assert.False(RS.Part.NEW_KB)
    End Sub

    <Fact>
    Public Sub UnpluggedReceiverIsMissedAfterFourPollsAndReportedBack()
        Joined()
        Dim Before = Lines().Count(Function(L) L.StartsWith("$002TS"))
        Bus.Command("-02")
        WaitFor(Function() Events.Any(Function(E) E.StartsWith("missed 2")))
        ' The miss is reported on the fourth unanswered poll. For example, with 5 polls before
        ' unplugging, the event reads "missed 2 after 9 polls of 2".
        Assert.Equal($"missed 2 after {Before + 4} polls of 2", Events.First(Function(E) E.StartsWith("missed 2")))
        Bus.Command("+02")
        WaitFor(Function() Events.Any(Function(E) E.StartsWith("missed 0")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' RS_485's port closes first, then the Bus's, and socat is killed last, so neither port
        ' loses its pty while open.
        RS.PortClose()
        Bus.Dispose()
        Socat.Kill()
    End Sub
End Class
