' Exposes the TLS high power setting, its valid range, and a forced settling command to COM and
' remoting clients through the Communicator's service object. SetParent must be called before any
' member.
Option Strict On
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCTLS.ClassId, RCTLS.InterfaceId, RCTLS.EventsId)> _
Public Class RCTLS : Inherits MarshalByRefObject

#Region "COM GUIDs "
    Public Const ClassId As String = "32641382-B09E-4c9e-833A-2A5823DAED8E"
    Public Const InterfaceId As String = "33889D8A-CE5C-4801-9C9B-7193BF9AA484"
    Public Const EventsId As String = "8C5FEC96-5B9F-4eb0-BD7C-7F46CCCE1B90"
#End Region

    Private m_Communicator As Communicator

    Public Property HighPower() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.TLSHighPower
        End Get
        Set(ByVal value As Double)
            m_Communicator.CheckConnected()
            ' Unlike the other setters in these classes, writing HighPower checks only the
            ' connection, not that the instrument is idle.
            m_Communicator.serviceClassObj.TLSHighPower = value
        End Set
    End Property

    Public Sub ValidTLSHighPower(ByRef Minimum As Double, ByRef Maximum As Double, ByRef DefaultValue As Double)
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.TLSHighPower, Minimum, Maximum, DefaultValue)
    End Sub

    ''' <summary>
    ''' Requires an idle instrument and then calls ForceLambdaZeroNotify; RCStatus.TLSSettling reads
    ''' the matching LambdaZero flag.
    ''' </summary>
    Public Sub ForceSettling()
        m_Communicator.CheckConnected()
        m_Communicator.CheckInstrumentIdle()
        m_Communicator.serviceClassObj.ForceLambdaZeroNotify()
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
