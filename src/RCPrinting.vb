' Gives remote and COM clients a single print action, which checks the connection and then
' forwards to the service object's PrintNotify. SetParent must be called first to supply the
' Communicator.
Option Strict On
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCPrinting.ClassId, RCPrinting.InterfaceId, RCPrinting.EventsId)> Public Class RCPrinting : Inherits MarshalByRefObject

#Region "COM GUIDs"
    Public Const ClassId As String = "4FB83CA2-03D5-469f-8115-46306DCA1920"
    Public Const InterfaceId As String = "5EA2A978-4C68-41af-B751-85BDEFB4A31B"
    Public Const EventsId As String = "529F5DB1-8DD5-45cb-9E72-5D3CD59220BD"
#End Region

    Private m_Communicator As Communicator

    ''' <summary>
    ''' Unlike the settings setters in the other classes, this does not call CheckInstrumentIdle.
    ''' </summary>
    Public Sub PrintScreen()
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.PrintNotify()
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
