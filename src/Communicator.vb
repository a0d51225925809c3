' Exposes a remotely controlled instrument to COM and .NET clients. It groups section objects for
' each command area, guards direct commands with connection and state checks, and relays events
' from the remote service object as its own events. Each handler ending in Rcvd is subscribed to
' an event of serviceClassObj by AddHandlers; it drops calls flagged BogusEvent, casts integer
' codes to enums and passes them to the matching Fwd method. When the hidden WinControl has a
' handle, that call is queued with BeginInvoke, so client events are raised on the control's
' thread; otherwise it runs on the calling thread. serviceClassObj must be assigned before
' AddHandlers, the property accessors or any command are used, and some Fwd methods update flags
' on Status before raising their event.
Option Explicit On 
Imports Agilent.LWD.Solnono.InstrumentObjects
Imports Agilent.LWD.Solnono.InstrumentObjects.ODACommon
Imports Agilent.LWD.Solnono.InstrumentObjects.ODARemoting
Imports Agilent.LWD.Solnono.RemoteServices
Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Threading
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters
Imports System.Runtime.Serialization.Formatters.Soap


Imports System.Xml 'Added for rev 3.2



''' <summary>
''' Inheriting MarshalByRefObject means remoting hands out a proxy to this object rather than a
''' copy, and the ComClass attribute takes the three identifier constants below.
''' </summary>
<ComClass(Communicator.ClassId, Communicator.InterfaceId, Communicator.EventsId), Serializable()> _
Public Class Communicator
    Inherits MarshalByRefObject

    ''' <summary>
    ''' These are fixed COM identifiers referenced by the ComClass attribute. Changing any of them
    ''' breaks existing COM registrations and clients bound to them.
    ''' </summary>
    Public Const ClassId As String = "698F94A0-08B8-495a-A3D8-E168C4F13799"
    Public Const InterfaceId As String = "CB45D0F5-216D-4202-8F72-953D0F703C1B"
    Public Const EventsId As String = "A86408F3-282B-4570-A05A-CA92ABC1CD6C"

    ''' <summary>
    ''' These public events are raised only from the private Fwd and Forward methods, after the Rcvd
    ''' handlers have filtered and converted the remote event data.
    ''' </summary>
    Public Event SweepProgress As SweepProgressDelegate
    Public Event Connected As ConnectedDelegate
    Public Event Remoting As RemotingDelegate
    Public Event PresetProgress As ODARemoting.ProgressDelegate
    Public Event TriggerProgress As TriggerProgressDelegate
    Public Event NewRealTimePortMonitorData As NewRealTimePortMonitorDataDelegate
    Public Event NewDataUpdate As NewDataUpdateDelegate
    Public Event TLSSettlingProgress As ODARemoting.ProgressDelegate 'now returns ProgressEnum representing pass status
    Public Event TLSSettlingProbability As TLSSettlingProbabilityDelegate 'now returns ProbabilityEnum
    Public Event EstimatedTestTime As EstimatedTestTimeDelegate
    Public Event NewStatus As NewStatusDelegate

    ''' <summary>
    ''' The control is excluded from serialization and is used only to move event delivery onto the
    ''' thread that owns it. CheckWindowStatus treats a control without a handle as a signal not to
    ''' marshal.
    ''' </summary>
    <NonSerialized()> _
    Friend m_winControl As New WinControl
    ''' <summary>
    ''' Every command and relayed event goes through this remote service object. The constructor
    ''' leaves it Nothing, so it must be assigned before AddHandlers, Measure or the Ports,
    ''' DispersionMode and TriggerModeParams accessors can do any work.
    ''' </summary>
    Friend serviceClassObj As RemoteControl

    ''' <summary>
    ''' Each section object is created once in the constructor and given this instance as its
    ''' parent. Nothing in this class reassigns them, so the matching properties return the same
    ''' instance for the object's lifetime.
    ''' </summary>
    Dim m_Actions As RCAction
    Dim m_TLS As RCTLS
    Dim m_Length As RCLength
    Dim m_MeasurementRange As RCMeasurementRange
    Dim m_NormalizationRange As RCNormalizationRange
    Dim m_Results As RCResults
    Dim m_Connectivity As RCConnectivity
    Dim m_Sensitivity As RCSensitivity
    Dim m_Resolution As RCResolution
    Dim m_File As RCFile
    Dim m_Printing As RCPrinting
    Dim m_Display As RCDisplay
    Dim m_System As RCSystem
    Dim m_Status As RCStatus
    Dim m_Analysis As RCAnalysis
    Dim m_Factory As RCFactory
    ''' <summary>
    ''' Holds the last connection state reported by the server through ConnectedStatusFwd. It starts
    ''' False in the constructor.
    ''' </summary>
    Dim m_ConnectedStatus As Boolean

    ''' <summary>
    ''' Gives code in the same assembly access to the marshalling control.
    ''' </summary>
    Friend ReadOnly Property RCWinControl() As WinControl
        Get
            Return m_winControl
        End Get
    End Property

    ''' <summary>
    ''' Lets code in the same assembly read or overwrite the connection flag that ConnectedStatusFwd
    ''' maintains.
    ''' </summary>
    Friend Property RCConnectedStatus() As Boolean
        Get
            Return m_ConnectedStatus
        End Get
        Set(ByVal Value As Boolean)
            m_ConnectedStatus = Value
        End Set
    End Property

    Public ReadOnly Property Actions() As RCAction
        Get
            Return m_Actions
        End Get
    End Property

    Public ReadOnly Property TLS() As RCTLS
        Get
            Return m_TLS
        End Get
    End Property

    Public ReadOnly Property MeasurementRange() As RCMeasurementRange
        Get
            Return m_MeasurementRange
        End Get
    End Property
    Public ReadOnly Property NormalizationRange() As RCNormalizationRange
        Get
            Return m_NormalizationRange
        End Get
    End Property


    Public ReadOnly Property Length() As RCLength
        Get
            Return m_Length
        End Get
    End Property

    Public ReadOnly Property Results() As RCResults
        Get
            Return m_Results
        End Get
    End Property

    Public ReadOnly Property Connectivity() As RCConnectivity
        Get
            Return m_Connectivity
        End Get
    End Property

    Public ReadOnly Property Sensitivity() As RCSensitivity
        Get
            Return m_Sensitivity
        End Get
    End Property

    Public ReadOnly Property Resolution() As RCResolution
        Get
            Return m_Resolution
        End Get
    End Property

    Public ReadOnly Property Display() As RCDisplay
        Get
            Return m_Display
        End Get
    End Property

    Public ReadOnly Property Printing() As RCPrinting
        Get
            Return m_Printing
        End Get
    End Property


    Public ReadOnly Property File() As RCFile
        Get
            Return m_File
        End Get
    End Property

    Public ReadOnly Property System() As RCSystem
        Get
            Return m_System
        End Get
    End Property

    Public ReadOnly Property Status() As RCStatus
        Get
            Return m_Status
        End Get
    End Property

    Public ReadOnly Property Analysis() As RCAnalysis
        Get
            Return m_Analysis
        End Get
    End Property

    ''' <summary>
    ''' EditorBrowsable Never hides this property from IntelliSense, but it stays public, so callers
    ''' that know the name can still reach it.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> Public ReadOnly Property Factory() As RCFactory
        Get
            Return m_Factory
        End Get
    End Property


    ''' <summary>
    ''' Creates the control first, so it is made on the constructing thread. It then builds every
    ''' section object and calls SetParent so each one can reach back to this Communicator.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_winControl.CreateControl()
        m_MeasurementRange = New RCMeasurementRange()
        m_MeasurementRange.SetParent(Me)
        m_NormalizationRange = New RCNormalizationRange()
        m_NormalizationRange.SetParent(Me)
        m_Actions = New RCAction()
        m_Actions.SetParent(Me)
        m_TLS = New RCTLS()
        m_TLS.SetParent(Me)
        m_Length = New RCLength()
        m_Length.SetParent(Me)
        m_Results = New RCResults()
        m_Results.SetParent(Me)
        m_Connectivity = New RCConnectivity()
        m_Connectivity.SetParent(Me)
        m_Sensitivity = New RCSensitivity()
        m_Sensitivity.SetParent(Me)
        m_Resolution = New RCResolution()
        m_Resolution.SetParent(Me)
        m_File = New RCFile()
        m_File.SetParent(Me)
        m_Printing = New RCPrinting()
        m_Printing.SetParent(Me)
        m_Display = New RCDisplay()
        m_Display.SetParent(Me)
        m_System = New RCSystem()
        m_System.SetParent(Me)
        m_Status = New RCStatus()
        m_Status.SetParent(Me)
        m_Analysis = New RCAnalysis()
        m_Analysis.SetParent(Me)
        m_Factory = New RCFactory()
        m_Factory.SetParent(Me)
        m_ConnectedStatus = False
        ' Writes the constructing thread's name to the console. An unnamed thread prints the
        ' prefix alone, because concatenating Nothing adds no text.
        Console.WriteLine("Thread Name = " + Thread.CurrentThread.Name)

    End Sub

    ''' <summary>
    ''' Subscribes one handler to each of twelve remote events; the remote LambdaZero events feed
    ''' the public TLSSettling events. Any failure, including serviceClassObj still being Nothing,
    ''' is rethrown as RemoteClient_Exception 4000 with the original exception text appended.
    ''' Calling this twice without RemoveHandlers in between subscribes each handler twice, so each
    ''' event would be relayed twice.
    ''' </summary>
    Friend Sub AddHandlers()
        Try
            AddHandler serviceClassObj.LambdaZeroProgress, AddressOf Me.TLSSettlingProgressRcvd
            AddHandler serviceClassObj.LambdaZeroProbability, AddressOf Me.TLSSettlingProbabilityRcvd
            AddHandler serviceClassObj.PresetProgress, AddressOf Me.PresetProgressRcvd
            AddHandler serviceClassObj.TriggerProgress, AddressOf Me.TriggerProgressRcvd
            AddHandler serviceClassObj.SweepProgress, AddressOf Me.SweepProgressRcvd
            AddHandler serviceClassObj.ConnectedEvt, AddressOf Me.ConnectedStatusRcvd
            AddHandler serviceClassObj.Remoting, AddressOf Me.RemotingRcvd
            AddHandler serviceClassObj.NewDataUpdate, AddressOf Me.NewDataUpdateRcvd
            AddHandler serviceClassObj.EstimatedTestTime, AddressOf Me.EstimatedTestTimeRcvd
            AddHandler serviceClassObj.NewDataUpdatePortMonitor, AddressOf Me.NewDataUpdatePortMonitorrcvd
            AddHandler serviceClassObj.NewStatus, AddressOf Me.NewStatusRcvd
            AddHandler serviceClassObj.ReconnectEvt, AddressOf Me.ReconnectRcvd
        Catch ex As Exception
            Throw New RemoteClient_Exception(4000, "Remote Connected Failed: Could not add event handlers for the Remote Client." + ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors AddHandlers for the same twelve events. A failure here becomes code 3002, and the
    ''' original exception text is not included in the message.
    ''' </summary>
    Friend Sub RemoveHandlers()
        Try
            RemoveHandler serviceClassObj.LambdaZeroProgress, AddressOf Me.TLSSettlingProgressRcvd
            RemoveHandler serviceClassObj.LambdaZeroProbability, AddressOf Me.TLSSettlingProbabilityRcvd
            RemoveHandler serviceClassObj.PresetProgress, AddressOf Me.PresetProgressRcvd
            RemoveHandler serviceClassObj.TriggerProgress, AddressOf Me.TriggerProgressRcvd
            RemoveHandler serviceClassObj.SweepProgress, AddressOf Me.SweepProgressRcvd
            RemoveHandler serviceClassObj.ConnectedEvt, AddressOf Me.ConnectedStatusRcvd
            RemoveHandler serviceClassObj.Remoting, AddressOf Me.RemotingRcvd
            RemoveHandler serviceClassObj.NewDataUpdate, AddressOf Me.NewDataUpdateRcvd
            RemoveHandler serviceClassObj.EstimatedTestTime, AddressOf Me.EstimatedTestTimeRcvd
            RemoveHandler serviceClassObj.NewDataUpdatePortMonitor, AddressOf Me.NewDataUpdatePortMonitorrcvd
            RemoveHandler serviceClassObj.NewStatus, AddressOf Me.NewStatusRcvd
            RemoveHandler serviceClassObj.ReconnectEvt, AddressOf Me.ReconnectRcvd
        Catch ex As Exception
            Throw New RemoteClient_Exception(3002, "Remote Connection Failed: Could not remove event handlers for the Remote Client.")
        End Try
    End Sub

    ''' <summary>
    ''' Returning Nothing gives the remoting infrastructure no lease, so lease expiry never
    ''' disconnects this object while it is remoted.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> Public Overrides Function InitializeLifetimeService() As Object
        ' InitializeLifetimeService returns a null lease, so that the 
        ' application-defined object will exist only as long as 
        ' this server ProjObjectFacade is running.                     
        Return Nothing
    End Function

    ''' <summary>
    ''' Starts a sweep only after three checks in this order: connected (4001), instrument state
    ''' iIdle (4005) and no lambda zero running (4006). The connection check comes first because the
    ''' last check reads serviceClassObj.
    ''' </summary>
    Public Sub Measure()
        CheckConnected()
        CheckInstrumentIdle()
        serviceClassObj.StartSweepNotify()
    End Sub

    ''' <summary>
    ''' Guards every direct use of serviceClassObj by throwing code 4001 when the Connectivity
    ''' section reports no connection.
    ''' </summary>
    Friend Sub CheckConnected()
        If Connectivity.IsConnected = False Then
            Throw New RemoteClient_Exception(4001, "Command failed. Not connected to the server.")
        End If
    End Sub

    ''' <summary>
    ''' Each accessor checks the connection and then reads or writes serviceClassObj directly. No
    ''' value is cached here, so every access goes to the remote object.
    ''' </summary>
    Public Property Ports() As ODACommon.ePortsEnabled
        Get
            CheckConnected()
            Return serviceClassObj.PortsEnabled
        End Get
        Set(ByVal Value As ODACommon.ePortsEnabled)
            CheckConnected()
            serviceClassObj.PortsEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' DispersionMode maps onto the remote MeasurementType property.
    ''' </summary>
    Public Property DispersionMode() As ODACommon.eDispersionMode
        Get
            CheckConnected()
            Return serviceClassObj.MeasurementType
        End Get
        Set(ByVal Value As ODACommon.eDispersionMode)
            CheckConnected()
            serviceClassObj.MeasurementType = Value
        End Set
    End Property

    Public Property TriggerModeParams() As ODACommon.eTriggerType
        Get
            CheckConnected()
            Return serviceClassObj.TriggerModeParams
        End Get
        Set(ByVal Value As ODACommon.eTriggerType)
            CheckConnected()
            serviceClassObj.TriggerModeParams = Value
        End Set
    End Property

    ''' <summary>
    ''' Handles the remote SweepProgress event. The three integer codes are cast to enums without a
    ''' range check, so an unknown code passes through as an undefined enum value.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub SweepProgressRcvd(ByVal eProgress As Integer, ByVal eTestType As Integer, ByVal eTriggerMode As Integer, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        Dim progress As ODACommon.enumStatus
        Dim objargs() As Object
        Dim testType As enumTestType = eTestType
        progress = eProgress
        Dim acquisitionMode As enumAcquisitionMode = eTriggerMode


        ' With a handle, BeginInvoke queues SweepProgressFwd on the control's thread and returns
        ' at once, so client handlers do not block the remote caller. objargs must list values in
        ' the delegate's parameter order, and ReDim objargs(2) gives three slots, indexes 0 to 2.
        If CheckWindowStatus() = True Then
            ReDim objargs(2)
            objargs(0) = progress
            objargs(1) = testType
            objargs(2) = acquisitionMode
            m_winControl.BeginInvoke(New SweepProgressDelegate(AddressOf Me.SweepProgressFwd), objargs)
        Else
            ' Without a handle, the event is raised synchronously on the thread that delivered the
            ' remote call.
            SweepProgressFwd(progress, testType, acquisitionMode)
        End If
    End Sub

    Private Sub SweepProgressFwd(ByVal progress As ODACommon.enumStatus, ByVal eTestType As ODACommon.enumTestType, ByVal eTriggerMode As ODACommon.enumAcquisitionMode)
        'will fire only if STOP - *needs OPC
        RaiseEvent SweepProgress(progress, eTestType, eTriggerMode)
    End Sub


    ''' <summary>
    ''' Returns True only when m_winControl has a created handle. Every Rcvd handler uses this to
    ''' choose between BeginInvoke and a direct call.
    ''' </summary>
    Friend Function CheckWindowStatus() As Boolean
        CheckWindowStatus = True
        If Not m_winControl.IsHandleCreated Then
            CheckWindowStatus = False
        End If

        If m_winControl Is Nothing Then
            CheckWindowStatus = False
        End If

        Return CheckWindowStatus
    End Function

    ''' <summary>
    ''' Relays the server's connection state. The Fwd step stores it in m_ConnectedStatus before
    ''' raising Connected, so handlers of Connected already see the new RCConnectedStatus value.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub ConnectedStatusRcvd(ByVal connected As Boolean, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        If CheckWindowStatus() = True Then
            Dim objargs() As Object
            ReDim objargs(0)
            objargs(0) = connected
            m_winControl.BeginInvoke(New ConnectedDelegate(AddressOf Me.ConnectedStatusFwd), objargs)
        Else
            ConnectedStatusFwd(connected)
        End If
    End Sub

    Private Sub ConnectedStatusFwd(ByVal isConnected As Boolean)

        If isConnected = True Then
            m_ConnectedStatus = True

        Else
            m_ConnectedStatus = False

        End If
        RaiseEvent Connected(isConnected)
    End Sub

    ''' <summary>
    ''' Relays the remote Remoting flag as a single argument, using the same marshalling choice as
    ''' the other handlers.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub RemotingRcvd(ByVal Remoting As Boolean, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        If CheckWindowStatus() = True Then
            Dim objargs() As Object
            ReDim objargs(0)
            objargs(0) = Remoting
            m_winControl.BeginInvoke(New RemotingDelegate(AddressOf Me.RemoteFwd), objargs)
        Else
            RemoteFwd(Remoting)
        End If
    End Sub
    Private Sub RemoteFwd(ByVal isRemoting As Boolean)
        'will only fire for RUN/STOP
        RaiseEvent Remoting(isRemoting)
    End Sub

    ''' <summary>
    ''' Handles the remote PresetProgress event by casting the integer to enumStatus and marshalling
    ''' it like the other handlers.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub PresetProgressRcvd(ByVal eProgress As Integer, ByVal BogusEvent As Boolean)

        If BogusEvent = True Then Exit Sub
        Dim progress As ODACommon.enumStatus
        Dim objargs() As Object
        progress = eProgress
        If CheckWindowStatus() = True Then
            ReDim objargs(0)
            objargs(0) = progress
            m_winControl.BeginInvoke(New ODARemoting.ProgressDelegate(AddressOf Me.PresetProgressFwd), objargs)
        Else
            PresetProgressFwd(progress)
        End If
    End Sub
    ''' <summary>
    ''' RS_COMPLETE and RS_FAILED both set PresetComplete to True, so the flag means the preset has
    ''' finished, not that it succeeded. RS_IN_PROGRESS clears it, and any other status leaves it
    ''' unchanged; for example, RS_IN_PROGRESS followed by RS_FAILED leaves it True. The flag is set
    ''' before PresetProgress is raised, so handlers read the new value.
    ''' </summary>
    Private Sub PresetProgressFwd(ByVal progress As ODACommon.enumStatus)
        Select Case progress
            Case ODACommon.enumStatus.RS_COMPLETE
                Me.Status.PresetComplete = True
            Case ODACommon.enumStatus.RS_FAILED
                Me.Status.PresetComplete = True
            Case ODACommon.enumStatus.RS_IN_PROGRESS
                Me.Status.PresetComplete = False
        End Select
        RaiseEvent PresetProgress(progress)
    End Sub

    ''' <summary>
    ''' Casts the progress and trigger mode codes to enums and passes them in that order, which
    ''' matches TriggerProgressDelegate's parameters.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub TriggerProgressRcvd(ByVal eProgress As Integer, ByVal eTriggerMode As Integer, ByVal BogusEvent As Boolean)

        If BogusEvent = True Then Exit Sub
        Dim progress As ODACommon.enumStatus
        Dim acquisitionMode As ODACommon.enumAcquisitionMode
        Dim objargs() As Object
        progress = eProgress
        acquisitionMode = eTriggerMode

        If CheckWindowStatus() = True Then
            ReDim objargs(1)
            objargs(0) = progress
            objargs(1) = acquisitionMode
            m_winControl.BeginInvoke(New TriggerProgressDelegate(AddressOf Me.TriggerProgressFwd), objargs)
        Else
            TriggerProgressFwd(progress, acquisitionMode)
        End If
    End Sub
    ''' <summary>
    ''' Applies the same rule as PresetProgressFwd to Status.TriggerComplete: complete or failed
    ''' sets it, in progress clears it, and other statuses leave it unchanged.
    ''' </summary>
    Private Sub TriggerProgressFwd(ByVal progress As ODACommon.enumStatus, ByVal eTriggerMode As ODACommon.enumAcquisitionMode)
        Select Case progress
            Case ODACommon.enumStatus.RS_COMPLETE
                Me.Status.TriggerComplete = True
            Case ODACommon.enumStatus.RS_FAILED
                Me.Status.TriggerComplete = True
            Case ODACommon.enumStatus.RS_IN_PROGRESS
                Me.Status.TriggerComplete = False
        End Select
        RaiseEvent TriggerProgress(progress, eTriggerMode)
    End Sub
    ''' <summary>
    ''' Relays the four port monitor readings unchanged. Dim objargs(3) without a type creates an
    ''' Object array with four slots, indexes 0 to 3, ordered like the delegate's parameters.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub NewDataUpdatePortMonitorrcvd(ByVal Port1InsertionLoss As Double, ByVal Port2InsertionLoss As Double, ByVal Port1GroupDelay As Double, ByVal Port2GroupDelay As Double, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub

        Dim objargs(3)
        objargs(0) = Port1InsertionLoss
        objargs(1) = Port2InsertionLoss
        objargs(2) = Port1GroupDelay
        objargs(3) = Port2GroupDelay

        If CheckWindowStatus() = True Then

            m_winControl.BeginInvoke(New NewRealTimePortMonitorDataDelegate(AddressOf Me.NewDataUpdatePortMonitorFwd), objargs)
        Else
            NewDataUpdatePortMonitorFwd(Port1InsertionLoss, Port2InsertionLoss, Port1GroupDelay, Port2GroupDelay)
        End If

    End Sub


    Private Sub NewDataUpdatePortMonitorFwd(ByVal Port1InsertionLoss As Double, ByVal Port2InsertionLoss As Double, ByVal Port1GroupDelay As Double, ByVal Port2GroupDelay As Double)
        RaiseEvent NewRealTimePortMonitorData(Port1InsertionLoss, Port2InsertionLoss, Port1GroupDelay, Port2GroupDelay)
    End Sub


    ''' <summary>
    ''' Casts the laser mode and acquisition mode codes to their enums and relays them as the two
    ''' arguments of the NewDataUpdate event.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub NewDataUpdateRcvd(ByVal port1Index As Integer, ByVal port2Index As Integer, ByVal eLaserMode As Integer, ByVal eAcquisitionMode As Integer, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        Dim laserMode As ODACommon.enumLaserMode
        Dim acquisitionMode As ODACommon.enumAcquisitionMode

        Dim objargs() As Object

        laserMode = eLaserMode
        acquisitionMode = eAcquisitionMode

        If CheckWindowStatus() = True Then
            ReDim objargs(1)
            objargs(0) = laserMode
            objargs(1) = acquisitionMode
            m_winControl.BeginInvoke(New NewDataUpdateDelegate(AddressOf Me.NewDataUpdateFwd), objargs)
        Else

            NewDataUpdateFwd(laserMode, acquisitionMode)
        End If


    End Sub


    Private Sub NewDataUpdateFwd(ByVal eLaserMode As ODACommon.enumLaserMode, ByVal eAcquisitionMode As ODACommon.enumAcquisitionMode)
        RaiseEvent NewDataUpdate(eLaserMode, eAcquisitionMode)
    End Sub

    ''' <summary>
    ''' Relays the remote LambdaZeroProgress event as the public TLSSettlingProgress event through
    ''' LambdaZeroProgressForward.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub TLSSettlingProgressRcvd(ByVal eProgress As Integer, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        Dim progress As ODACommon.enumStatus
        Dim objargs() As Object
        progress = eProgress
        If CheckWindowStatus() = True Then
            ReDim objargs(0)
            objargs(0) = progress
            m_winControl.BeginInvoke(New ODARemoting.ProgressDelegate(AddressOf Me.LambdaZeroProgressForward), objargs)
        Else
            LambdaZeroProgressForward(progress)
        End If
    End Sub
    Private Sub LambdaZeroProgressForward(ByVal eProgress As ODACommon.enumStatus)
        RaiseEvent TLSSettlingProgress(eProgress)
    End Sub


    ''' <summary>
    ''' dTimeRemaining passes through unchanged; only the probability code is cast to
    ''' enumTLSSettlingProbability. Both reach TLSSettlingProbability in that order.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub TLSSettlingProbabilityRcvd(ByVal dTimeRemaining As Double, ByVal eProbability As Integer, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub

        Dim eLambdaZeroProb As ODACommon.enumTLSSettlingProbability
        Dim objargs() As Object

        eLambdaZeroProb = eProbability

        If CheckWindowStatus() = True Then
            ReDim objargs(1)
            objargs(0) = dTimeRemaining
            objargs(1) = eLambdaZeroProb
            m_winControl.BeginInvoke(New TLSSettlingProbabilityDelegate(AddressOf Me.LambdaZeroProbabilityFwd), objargs)
        Else
            LambdaZeroProbabilityFwd(dTimeRemaining, eLambdaZeroProb)
        End If


    End Sub
    Private Sub LambdaZeroProbabilityFwd(ByVal dTimeRemaining As Double, ByVal eProbability As ODACommon.enumTLSSettlingProbability)
        RaiseEvent TLSSettlingProbability(dTimeRemaining, eProbability)
    End Sub

    ''' <summary>
    ''' Relays the test name and estimate unchanged, using an untyped Object array with two slots
    ''' for the BeginInvoke path.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub EstimatedTestTimeRcvd(ByVal sTestName As String, ByVal tsEstimate As Double, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        Dim objargs(1)
        objargs(0) = sTestName
        objargs(1) = tsEstimate
        If CheckWindowStatus() = True Then
            m_winControl.BeginInvoke(New EstimatedTestTimeDelegate(AddressOf Me.EstimatedTestTimeFwd), objargs)
        Else
            EstimatedTestTimeFwd(sTestName, tsEstimate)
        End If
    End Sub
    Private Sub EstimatedTestTimeFwd(ByVal sTestName As String, ByVal tsEstimate As Double)
        RaiseEvent EstimatedTestTime(sTestName, tsEstimate)
    End Sub

    ''' <summary>
    ''' Re-subscribes the one remote event that eventType names. Removing before adding leaves a
    ''' single subscription whether or not the handler was attached, because removing a handler that
    ''' is not attached does nothing.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub ReconnectRcvd(ByVal eventType As Integer, ByVal BogusEvent As Boolean)
        Try
            Dim remoteEvent As eRemoteEventTypes = eventType
            Select Case remoteEvent
                'disconnect then connect events
                Case eRemoteEventTypes.ModConnected
                    RemoveHandler Me.serviceClassObj.ConnectedEvt, AddressOf Me.ConnectedStatusRcvd
                    AddHandler Me.serviceClassObj.ConnectedEvt, AddressOf Me.ConnectedStatusRcvd
                Case eRemoteEventTypes.ModEstimatedTestTime
                    RemoveHandler Me.serviceClassObj.EstimatedTestTime, AddressOf Me.EstimatedTestTimeRcvd
                    AddHandler Me.serviceClassObj.EstimatedTestTime, AddressOf Me.EstimatedTestTimeRcvd
                Case eRemoteEventTypes.ModLambdaZeroProbability
                    RemoveHandler Me.serviceClassObj.LambdaZeroProbability, AddressOf Me.TLSSettlingProbabilityRcvd
                    AddHandler Me.serviceClassObj.LambdaZeroProbability, AddressOf Me.TLSSettlingProbabilityRcvd
                Case eRemoteEventTypes.ModLambdaZeroProgress
                    RemoveHandler Me.serviceClassObj.LambdaZeroProgress, AddressOf Me.TLSSettlingProgressRcvd
                    AddHandler Me.serviceClassObj.LambdaZeroProgress, AddressOf Me.TLSSettlingProgressRcvd
                Case eRemoteEventTypes.ModNewDataUpdate
                    RemoveHandler Me.serviceClassObj.NewDataUpdate, AddressOf Me.NewDataUpdateRcvd
                    AddHandler Me.serviceClassObj.NewDataUpdate, AddressOf Me.NewDataUpdateRcvd
                Case eRemoteEventTypes.ModNewDataUpdatePortMonitor
                    RemoveHandler Me.serviceClassObj.NewDataUpdatePortMonitor, AddressOf Me.NewDataUpdatePortMonitorrcvd
                    AddHandler Me.serviceClassObj.NewDataUpdatePortMonitor, AddressOf Me.NewDataUpdatePortMonitorrcvd
                Case eRemoteEventTypes.ModNewStatus
                    RemoveHandler Me.serviceClassObj.NewStatus, AddressOf Me.NewStatusRcvd
                    AddHandler Me.serviceClassObj.NewStatus, AddressOf Me.NewStatusRcvd
                Case eRemoteEventTypes.ModPresetProgress
                    RemoveHandler Me.serviceClassObj.PresetProgress, AddressOf Me.PresetProgressRcvd
                    AddHandler Me.serviceClassObj.PresetProgress, AddressOf Me.PresetProgressRcvd
                Case eRemoteEventTypes.ModReconnect
                    RemoveHandler Me.serviceClassObj.ReconnectEvt, AddressOf Me.ReconnectRcvd
                    AddHandler Me.serviceClassObj.ReconnectEvt, AddressOf Me.ReconnectRcvd
                Case eRemoteEventTypes.ModRemoting
                    RemoveHandler Me.serviceClassObj.Remoting, AddressOf Me.RemotingRcvd
                    AddHandler Me.serviceClassObj.Remoting, AddressOf Me.RemotingRcvd
                Case eRemoteEventTypes.ModSweepProgress
                    RemoveHandler Me.serviceClassObj.SweepProgress, AddressOf Me.SweepProgressRcvd
                    AddHandler Me.serviceClassObj.SweepProgress, AddressOf Me.SweepProgressRcvd
                Case eRemoteEventTypes.ModTriggerProgress
                    RemoveHandler Me.serviceClassObj.TriggerProgress, AddressOf Me.TriggerProgressRcvd
                    AddHandler Me.serviceClassObj.TriggerProgress, AddressOf Me.TriggerProgressRcvd
            End Select

            ' The informational log message is sent for every eventType, including values that
            ' match no Case. remoteEvent.ToString gives the enum member name, or the plain number
            ' for an undefined value.
            serviceClassObj.SendMsgToODA("RemoteClient attempting to reconnect unresponsive event (" + remoteEvent.ToString + ").", "One of the RemoteClients events was unresponsive. The event was reconnected.", EventLogEntryType.Information)

        Catch ex As Exception
            ' Any failure in the re-subscription or in the log call becomes RemoteClient_Exception
            ' 4000, with the numeric eventType appended.
            Throw New RemoteClient_Exception(4000, "Remote Reconnect Event Failed: Could not reconnect event handlers for the Remote Client." + eventType.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Relays a server status message after casting its integer type to eEventLogType, and chooses
    ''' between BeginInvoke and a direct call like the other handlers.
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> Sub NewStatusRcvd(ByVal Message As String, ByVal MessageType As Integer, ByVal BogusEvent As Boolean)
        If BogusEvent = True Then Exit Sub
        Dim eMsgType As ODACommon.eEventLogType

        eMsgType = MessageType
        If CheckWindowStatus() = True Then
            Dim objargs(1)
            objargs(0) = Message
            objargs(1) = eMsgType
            m_winControl.BeginInvoke(New NewStatusDelegate(AddressOf Me.NewStatusFwd), objargs)
        Else

            NewStatusFwd(Message, eMsgType)
        End If

    End Sub
    ''' <summary>
    ''' Records errors in Status before raising NewStatus. For example, an EventLogError message "X"
    ''' sets LastError to "EventLogError: X" and sets ErrorFlag. A later eError message "Y" then
    ''' leaves LastError alone, because the stored text starts with "EventLogError", while an eError
    ''' message that follows another eError replaces it. Other message types never touch LastError,
    ''' and every message still raises NewStatus.
    ''' </summary>
    Private Sub NewStatusFwd(ByVal Message As String, ByVal MessageType As ODACommon.eEventLogType)

        Select Case MessageType

            Case ODACommon.eEventLogType.EventLogError

                Status.LastError = MessageType.ToString() + ": " + Message
                Status.ErrorFlag = True

            ' An eError message overwrites LastError only when the stored text does not come
            ' from an EventLogError message. An unread message with that prefix is kept.
            Case ODACommon.eEventLogType.eError

                If Status.m_LastError.StartsWith(ODACommon.eEventLogType.EventLogError.ToString()) = False Then
                    Status.LastError = MessageType.ToString() + ": " + Message
                    Status.ErrorFlag = True

                End If

        End Select

        RaiseEvent NewStatus(Message, MessageType)
    End Sub


    'Used for determining if Remote Client can execute commands.
    'is used in systemobject.
    Friend Function IsRemoteClientThreadSafe() As Boolean

        ' Returns True only when the control has a handle and IsInvokeRequired reports False,
        ' meaning the caller is already on the control's thread. Calls from any other thread get
        ' False.
        IsRemoteClientThreadSafe = True

        If CheckWindowStatus() = False Then
            Return False
        End If

        If m_winControl.IsInvokeRequired = True Then
            Return False
        End If

        Return IsRemoteClientThreadSafe
    End Function

    ''' <summary>
    ''' Sends a log message to the server only when connected and IsRemoteClientThreadSafe returns
    ''' True. Otherwise the message is dropped without an error.
    ''' </summary>
    Friend Sub StatusLogMsg(ByVal MsgSummary As String, ByVal MsgDetail As String, ByVal MessageType As EventLogEntryType)

        If Connectivity.IsConnected() = False Then Exit Sub
        If IsRemoteClientThreadSafe() = False Then Exit Sub

        serviceClassObj.SendMsgToODA(MsgSummary, MsgDetail, MessageType)

    End Sub

    ''' <summary>
    ''' Blocks commands only while the instrument state is iInitializingInstrument, throwing 4005
    ''' with the current state name in the text. Every other state passes.
    ''' </summary>
    Friend Sub CheckInstrumentInitializing()
        If Me.Status.InstrumentState = ODACommon.eInstrumentStatus.iInitializingInstrument Then

            'You must throw an exception if a command cannot be passed   
            Throw New RemoteClient_Exception(4005, "Instrument Initializing. The command was not sent because the ODA is " + Me.Status.InstrumentState.ToString() + ".")
        End If
    End Sub

    ''' <summary>
    ''' Stricter than CheckInstrumentInitializing: any state other than iIdle throws 4005. Only an
    ''' idle instrument goes on to the lambda zero check, so a busy instrument reports 4005 even
    ''' while a lambda zero is running.
    ''' </summary>
    Friend Sub CheckInstrumentIdle()
        If Me.Status.InstrumentState <> ODACommon.eInstrumentStatus.iIdle Then

            'You must throw an exception if a command cannot be passed   
            Throw New RemoteClient_Exception(4005, "Instrument Busy. The command was not sent because the ODA is " + Me.Status.InstrumentState.ToString() + ".")
        End If
        CheckTLSSettling()
    End Sub

    ''' <summary>
    ''' Reads the LambdaZero flag from serviceClassObj on each call and throws 4006 while it is
    ''' True. Callers must have checked the connection first, since this reads the remote object
    ''' directly.
    ''' </summary>
    Friend Sub CheckTLSSettling()
        If serviceClassObj.LambdaZero = True Then
            Throw New RemoteClient_Exception(4006, "Lambda Zero In Progress. The command was not sent because the ODA has a lambda zero in progress.")
        End If
    End Sub

End Class
