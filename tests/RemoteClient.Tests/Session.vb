Imports System.Windows.Forms

' The tests share one stand-in server, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module Session

    ' A Communicator connected to the stand-in server, once its Connected event has come through
    ' this thread's messages.
    Function Connected() As Communicator
        Dim communicator As New Communicator()
        Try
            communicator.Connectivity.Connect("localhost")
            PumpUntil(Function() communicator.Connectivity.IsConnected())
        Catch
            communicator.Connectivity.TerminateSession()
            Throw
        End Try
        Return communicator
    End Function

    ' Runs a test with a connected Communicator, ending its session afterwards.
    Sub WithSession(ByVal test As Action(Of Communicator))
        Dim communicator As Communicator = Connected()
        Try
            test(communicator)
        Finally
            communicator.Connectivity.TerminateSession()
        End Try
    End Sub

    Function LogSummaries(ByVal communicator As Communicator) As List(Of String)
        Return communicator.Status.StatusLog().Select(Function(entry) entry.Summary).ToList()
    End Function

    ' Pumps this thread's messages, as a COM client's message loop would, until the condition holds.
    Sub PumpUntil(ByVal condition As Func(Of Boolean))
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(20)
        Do Until condition()
            If DateTime.Now > giveUp Then Throw New TimeoutException("The condition was not met in time.")
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
    End Sub

    Sub AssertRefused(ByVal number As Integer, ByVal command As Action)
        Assert.Equal(number, Assert.Throws(Of RemoteClient_Exception)(command).Number)
    End Sub

End Module
