' Connects to the instrument on the machine named on the command line, measures one sweep and
' prints some results and the instrument's status log.
Imports System.Windows.Forms
Imports Agilent.LWD.Solnono.InstrumentObjects
Imports RemoteClient

Module Example

    ''' <summary>
    ''' WithEvents wires OnSweepProgress through its Handles clause to whatever instance this field
    ''' holds, so it is assigned before the first call in Main.
    ''' </summary>
    Private WithEvents m_Communicator As Communicator
    ''' <summary>
    ''' Set by OnSweepProgress and polled by PumpUntil from Main.
    ''' </summary>
    Private m_SweepDone As Boolean

    Sub Main(ByVal args() As String)
        m_Communicator = New Communicator()
        Try
            ' args(0) is the machine name; with no argument it throws IndexOutOfRangeException,
            ' and the Finally block still runs TerminateSession.
            m_Communicator.Connectivity.Connect(args(0))
            ' Events reach the Communicator through this thread's message loop.
            PumpUntil(Function() m_Communicator.Connectivity.IsConnected())
            Console.WriteLine("Connected to " & m_Communicator.System.Identity.ProductName)
            m_Communicator.Display.ToggleRemoteIndicator(True)

            m_Communicator.MeasurementRange.XStart = 1530
            m_Communicator.MeasurementRange.XStop = 1560
            m_Communicator.Measure()
            ' The wait ends on any status other than RS_IN_PROGRESS, RS_FAILED included.
            PumpUntil(Function() m_SweepDone)

            Dim results As RCResults = m_Communicator.Results
            Dim loss() As Double = results.YData(ODACommon.eMeasurementType.InsertionLoss, ODACommon.eODAPort.Port1)
            Console.WriteLine("Trace from " & results.XStart(ODACommon.eMeasurementType.InsertionLoss) & " to " & results.XStop(ODACommon.eMeasurementType.InsertionLoss) & " nm, increment " & results.Increment & " nm, " & loss.Length & " points")
            ' An empty trace has no loss(0), so this line throws on zero points.
            Console.WriteLine("Insertion loss at the first point: " & loss(0) & " dB")
            For Each entry As RemoteStatusEntry In m_Communicator.Status.StatusLog()
                Console.WriteLine("Log: " & entry.TimeStamp & " " & entry.EntryType.ToString() & " " & entry.Summary)
            Next
            m_Communicator.Connectivity.Disconnect()
        Finally
            ' Runs on every exit, including a TimeoutException from PumpUntil.
            m_Communicator.Connectivity.TerminateSession()
        End Try
    End Sub

    Private Sub OnSweepProgress(ByVal progress As ODACommon.enumStatus, ByVal testType As ODACommon.enumTestType, ByVal mode As ODACommon.enumAcquisitionMode) Handles m_Communicator.SweepProgress
        Console.WriteLine("Sweep: " & progress.ToString())
        If progress <> ODACommon.enumStatus.RS_IN_PROGRESS Then m_SweepDone = True
    End Sub

    Private Sub PumpUntil(ByVal condition As Func(Of Boolean))
        ' Each call gets its own 30-second limit, so the connection wait and the sweep wait are
        ' timed separately.
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(30)
        Do Until condition()
            If DateTime.Now > giveUp Then Throw New TimeoutException("The instrument did not answer in time.")
            ' DoEvents handles pending messages so the condition can change; the 10 ms sleep keeps
            ' the loop from spinning.
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

End Module
