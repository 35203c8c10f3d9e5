' Replacement of the municipality's central enrolment server: the console program.
' mono Central.exe <port> <store.json> serves http://127.0.0.1:<port>/ until it is stopped.
Module Programa
    Function Main(args As String()) As Integer
        Dim porta As Integer
        If args.Length <> 2 OrElse Not Integer.TryParse(args(0), porta) Then
            Console.Error.WriteLine("Usage: mono Central.exe <port> <store.json>")
            Return 2
        End If
        Dim servidor As New Servidor(porta, args(1))
        Try
            servidor.Start()
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
        Console.WriteLine("Central listening on http://127.0.0.1:" & porta & "/ (store " & IO.Path.GetFullPath(args(1)) & ")")
        Dim fim As New Threading.ManualResetEvent(False)
        AddHandler Console.CancelKeyPress, Sub(s, e)
                                               e.Cancel = True
                                               fim.Set()
                                           End Sub
        fim.WaitOne()
        servidor.Stop()
        Return 0
    End Function
End Module
