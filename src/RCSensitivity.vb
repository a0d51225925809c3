' Exposes the instrument's sensitivity settings (IF bandwidth, samples per point and dynamic drift
' reduction) to COM and remoting clients by forwarding to the Communicator's service object.
' Getters check the connection, and setters also require an idle instrument. SetParent must be
' called before any member, since m_Communicator starts as Nothing.
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCSensitivity.ClassId, RCSensitivity.InterfaceId, RCSensitivity.EventsId)> Public Class RCSensitivity : Inherits MarshalByRefObject

#Region "COM GUIDs"
    Public Const ClassId As String = "E00AC0FF-BDAA-45ca-8F99-B3B87BC09699"
    Public Const InterfaceId As String = "B17E7421-B42C-4c48-98C0-6DDCC165C3FA"
    Public Const EventsId As String = "321E1DC1-55B5-46f1-8432-A957CBB9F408"
#End Region

    Private m_Communicator As Communicator

    Public Property IFBandwidth() As ODASensitivity.eIFBandwidth
        Get
            m_Communicator.CheckConnected()
            ' IF bandwidth is an integer on the service side, so it is cast to the enum on read
            ' and converted with CInt on write. An integer with no matching enum member still
            ' comes back as that number.
            Return CType(m_Communicator.serviceClassObj.IFBandwidth, ODASensitivity.eIFBandwidth)
        End Get
        Set(ByVal value As ODASensitivity.eIFBandwidth)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.IFBandwidth = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Maps onto the service's SamplesPerWavelengthStep, so the public name differs from the
    ''' service member.
    ''' </summary>
    Public Property SamplesPerPoint() As Integer
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.SamplesPerWavelengthStep
        End Get
        Set(ByVal value As Integer)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.SamplesPerWavelengthStep = value
        End Set
    End Property

    Public Property DynamicDriftReduction() As Boolean
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.DynamicDriftReduction
        End Get
        Set(ByVal value As Boolean)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.DynamicDriftReduction = value
        End Set
    End Property

    ''' <summary>
    ''' Passes the caller's ByRef integers with the SamplesPerPoint selector, so the service can
    ''' report the range and default through them.
    ''' </summary>
    Public Sub ValidSamplesPerPoint(ByRef Minimum As Integer, ByRef Maximum As Integer, ByRef DefaultValue As Integer)
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.SamplesPerPoint, Minimum, Maximum, DefaultValue)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
