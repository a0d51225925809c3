Imports System.Threading

Public Class ConnectionTests

    <Fact>
    Public Sub ConnectCheckDisconnectAndEndTheSession()
        Dim communicator As New Communicator()
        ' Collects the value of each Connected event in arrival order, so the final check sees
        ' True from Connect followed by False from Disconnect.
        Dim connectedEvents As New List(Of Boolean)
        AddHandler communicator.Connected, Sub(isConnected) connectedEvents.Add(isConnected)
        Try
            ' A second Communicator can be made and connected beside the first.
            Connected().Connectivity.TerminateSession()
            communicator.Connectivity.Connect("localhost")
            PumpUntil(Function() communicator.Connectivity.IsConnected())
            ' A second Connect on a Communicator that is already connected is refused with 4002,
            ' the same number a connect with no server listening gets.
            AssertRefused(4002, Sub() communicator.Connectivity.Connect("localhost"))

            communicator.Connectivity.Disconnect()
            ' IsConnected turns False as soon as Disconnect returns, while the False event is only
            ' seen after pumping until both events are in.
            Assert.False(communicator.Connectivity.IsConnected())
            PumpUntil(Function() connectedEvents.Count = 2)
            Assert.Equal({True, False}, connectedEvents)
        Finally
            ' Ends this Communicator's session even when an assertion above fails.
            communicator.Connectivity.TerminateSession()
        End Try
    End Sub

    <Fact>
    Public Sub EventsReachTheCreatingThreadBogusOnesAreDroppedAndReconnectKeepsOneHandler()
        WithSession(
            Sub(communicator)
                Dim received As New List(Of Boolean)
                Dim threads As New List(Of Integer)
                AddHandler communicator.Remoting,
                    Sub(isRemoting)
                        received.Add(isRemoting)
                        threads.Add(Thread.CurrentThread.ManagedThreadId)
                    End Sub

                ' The False reported here carries True as its second argument and is expected to
                ' be dropped; only the True from the indicator toggle should reach the handler, on
                ' the test's own thread.
                communicator.RemotingRcvd(False, True)
                communicator.Display.ToggleRemoteIndicator(True)
                PumpUntil(Function() received.Count >= 1)
                Assert.Equal({True}, received)
                Assert.Equal(Thread.CurrentThread.ManagedThreadId, threads(0))

                communicator.ReconnectRcvd(ODARemoting.eRemoteEventTypes.ModRemoting, False)
                communicator.Display.ToggleRemoteIndicator(False)
                communicator.Display.ToggleRemoteIndicator(True)
                ' After the reconnect each toggle must arrive exactly once, giving three values in
                ' all, so the handler is not attached twice.
                PumpUntil(Function() received.Count >= 3)
                Assert.Equal({True, False, True}, received)
                Assert.Contains(LogSummaries(communicator), Function(summary) summary.Contains("reconnect unresponsive event (ModRemoting)"))
            End Sub)
    End Sub

End Class
