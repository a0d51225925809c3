' Stand-in for the instrument's remote object, which can't be had: a plain simulated instrument
' that keeps its settings, runs its activities on a background thread, computes a trace from its
' settings and raises the events that RemoteClient's Communicator subscribes to. stubs/Server
' serves it over .NET Remoting.
Imports System.Globalization
Imports System.Threading
Imports Agilent.LWD.Solnono.InstrumentObjects
Imports Agilent.LWD.Solnono.InstrumentObjects.ODACommon

Namespace Agilent.LWD.Solnono.RemoteServices

    Public Class RemoteControl
        Inherits MarshalByRefObject

        Public Event ConnectedEvt(ByVal connected As Boolean, ByVal BogusEvent As Boolean)
        Public Event Remoting(ByVal Remoting As Boolean, ByVal BogusEvent As Boolean)
        Public Event SweepProgress(ByVal eProgress As Integer, ByVal eTestType As Integer, ByVal eTriggerMode As Integer, ByVal BogusEvent As Boolean)
        Public Event TriggerProgress(ByVal eProgress As Integer, ByVal eTriggerMode As Integer, ByVal BogusEvent As Boolean)
        Public Event PresetProgress(ByVal eProgress As Integer, ByVal BogusEvent As Boolean)
        Public Event LambdaZeroProgress(ByVal eProgress As Integer, ByVal BogusEvent As Boolean)
        Public Event LambdaZeroProbability(ByVal dTimeRemaining As Double, ByVal eProbability As Integer, ByVal BogusEvent As Boolean)
        Public Event NewDataUpdate(ByVal port1Index As Integer, ByVal port2Index As Integer, ByVal eLaserMode As Integer, ByVal eAcquisitionMode As Integer, ByVal BogusEvent As Boolean)
        Public Event NewDataUpdatePortMonitor(ByVal Port1InsertionLoss As Double, ByVal Port2InsertionLoss As Double, ByVal Port1GroupDelay As Double, ByVal Port2GroupDelay As Double, ByVal BogusEvent As Boolean)
        Public Event EstimatedTestTime(ByVal sTestName As String, ByVal tsEstimate As Double, ByVal BogusEvent As Boolean)
        Public Event NewStatus(ByVal Message As String, ByVal MessageType As Integer, ByVal BogusEvent As Boolean)
        Public Event ReconnectEvt(ByVal eventType As Integer, ByVal BogusEvent As Boolean)

        ' Minimum, maximum and default of each checked value (RFModSetting in Hz).
        Private Shared ReadOnly s_Ranges As New Dictionary(Of eValidateDataType, Double()) From {
            {eValidateDataType.TLSHighPower, {-10, 10, 5}},
            {eValidateDataType.SpecifiedLength, {0, 100000, 1000}},
            {eValidateDataType.IndexOfRefraction, {1, 2, 1.4682}},
            {eValidateDataType.StartStop, {1520, 1630, 1520}},
            {eValidateDataType.NormalizationStartStop, {1520, 1630, 1520}},
            {eValidateDataType.Frequency, {0.001, 10, 0.05}},
            {eValidateDataType.Data, {1001, 40001, 1001}},
            {eValidateDataType.RFModSetting, {1000000.0, 3000000000.0, 1000000000.0}},
            {eValidateDataType.SamplesPerPoint, {1, 64, 4}}}

        ' Name, short name and description of each fit; a fit's polynomial degree is its row plus one.
        Private Shared ReadOnly s_Fits As String(,) = {
            {"Linear", "Lin", "Least-squares straight line"},
            {"Quadratic", "Quad", "Least-squares second-order polynomial"},
            {"Cubic", "Cub", "Least-squares third-order polynomial"}}

        ' The stand-in's fiber: its one-way delay in seconds, from which a measured length follows.
        Private Const FiberDelay As Double = 0.000005
        Private Const SpeedOfLight As Double = 299792458

        Private m_Connected As Boolean
        Private m_State As eInstrumentStatus = eInstrumentStatus.iIdle
        Private m_Aborted As Boolean
        Private m_ValidNormalization As Boolean
        Private m_LambdaZero As Boolean
        Private m_TimeToLambdaZero As Double
        Private m_FactoryTLSUseCustomSettings As Boolean
        Private m_TraceStart, m_TraceStop As Double
        Private m_TracePoints As Integer
        Private m_FiberLength() As Double = {0, 0}
        Private ReadOnly m_Log As New List(Of String)
        Private ReadOnly m_SavedFiles As New HashSet(Of String)
        Private ReadOnly m_FitCoefficients As New Dictionary(Of String, Double())

        Public Sub New()
            SetDefaults()
        End Sub

        ' A null lease keeps the served object alive for as long as the server runs.
        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

#Region " Settings "
        Public Property PortsEnabled As ePortsEnabled
        Public Property MeasurementType As eDispersionMode
        Public Property DoDispersion As eDispersionMode
        Public Property TriggerModeParams As eTriggerType
        Public Property GDOffsetMode As eGDOffsetMode
        Public Property LengthMode As Integer
        Public Property IndexOfRefraction As Double
        Public Property SpecifiedLengthPort1 As Double
        Public Property SpecifiedLengthPort2 As Double
        Public Property IFBandwidth As Integer
        Public Property SamplesPerWavelengthStep As Integer
        Public Property DynamicDriftReduction As Boolean
        Public Property MeasurementStart As Double
        Public Property MeasurementStop As Double
        Public Property TLSHighPower As Double
        Public Property FactoryTLSPower As Double
        Public Property FactoryTLSSweptMargin As Double
        Public Property NormalizationStepCountSweptMode As Integer
        Public Property NormalizationStepSizeSteppedMode As Double
        Public Property NormalizationUseCustomSettings As Boolean
        Public Property NormalizationStart As Double
        Public Property NormalizationStop As Double
        Public Property PDAEnabled As Boolean
        Public Property StepCountSweptMode As Integer
        Public Property StepSizeSteppedMode As Double
        Public Property AutoModulationFrequency As Boolean
        Public Property RFModulationFrequency As Double

        ' The stand-in holds no factory password: it keeps the value whatever password comes with it.
        Public Property FactoryTLSUseCustomSettings(ByVal password As String) As Boolean
            Get
                Return m_FactoryTLSUseCustomSettings
            End Get
            Set(ByVal value As Boolean)
                m_FactoryTLSUseCustomSettings = value
            End Set
        End Property

        ' The instrument's start-up values, which Preset restores.
        Private Sub SetDefaults()
            PortsEnabled = ePortsEnabled.BothPorts
            MeasurementType = eDispersionMode.NoDispersion
            DoDispersion = eDispersionMode.NoDispersion
            TriggerModeParams = eTriggerType.Internal
            GDOffsetMode = eGDOffsetMode.NoOffset
            LengthMode = ODALength.eLengthMode.Measured
            IndexOfRefraction = s_Ranges(eValidateDataType.IndexOfRefraction)(2)
            SpecifiedLengthPort1 = s_Ranges(eValidateDataType.SpecifiedLength)(2)
            SpecifiedLengthPort2 = s_Ranges(eValidateDataType.SpecifiedLength)(2)
            IFBandwidth = ODASensitivity.eIFBandwidth.IF1kHz
            SamplesPerWavelengthStep = CInt(s_Ranges(eValidateDataType.SamplesPerPoint)(2))
            DynamicDriftReduction = False
            MeasurementStart = s_Ranges(eValidateDataType.StartStop)(2)
            MeasurementStop = 1570
            TLSHighPower = s_Ranges(eValidateDataType.TLSHighPower)(2)
            FactoryTLSPower = TLSHighPower
            FactoryTLSSweptMargin = 10
            NormalizationStepCountSweptMode = ODAResolution.eTracePointsSweptMode.Points1001
            NormalizationStepSizeSteppedMode = s_Ranges(eValidateDataType.Frequency)(2)
            NormalizationUseCustomSettings = False
            NormalizationStart = s_Ranges(eValidateDataType.NormalizationStartStop)(2)
            NormalizationStop = 1570
            PDAEnabled = False
            StepCountSweptMode = CInt(s_Ranges(eValidateDataType.Data)(2))
            StepSizeSteppedMode = s_Ranges(eValidateDataType.Frequency)(2)
            AutoModulationFrequency = True
            RFModulationFrequency = s_Ranges(eValidateDataType.RFModSetting)(2)
            m_FactoryTLSUseCustomSettings = False
        End Sub

        Public Sub ValidDataCheck(ByVal dataType As eValidateDataType, ByRef minimum As Double, ByRef maximum As Double, ByRef defaultValue As Double)
            Dim range() As Double = s_Ranges(dataType)
            minimum = range(0)
            maximum = range(1)
            defaultValue = range(2)
        End Sub
#End Region

#Region " State "
        Public ReadOnly Property Connected() As Boolean
            Get
                Return m_Connected
            End Get
        End Property

        Public ReadOnly Property InstrumentState() As eInstrumentStatus
            Get
                Return m_State
            End Get
        End Property

        Public ReadOnly Property ValidNormalization() As Boolean
            Get
                Return m_ValidNormalization
            End Get
        End Property

        Public ReadOnly Property LambdaZero() As Boolean
            Get
                Return m_LambdaZero
            End Get
        End Property

        Public ReadOnly Property EstimatedTimeToLambdaZero() As Double
            Get
                Return m_TimeToLambdaZero
            End Get
        End Property

        Public ReadOnly Property ProductName As String = "Stand-in optical test instrument"
        Public ReadOnly Property ProductId As String = "STAND-IN"
        Public ReadOnly Property CompanyName As String = "RemoteClient stand-in"
        Public ReadOnly Property ProductVersion As String = "1.0.0.0"
#End Region

#Region " Connection and events "
        Public Sub ClientConnectedNotify(ByVal client As String, ByVal version As String)
            m_Connected = True
            Fire(ConnectedEvtEvent, Sub(h) h(True, False))
        End Sub

        Public Sub ClientDisconnectedNotify()
            Fire(ConnectedEvtEvent, Sub(h) h(False, False))
            m_Connected = False
        End Sub

        Public Sub ConnectionCheckNotify()
        End Sub

        Public Sub RemoveAllRCEventDelegates()
            ConnectedEvtEvent = Nothing
            RemotingEvent = Nothing
            SweepProgressEvent = Nothing
            TriggerProgressEvent = Nothing
            PresetProgressEvent = Nothing
            LambdaZeroProgressEvent = Nothing
            LambdaZeroProbabilityEvent = Nothing
            NewDataUpdateEvent = Nothing
            NewDataUpdatePortMonitorEvent = Nothing
            EstimatedTestTimeEvent = Nothing
            NewStatusEvent = Nothing
            ReconnectEvtEvent = Nothing
        End Sub

        ' Calls each subscriber of an event through its own delegate type (Mono can't invoke a
        ' remote subscriber by reflection); one that no longer answers is dropped.
        Private Sub Fire(Of T As Class)(ByRef handlers As T, ByVal raise As Action(Of T))
            Dim subscribers As [Delegate] = TryCast(handlers, [Delegate])
            If subscribers Is Nothing Then Return
            For Each handler As [Delegate] In subscribers.GetInvocationList()
                Try
                    raise(DirectCast(CObj(handler), T))
                Catch ex As Exception
                    handlers = DirectCast(CObj([Delegate].Remove(DirectCast(CObj(handlers), [Delegate]), handler)), T)
                End Try
            Next
        End Sub
#End Region

#Region " Log "
        Public Function StatusLog() As String()
            SyncLock m_Log
                Return m_Log.ToArray()
            End SyncLock
        End Function

        Public Sub SendMsgToODA(ByVal summary As String, ByVal detail As String, ByVal entryType As EventLogEntryType)
            Log(summary, detail, entryType)
        End Sub

        ' Adds a "time|summary|type|detail" line and raises NewStatus; the EventLog kinds of
        ' eEventLogType share their numbers with EventLogEntryType.
        Private Sub Log(ByVal summary As String, ByVal detail As String, ByVal entryType As EventLogEntryType)
            SyncLock m_Log
                m_Log.Add(DateTime.Now.ToString("s") & "|" & summary & "|" & CInt(entryType) & "|" & detail)
            End SyncLock
            Fire(NewStatusEvent, Sub(h) h(summary, CInt(entryType), False))
        End Sub

        Private Sub LogCall(ByVal notify As String, ByVal ParamArray args() As Object)
            Log(notify & "(" & String.Join(", ", args) & ")", "", EventLogEntryType.Information)
        End Sub

        Public Sub PrintNotify()
            LogCall("PrintNotify")
        End Sub

        Public Sub SaveNotify(ByVal filename As String)
            SyncLock m_SavedFiles
                m_SavedFiles.Add(filename)
            End SyncLock
            LogCall("SaveNotify", filename)
        End Sub

        Public Sub RecallNotify(ByVal filename As String)
            SyncLock m_SavedFiles
                If Not m_SavedFiles.Contains(filename) Then
                    Log("RecallNotify(" & filename & ") failed", "The file was never saved.", EventLogEntryType.Error)
                    Return
                End If
            End SyncLock
            LogCall("RecallNotify", filename)
        End Sub

        Public Sub FileExportNotify(ByVal filename As String)
            LogCall("FileExportNotify", filename)
        End Sub

        Public Sub FileExportEnvironNotify(ByVal filename As String)
            LogCall("FileExportEnvironNotify", filename)
        End Sub

        Public Sub AnnounceRemoteNotify(ByVal remote As Boolean)
            LogCall("AnnounceRemoteNotify", remote)
            Fire(RemotingEvent, Sub(h) h(remote, False))
        End Sub

        Public Sub ToggleModeNotify(ByVal mode As eLayoutMode)
            LogCall("ToggleModeNotify", mode)
        End Sub

        Public Sub DefineTraceNotify(ByVal graphNumber As Integer, ByVal trace As eTraceLetter, ByVal port As eODAPort, ByVal measurementType As eMeasurementType)
            LogCall("DefineTraceNotify", graphNumber, trace, port, measurementType)
        End Sub

        Public Sub AutoscaleNotify(ByVal enabled As Boolean)
            LogCall("AutoscaleNotify", enabled)
        End Sub

        Public Sub LaserStateNotify(ByVal onOffState As enumOnOff)
            LogCall("LaserStateNotify", onOffState)
        End Sub

        Public Sub ClearModBias()
            LogCall("ClearModBias")
        End Sub

        Public Sub ClearPDA(ByVal port As eODAPort)
            LogCall("ClearPDA", port)
        End Sub

        Public Sub ClearGDAndInsertionLossOffsets(ByVal port As eODAPort)
            LogCall("ClearGDAndInsertionLossOffsets", port)
        End Sub
#End Region

#Region " Activities "
        ' Runs work on a background thread with the instrument in the given state; the instrument is
        ' idle again before finish learns whether the work completed or was aborted.
        Private Sub Run(ByVal state As eInstrumentStatus, ByVal work As Action, ByVal finish As Action(Of enumStatus))
            m_State = state
            m_Aborted = False
            Dim worker As New Thread(
                Sub()
                    Dim result As enumStatus = enumStatus.RS_COMPLETE
                    Try
                        work()
                    Catch ex As OperationCanceledException
                        result = enumStatus.RS_FAILED
                    End Try
                    m_State = eInstrumentStatus.iIdle
                    finish(result)
                End Sub)
            worker.IsBackground = True
            worker.Start()
        End Sub

        ' Waits, throwing OperationCanceledException once an abort has come.
        Private Sub Pause(ByVal milliseconds As Integer)
            Dim ends As DateTime = DateTime.Now.AddMilliseconds(milliseconds)
            Do
                If m_Aborted Then Throw New OperationCanceledException()
                Thread.Sleep(20)
            Loop While DateTime.Now < ends
        End Sub

        Public Sub AbortMeasurementNotify()
            m_Aborted = True
            LogCall("AbortMeasurementNotify")
        End Sub

        Public Sub StartSweepNotify()
            Run(eInstrumentStatus.iMeasuring,
                Sub()
                    Fire(EstimatedTestTimeEvent, Sub(h) h("Sweep", 1.0, False))
                    Fire(SweepProgressEvent, Sub(h) h(CInt(enumStatus.RS_IN_PROGRESS), CInt(enumTestType.Measurement), CInt(enumAcquisitionMode.SingleSweep), False))
                    Pause(1000)
                    m_TraceStart = MeasurementStart
                    m_TraceStop = MeasurementStop
                    m_TracePoints = StepCountSweptMode
                End Sub,
                Sub(result)
                    Fire(SweepProgressEvent, Sub(h) h(CInt(result), CInt(enumTestType.Measurement), CInt(enumAcquisitionMode.SingleSweep), False))
                    If result = enumStatus.RS_COMPLETE Then
                        Fire(TriggerProgressEvent, Sub(h) h(CInt(result), CInt(enumAcquisitionMode.SingleSweep), False))
                        Fire(NewDataUpdateEvent, Sub(h) h(m_TracePoints, m_TracePoints, CInt(enumLaserMode.Swept), CInt(enumAcquisitionMode.SingleSweep), False))
                    End If
                End Sub)
        End Sub

        Public Sub StartLengthMeasurementNotify()
            Run(eInstrumentStatus.iMeasuringLength,
                Sub()
                    Fire(SweepProgressEvent, Sub(h) h(CInt(enumStatus.RS_IN_PROGRESS), CInt(enumTestType.Length), CInt(enumAcquisitionMode.SingleSweep), False))
                    Pause(300)
                    m_FiberLength = New Double() {LengthOf(SpecifiedLengthPort1), LengthOf(SpecifiedLengthPort2)}
                End Sub,
                Sub(result) Fire(SweepProgressEvent, Sub(h) h(CInt(result), CInt(enumTestType.Length), CInt(enumAcquisitionMode.SingleSweep), False)))
        End Sub

        ' A specified length is taken as it is; a measured one is what the fiber's delay gives at the
        ' set index of refraction.
        Private Function LengthOf(ByVal specifiedLength As Double) As Double
            If LengthMode = ODALength.eLengthMode.Specified Then Return specifiedLength
            Return SpeedOfLight * FiberDelay / IndexOfRefraction
        End Function

        Public Sub StartNormalizationNotify()
            Normalize(enumTestType.Normalization)
        End Sub

        Public Sub ModBiasNotify()
            Normalize(enumTestType.ModBias)
        End Sub

        Private Sub Normalize(ByVal testType As enumTestType)
            Run(eInstrumentStatus.iNormalizing,
                Sub()
                    Fire(SweepProgressEvent, Sub(h) h(CInt(enumStatus.RS_IN_PROGRESS), CInt(testType), CInt(enumAcquisitionMode.SingleSweep), False))
                    Pause(300)
                End Sub,
                Sub(result)
                    If result = enumStatus.RS_COMPLETE Then m_ValidNormalization = True
                    Fire(SweepProgressEvent, Sub(h) h(CInt(result), CInt(testType), CInt(enumAcquisitionMode.SingleSweep), False))
                End Sub)
        End Sub

        Public Sub PresetNotify()
            Run(eInstrumentStatus.iPresetting,
                Sub()
                    Fire(PresetProgressEvent, Sub(h) h(CInt(enumStatus.RS_IN_PROGRESS), False))
                    Pause(300)
                    SetDefaults()
                End Sub,
                Sub(result) Fire(PresetProgressEvent, Sub(h) h(CInt(result), False)))
        End Sub

        ' The source settles while the instrument stays idle, counting its estimated time down.
        Public Sub ForceLambdaZeroNotify()
            m_LambdaZero = True
            m_TimeToLambdaZero = 1.0
            Run(eInstrumentStatus.iIdle,
                Sub()
                    Fire(LambdaZeroProgressEvent, Sub(h) h(CInt(enumStatus.RS_IN_PROGRESS), False))
                    For Each probability As enumTLSSettlingProbability In {enumTLSSettlingProbability.Low, enumTLSSettlingProbability.Medium, enumTLSSettlingProbability.High}
                        Fire(LambdaZeroProbabilityEvent, Sub(h) h(m_TimeToLambdaZero, CInt(probability), False))
                        Pause(400)
                        m_TimeToLambdaZero = Math.Max(0, m_TimeToLambdaZero - 0.4)
                    Next
                End Sub,
                Sub(result)
                    m_LambdaZero = False
                    m_TimeToLambdaZero = 0
                    Fire(LambdaZeroProgressEvent, Sub(h) h(CInt(result), False))
                End Sub)
        End Sub

        Public Sub DriftMonitorNotify()
            Run(eInstrumentStatus.iPortMonitoring,
                Sub()
                    For reading As Integer = 1 To 3
                        Fire(NewDataUpdatePortMonitorEvent, Sub(h) h(-0.5 - reading * 0.01, -0.6 - reading * 0.01, 5 + reading * 0.1, 6 + reading * 0.1, False))
                        Pause(100)
                    Next
                End Sub,
                Sub(result)
                End Sub)
        End Sub
#End Region

#Region " Results "
        Public Function GetXStartVal() As Double
            Return m_TraceStart
        End Function

        Public Function GetXStopVal() As Double
            Return m_TraceStop
        End Function

        Public Function GetXIncrement() As Double
            If m_TracePoints < 2 Then Return 0
            Return (m_TraceStop - m_TraceStart) / (m_TracePoints - 1)
        End Function

        Public Function GetXValueFromPointIndex(ByVal pointIndex As Integer) As Double
            Return m_TraceStart + pointIndex * GetXIncrement()
        End Function

        Public Sub CheckIfPointIndexInBounds(ByVal measurementType As eMeasurementType, ByVal pointIndex As Integer)
            If pointIndex < 0 OrElse pointIndex >= m_TracePoints Then
                Throw New ArgumentOutOfRangeException("pointIndex", pointIndex, "The trace has " & m_TracePoints & " points.")
            End If
        End Sub

        ' A plain curve per measurement type, port 2 one unit above port 1; points above the
        ' normalization range have no data (NaN).
        Public Function GetDataForGraph(ByVal measurementType As eMeasurementType, ByVal port As eODAPort) As Double()
            Dim data(m_TracePoints - 1) As Double
            For index As Integer = 0 To m_TracePoints - 1
                Dim x As Double = GetXValueFromPointIndex(index)
                Dim offset As Double = x - 1550
                If x > NormalizationStop Then
                    data(index) = Double.NaN
                ElseIf measurementType = eMeasurementType.InsertionLoss Then
                    data(index) = -0.5 - 0.001 * offset * offset + port
                ElseIf measurementType = eMeasurementType.GroupDelay Then
                    data(index) = 5 + 0.01 * offset * offset + port
                Else
                    data(index) = 0.02 * offset + port
                End If
            Next
            Return data
        End Function

        Public Function GetFiberLengthResults(ByVal measNormType As eMeasNormDataType, ByVal port As eODAPort) As Double
            Return m_FiberLength(port)
        End Function
#End Region

#Region " Curve fit "
        Public Function CurveFitCatalog() As String()
            Dim names(s_Fits.GetUpperBound(0)) As String
            For row As Integer = 0 To s_Fits.GetUpperBound(0)
                names(row) = s_Fits(row, 0)
            Next
            Return names
        End Function

        Public Function CurveFitShortName(ByVal name As String) As String
            Return s_Fits(FitRow(name), 1)
        End Function

        Public Function CurveFitDescription(ByVal name As String) As String
            Return s_Fits(FitRow(name), 2)
        End Function

        ' The general form, a carriage return, then the equation of the last fit by that name.
        Public Function CurveFitEquation(ByVal name As String) As String
            Dim degree As Integer = FitRow(name) + 1
            Dim general As New List(Of String)
            Dim fitted As New List(Of String)
            Dim coefficients() As Double = Nothing
            m_FitCoefficients.TryGetValue(name, coefficients)
            For power As Integer = 0 To degree
                general.Add("a" & power & Term(power))
                If coefficients IsNot Nothing Then fitted.Add(coefficients(power).ToString("G6", CultureInfo.InvariantCulture) & Term(power))
            Next
            Return "y = " & String.Join(" + ", general) & ControlChars.Cr & If(coefficients Is Nothing, "", "y = " & String.Join(" + ", fitted))
        End Function

        Private Shared Function Term(ByVal power As Integer) As String
            Return If(power = 0, "", If(power = 1, "*x", "*x^" & power))
        End Function

        Private Shared Function FitRow(ByVal name As String) As Integer
            For row As Integer = 0 To s_Fits.GetUpperBound(0)
                If s_Fits(row, 0) = name Then Return row
            Next
            Throw New ArgumentException("No curve fit is named " & name & ".", "name")
        End Function

        ' Fits the points lowerLimit to upperLimit by least squares (the normal equations, solved by
        ' Gauss-Jordan elimination) and fills both output arrays with the fitted value at every x.
        Public Sub CurveFitComputation(ByVal name As String, ByVal xValues() As Double, ByVal yValues() As Double, ByRef approxData() As Double, ByRef answer() As Double, ByVal lowerLimit As Integer, ByVal upperLimit As Integer)
            Dim degree As Integer = FitRow(name) + 1
            Dim system(degree, degree + 1) As Double
            For point As Integer = lowerLimit To upperLimit
                For row As Integer = 0 To degree
                    For column As Integer = 0 To degree
                        system(row, column) += xValues(point) ^ (row + column)
                    Next
                    system(row, degree + 1) += yValues(point) * xValues(point) ^ row
                Next
            Next
            For pivot As Integer = 0 To degree
                Dim best As Integer = pivot
                For row As Integer = pivot + 1 To degree
                    If Math.Abs(system(row, pivot)) > Math.Abs(system(best, pivot)) Then best = row
                Next
                For column As Integer = 0 To degree + 1
                    Dim swap As Double = system(pivot, column)
                    system(pivot, column) = system(best, column)
                    system(best, column) = swap
                Next
                For row As Integer = 0 To degree
                    If row <> pivot Then
                        Dim factor As Double = system(row, pivot) / system(pivot, pivot)
                        For column As Integer = pivot To degree + 1
                            system(row, column) -= factor * system(pivot, column)
                        Next
                    End If
                Next
            Next
            Dim coefficients(degree) As Double
            For row As Integer = 0 To degree
                coefficients(row) = system(row, degree + 1) / system(row, row)
            Next
            m_FitCoefficients(name) = coefficients
            ReDim approxData(xValues.Length - 1)
            ReDim answer(xValues.Length - 1)
            For point As Integer = 0 To xValues.Length - 1
                For power As Integer = 0 To degree
                    approxData(point) += coefficients(power) * xValues(point) ^ power
                Next
                answer(point) = approxData(point)
            Next
        End Sub
#End Region

    End Class

End Namespace
