Option Strict On
Option Explicit On 
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports Agilent.LWD.Solnono.InstrumentObjects.ODACommon
Imports Agilent.LWD.Solnono.InstrumentExceptions
Imports Agilent.LWD.Solnono.InstrumentInterfaces
Imports Agilent.LWD.Solnono.InstrumentObjects
Imports Agilent.LWD.Solnono.RemoteServices
Imports Agilent.LWD.Solnono.InstrumentObjects.ODASensitivity

<Serializable(), ComClass(RCFile.ClassId, RCFile.InterfaceId, RCFile.EventsId), EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Public Class RCFile
    Inherits System.MarshalByRefObject

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "16B665E0-C0FB-43b9-B79D-A24A1B9CB040"
    Public Const InterfaceId As String = "95A6871A-6FDB-49d9-87DD-8C2A1B395130"
    Public Const EventsId As String = "CE00F05C-2640-43f1-8E27-E3D402CB051B"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Private m_Communicator As Communicator

    Public Sub Recall(ByVal filename As String)
        m_Communicator.CheckConnected()
        m_Communicator.CheckInstrumentIdle()
        m_Communicator.serviceClassObj.RecallNotify(filename)
    End Sub 'Recall

    Public Sub Save(ByVal filename As String)
        Try
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            ' The extension is compared case-insensitively on a lowered copy while the caller's
            ' casing is kept. For example, "Run1" is sent as "Run1.oda", and "RUN1.ODA" is sent
            ' unchanged.
            If Not filename.ToLower.EndsWith(".oda") Then
                filename = filename & ".oda"
            End If
            m_Communicator.serviceClassObj.SaveNotify(filename)
        Catch ex As Exception
            ' Every failure in this block becomes error 5001 naming the filename, including a
            ' failed connection or busy check, so the original cause is not passed on.
            Throw New RemoteClient_Exception(5001, "Save failed for " & filename & ". Check to make sure the filename and directory are valid.")
        End Try
    End Sub 'Save

    Public Sub ExportCSV(ByVal filename As String)
        m_Communicator.CheckConnected()
        m_Communicator.CheckInstrumentIdle()
        m_Communicator.serviceClassObj.FileExportNotify(filename)
    End Sub 'ExportCSV

    Public Sub New()
    End Sub

    ''' <summary>
    ''' SetParent must be called before any other member. Until then m_Communicator is Nothing and
    ''' every call fails.
    ''' </summary>
    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub
End Class


<Serializable(), ComClass(RCDisplay.ClassId, RCDisplay.InterfaceId, RCDisplay.EventsId), EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Public Class RCDisplay
    Inherits System.MarshalByRefObject

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "FABD49C6-2314-491e-8D6E-55D800BC4648"
    Public Const InterfaceId As String = "3B3596AF-6CCE-419b-89B4-7A0E20A4E29E"
    Public Const EventsId As String = "62FA745E-6001-40e6-8FEE-167817C162A0"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Private m_Communicator As Communicator

    Public Sub ToggleRemoteIndicator(ByVal remote As Boolean)
        m_Communicator.CheckConnected()

        m_Communicator.serviceClassObj.AnnounceRemoteNotify(remote)
    End Sub 'ToggleRemoteIndicator

    Public Sub ToggleMode(ByVal mode As eLayoutMode)
        m_Communicator.CheckConnected()

        m_Communicator.serviceClassObj.ToggleModeNotify(mode)
    End Sub 'ToggleMode

    Public Sub DefineTrace(ByVal graphNumber As Integer, ByVal trace As Agilent.LWD.Solnono.InstrumentObjects.ODACommon.eTraceLetter, ByVal port As Agilent.LWD.Solnono.InstrumentObjects.ODACommon.eODAPort, ByVal measurementType As Agilent.LWD.Solnono.InstrumentObjects.ODACommon.eMeasurementType)
        ' Defining a trace needs only a connection, not an idle instrument.
        m_Communicator.CheckConnected()

        ' Only graphs 0 to 3 are accepted. The range is checked locally, so -1 or 4 raises 4000
        ' without any remote call.
        If graphNumber < 0 Or graphNumber > 3 Then
            Throw New RemoteClient_Exception(4000, "Remote: Invalid graph number. Only numbers 0-3 are valid.")
        End If
        m_Communicator.serviceClassObj.DefineTraceNotify(graphNumber, trace, port, measurementType)
    End Sub

    Public Sub AutoscaleDuringMeasurement(ByVal enabled As Boolean)
        m_Communicator.CheckConnected()

        m_Communicator.serviceClassObj.AutoscaleNotify(enabled)
    End Sub 'AutoscaleDuringMeasurement

    Public Property GDOffsetMode() As eGDOffsetMode
        Get
            ' Reading the offset mode needs a connection only. Writing it below also requires an
            ' idle instrument.
            m_Communicator.CheckConnected()

            Return m_Communicator.serviceClassObj.GDOffsetMode
        End Get
        Set(ByVal Value As eGDOffsetMode)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.GDOffsetMode = Value
        End Set
    End Property 'GDOffsetMode

    Public Sub New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub
End Class


<Serializable(), ComClass(RCConnectivity.ClassId, RCConnectivity.InterfaceId, RCConnectivity.EventsId), EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Public Class RCConnectivity
    Inherits System.MarshalByRefObject

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "4C83171B-0A71-48fc-BFF6-FA93690B218E"
    Public Const InterfaceId As String = "013CA590-4ED0-4000-82D1-41BA1497973F"
    Public Const EventsId As String = "3331F34D-E492-46b8-8FC4-98B72587A7FC"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Private m_Communicator As Communicator
    Private channel As HttpChannel
    Private m_InstRemoteObjects As New ODARemoting()

    Public Sub Disconnect()
        ' Disconnecting when not connected is a silent no-op, so this is safe to call repeatedly.
        If IsConnected() = False Then
            Return
        End If

        ' The server is notified while the handlers are still attached. Local handlers are then
        ' removed before the server-side delegate list is cleared.
        m_Communicator.serviceClassObj.ClientDisconnectedNotify()

        m_Communicator.RemoveHandlers()
        m_Communicator.serviceClassObj.RemoveAllRCEventDelegates()
    End Sub 'Disconnect

    Public Sub TerminateSession()
        Me.Disconnect()
        ' This releases the channel registered in the constructor.
        ChannelServices.UnregisterChannel(channel)
        channel = Nothing
    End Sub 'TerminateSession

    Public Function IsConnected() As Boolean
        Dim hasGoodConnection As Boolean = False
        'Is the RC attached?

        Try
            If Not m_Communicator.serviceClassObj Is Nothing Then
                ' A connection counts only when the server object reports Connected and the local
                ' status flag is also set. Either one alone is not enough.
                If ((m_Communicator.serviceClassObj.Connected = True) And (m_Communicator.RCConnectedStatus = True)) Then
                    hasGoodConnection = True
                End If
            End If
        Catch ex As Exception
        End Try
        ' Any exception while checking, including a missing parent or a dead proxy, reports False
        ' instead of throwing.
        Return hasGoodConnection
    End Function 'IsConnected

    Public Sub Connect(ByVal serverMachineName As String)
        ' Check to see if RC is already hooked up...
        If IsConnected() = True Then
            Throw New RemoteClient_Exception(4002, "Already connected to a server.")
        End If

        Dim remoteObjType As System.Type = GetType(RemoteControl)
        ' The URL is derived from the machine name by the remoting helper. The rest of Connect
        ' talks to the server only through this string.
        Dim serverName As String = m_InstRemoteObjects.RemoteServerUrl(serverMachineName)

        Try
            Dim clientWK As Runtime.Remoting.WellKnownClientTypeEntry = _
                Runtime.Remoting.RemotingConfiguration.IsWellKnownClientType(remoteObjType)
            ' A client type can be registered only once per application domain, so a later Connect
            ' reuses the existing entry.
            If clientWK Is Nothing Then
                clientWK = New Runtime.Remoting.WellKnownClientTypeEntry(remoteObjType, serverName)
                Runtime.Remoting.RemotingConfiguration.RegisterWellKnownClientType(clientWK)
            End If

            'To talk to the server, we need a reference to an actual instance
            ' of the service object. Re-establish a connection, to ensure the object is still there
            m_Communicator.serviceClassObj = Nothing
            ' Activator.GetObject only builds a proxy and does not contact the server. An
            ' unreachable server first fails at ClientConnectedNotify below, and that failure is
            ' rethrown as error 4002.
            m_Communicator.serviceClassObj = CType(Activator.GetObject(remoteObjType, serverName), RemoteControl)
            ' Need to hook up events
            m_Communicator.AddHandlers()
            '' Tell the RemoteServer that we've just laid some handlers (connected)
            m_Communicator.serviceClassObj.ClientConnectedNotify( _
                System.Environment.MachineName.ToUpper + ":" + System.Environment.UserName.ToUpper, _
                m_Communicator.RCWinControl.GetVersionNumber())


        Catch ex As Exception
            Throw New RemoteClient_Exception(4002, "Remote Connection Failed: Failed to connect to the Remote Server. Server may not be running or server could not be reached." + ex.ToString)
        End Try

    End Sub


    Private Sub ConnectionCheck()

        m_Communicator.CheckConnected()

        m_Communicator.serviceClassObj.ConnectionCheckNotify()
    End Sub


    Public Sub New()
        '' Use same channel to communicate with any server. Unnamed, so each Connectivity can
        '' register its own beside another's.
        channel = New HttpChannel(New Collections.Hashtable From {{"name", ""}, {"port", 0}}, Nothing, Nothing)
        ChannelServices.RegisterChannel(channel)
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub
End Class


<Serializable(), ComClass(RCAction.ClassId, RCAction.InterfaceId, RCAction.EventsId), EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
Public Class RCAction
    Inherits System.MarshalByRefObject

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "55D03A5A-3332-4b97-B95B-20E1F55CCD8B"
    Public Const InterfaceId As String = "EB30942F-FA5B-41d6-8CE9-5581EF7710F7"
    Public Const EventsId As String = "567A5DC3-9F6E-4cc2-8F17-BFCF839D16B7"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Private m_Communicator As Communicator

    Public Sub PrintScreen()
        m_Communicator.CheckConnected()

        m_Communicator.serviceClassObj.PrintNotify()
    End Sub 'PrintScreen

    Public Sub Measure()
        m_Communicator.CheckConnected()
        m_Communicator.CheckInstrumentIdle()

        m_Communicator.serviceClassObj.StartSweepNotify()
    End Sub 'Measure

    Public Sub MeasureLength()
        m_Communicator.CheckConnected()
        m_Communicator.CheckInstrumentIdle()

        m_Communicator.serviceClassObj.StartLengthMeasurementNotify()
    End Sub 'MeasureLength

    Public Sub Abort()
        m_Communicator.CheckConnected()
        ' Abort skips the idle check so it can be sent while a measurement runs. It is refused
        ' only while the instrument is initializing or the source is settling.
        m_Communicator.CheckInstrumentInitializing()
        m_Communicator.CheckTLSSettling()

        m_Communicator.serviceClassObj.AbortMeasurementNotify()
    End Sub 'Abort

    Public Sub Normalize(Optional ByVal ModBiasOnly As Boolean = False)
        m_Communicator.CheckConnected()
        m_Communicator.CheckInstrumentIdle()

        ' When ModBiasOnly is True, only ModBiasNotify is sent and the full normalization is
        ' skipped.
        If ModBiasOnly = False Then
            m_Communicator.serviceClassObj.StartNormalizationNotify()
        Else
            m_Communicator.serviceClassObj.ModBiasNotify()
        End If
    End Sub 'Normalize

    ''' <summary>
    ''' Declared Friend, so this property is not exposed on the COM interface.
    ''' </summary>
    Friend Property DoDispersion() As eDispersionMode
        Get
            m_Communicator.CheckConnected()

            Return m_Communicator.serviceClassObj.DoDispersion
        End Get
        Set(ByVal Value As eDispersionMode)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()

            m_Communicator.serviceClassObj.DoDispersion = Value
        End Set
    End Property 'DoDispersion

    Public Sub New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub
End Class

''' <summary>
''' Carries a numeric error code alongside the message. This file raises 4000 for a bad graph
''' number, 4002 for connection errors and 5001 for save failures.
''' </summary>
Friend Class RemoteClient_Exception
    Inherits System.ApplicationException

    Private m_Message As String
    Private m_Number As Integer


    Public Sub New(ByVal ErrorNumber As Integer, ByVal ErrorMessage As String)
        m_Number = ErrorNumber
        m_Message = ErrorMessage
    End Sub

    ''' <summary>
    ''' Returns only the text passed to the constructor, not the base exception's message.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get
    End Property

    Public ReadOnly Property Number() As Integer
        Get
            Return m_Number
        End Get
    End Property
End Class
