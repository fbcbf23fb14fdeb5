''' <summary>
''' Checks that IndexE reads a field's number and throws on text. It then checks that the main
''' window starts through its two-step splash, reports a port that does not open, and opens the
''' settings dialog and the event-log viewer from its menus.
''' </summary>
Public Class MainWindowTests
    Inherits UiTest

    <Fact>
    Public Sub IndexEReadsTheNumberOfAField()
        Assert.Equal(3US, Form1.IndexE("3").val1)
        Assert.ThrowsAny(Of InvalidCastException)(Sub() Form1.IndexE("x"))
    End Sub

    <Fact>
    Public Sub MainWindowStartsAndOpensBothForms()
        ' An empty name makes the port fail, so the message reads "Port  does not open", with two
        ' spaces.
        WindowsApplication1.My.MySettings.Default.ComName = ""
        Dim F = StartMain(0)
        ' The port is opened as the splash screen's second step, and the splash closes after it.
        Assert.Contains("Port  does not open", Messages)
        ' The message box came up while the splash was at step 1, before the splash closed.
        Assert.Equal("1 of 2", SplashStep)
        Assert.Empty(Application.OpenForms.OfType(Of SplashScreen)())
        Assert.Equal("Settings", F.SettingsToolStripMenuItem.Text)

        Dim Settings As SysSettings = Nothing
        Later(Sub()
                  Settings = Open(Of SysSettings)()
                  Settings.Close()
              End Sub)
        F.SettingsToolStripMenuItem.PerformClick()
        Assert.NotNull(Settings)

        F.EventLogToolStripMenuItem.PerformClick()
        Dim Log = Open(Of VievEventLog)()
        Assert.NotNull(Log.Print.Image)
        Assert.NotNull(Log.prnprvDialog.Icon)
        Assert.Equal("All", Log.ComboBox2.Items(0))
    End Sub
End Class
