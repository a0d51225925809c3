' The library's jobs, each through a Communicator connected to the stand-in server.
Public Class JobTests

    <Fact>
    Public Sub MeasureASweepAndFollowIt()
        WithSession(
            Sub(communicator)
                Dim sweeps As New List(Of ODACommon.enumStatus)
                Dim estimates As New List(Of String)
                Dim dataUpdates As Integer = 0
                AddHandler communicator.SweepProgress, Sub(progress, testType, mode) sweeps.Add(progress)
                AddHandler communicator.EstimatedTestTime, Sub(testName, estimate) estimates.Add(testName & " " & estimate)
                AddHandler communicator.NewDataUpdate, Sub(laserMode, mode) dataUpdates += 1
                ' Each TriggerProgress report must be RS_COMPLETE; the check runs inside the
                ' handler whenever the event fires.
                AddHandler communicator.TriggerProgress, Sub(progress, mode) Assert.Equal(ODACommon.enumStatus.RS_COMPLETE, progress)

                communicator.Measure()
                ' Measure returns while the job is still running: the state already reads
                ' iMeasuring right after the call.
                Assert.Equal(ODACommon.eInstrumentStatus.iMeasuring, communicator.Status.InstrumentState)
                PumpUntil(Function() dataUpdates = 1)
                ' By the first data update the sweep has reported exactly two steps, in progress
                ' then complete, and one time estimate has come in.
                Assert.Equal(New ODACommon.enumStatus() {ODACommon.enumStatus.RS_IN_PROGRESS, ODACommon.enumStatus.RS_COMPLETE}, sweeps.ToArray())
                Assert.Equal({"Sweep 1"}, estimates)
                Assert.True(communicator.Status.TriggerComplete)
                ' Once the data has arrived the trigger is flagged complete and the instrument is
                ' back to idle.
                Assert.Equal(ODACommon.eInstrumentStatus.iIdle, communicator.Status.InstrumentState)

                communicator.Actions.Measure()
                PumpUntil(Function() dataUpdates = 2)
                ' Actions.Measure starts the same job: it adds another in-progress and complete
                ' pair, bringing the sweep reports to four.
                Assert.Equal(4, sweeps.Count)
            End Sub)
    End Sub

    ' Also covers the rule that a busy instrument refuses settings (4005) but still takes Abort.
    <Fact>
    Public Sub AbortARunningMeasurement()
        WithSession(
            Sub(communicator)
                Dim sweeps As New List(Of ODACommon.enumStatus)
                AddHandler communicator.SweepProgress, Sub(progress, testType, mode) sweeps.Add(progress)

                communicator.Actions.Measure()
                ' While the measurement runs, changing a setting is refused with 4005.
                AssertRefused(4005, Sub() communicator.MeasurementRange.XStart = 1530)
                communicator.Actions.Abort()
                PumpUntil(Function() sweeps.Count = 2)
                ' Aborting turns the second sweep report into RS_FAILED instead of RS_COMPLETE,
                ' and the state returns to idle.
                Assert.Equal(ODACommon.enumStatus.RS_FAILED, sweeps(1))
                Assert.Equal(ODACommon.eInstrumentStatus.iIdle, communicator.Status.InstrumentState)
                ' Contains over a list of strings looks for an equal entry, so the log must hold
                ' the summary AbortMeasurementNotify() exactly as written.
                Assert.Contains("AbortMeasurementNotify()", LogSummaries(communicator))
            End Sub)
    End Sub

    <Fact>
    Public Sub Normalize()
        WithSession(
            Sub(communicator)
                Dim finished As New List(Of ODACommon.enumTestType)
                AddHandler communicator.SweepProgress,
                    Sub(progress, testType, mode)
                        If progress = ODACommon.enumStatus.RS_COMPLETE Then finished.Add(testType)
                    End Sub

                ' Without an argument Normalize runs a Normalization test; Normalize(True) runs a
                ' ModBias test, and the order of completed test types is checked below.
                communicator.Actions.Normalize()
                PumpUntil(Function() finished.Count = 1)
                communicator.Actions.Normalize(True)
                PumpUntil(Function() finished.Count = 2)
                Assert.Equal(New ODACommon.enumTestType() {ODACommon.enumTestType.Normalization, ODACommon.enumTestType.ModBias}, finished.ToArray())
                ' After both runs the normalization is flagged valid.
                Assert.True(communicator.Status.ValidNormalization)
            End Sub)
    End Sub

    <Fact>
    Public Sub NormalizationRangeSettingsAndClears()
        WithSession(
            Sub(communicator)
                ' The range object is taken once and reused: each value written through it reads
                ' back through the same object.
                Dim range As RCNormalizationRange = communicator.NormalizationRange
                range.UseCustomNormalization = True
                range.XStart = 1525
                range.XStop = 1575
                range.PDAEnabled = True
                range.Stepped.Increment = 0.2
                range.Swept.TracePoints = ODAResolution.eTracePointsSweptMode.Points2001
                Assert.True(range.UseCustomNormalization)
                Assert.Equal(1525.0, range.XStart)
                Assert.Equal(1575.0, range.XStop)
                Assert.True(range.PDAEnabled)
                Assert.Equal(0.2, range.Stepped.Increment)
                Assert.Equal(ODAResolution.eTracePointsSweptMode.Points2001, range.Swept.TracePoints)

                Dim minimum, maximum, defaultValue As Double
                ' ValidStartStop fills its two ByRef arguments with the allowed wavelengths, 1520
                ' to 1630, the same limits the measurement range reports.
                range.ValidStartStop(minimum, maximum)
                Assert.Equal({1520.0, 1630.0}, {minimum, maximum})
                ' The stepped increment limits, 0.001 to 10 with default 0.05, match those of the
                ' resolution's stepped settings.
                range.Stepped.ValidIncrement(minimum, maximum, defaultValue)
                Assert.Equal({0.001, 10, 0.05}, {minimum, maximum, defaultValue})

                range.ClearModBias()
                range.ClearPDA(ODACommon.eODAPort.Port2)
                range.ClearGDAndInsertionLossOffsets(ODACommon.eODAPort.Port1)
                Dim log As List(Of String) = LogSummaries(communicator)
                ' Each clear call writes one log summary naming its port by enum name; only the
                ' last three entries are compared, so earlier entries of the session do not
                ' matter.
                Assert.Equal({"ClearModBias()", "ClearPDA(Port2)", "ClearGDAndInsertionLossOffsets(Port1)"}, log.Skip(log.Count - 3))
            End Sub)
    End Sub

    <Fact>
    Public Sub MeasurementRange()
        WithSession(
            Sub(communicator)
                communicator.MeasurementRange.XStart = 1535.5
                communicator.MeasurementRange.XStop = 1565.5
                Assert.Equal(1535.5, communicator.MeasurementRange.XStart)
                Assert.Equal(1565.5, communicator.MeasurementRange.XStop)
                Dim minimum, maximum As Double
                communicator.MeasurementRange.ValidStartStop(minimum, maximum)
                Assert.Equal({1520.0, 1630.0}, {minimum, maximum})
            End Sub)
    End Sub

    ' Also covers the rule that the caller works in MHz while the server holds Hz.
    <Fact>
    Public Sub Resolution()
        WithSession(
            Sub(communicator)
                Dim resolution As RCResolution = communicator.Resolution
                resolution.RFModulationFrequency = 2.5
                ' Setting 2.5 stores 2.5 × 1,000,000 = 2,500,000 on the server object, and reading
                ' back gives 2.5 again.
                Assert.Equal(2500000.0, communicator.serviceClassObj.RFModulationFrequency)
                Assert.Equal(2.5, resolution.RFModulationFrequency)
                Dim minimum, maximum, defaultValue As Double
                resolution.ValidRFModulationFrequency(minimum, maximum, defaultValue)
                ' The RF modulation frequency limits come back as 1 to 3000 with default 1000; the
                ' 2.5 set above lies inside them.
                Assert.Equal({1.0, 3000, 1000}, {minimum, maximum, defaultValue})

                resolution.Stepped.Increment = 0.4
                resolution.Stepped.AutoModulationFrequency = False
                resolution.Swept.TracePoints = ODAResolution.eTracePointsSweptMode.Points40001
                Assert.Equal(0.4, resolution.Stepped.Increment)
                Assert.False(resolution.Stepped.AutoModulationFrequency)
                Assert.Equal(ODAResolution.eTracePointsSweptMode.Points40001, resolution.Swept.TracePoints)
                resolution.Stepped.ValidIncrement(minimum, maximum, defaultValue)
                Assert.Equal({0.001, 10, 0.05}, {minimum, maximum, defaultValue})
                Dim fewest, most As Integer
                resolution.Stepped.ValidTracePoints(fewest, most)
                ' The trace-point limits are whole numbers, 1001 to 40001, so they are read into
                ' Integer variables.
                Assert.Equal({1001, 40001}, {fewest, most})
            End Sub)
    End Sub

    <Fact>
    Public Sub MeasureLength()
        WithSession(
            Sub(communicator)
                Dim lengthsDone As Integer = 0
                AddHandler communicator.SweepProgress,
                    Sub(progress, testType, mode)
                        ' Only completed Length tests are counted, so sweep reports of other test
                        ' types do not move the count.
                        If testType = ODACommon.enumTestType.Length AndAlso progress = ODACommon.enumStatus.RS_COMPLETE Then lengthsDone += 1
                    End Sub
                Dim length As RCLength = communicator.Length

                length.Mode = ODALength.eLengthMode.Measured
                length.IndexOfRefraction = 1.5
                communicator.Actions.MeasureLength()
                ' In measured mode the length follows from the fiber's delay: 299792458 m/s ×
                ' 0.000005 s / 1.5 ≈ 999.308 m on Port1, compared to six decimal places.
                PumpUntil(Function() lengthsDone = 1)
                ' The stand-in fiber delays light by 5 microseconds.
                Assert.Equal(299792458 * 0.000005 / 1.5, communicator.Results.FiberLength(ODACommon.eMeasNormDataType.Measurement, ODACommon.eODAPort.Port1), 6)

                length.Mode = ODALength.eLengthMode.Specified
                length.SpecifiedLengthPort1 = 120
                length.SpecifiedLengthPort2 = 250
                Assert.Equal(ODALength.eLengthMode.Specified, length.Mode)
                ' Switching to specified mode keeps the index of refraction at 1.5, and each port
                ' holds its own length.
                Assert.Equal({1.5, 120, 250}, {length.IndexOfRefraction, length.SpecifiedLengthPort1, length.SpecifiedLengthPort2})
                communicator.Actions.MeasureLength()
                PumpUntil(Function() lengthsDone = 2)
                ' In specified mode the Port2 result is the entered 250 exactly, with no scaling
                ' by the index.
                Assert.Equal(250.0, communicator.Results.FiberLength(ODACommon.eMeasNormDataType.Measurement, ODACommon.eODAPort.Port2))

                Dim minimum, maximum, defaultValue As Double
                length.ValidSpecifiedLength(minimum, maximum, defaultValue)
                ' Specified lengths range from 0 to 100000 with default 1000; the index of
                ' refraction from 1 to 2 with default 1.4682.
                Assert.Equal({0.0, 100000, 1000}, {minimum, maximum, defaultValue})
                length.ValidIndexOfRefration(minimum, maximum, defaultValue)
                Assert.Equal({1.0, 2, 1.4682}, {minimum, maximum, defaultValue})
            End Sub)
    End Sub

    <Fact>
    Public Sub Sensitivity()
        WithSession(
            Sub(communicator)
                Dim sensitivity As RCSensitivity = communicator.Sensitivity
                sensitivity.IFBandwidth = ODASensitivity.eIFBandwidth.IF10kHz
                sensitivity.SamplesPerPoint = 16
                sensitivity.DynamicDriftReduction = True
                Assert.Equal(ODASensitivity.eIFBandwidth.IF10kHz, sensitivity.IFBandwidth)
                ' The 16 samples per point lie inside the 1 to 64 range reported below, whose
                ' default is 4.
                Assert.Equal(16, sensitivity.SamplesPerPoint)
                Assert.True(sensitivity.DynamicDriftReduction)
                Dim minimum, maximum, defaultValue As Integer
                sensitivity.ValidSamplesPerPoint(minimum, maximum, defaultValue)
                Assert.Equal({1, 64, 4}, {minimum, maximum, defaultValue})
            End Sub)
    End Sub

    <Fact>
    Public Sub InstrumentWideModes()
        WithSession(
            Sub(communicator)
                ' Ports, dispersion mode and trigger mode are set directly on the Communicator
                ' rather than through a settings object, and each reads back as written.
                communicator.Ports = ODACommon.ePortsEnabled.Port2Only
                communicator.DispersionMode = ODACommon.eDispersionMode.DispersionAndSlope
                communicator.TriggerModeParams = ODACommon.eTriggerType.External
                Assert.Equal(ODACommon.ePortsEnabled.Port2Only, communicator.Ports)
                Assert.Equal(ODACommon.eDispersionMode.DispersionAndSlope, communicator.DispersionMode)
                Assert.Equal(ODACommon.eTriggerType.External, communicator.TriggerModeParams)
            End Sub)
    End Sub

    ' Also covers the rule that a settling source refuses commands with 4006, Abort included.
    <Fact>
    Public Sub TunableLaserSourceAndItsSettling()
        WithSession(
            Sub(communicator)
                Dim probabilities As New List(Of ODACommon.enumTLSSettlingProbability)
                Dim progress As New List(Of ODACommon.enumStatus)
                AddHandler communicator.TLSSettlingProbability, Sub(timeRemaining, probability) probabilities.Add(probability)
                AddHandler communicator.TLSSettlingProgress, Sub(status) progress.Add(status)

                communicator.TLS.HighPower = 7.5
                Assert.Equal(7.5, communicator.TLS.HighPower)
                Dim minimum, maximum, defaultValue As Double
                communicator.TLS.ValidTLSHighPower(minimum, maximum, defaultValue)
                ' The 7.5 set above lies within the high-power range of -10 to 10, default 5.
                Assert.Equal({-10.0, 10, 5}, {minimum, maximum, defaultValue})

                communicator.TLS.ForceSettling()
                Assert.True(communicator.Status.TLSSettling)
                ' ForceSettling starts settling at once: the flag is set and a positive time
                ' estimate is reported right after the call.
                Assert.True(communicator.Status.EstimatedTimeToTLSSettling > 0)
                AssertRefused(4006, Sub() communicator.Measure())
                ' A settling source refuses even Abort with 4006, unlike a running measurement,
                ' which takes Abort.
                AssertRefused(4006, Sub() communicator.Actions.Abort())
                PumpUntil(Function() progress.Count = 2)
                Assert.Equal(New ODACommon.enumStatus() {ODACommon.enumStatus.RS_IN_PROGRESS, ODACommon.enumStatus.RS_COMPLETE}, progress.ToArray())
                ' Settling reports in progress then complete, and the settling probability rises
                ' from Low through Medium to High.
                Assert.Equal(New ODACommon.enumTLSSettlingProbability() {ODACommon.enumTLSSettlingProbability.Low, ODACommon.enumTLSSettlingProbability.Medium, ODACommon.enumTLSSettlingProbability.High}, probabilities.ToArray())
                Assert.False(communicator.Status.TLSSettling)
            End Sub)
    End Sub

    <Fact>
    Public Sub ReadMeasurementResults()
        WithSession(
            Sub(communicator)
                Dim swept As Boolean = False
                AddHandler communicator.NewDataUpdate, Sub(laserMode, mode) swept = True
                communicator.MeasurementRange.XStart = 1540
                communicator.MeasurementRange.XStop = 1550
                communicator.Resolution.Swept.TracePoints = ODAResolution.eTracePointsSweptMode.Points1001
                ' Moving the normalization stop to 1550 lets the data cover the whole 1540 to 1550
                ' range.
                communicator.NormalizationRange.XStop = 1550
                communicator.Measure()
                PumpUntil(Function() swept)

                Dim results As RCResults = communicator.Results
                Dim loss = ODACommon.eMeasurementType.InsertionLoss
                Dim delay = ODACommon.eMeasurementType.GroupDelay
                ' The increment is the span over the gaps between points: (1550 − 1540) / (1001 −
                ' 1) = 0.01.
                Assert.Equal(0.01, results.Increment, 9)
                Assert.Equal(1540.0, results.XStart(loss))
                Assert.Equal(1550.0, results.XStop(loss))
                ' Group delay lies between the points: half an increment on, one point fewer.
                Assert.Equal(1540.005, results.XStart(delay), 9)
                ' Group delay ends half an increment short of 1550: 1550 − 0.005 = 1549.995.
                Assert.Equal(1549.995, results.XStop(delay), 9)
                ' Delay point 10 is 1540.005 + 10 × 0.01 = 1540.105.
                Assert.Equal(1540.105, results.XValueFromPointIndex(delay, 10), 9)
                ' Indices run from 0: index 1000 is the last loss point at 1540 + 1000 × 0.01 =
                ' 1550, and 1001 is out of range.
                Assert.Equal(1550.0, results.XValueFromPointIndex(loss, 1000), 9)
                Assert.Throws(Of ArgumentOutOfRangeException)(Sub() results.XValueFromPointIndex(loss, 1001))
                ' Loss has 1001 values per port while group delay has one fewer, 1000; the first
                ' loss value is -0.6.
                Assert.Equal(1001, results.YData(loss, ODACommon.eODAPort.Port1).Length)
                Assert.Equal(-0.6, results.YData(loss, ODACommon.eODAPort.Port1)(0), 9)
                Assert.Equal(1000, results.YData(delay, ODACommon.eODAPort.Port2).Length)

                ' The stand-in has no data (NaN) above the normalization range: the data ends there.
                communicator.NormalizationRange.XStop = 1545.004
                ' Without a new measurement the same results object now stops at 1545.004: loss
                ' points 1540 + k × 0.01 for k = 0 to 500 give 501 values, and delay points
                ' 1540.005 + k × 0.01 for k = 0 to 499 give 500.
                Assert.Equal(501, results.YData(loss, ODACommon.eODAPort.Port1).Length)
                Assert.Equal(500, results.YData(delay, ODACommon.eODAPort.Port1).Length)
            End Sub)
    End Sub

    <Fact>
    Public Sub Files()
        WithSession(
            Sub(communicator)
                Dim messages As Integer = 0
                AddHandler communicator.NewStatus, Sub(message, messageType) messages += 1
                ' A name without an extension gets .oda appended, as the log shows; RUN2.ODA keeps
                ' its upper-case extension and gets no second one.
                communicator.File.Save("Run1")
                communicator.File.Save("RUN2.ODA")
                communicator.File.Recall("Run1.oda")
                communicator.File.ExportCSV("trace.csv")
                Dim log As List(Of String) = LogSummaries(communicator)
                ' Each file call leaves one Notify summary with the final file name, and the last
                ' four entries must match in call order.
                Assert.Equal({"SaveNotify(Run1.oda)", "SaveNotify(RUN2.ODA)", "RecallNotify(Run1.oda)", "FileExportNotify(trace.csv)"}, log.Skip(log.Count - 4))

                communicator.File.Recall("never.oda")
                ' Five messages are awaited, as many as the file calls made, the last being the
                ' failed recall.
                PumpUntil(Function() messages = 5)
                ' The failed recall becomes an error whose LastError text is the message type
                ' name, a colon and the failure summary.
                Assert.Equal("EventLogError: RecallNotify(never.oda) failed", communicator.Status.LastError)
            End Sub)
    End Sub

    <Fact>
    Public Sub PrintTheScreen()
        WithSession(
            Sub(communicator)
                ' Prints are counted before and after, so PrintNotify entries already in the
                ' session log do not upset the check.
                Dim printsBefore As Integer = LogSummaries(communicator).Where(Function(summary) summary = "PrintNotify()").Count()
                communicator.Printing.PrintScreen()
                communicator.Actions.PrintScreen()
                ' Printing.PrintScreen and Actions.PrintScreen each add one PrintNotify entry.
                Assert.Equal(printsBefore + 2, LogSummaries(communicator).Where(Function(summary) summary = "PrintNotify()").Count())
            End Sub)
    End Sub

    ' Also covers the rule that DefineTrace refuses graphs outside 0 to 3 before calling the server.
    <Fact>
    Public Sub Display()
        WithSession(
            Sub(communicator)
                Dim display As RCDisplay = communicator.Display
                display.ToggleMode(ODACommon.eLayoutMode.FourGraphs)
                display.DefineTrace(3, ODACommon.eTraceLetter.B, ODACommon.eODAPort.Port2, ODACommon.eMeasurementType.GroupDelay)
                AssertRefused(4000, Sub() display.DefineTrace(4, ODACommon.eTraceLetter.A, ODACommon.eODAPort.Port1, ODACommon.eMeasurementType.GroupDelay))
                AssertRefused(4000, Sub() display.DefineTrace(-1, ODACommon.eTraceLetter.A, ODACommon.eODAPort.Port1, ODACommon.eMeasurementType.GroupDelay))
                display.AutoscaleDuringMeasurement(True)
                Dim log As List(Of String) = LogSummaries(communicator)
                ' The refused DefineTrace calls left no log entries: the last three are the layout
                ' change, the accepted trace and autoscale.
                Assert.Equal({"ToggleModeNotify(FourGraphs)", "DefineTraceNotify(3, B, Port2, GroupDelay)", "AutoscaleNotify(True)"}, log.Skip(log.Count - 3))

                display.GDOffsetMode = ODACommon.eGDOffsetMode.CenterAtZero
                Assert.Equal(ODACommon.eGDOffsetMode.CenterAtZero, display.GDOffsetMode)
            End Sub)
    End Sub

    <Fact>
    Public Sub SystemPresetPortMonitorAndIdentity()
        WithSession(
            Sub(communicator)
                Dim presets As New List(Of ODACommon.enumStatus)
                Dim readings As New List(Of Double)
                AddHandler communicator.PresetProgress, Sub(progress) presets.Add(progress)
                AddHandler communicator.NewRealTimePortMonitorData, Sub(loss1, loss2, delay1, delay2) readings.AddRange({loss1, loss2, delay1, delay2})

                ' XStart is moved off its preset value first, so the reset to 1520 after Preset
                ' can be seen.
                communicator.MeasurementRange.XStart = 1600
                communicator.System.Preset()
                ' Preset returns before it finishes: PresetComplete is False until two
                ' PresetProgress reports have come in.
                Assert.False(communicator.Status.PresetComplete)
                PumpUntil(Function() presets.Count = 2)
                Assert.True(communicator.Status.PresetComplete)
                Assert.Equal(1520.0, communicator.MeasurementRange.XStart)

                communicator.System.RealTimePortMonitor()
                ' Each port monitor report carries four values, loss and delay for both ports, so
                ' 12 readings means three reports.
                PumpUntil(Function() readings.Count = 12)
                ' Values are rounded to six decimals before comparing, so floating-point noise in
                ' the Doubles does not fail the check.
                Assert.Equal({-0.51, -0.61, 5.1, 6.1}, readings.Take(4).Select(Function(value) Math.Round(value, 6)))

                Dim identity As RCIdentity = communicator.System.Identity
                Assert.Equal({"Stand-in optical test instrument", "STAND-IN", "RemoteClient stand-in", "1.0.0.0"}, {identity.ProductName, identity.ProductId, identity.CompanyName, identity.ProductVersion})
                ' RemotingVersion is expected to equal the ProductVersion of RCWinControl on the
                ' client side.
                Assert.Equal(communicator.RCWinControl.ProductVersion, identity.RemotingVersion)
            End Sub)
    End Sub

    <Fact>
    Public Sub StatusMessagesAndTheStatusLog()
        WithSession(
            Sub(communicator)
                Dim messages As New List(Of String)
                AddHandler communicator.NewStatus, Sub(message, messageType) messages.Add(messageType.ToString() & " " & message)
                communicator.System.LaserState(ODACommon.enumOnOff.On)
                PumpUntil(Function() messages.Count = 1)
                ' Messages arrive as the message type's name, a space, then the summary; an
                ' information message leaves ErrorFlag False.
                Assert.Equal("EventLogInformation LaserStateNotify(On)", messages(0))
                Assert.False(communicator.Status.ErrorFlag)

                ' The newest status log entry holds the same summary with an empty Detail, and its
                ' TimeStamp is a string that DateTime.Parse must read as within a minute of now.
                Dim entry As RemoteStatusEntry = communicator.Status.StatusLog().Last()
                Assert.Equal(EventLogEntryType.Information, entry.EntryType)
                Assert.Equal("LaserStateNotify(On)", entry.Summary)
                Assert.Equal("", entry.Detail)
                Assert.True(DateTime.Now - DateTime.Parse(entry.TimeStamp) < TimeSpan.FromMinutes(1))
            End Sub)
    End Sub

    <Fact>
    Public Sub CurveFit()
        WithSession(
            Sub(communicator)
                Dim fit As RCCurveFit = communicator.Analysis.CurveFit
                Assert.Equal({"Linear", "Quadratic", "Cubic"}, fit.Catalog)
                Assert.Equal("Quad", fit.ShortName("Quadratic"))
                Assert.Equal("Least-squares straight line", fit.Description("Linear"))

                Dim generalForm As String = Nothing
                Dim equation As String = Nothing
                ' x runs 10, 12, 14, 16: the least-squares line through these is y = -16 + 1.5x.
                Dim fitted() As Double = fit.Calculate("Linear", 10, 2, {0.0, 1, 4, 9}, generalForm, equation)
                ' With y = -16 + 1.5x, x = 10 gives -1, 12 gives 2, 14 gives 5 and 16 gives 8;
                ' Calculate takes the first x and the step, 10 and 2, and returns the fitted
                ' values, rounded here to six decimals.
                Assert.Equal({-1.0, 2, 5, 8}, fitted.Select(Function(value) Math.Round(value, 6)))
                Assert.Equal("y = a0 + a1*x", generalForm)
                ' The equation output is the general form, a carriage return, then the form with
                ' the fitted coefficients.
                Assert.Equal("y = a0 + a1*x" & ControlChars.Cr & "y = -16 + 1.5*x", equation)
            End Sub)
    End Sub

    <Fact>
    Public Sub FactorySettings()
        WithSession(
            Sub(communicator)
                Dim factoryTLS As RCFactoryTLS = communicator.Factory.TLS
                factoryTLS.UseCustomSettings("service") = True
                ' The factory TLS power and TLS.HighPower read the same value: setting 8 here
                ' makes HighPower read 8.
                factoryTLS.Power = 8
                factoryTLS.SweptMargin = 12.5
                Assert.True(factoryTLS.UseCustomSettings("service"))
                Assert.Equal(8.0, factoryTLS.Power)
                Assert.Equal(8.0, communicator.TLS.HighPower)
                Assert.Equal(12.5, factoryTLS.SweptMargin)
            End Sub)
    End Sub

End Class
