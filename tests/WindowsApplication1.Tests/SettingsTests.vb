''' <summary>
''' Drives the settings dialog from the main window's menu. Each bad value keeps it open with
''' exactly one message. A good save is written to My.Settings, switches the language and reopens
''' the port. Each language labels every control. Save types the values inside the dialog's modal
''' loop through Later and reports whether the dialog stayed open.
''' </summary>
Public Class SettingsTests
    Inherits UiTest

    ''' <summary>
    ''' Opens Settings from the main window, types the values in English, clicks Save and tells
    ''' whether the dialog stayed open.
    ''' </summary>
    Private Function Save(ByVal F As Form1, ByVal WI As String, ByVal WT As String, ByVal Com As String, ByVal PW As String) As Boolean
        Dim StaysOpen As Boolean
        Later(Sub()
                  Dim S = Open(Of SysSettings)()
                  S.ENRadioButton.Checked = True
                  S.WITextBox.Text = WI
                  S.WTTextBox.Text = WT
                  S.COMComboBox.Text = Com
                  S.PWTextBox.Text = PW
                  S.SaveButton.PerformClick()
                  ' A DialogResult of None after Save means the values were refused. The dialog is
                  ' then closed here so ShowDialog returns.
                  StaysOpen = S.DialogResult = DialogResult.None
                  If StaysOpen Then S.Close()
              End Sub)
        F.SettingsToolStripMenuItem.PerformClick()
        Return StaysOpen
    End Function

    <Theory>
    <InlineData("x", "1", "COM9", "pw", "Walk Inteval must be an integer")>
    <InlineData("40000", "1", "COM9", "pw", "Walk Inteval must be an integer")>
    <InlineData("10", "x", "COM9", "pw", "Walk duration must be an integer")>
    <InlineData("10", "40000", "COM9", "pw", "Walk duration must be an integer")>
    <InlineData("10", "11", "COM9", "pw", "Walk duration must be less than Walk interval!")>
    <InlineData("10", "5", "", "pw", "No Com port selected")>
    <InlineData("10", "5", "COM9", "", "Password missed")>
    Public Sub EachBadValueKeepsTheDialogOpenWithItsMessage(ByVal WI As String, ByVal WT As String, ByVal Com As String, ByVal PW As String, ByVal Message As String)
        Dim F = StartMain(0)
        Messages.Clear()
        ' Non-numbers and 40000 both give the integer message. A duration above the interval is
        ' refused, and so are an empty port or password.
        Assert.True(Save(F, WI, WT, Com, PW))
        Assert.Equal({Message}, Messages)
    End Sub

    <Fact>
    Public Sub EqualDurationAndIntervalAreSavedAppliedAndKept()
        Dim F = StartMain(1)
        Assert.Equal("Настройки", F.SettingsToolStripMenuItem.Text)
        Messages.Clear()
        ' A duration equal to the interval is accepted. English is picked in the dialog, so a
        ' window started in Bulgarian switches to English.
        Assert.False(Save(F, "30", "30", "COM9", "secret"))
        Assert.Equal(0S, Form1.MyLang)
        Assert.Equal("Settings", F.SettingsToolStripMenuItem.Text)
        ' The saved port is opened again at once.
        Assert.Equal({"Port COM9 does not open"}, Messages)
        With WindowsApplication1.My.MySettings.Default
            ' Reload reads the stored values back, which shows Save wrote them and did not only
            ' keep them in memory.
            .Reload()
            Assert.Equal({"0", "30", "30", "COM9", "secret"}, {CStr(.Lang), CStr(.WalkInterval), CStr(.WalkTime), .ComName, .Password})
        End With
    End Sub

    <Theory>
    <InlineData(1S, "Системни настройки|Език|Време м/у обходите,мин.|Време за обход, мин,|Избор на порт|Парола|Запис")>
    <InlineData(0S, "System Settings|Language|Walk Interval, min|Walk duration, min|Select COM|Password|Save")>
    Public Sub EachLanguageLabelsEveryControl(ByVal Lang As Short, ByVal Words As String)
        Dim F = StartMain(Lang)
        Dim Shown As String = Nothing
        Later(Sub()
                  Dim S = Open(Of SysSettings)()
                  ' Collected inside the modal loop, before Close, while the controls still exist.
                  Shown = Join({S.Text, S.LangLabel.Text, S.WILabel.Text, S.WTLabel.Text, S.COMLabel.Text, S.PWLabel.Text, S.SaveButton.Text}, "|")
                  S.Close()
              End Sub)
        F.SettingsToolStripMenuItem.PerformClick()
        Assert.Equal(Words, Shown)
    End Sub
End Class
