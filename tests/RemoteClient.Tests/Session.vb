Imports System.Windows.Forms

' Each Communicator registers an http channel, so the tests run one at a time.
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
