' The rules that hold with no server at all; the test script runs these before it starts one.
<Trait("Server", "none")>
Public Class NotConnectedTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own unconnected
    ''' Communicator, and calls Dispose after it.
    ''' </summary>
    Private ReadOnly m_Communicator As New Communicator()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The session is ended even though no connection was ever made.
        m_Communicator.Connectivity.TerminateSession()
    End Sub

    <Fact>
    Public Sub ConnectWhereNoServerListensFailsWith4002()
        AssertRefused(4002, Sub() m_Communicator.Connectivity.Connect("localhost"))
        ' The failed attempt leaves IsConnected False.
        Assert.False(m_Communicator.Connectivity.IsConnected())
    End Sub

    <Fact>
    Public Sub MembersRefuseWith4001WhileNotConnected()
        AssertRefused(4001, Sub() m_Communicator.Measure())
        AssertRefused(4001, Sub() m_Communicator.MeasurementRange.XStart = 1530)
        AssertRefused(4001, Sub() m_Communicator.Actions.Abort())
        ' Property setters, actions and status reads are all refused with 4001 while not
        ' connected.
        AssertRefused(4001, Sub() m_Communicator.Status.StatusLog())
    End Sub

    <Fact>
    Public Sub FactoryExportRefusesAWrongPasswordBeforeTheConnectionCheck()
        Dim refusal = Assert.Throws(Of RemoteClient_Exception)(Sub() m_Communicator.Factory.Environmental.ExportCSV("wrong", "environment.csv"))
        Assert.Equal(4001, refusal.Number)
        ' The wrong password is also refused with 4001, so only the message, which names Password,
        ' tells this refusal from the not-connected one.
        Assert.Contains("Password", refusal.Message)
    End Sub

    <Fact>
    Public Sub SaveTurnsAnyFailureInto5001()
        ' Save reports 5001 here rather than the 4001 other members give while not connected.
        AssertRefused(5001, Sub() m_Communicator.File.Save("Run1"))
    End Sub

    <Fact>
    Public Sub ErrorMessagesSetLastErrorAndErrorFlagEachReadOnce()
        Dim received As New List(Of String)
        AddHandler m_Communicator.NewStatus, Sub(message, messageType) received.Add(message)
        Dim status As RCStatus = m_Communicator.Status

        m_Communicator.NewStatusRcvd("lamp failed", ODACommon.eEventLogType.EventLogError, False)
        PumpUntil(Function() received.Count = 1)
        Assert.Equal("EventLogError: lamp failed", status.LastError)
        ' LastError and ErrorFlag clear when read: a second read gives an empty string and False.
        Assert.Equal("", status.LastError)
        Assert.True(status.ErrorFlag)
        Assert.False(status.ErrorFlag)

        m_Communicator.NewStatusRcvd("fan stopped", ODACommon.eEventLogType.eError, False)
        PumpUntil(Function() received.Count = 2)
        ' An eError message sets them the same way, with eError as the prefix.
        Assert.Equal("eError: fan stopped", status.LastError)
        Assert.True(status.ErrorFlag)

        ' A BogusEvent is dropped, and other kinds pass on without touching the error.
        m_Communicator.NewStatusRcvd("bogus", ODACommon.eEventLogType.EventLogError, True)
        m_Communicator.NewStatusRcvd("warming up", ODACommon.eEventLogType.EventLogInformation, False)
        PumpUntil(Function() received.Count >= 3)
        ' The bogus message never reaches NewStatus handlers, and the information message arrives
        ' after the two errors.
        Assert.Equal({"lamp failed", "fan stopped", "warming up"}, received)
        Assert.Equal("", status.LastError)
        Assert.False(status.ErrorFlag)

        ' An unread logged error is kept when an eError follows it.
        m_Communicator.NewStatusRcvd("lamp failed", ODACommon.eEventLogType.EventLogError, False)
        m_Communicator.NewStatusRcvd("fan stopped", ODACommon.eEventLogType.eError, False)
        PumpUntil(Function() received.Count = 5)
        Assert.Equal("EventLogError: lamp failed", status.LastError)
    End Sub

End Class
