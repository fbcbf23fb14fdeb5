Imports System.IO

Public Class EventLogTests
    Inherits UiTest
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test writes its own log.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    ''' <summary>Writes the log into the main window's folder and opens the viewer from its menu.</summary>
    Private Function OpenLog(ByVal ParamArray Lines() As String) As VievEventLog
        File.WriteAllLines(Path.Combine(Folder, "EventLog.txt"), Lines)
        Dim F = StartMain(0)
        F.LogPath = Folder
        ' With two receivers, ComboBox2 lists "All", 1US and 2US.
        F.RS.NomberReceivers = 2
        F.EventLogToolStripMenuItem.PerformClick()
        ' Dropped so Messages holds only what the viewer reports from here on.
        Messages.Clear()
        Return Open(Of VievEventLog)()
    End Function

    ''' <summary>
    ''' Severities run 1, 2, 3, 1 and sectors 1, 2, 1, 1. "not a line" is invalid, and "Later", on 5
    ''' March, falls outside a 1–3 March range.
    ''' </summary>
    Private Shared ReadOnly SmallLog() As String = {
        "01,03,26,10,00" & vbTab & "First" & vbTab & "1" & vbTab & "1",
        "02,03,26,11,00" & vbTab & "Second" & vbTab & "2" & vbTab & "2",
        "not a line",
        "03,03,26,12,00" & vbTab & "Third" & vbTab & "3" & vbTab & "1",
        "05,03,26,09,00" & vbTab & "Later" & vbTab & "1" & vbTab & "1"}

    Private Shared Function Texts(ByVal V As VievEventLog) As String
        Dim Names = {"First", "Second", "Third", "Later"}
        ' Turns each list item into the one name it contains, in list order.
        Return Join(V.ListBox1.Items.Cast(Of String)().Select(Function(S) Names.First(Function(N) S.Contains(N))).ToArray(), " ")
    End Function

    ''' <summary>The hue of the darkest pixel that DrawItem paints for the item.</summary>
    Private Shared Function Hue(ByVal V As VievEventLog, ByVal Index As Integer) As Single
        ' DrawItem paints on a white 300×16 bitmap. Only darker pixels replace Darkest, so the
        ' background is ignored and the text colour wins.
        Using B As New Bitmap(300, 16), G As Graphics = Graphics.FromImage(B)
            CallHidden(V, "listBox1_DrawItem", V.ListBox1, New DrawItemEventArgs(G, V.ListBox1.Font, New Rectangle(0, 0, 300, 16), Index, DrawItemState.None, Color.Black, Color.White))
            Dim Darkest = Color.White
            For X = 0 To 299
                For Y = 0 To 15
                    If B.GetPixel(X, Y).GetBrightness() < Darkest.GetBrightness() Then Darkest = B.GetPixel(X, Y)
                Next
            Next
            Return Darkest.GetHue()
        End Using
    End Function

    <Fact>
    Public Sub DateRangeListsItsLinesColouredBySeverityAndSkipsABadLine()
        Dim V = OpenLog(SmallLog)
        Pick(V, New Date(2026, 3, 1), New Date(2026, 3, 3))
        Assert.Equal("First Second Third", Texts(V))
        Assert.EndsWith("is invalid. Skipping", Assert.Single(Messages))
        ' Severity 1 draws blue (about 240), 2 orange, and 3 red. Red's hue lies near 0 or near
        ' 360, so both ends are checked.
        Assert.InRange(Hue(V, 0), 230, 250)
        Assert.InRange(Hue(V, 1), 30, 45)
        Assert.True(Hue(V, 2) < 5 OrElse Hue(V, 2) > 355)
    End Sub

    <Fact>
    Public Sub SectorAndTimeExpiredNarrowTheList()
        Dim V = OpenLog(SmallLog)
        Assert.Equal({"All", 1US, 2US}, V.ComboBox2.Items.Cast(Of Object)())
        V.ComboBox2.SelectedIndex = 1
        Pick(V, New Date(2026, 3, 1), New Date(2026, 3, 31))
        ' Sector 1 over all of March gives First, Third and Later.
        Assert.Equal("First Third Later", Texts(V))
        V.ComboBox1.SelectedIndex = 1
        Pick(V, New Date(2026, 3, 1), New Date(2026, 3, 31))
        ' Only Third, the single severity-3 line in sector 1, is left.
        Assert.Equal("Third", Texts(V))
    End Sub

    <Fact>
    Public Sub ReportMarksWarningsAndUrgentLinesBold()
        Dim V = OpenLog(SmallLog)
        Pick(V, New Date(2026, 3, 1), New Date(2026, 3, 3))
        Dim Report = Split(CStr(CallHidden(V, "GenerateReport")), vbCrLf)
        ' Of the first three report lines, only those for severities 2 and 3 start with "$HDG".
        Assert.Equal({False, True, True}, Report.Take(3).Select(Function(L) L.StartsWith("$HDG")))
    End Sub

    <Fact>
    Public Sub LongReportPreviewsOnMoreThanOnePage()
        ' 120 lines, all on 2 March, enough to overflow one page.
        Dim V = OpenLog(Enumerable.Range(1, 120).Select(Function(i) "02,03,26,11,00" & vbTab & "Line " & i & vbTab & "1" & vbTab & "1").ToArray())
        Pick(V, New Date(2026, 3, 1), New Date(2026, 3, 3))
        Dim Pages As Integer
        AddHandler V.logPrintDoc.PrintPage, Sub() Pages += 1
        ' The preview is modal, so it is closed from Later inside its loop, and PerformClick then
        ' returns.
        Later(Sub() V.prnprvDialog.Close())
        V.PrintPreview.PerformClick()
        Assert.True(Pages > 1, Pages & " page(s)")
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ExitClosesTheViewer()
        Dim V = OpenLog(SmallLog)
        V.ExitToolStripMenuItem.PerformClick()
        Assert.True(V.IsDisposed)
    End Sub
End Class
