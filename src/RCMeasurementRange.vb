' Exposes the measurement start and stop X values as a COM-visible, remotable object backed by
' MeasurementStart and MeasurementStop on the Communicator's service object. Reads check the
' connection, and writes also check that the instrument is idle. SetParent has to be called before
' any property is used.
Option Strict On
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCMeasurementRange.ClassId, RCMeasurementRange.InterfaceId, RCMeasurementRange.EventsId)> Public Class RCMeasurementRange : Inherits MarshalByRefObject

#Region "COM GUIDs"
    Public Const ClassId As String = "E22F6220-BDFD-4c99-A7D8-50BA56A273C4"
    Public Const InterfaceId As String = "3FAC2B18-0369-4285-A604-76E95D50F2B6"
    Public Const EventsId As String = "CD4C91E4-AE6E-4211-89E3-39363EBDC04F"
#End Region

    Private m_Communicator As Communicator

    Public Property XStart() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.MeasurementStart
        End Get
        Set(ByVal value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.MeasurementStart = value
        End Set
    End Property

    Public Property XStop() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.MeasurementStop
        End Get
        Set(ByVal value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.MeasurementStop = value
        End Set
    End Property

    ''' <summary>
    ''' Both limits come from one StartStop query shared by XStart and XStop. The default-value slot
    ''' that ValidDataCheck takes goes into a local and is dropped, so callers receive only Minimum
    ''' and Maximum.
    ''' </summary>
    Public Sub ValidStartStop(ByRef Minimum As Double, ByRef Maximum As Double)
        Dim defaultValue As Double
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.StartStop, Minimum, Maximum, defaultValue)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Must precede every other call, since m_Communicator is Nothing until it runs.
    ''' </summary>
    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
