' Stand-in for the RS-485 bus of receivers, not the real devices. It plays N receivers of group 0
' on the far end of a socat pseudo-terminal pair and answers RS_485 as RS_485's side of the
' protocol expects. Every line ends in CRLF.
Imports System.Globalization
Imports System.IO.Ports

Public Class Bus
    Implements IDisposable
    Private ReadOnly Port As SerialPort
    Private ReadOnly Receivers As Integer
    Private ReadOnly Output As IO.TextWriter
    Private Joined As Integer
    Private ReadOnly Unplugged As New HashSet(Of Integer)
    Private ReadOnly KeyReads As New Dictionary(Of Integer, Queue(Of String))
    Private Received As String = ""

    Public Sub New(ByVal PortName As String, ByVal Receivers As Integer, ByVal Output As IO.TextWriter)
        Me.Receivers = Receivers
        Me.Output = Output
        Port = New SerialPort(PortName, 9600)
        AddHandler Port.DataReceived, AddressOf DataReceived
        Port.Open()
    End Sub

    ''' <summary>"aa code" queues a key read at receiver aa, "-aa" unplugs it and "+aa" plugs it back.</summary>
    Public Sub Command(ByVal Line As String)
        Dim Words = Line.Trim().Split(" "c, 2, StringSplitOptions.RemoveEmptyEntries)
        SyncLock KeyReads
            Select Case Words(0)(0)
                Case "-"c
                    Unplugged.Add(ReadAddress(Words(0).Substring(1)))
                Case "+"c
                    Unplugged.Remove(ReadAddress(Words(0).Substring(1)))
                Case Else
                    Dim Address = ReadAddress(Words(0))
                    If Not KeyReads.ContainsKey(Address) Then KeyReads(Address) = New Queue(Of String)
                    KeyReads(Address).Enqueue(Words(1))
            End Select
        End SyncLock
    End Sub

    Private Shared Function ReadAddress(ByVal Text As String) As Integer
        Return Integer.Parse(Text, NumberStyles.HexNumber)
    End Function

    Private Sub DataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs)
        SyncLock KeyReads
            Received &= Port.ReadExisting()
            Dim At = Received.IndexOf(vbCrLf)
            While At >= 0
                Dim Line = Received.Substring(0, At)
                Received = Received.Substring(At + 2)
                Output.WriteLine(Line)
                Dim Reply = Answer(Line)
                If Reply IsNot Nothing Then Port.Write(Reply & vbCrLf)
                At = Received.IndexOf(vbCrLf)
            End While
        End SyncLock
    End Sub

    ''' <summary>The reply to one line from RS_485, or Nothing where the bus stays silent.</summary>
    Private Function Answer(ByVal Line As String) As String
        Dim Address As Integer
        If Line = "$000AD?" Then
            If Joined >= Receivers Then Return Nothing
            Joined += 1
            Return "$0FEAD"
        End If
        ' A broadcast, another group, a receiver that has not joined or one that is unplugged.
        If Line.Length < 4 OrElse Not Line.StartsWith("$0") OrElse
           Not Integer.TryParse(Line.Substring(2, 2), NumberStyles.HexNumber, Nothing, Address) OrElse
           Address = 0 OrElse Address > Joined OrElse Unplugged.Contains(Address) Then Return Nothing
        Dim Head = Line.Substring(0, 4)
        If Not (Line.Substring(4).StartsWith("TS") OrElse Line.Substring(4).StartsWith("SS")) Then Return Head & "NOK"
        If KeyReads.ContainsKey(Address) AndAlso KeyReads(Address).Count > 0 Then
            ' RS_485 reads the 16-character code after "OK " and the command "R" after it.
            Return Head & "OK " & KeyReads(Address).Dequeue().PadRight(16).Substring(0, 16) & "R00"
        End If
        Return Head & "OK"
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Port.Close()
    End Sub
End Class
