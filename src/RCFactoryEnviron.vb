' Exports environmental data to a named CSV file behind a fixed password. The export is a
' notification sent through the shared Communicator's service object, which SetParent must supply
' first.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
<Serializable(), EditorBrowsableAttribute(EditorBrowsableState.Never), _
ComClass(RCFactoryEnviron.ClassId, RCFactoryEnviron.InterfaceId, RCFactoryEnviron.EventsId)> _
Public Class RCFactoryEnviron
    Inherits MarshalByRefObject
    Public Const ClassId As String = "F8942AD8-DC75-497d-8453-5F803748F469"
    Public Const InterfaceId As String = "87233BE2-24BB-45b0-A968-BEE1D6D48637"
    Public Const EventsId As String = "6F5B31D0-6D08-4614-A130-A36E69BA70A5"
    Private m_Communicator As Communicator

    Private Const SECRET_PASSWORD As String = "<FACTORY_PASSWORD>" 'private pass word
    Public Sub ExportCSV(ByVal password As String, ByVal filename As String)
        ' The password is checked before any connection test, so a wrong password raises error
        ' 4001 even while disconnected.
        If password <> SECRET_PASSWORD Then
            Throw New RemoteClient_Exception(4001, "Command failed. Password is invalid.")
        End If
        m_Communicator.CheckConnected()
        ' The export notification is sent only after the connection and idle checks both pass.
        m_Communicator.CheckInstrumentIdle()
        m_Communicator.serviceClassObj.FileExportEnvironNotify(filename)
    End Sub

    Public Sub New()
        MyBase.new()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

    Private Sub CheckConnected()
        m_Communicator.CheckConnected()
    End Sub

End Class
