' Groups the factory TLS and environmental helpers under one object that creates both at
' construction and later passes them the shared Communicator through SetParent. The two getters
' return these children without checking the connection, so a caller must have SetParent run
' before using them.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
<Serializable(), EditorBrowsableAttribute(EditorBrowsableState.Never), _
ComClass(RCFactory.ClassId, RCFactory.InterfaceId, RCFactory.EventsId)> _
Public Class RCFactory
    Inherits MarshalByRefObject

    Public Const ClassId As String = "63284D6C-B407-442c-8E45-0607B87C04B2"
    Public Const InterfaceId As String = "5ED508F7-236C-49fc-BBD9-05210E154FCB"
    Public Const EventsId As String = "3F7A5C7E-A979-4821-B4B5-86D050A2FCC2"

    Private m_Communicator As Communicator
    Private m_TLS As RCFactoryTLS
    Private m_Environ As RCFactoryEnviron

    ReadOnly Property TLS() As RCFactoryTLS
        Get
            Return m_TLS
        End Get
    End Property

    Public ReadOnly Property Environmental() As RCFactoryEnviron
        Get
            Return m_Environ
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        m_TLS = New RCFactoryTLS
        m_Environ = New RCFactoryEnviron
    End Sub

    ''' <summary>
    ''' Both children get the same communicator, so they share one connection.
    ''' </summary>
    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
        m_TLS.SetParent(localCommunicator)
        m_Environ.SetParent(localCommunicator)
    End Sub

    Private Sub CheckConnected()
        m_Communicator.CheckConnected()
    End Sub

End Class
