' Exposes the instrument's length settings (a length mode, an index of refraction and a specified
' length for each port) as a COM-visible, remotable object. Every member forwards to
' serviceClassObj on a shared Communicator. Getters check only the connection, while setters also
' call CheckInstrumentIdle before writing. SetParent must run after New and before any other
' member, because m_Communicator stays Nothing until then.
Option Strict On
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCLength.ClassId, RCLength.InterfaceId, RCLength.EventsId)> Public Class RCLength : Inherits MarshalByRefObject

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identity constants passed to the ComClass attribute; changing them changes the class and
    ''' interfaces that COM clients see.
    ''' </summary>
    Public Const ClassId As String = "50237D63-AA72-4280-A4A4-72419730BDC6"
    Public Const InterfaceId As String = "0761720B-C4D1-412e-9D12-28071F2EEF1E"
    Public Const EventsId As String = "A3076F46-CF4D-414b-9927-2764C39631EA"
#End Region

    ''' <summary>
    ''' Shared link to the instrument service, assigned only by SetParent.
    ''' </summary>
    Private m_Communicator As Communicator

    Public Property Mode() As ODALength.eLengthMode
        Get
            m_Communicator.CheckConnected()
            ' The service stores the mode as an integer, so it is cast to the enum here and
            ' converted back with CInt in the setter.
            Return CType(m_Communicator.serviceClassObj.LengthMode, ODALength.eLengthMode)
        End Get
        Set(ByVal value As ODALength.eLengthMode)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.LengthMode = CInt(value)
        End Set
    End Property

    Public Property IndexOfRefraction() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.IndexOfRefraction
        End Get
        Set(ByVal value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.IndexOfRefraction = value
        End Set
    End Property

    Public Property SpecifiedLengthPort1() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.SpecifiedLengthPort1
        End Get
        Set(ByVal value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.SpecifiedLengthPort1 = value
        End Set
    End Property

    Public Property SpecifiedLengthPort2() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.SpecifiedLengthPort2
        End Get
        Set(ByVal value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.SpecifiedLengthPort2 = value
        End Set
    End Property

    ''' <summary>
    ''' Hands the caller's ByRef variables to ValidDataCheck with the SpecifiedLength selector, so
    ''' the service can report limits through them; the one query covers both port length
    ''' properties.
    ''' </summary>
    Public Sub ValidSpecifiedLength(ByRef Minimum As Double, ByRef Maximum As Double, ByRef DefaultValue As Double)
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.SpecifiedLength, Minimum, Maximum, DefaultValue)
    End Sub

    Public Sub ValidIndexOfRefration(ByRef Minimum As Double, ByRef Maximum As Double, ByRef DefaultValue As Double)
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.IndexOfRefraction, Minimum, Maximum, DefaultValue)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
