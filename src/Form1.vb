''' <summary>
''' The main window. It opens the bus at start and writes what RS_485 reports to EventLog.txt in
''' the program's folder, one tab-separated line an event, as VievEventLog reads it.
''' </summary>
Public Class Form1
    ' 1 is Bulgarian, anything else English.
    Public Shared MyLang As Short
    ' RS_485 raises its events on timer and serial threads, so its handlers touch no control.
    Friend WithEvents RS As New RS_485
    ''' <summary>
    ''' EventLog.txt is appended in this folder, and the event-log menu hands the same folder to the
    ''' viewer. Setting it, as the tests do, moves both the writing and the reading.
    ''' </summary>
    Friend LogPath As String = Application.StartupPath
    ''' <summary>
    ''' RS_485's handlers run on timer and serial threads. Every append goes through this one lock,
    ''' so two events never interleave their lines in the file.
    ''' </summary>
    Private LogLock As New Object

    Public Structure LogField
        Dim val1 As UShort
    End Structure

    ''' <summary>
    ''' Reads the number that an event-log field holds. A field with no number throws.
    ''' </summary>
    Public Shared Function IndexE(ByVal S As String) As LogField
        ' "3" gives 3, and text such as "x" throws InvalidCastException, as MainWindowTests
        ' checks.
        IndexE.val1 = CUShort(S)
    End Function

    ''' <summary>
    ''' The splash has two steps: language first, then the port. MyLang and Wording come before
    ''' OpenPort, so a port failure is reported in the chosen language. The splash closes only after
    ''' OpenPort returns.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Splash As New SplashScreen
        Splash.MaxVal = 2
        Splash.Show()
        Splash.Refresh()
        MyLang = My.Settings.Lang
        Wording()
        Splash.Val = 1
        OpenPort()
        Splash.Val = 2
        Splash.Close()
    End Sub

    Private Sub Wording()
        If MyLang = 1 Then
            SettingsToolStripMenuItem.Text = "Настройки"
            EventLogToolStripMenuItem.Text = "Събития"
        Else
            SettingsToolStripMenuItem.Text = "Settings"
            EventLogToolStripMenuItem.Text = "Event log"
        End If
    End Sub

    Private Sub OpenPort()
        Try
            ' Closing an open port first lets OpenPort run again after Settings changes the COM
            ' name.
            If RS.MySerialPort.IsOpen Then RS.PortClose()
            RS.ADD_RCV_ENABLE = True
            ' Any failure here, such as an empty port name, ends in a message box and not a throw,
            ' so the window still opens.
            RS.PortOpen(My.Settings.ComName, 9600)
        Catch ex As Exception
            If MyLang = 1 Then
                MessageBox.Show("Портът " & My.Settings.ComName & " не се отваря", "Грешка в порта")
            Else : MessageBox.Show("Port " & My.Settings.ComName & " does not open", "Port error")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The dialog is seeded from My.Settings. Only on OK are the values copied back and saved, and
    ''' then applied at once: the wording changes and the port reopens under the new name. On Cancel
    ''' nothing changes. F is disposed in both cases.
    ''' </summary>
    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SettingsToolStripMenuItem.Click
        Dim F As New SysSettings
        With My.Settings
            F.Lang = .Lang
            F.ComName = .ComName
            F.Password = .Password
            F.WalkInterval = .WalkInterval
            F.WalkTime = .WalkTime
            If F.ShowDialog(Me) = DialogResult.OK Then
                .Lang = F.Lang
                .ComName = F.ComName
                .Password = F.Password
                .WalkInterval = F.WalkInterval
                .WalkTime = F.WalkTime
                .Save()
                MyLang = F.Lang
                Wording()
                OpenPort()
            End If
        End With
        F.Dispose()
    End Sub

    ''' <summary>
    ''' The viewer is shown modeless and reads the same LogPath. When NomberReceivers is 0, the loop
    ''' is empty and only the all-sectors entry is listed.
    ''' </summary>
    Private Sub EventLogToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EventLogToolStripMenuItem.Click
        Dim F As New VievEventLog
        F.LogPath = LogPath
        ' Index 0 is every sector; the rest are the receivers' numbers.
        F.ComboBox2.Items.Add(If(MyLang = 1, "Всички", "All"))
        For i As UShort = 1 To RS.NomberReceivers
            F.ComboBox2.Items.Add(i)
        Next
        F.Show()
    End Sub

    ''' <summary>
    ''' Each line holds the date and time, text, severity and sector, separated by tabs. For
    ''' example, receiver 2 going silent at 14:05 on 3 March 2026 writes "03,03,26,14,05", "No
    ''' answer from receiver 2", "3", "2". Sector 0 marks events tied to no receiver.
    ''' </summary>
    Private Sub WriteLog(ByVal Text As String, ByVal Severity As Short, ByVal Sector As UShort)
        SyncLock LogLock
            IO.File.AppendAllText(LogPath + "\EventLog.txt", Now.ToString("dd,MM,yy,HH,mm") & vbTab & Text & vbTab & Severity & vbTab & Sector & vbCrLf)
        End SyncLock
    End Sub

    Private Sub RS_NewDataReceived(ByVal PortN As String, ByVal PartN As UShort) Handles RS.NewDataReceived
        Dim P As RS_485.Partition = RS.Part
        If P.NEW_KB Then
            WriteLog(If(MyLang = 1, "Прочетен ключ ", "Key read ") & P.Code, 1, P.Address)
            ' NEW_KB is cleared and the Partition is stored back, so the next NewDataReceived
            ' without a new key read takes the refused branch. The refused line drops NUL
            ' characters: "$001NOK" & Chr(0) logs as "Command refused $001NOK".
            P.NEW_KB = False
            RS.Part = P
        Else
            ' Without a key read the receiver answered NOK.
            WriteLog(If(MyLang = 1, "Отказана команда ", "Command refused ") & Replace(RS.InString, Chr(0), ""), 2, 0)
        End If
    End Sub

    Private Sub RS_NewRcvAdded(ByVal NRcv As UShort) Handles RS.NewRcvAdded
        WriteLog(If(MyLang = 1, "Добавен приемник ", "Receiver added ") & NRcv, 1, NRcv)
    End Sub

    Private Sub RS_ReceiverMissed(ByVal PortN As String, ByVal Receiver0 As UShort) Handles RS.ReceiverMissed
        ' Receiver0 = 0 reports that every receiver answers again, for example after an unplugged
        ' receiver returns.
        If Receiver0 > 0 Then
            WriteLog(If(MyLang = 1, "Не отговаря приемник ", "No answer from receiver ") & Receiver0, 3, Receiver0)
        Else
            WriteLog(If(MyLang = 1, "Всички приемници отговарят", "All receivers answer"), 1, 0)
        End If
    End Sub

    Private Sub RS_ComNotOpen(ByVal Com As String) Handles RS.ComNotOpen
        WriteLog(If(MyLang = 1, "Грешка в порт ", "Port error ") & Com, 2, 0)
    End Sub

    Private Sub Form1_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        RS.PortClose()
    End Sub
End Class
