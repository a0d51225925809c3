' Wraps one RCCurveFit and hands it out only after the shared Communicator's connection check
' passes. SetParent supplies that communicator and forwards it to the curve fit, so it must run
' before CurveFit is read.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

<Serializable(), EditorBrowsableAttribute(EditorBrowsableState.Never), _
ComClass(RCAnalysis.ClassId, RCAnalysis.InterfaceId, RCAnalysis.EventsId)> _
Public Class RCAnalysis
    Inherits MarshalByRefObject

    Public Const ClassId As String = "A8451BEE-E9AF-4052-8450-96AC31A9A719"
    Public Const InterfaceId As String = "D1BA24D8-155A-495d-ADD1-D05BD3455CC9"
    Public Const EventsId As String = "28B23603-F5D6-44a0-B68C-7AB1F6C485D6"

    Private m_Communicator As Communicator
    Private m_CurveFit As RCCurveFit

    Public ReadOnly Property CurveFit() As RCCurveFit
        Get
            ' Whatever CheckConnected raises reaches the caller before the child is exposed.
            m_Communicator.CheckConnected()
            Return m_CurveFit
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        m_CurveFit = New RCCurveFit
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
        m_CurveFit.SetParent(localCommunicator)
    End Sub

End Class
