Imports System.IO

Public Class BusEventsTests
    Inherits UiTest

    ''' <summary>Calls Form1's handlers as RS_485's events would, then reads the lines in the viewer.</summary>
    <Fact>
    Public Sub EachBusEventWritesItsLineAndTheViewerShowsThem()
        ' A fresh random folder, so EventLog.txt holds only this test's seven lines.
        Dim Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim F = StartMain(0)
        F.LogPath = Folder
        CallHidden(F, "RS_NewRcvAdded", 1US)
        CallHidden(F, "RS_NewRcvAdded", 2US)
        Dim P = F.RS.Part
        P.NEW_KB = True
        P.Code = "ABCDEF0123456789"
        P.Address = 2
        F.RS.Part = P
        CallHidden(F, "RS_NewDataReceived", "COM9", 0US)
        Assert.False(F.RS.Part.NEW_KB)
        ' Sets RS_485's private MyInMsg, which the handler reads through InString. The trailing
        ' Chr(0) must not reach the log.
        GetType(RS_485).GetField("MyInMsg", Hidden).SetValue(F.RS, "$001NOK" & Chr(0))
        CallHidden(F, "RS_NewDataReceived", "COM9", 0US)
        CallHidden(F, "RS_ReceiverMissed", "COM9", 2US)
        CallHidden(F, "RS_ReceiverMissed", "COM9", 0US)
        CallHidden(F, "RS_ComNotOpen", "COM9")
        ' Skip(1) drops the date field, and the rest are joined as text|severity|sector.
        Assert.Equal({"Receiver added 1|1|1", "Receiver added 2|1|2", "Key read ABCDEF0123456789|1|2", "Command refused $001NOK|2|0",
                      "No answer from receiver 2|3|2", "All receivers answer|1|0", "Port error COM9|2|0"},
                     File.ReadAllLines(Path.Combine(Folder, "EventLog.txt")).Select(Function(L) Join(Split(L, vbTab).Skip(1).ToArray(), "|")))

        F.EventLogToolStripMenuItem.PerformClick()
        Dim V = Open(Of VievEventLog)()
        ' Every line bears today's date, so the range Today to Today lists all seven.
        Pick(V, Today, Today)
        Assert.Equal(7, V.ListBox1.Items.Count)
    End Sub
End Class
