' Stand-in for the instrument's shared assembly, which can't be had: the enums, delegates and
' helper classes that RemoteClient uses, with only the members it names.
Namespace Agilent.LWD.Solnono.InstrumentObjects

    Public Class ODACommon
        Public Enum enumStatus
            RS_IN_PROGRESS
            RS_COMPLETE
            RS_FAILED
        End Enum

        Public Enum enumTestType
            Measurement
            Normalization
            ModBias
            Length
        End Enum

        Public Enum enumAcquisitionMode
            SingleSweep
            Continuous
        End Enum

        Public Enum enumLaserMode
            Swept
            Stepped
        End Enum

        Public Enum enumTLSSettlingProbability
            Low
            Medium
            High
        End Enum

        ' The EventLog kinds share their numbers with System.Diagnostics.EventLogEntryType.
        Public Enum eEventLogType
            EventLogError = 1
            EventLogWarning = 2
            EventLogInformation = 4
            eError = 16
        End Enum

        Public Enum eInstrumentStatus
            iIdle
            iInitializingInstrument
            iMeasuring
            iMeasuringLength
            iNormalizing
            iPresetting
            iPortMonitoring
        End Enum

        Public Enum eValidateDataType
            TLSHighPower
            SpecifiedLength
            IndexOfRefraction
            StartStop
            NormalizationStartStop
            Frequency
            Data
            RFModSetting
            SamplesPerPoint
        End Enum

        Public Enum eLayoutMode
            OneGraph
            TwoGraphs
            FourGraphs
        End Enum

        Public Enum eTraceLetter
            A
            B
            C
            D
        End Enum

        Public Enum eODAPort
            Port1
            Port2
        End Enum

        Public Enum eMeasurementType
            InsertionLoss
            GroupDelay
            ChromaticDispersion
        End Enum

        Public Enum eGDOffsetMode
            NoOffset
            MinimumAtZero
            CenterAtZero
        End Enum

        Public Enum eDispersionMode
            NoDispersion
            Dispersion
            DispersionAndSlope
        End Enum

        Public Enum ePortsEnabled
            Port1Only
            Port2Only
            BothPorts
        End Enum

        Public Enum eTriggerType
            Internal
            External
        End Enum

        Public Enum eMeasNormDataType
            Measurement
            Normalization
        End Enum

        Public Enum enumOnOff
            [Off]
            [On]
        End Enum
    End Class

    Public Class ODALength
        Public Enum eLengthMode
            Measured
            Specified
        End Enum
    End Class

    Public Class ODASensitivity
        Public Enum eIFBandwidth
            IF100Hz
            IF1kHz
            IF10kHz
        End Enum
    End Class

    Public Class ODAResolution
        Public Enum eTracePointsSweptMode
            Points1001 = 1001
            Points2001 = 2001
            Points10001 = 10001
            Points20001 = 20001
            Points40001 = 40001
        End Enum
    End Class

    Public Class ODARemoting
        ' Where the stand-in server in stubs/Server listens.
        Public Const ServerPort As Integer = 50086
        Public Const ServerObjectUri As String = "RemoteControl.soap"

        Public Delegate Sub ProgressDelegate(ByVal progress As ODACommon.enumStatus)

        Public Enum eRemoteEventTypes
            ModConnected
            ModEstimatedTestTime
            ModLambdaZeroProbability
            ModLambdaZeroProgress
            ModNewDataUpdate
            ModNewDataUpdatePortMonitor
            ModNewStatus
            ModPresetProgress
            ModReconnect
            ModRemoting
            ModSweepProgress
            ModTriggerProgress
        End Enum

        Public Function RemoteServerUrl(ByVal machineName As String) As String
            Return "http://" & machineName & ":" & ServerPort & "/" & ServerObjectUri
        End Function
    End Class

    Public Delegate Sub SweepProgressDelegate(ByVal progress As ODACommon.enumStatus, ByVal eTestType As ODACommon.enumTestType, ByVal eTriggerMode As ODACommon.enumAcquisitionMode)
    Public Delegate Sub ConnectedDelegate(ByVal isConnected As Boolean)
    Public Delegate Sub RemotingDelegate(ByVal isRemoting As Boolean)
    Public Delegate Sub TriggerProgressDelegate(ByVal progress As ODACommon.enumStatus, ByVal eTriggerMode As ODACommon.enumAcquisitionMode)
    Public Delegate Sub NewRealTimePortMonitorDataDelegate(ByVal Port1InsertionLoss As Double, ByVal Port2InsertionLoss As Double, ByVal Port1GroupDelay As Double, ByVal Port2GroupDelay As Double)
    Public Delegate Sub NewDataUpdateDelegate(ByVal eLaserMode As ODACommon.enumLaserMode, ByVal eAcquisitionMode As ODACommon.enumAcquisitionMode)
    Public Delegate Sub TLSSettlingProbabilityDelegate(ByVal dTimeRemaining As Double, ByVal eProbability As ODACommon.enumTLSSettlingProbability)
    Public Delegate Sub EstimatedTestTimeDelegate(ByVal sTestName As String, ByVal tsEstimate As Double)
    Public Delegate Sub NewStatusDelegate(ByVal Message As String, ByVal MessageType As ODACommon.eEventLogType)

    ''' <summary>
    ''' One line of the instrument's status log.
    ''' </summary>
    <Serializable()> _
    Public Class RemoteStatusEntry
        Private ReadOnly m_EntryType As EventLogEntryType
        Private ReadOnly m_TimeStamp As String
        Private ReadOnly m_Detail As String
        Private ReadOnly m_Summary As String

        Public Sub New(ByVal entryType As EventLogEntryType, ByVal timeStamp As String, ByVal detail As String, ByVal summary As String)
            m_EntryType = entryType
            m_TimeStamp = timeStamp
            m_Detail = detail
            m_Summary = summary
        End Sub

        Public ReadOnly Property EntryType() As EventLogEntryType
            Get
                Return m_EntryType
            End Get
        End Property

        Public ReadOnly Property TimeStamp() As String
            Get
                Return m_TimeStamp
            End Get
        End Property

        Public ReadOnly Property Detail() As String
            Get
                Return m_Detail
            End Get
        End Property

        Public ReadOnly Property Summary() As String
            Get
                Return m_Summary
            End Get
        End Property
    End Class

End Namespace
