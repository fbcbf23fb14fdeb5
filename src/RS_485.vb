' Drives a polled RS-485 bus through a serial port: callers queue framed commands, and a
' timer-driven state machine sends them one per tick, then polls each receiver by index with a TS
' message, and can broadcast an address query to find new receivers. PortOpen must run first,
' because it opens the port, allocates the queue and starts the timer. Replies arrive in the
' DataReceived handler, which assembles lines and signals the timer through shared fields:
' MyAnswer for an OK reply and ADR_RCV for an address reply. Results go out as events raised on
' those background threads, with parsed reply data left in Part.
Option Compare Text
Option Strict On
Public Class RS_485
    Public WithEvents MySerialPort As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread, and each tick runs one step of
    ''' the state machine.
    ''' </summary>
    Dim WithEvents MyTimer As New Timers.Timer
    Dim Debug As Boolean = False
    ''' <summary>
    ''' Replies longer than this many characters are read for a code and a command.
    ''' </summary>
    Const LenCode As UShort = 16
    Dim LongTime As Byte = 3
    Dim MyName As String
    Dim MyInMsg As String
    Dim RSInMsg As String
    ''' <summary>
    ''' Queue filled by PostWrite. postw counts entries queued and postr counts entries finished, so
    ''' entry n sits in Post(n).
    ''' </summary>
    Dim Post() As String
    Dim postw, postr As UShort
    ' Held while a command is queued and while the timer step empties the queue.
    Dim PostLock As New Object
    ''' <summary>
    ''' MyIndex is the receiver being polled, counting from 1. SuccessTS counts answers in the
    ''' current round.
    ''' </summary>
    Dim MyIndex, MyGroup As UShort
    Dim SuccessTS As UShort = 0
    Dim MyNomberReceivers As UShort = 0
    Dim MyTau As UShort = 100
    ''' <summary>
    ''' Set to 1 by the DataReceived handler on an OK reply, and cleared by the timer before each
    ''' send.
    ''' </summary>
    Dim MyAnswer As UShort = 0
    Dim MyTime As Date
    ''' <summary>
    ''' Minute of the last time stamp sent to the whole bus. The date and time fields are only sent
    ''' while the current minute differs.
    ''' </summary>
    Dim OldMinute As UShort = 0
    ''' <summary>
    ''' Consecutive unanswered polls of the current index.
    ''' </summary>
    Dim NoResponceCount As UShort = 0
    Dim F1Streamer As Byte
    ''' <summary>
    ''' True after a round in which not every receiver answered.
    ''' </summary>
    Dim RCV_NF As Boolean = False
    Dim ADR_RCV, ADE_RCV As Boolean
    ''' <summary>
    ''' The values are consecutive, and the timer moves between states with TxState += 1 and -= 1,
    ''' so reordering them changes the flow.
    ''' </summary>
    Private Enum RSState As Integer
        BEGIN_CHECK = 0
        WAIT_RESPONCE = 1
        SEND_TS = 2
        WAIT_TS = 3
        SEND_AD = 4
        WAIT_AD = 5
    End Enum
    Public Structure Partition
        Dim IC_F As Boolean
        Dim NEW_KB As Boolean
        Dim Address As UShort
        Dim Code As String
        Dim Command As Char
        Dim Zone As UShort
    End Structure
    Dim DevAddress As UShort
    Dim NewCode As String = Nothing
    Dim NewCommand As Char = Nothing
    Dim MyCommonPart As Partition
    Dim MyPart1 As Partition
    Dim MyPart2 As Partition
    Dim MyPart12 As Partition
    Dim RCV_NF_Nomber As UShort
    Dim TxState As UShort = 0
    Public Event NewDataReceived(ByVal PortN As String, ByVal PartN As UShort)
    Public Event NewRSSend(ByVal SendString As String)
    Public Event ComNotOpen(ByVal Com As String)
    Public Event ReceiverMissed(ByVal PortN As String, ByVal Receiver0 As UShort)
    Public Event NewRcvAdded(ByVal NRcv As UShort)
    Public Property Group() As UShort
        Set(ByVal value As UShort)
            MyGroup = value
        End Set
        Get
            Return MyGroup
        End Get
    End Property
    Public Property Debug_Enabled() As Boolean
        Set(ByVal value As Boolean)
            Debug = value
        End Set
        Get
            Return Debug
        End Get
    End Property
    Public Property RSStreamer() As Byte
        Set(ByVal value As Byte)
            F1Streamer = value
        End Set
        Get
            Return F1Streamer
        End Get
    End Property
    Public Property NomberReceivers() As UShort
        Set(ByVal value As UShort)
            MyNomberReceivers = value
        End Set
        Get
            Return MyNomberReceivers
        End Get
    End Property
    ''' <summary>
    ''' CUShort throws OverflowException for negative values or values above 65535. The interval is
    ''' only applied in PortOpen.
    ''' </summary>
    Public Property Tau() As Integer
        Set(ByVal value As Integer)
            MyTau = CUShort(value)
        End Set
        Get
            Return MyTau
        End Get
    End Property
    Public ReadOnly Property InString() As String
        Get
            Return MyInMsg
        End Get
    End Property
    Public Property MyPortName() As String
        Set(ByVal value As String)
            MyName = value
        End Set
        Get
            Return MyName
        End Get
    End Property
    Public Property ADD_RCV_ENABLE() As Boolean
        Set(ByVal value As Boolean)
            ADE_RCV = value
        End Set
        Get
            Return ADE_RCV
        End Get
    End Property
    Public ReadOnly Property RcvNotFoundNomber() As UShort
        Get
            Return RCV_NF_Nomber
        End Get
    End Property
    Public Property Part() As Partition
        Set(ByVal value As Partition)
            MyCommonPart = value
        End Set
        Get
            Return MyCommonPart
        End Get
    End Property
    Public Property Part1() As Partition
        Set(ByVal value As Partition)
            MyPart1 = value
        End Set
        Get
            Return MyPart1
        End Get
    End Property
    Public Property Part2() As Partition
        Set(ByVal value As Partition)
            MyPart2 = value
        End Set
        Get
            Return MyPart2
        End Get
    End Property
    Public Property Part12() As Partition
        Set(ByVal value As Partition)
            MyPart12 = value
        End Set
        Get
            Return MyPart12
        End Get
    End Property
    ''' <summary>
    ''' If the port fails to open, the exception is rethrown before the queue and timer are set up,
    ''' so no ticks run.
    ''' </summary>
    Public Sub PortOpen(ByVal Name As String, ByVal BRset As Integer)
        MyPortName = Name
        Try
            With MySerialPort
                .PortName = Name
                .BaudRate = BRset
                .Parity = IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One
                .Handshake = IO.Ports.Handshake.None
                .RtsEnable = False
            End With
            MySerialPort.Open()
        Catch ex As Exception
            Throw ex
        End Try
        postw = 0
        postr = 0
        ReDim Post(100)
        MyTimer.AutoReset = True
        ' A Tau of 0 picks a default of 200 ms at 9600 baud and 100 ms otherwise. Debug overrides
        ' either value with 1000 ms.
        If MyTau = 0 Then
            If BRset = 9600 Then
                MyTau = 200
            Else : MyTau = 100
            End If
        End If
        If Debug Then
            MyTau = 1000
        End If
        TxState = CUShort(RSState.BEGIN_CHECK)
        postr = 0
        postw = 0
        MyTimer.Interval = MyTau
        MyTimer.Start()
    End Sub
    Public Sub PostWrite(ByVal MyGroup As UShort, ByVal MyAddress As UShort, ByVal MyMessage As String)
        Try
            ' Example: group 1, address 10 and message "SS0" give "$10ASS0". The widths are
            ' minimums, so a group above 15 takes two hex digits.
            Dim SentString As String = String.Format("${0,1:X1}{1,2:X2}" + MyMessage, MyGroup, MyAddress)
            ' Slots start at 1, so Post(0) is never a queued entry. PortOpen must run first,
            ' because Post is only allocated there. A write past slot 100 throws to the caller.
            ' The entry is stored before postw counts it, so the timer never reads an empty slot.
            SyncLock PostLock
                Post(postw + 1) = SentString
                postw += CUShort(1)
            End SyncLock
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Public Sub PortClose()
        ' The timer stops before the port closes, so no new tick starts writing to a closed port.
        MyTimer.Stop()
        Try
            MySerialPort.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    Private Sub MyTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyTimer.Elapsed
        ' While no receiver is counted, every state before SEND_AD is redirected to address
        ' discovery, so queued commands and polling wait until a receiver is added.
        If MyNomberReceivers = 0 And TxState < RSState.SEND_AD Then
            TxState = CUShort(RSState.SEND_AD)
        End If
        ' The timer is stopped for the length of the step and restarted at its end, so steps don't
        ' pile up, and the next one comes one interval after this one finishes.
        MyTimer.Stop()
        Select Case CType(TxState, RSState)
            Case RSState.BEGIN_CHECK
                If postr < postw Then
                    If Me.MySerialPort.IsOpen Then
                        Dim SentString As String, Esit As UShort
                        Post(0) = Nothing
                        SentString = Post(postr + 1)
                        ' A result of 3 means characters 3 and 4, the address, are "00". For
                        ' "$100SS0" InStr returns 3, but for "$10ASS0" it does not.
                        Esit = CUShort(InStr(3, SentString, "00", CompareMethod.Text))
                        If Esit = 3 Then
                            If InStr(SentString, "000SS0", CompareMethod.Text) > 0 Then '!!!
                                MyNomberReceivers = 1 '!!!
                            End If
                            ' No reply is awaited for address 00, so the entry counts as done at
                            ' once. Once the last entry is done, both counters reset and polling
                            ' starts.
                            postr += CUShort(1)
                            SyncLock PostLock
                                If postr >= postw Then
                                    postr = 0
                                    postw = 0
                                    TxState = CUShort(RSState.SEND_TS)
                                    MyIndex = 1
                                End If
                            End SyncLock
                        Else
                            ' Any other address moves to WAIT_RESPONCE, and postr stays put until
                            ' an OK arrives.
                            TxState += CUShort(1)
                        End If
                        ' Cleared before the write, so only a reply that comes after this send can
                        ' count.
                        MyAnswer = 0
                        Try
                            Me.MySerialPort.Write(SentString + vbCrLf)
                        Catch ex As Exception
                            RaiseEvent ComNotOpen(Me.MySerialPort.PortName)
                        End Try
                        If Debug Then
                            RaiseEvent NewRSSend("Send: " + SentString)
                        End If
                    End If
                Else
                    ' With an empty queue, a polling round starts at receiver 1.
                    TxState = CUShort(RSState.SEND_TS)
                    MyIndex = 1
                End If
            Case RSState.WAIT_RESPONCE
                ' On an answer, the next entry goes out through BEGIN_CHECK. When the queue is
                ' drained, it is reset to empty and polling starts.
                If MyAnswer = 1 Then
                    postr += CUShort(1)
                    MyAnswer = 0
                    SyncLock PostLock
                        If postr >= postw Then
                            postr = 0
                            postw = 0
                            TxState += CUShort(1)
                            MyIndex = 1
                        Else
                            TxState -= CUShort(1)
                        End If
                    End SyncLock
                Else
                    ' Without an answer, postr is not advanced, so the same entry is sent again
                    ' the next time BEGIN_CHECK runs, after the polling round.
                    TxState += CUShort(1)
                    MyIndex = 1
                End If
            Case RSState.SEND_TS
                Dim SentString As String
                If Me.MySerialPort.IsOpen Then
                    ' The time is taken once at index 1, so every receiver in a round gets the
                    ' same stamp.
                    If MyIndex = 1 Then
                        MyTime = Now
                        RCV_NF_Nomber = 0
                    End If
                    ' Each field is two decimal digits, so 09:05 ends the frame with "0905".
                    ' OldMinute changes only at the last receiver, so each receiver in the round
                    ' gets the full stamp.
                    If MyTime.Minute <> OldMinute Then
                        SentString = String.Format("${0,1:X1}{1,2:X2}TS{2,2:D2}{3,2:D2}{4,2:D2}{5,2:D2}{6,2:D2}" + vbCrLf, _
                        MyGroup, MyIndex, MyTime.Year - 2000, MyTime.Month, _
                        MyTime.Day, MyTime.Hour, MyTime.Minute)
                        If MyIndex = MyNomberReceivers Then
                            OldMinute = CUShort(MyTime.Minute)
                        End If
                    Else : SentString = String.Format("${0,1:X1}{1,2:X2}TS" + vbCrLf, MyGroup, MyIndex)
                    End If
                    Try
                        Me.MySerialPort.Write(SentString)
                    Catch ex As Exception
                        RaiseEvent ComNotOpen(Me.MySerialPort.PortName)
                    End Try
                    If Debug Then
                        RaiseEvent NewRSSend("Send: " + SentString)
                    End If
                    MyAnswer = 0
                    TxState += CUShort(1)
                End If
            Case RSState.WAIT_TS
                ' A miss keeps MyIndex and falls back to SEND_TS, so one receiver gets up to four
                ' polls. After the fourth miss ReceiverMissed is raised and the next index is
                ' polled.
                If MyAnswer = 0 Then
                    NoResponceCount += CUShort(1)
                    If NoResponceCount >= 4 Then
                        NoResponceCount = 0
                        RaiseEvent ReceiverMissed(Me.MySerialPort.PortName, MyIndex)
                        MyIndex += CUShort(1)
                    End If
                Else
                    NoResponceCount = 0
                    SuccessTS += CUShort(1)
                    MyIndex += CUShort(1)
                End If
                ' At the end of a round, a partial success sets RCV_NF. A full success after a
                ' partial one clears it and raises ReceiverMissed with 0.
                If MyIndex > NomberReceivers Then
                    If SuccessTS = MyNomberReceivers Then
                        If RCV_NF Then
                            RCV_NF = False
                            RaiseEvent ReceiverMissed(Me.MySerialPort.PortName, 0)
                        End If
                    Else : RCV_NF = True
                    End If
                    SuccessTS = 0
                    ' Discovery runs after a round when it is enabled or when a receiver was
                    ' missed. Otherwise the queue is checked again.
                    If ADE_RCV Or RCV_NF Then
                        TxState += CUShort(1)
                    Else
                        TxState = CUShort(RSState.BEGIN_CHECK)
                    End If
                Else
                    TxState -= CUShort(1)
                End If
            Case RSState.SEND_AD
                If Me.MySerialPort.IsOpen Then
                    Try
                        Me.MySerialPort.Write("$000AD?" + vbCrLf)
                    Catch ex As Exception
                        RaiseEvent ComNotOpen(Me.MySerialPort.PortName)
                    End Try
                    If Debug Then
                        RaiseEvent NewRSSend("Send $000AD?")
                    End If
                    TxState += CUShort(1)
                End If
            Case RSState.WAIT_AD
                ' A discovery reply adds a receiver only when the last round was complete. Either
                ' way, polling restarts at index 1. With no reply, control returns to the queue.
                If ADR_RCV Then
                    ADR_RCV = False
                    If RCV_NF = False Then
                        MyNomberReceivers += CUShort(1)
                        RaiseEvent NewRcvAdded(MyNomberReceivers)
                    End If
                    TxState = CUShort(RSState.SEND_TS)
                    MyIndex = 1
                Else : TxState = CUShort(RSState.BEGIN_CHECK)
                End If
        End Select
        MyTimer.Start()
    End Sub
    ''' <summary>
    ''' Raised on a secondary thread. Text accumulates in RSInMsg until a CrLf arrives.
    ''' </summary>
    Private Sub MySerialPortDataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) _
        Handles MySerialPort.DataReceived
        Dim tmp As String

        Try
            RSInMsg += Me.MySerialPort.ReadExisting
        Catch ex As Exception
            RaiseEvent ComNotOpen(Me.MySerialPort.PortName)
        End Try
        If InStr(RSInMsg, vbCrLf, CompareMethod.Text) = 0 Then
            Exit Sub
        End If
        ' Each CrLf becomes Chr(0), so the whole buffer is handled as one line, and any text
        ' before the first "$" is dropped.
        tmp = RSInMsg.Replace(vbCrLf, Chr(0))
        RSInMsg = ""
        If InStr(tmp, "$", CompareMethod.Text) > 1 Then
            tmp = Mid(tmp, InStr(tmp, "$", CompareMethod.Text))
        End If
        MyInMsg = tmp
        If Debug Then
            RaiseEvent NewRSSend("Got: " + MyInMsg)
        End If

        If InStr(tmp, "$0FEAD", CompareMethod.Text) = 1 Then
            ADR_RCV = True
            Exit Sub
        End If
        ' NOK is tested before OK, because "NOK" also contains "OK". A result above 1 means the
        ' match is not at the start.
        If InStr(tmp, "NOK", CompareMethod.Text) > 1 Then
            RaiseEvent NewDataReceived(Me.MySerialPort.PortName, 0)
            Exit Sub
        End If
        If InStr(tmp, "OK", CompareMethod.Text) > 1 Then
            Try
                ' Characters 2 to 4 hold the group and address in hex, so "$10AOK" gives 266. A
                ' line that fails to parse is dropped without setting MyAnswer.
                DevAddress = Convert.ToUInt16(Mid(tmp, 2, 3), 16)
            Catch ex As Exception
                tmp = ""
                Exit Sub
            End Try
            MyAnswer = 1
            NewCommand = Nothing
            Dim StrLen As UShort = CUShort(Len(tmp))
            If StrLen > LenCode Then
                NewCode = Mid(tmp, 8, 16)
                ' The index is zero-based, so this is the fourth character from the end. In a
                ' 26-character line it is tmp(22).
                NewCommand = tmp(StrLen - 4)
                ' Option Compare Text makes this comparison case-insensitive, so "r" matches as
                ' well.
                Select Case CType(NewCommand, String)
                    Case "R"
                        MyCommonPart.NEW_KB = True
                        MyCommonPart.Address = DevAddress
                        MyCommonPart.Code = NewCode
                        MyCommonPart.Command = NewCommand
                        RaiseEvent NewDataReceived(Me.MySerialPort.PortName, 0)
                End Select
            End If
        End If
    End Sub
End Class
