''' <summary>Free loopback ports and waiting, for the socket tests of every VB part.</summary>
Friend Module Loopback

    Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' Sockets started after this raise their events on this thread, where WaitFor runs them. Called
    ''' in the test itself: xunit waits at a test's end for all that was posted to its own context.
    ''' </summary>
    Sub UseFormsContext()
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
    End Sub

    ''' <summary>Pumps the form's messages until condition holds; fails after ten seconds.</summary>
    Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim deadline As DateTime = DateTime.Now.AddSeconds(10)
        Do Until condition()
            If DateTime.Now > deadline Then Throw New TimeoutException()
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

End Module
