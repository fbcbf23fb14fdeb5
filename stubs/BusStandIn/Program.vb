' Starts the bus stand-in: BusStandIn PORT RECEIVERS. It prints every line that it gets and takes
' the commands of Bus.Command on standard input.
Module Program
    Sub Main(ByVal Args As String())
        Using B As New Bus(Args(0), Integer.Parse(Args(1)), Console.Out)
            Dim Line = Console.ReadLine()
            While Line IsNot Nothing
                Try
                    B.Command(Line)
                Catch ex As Exception
                    Console.WriteLine("? " & ex.Message)
                End Try
                Line = Console.ReadLine()
            End While
        End Using
    End Sub
End Module
