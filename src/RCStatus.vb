' Holds client-facing status. Error, trigger and preset flags are kept locally, while instrument
' state, normalization validity, settling and the status log are read live from the Communicator's
' service object. ErrorFlag and LastError are read-and-clear, so each reported error is seen by
' only one read. The locally kept members never touch m_Communicator and work before SetParent;
' the rest need SetParent first.
Option Strict On
Option Explicit On 
Imports System.Runtime.InteropServices
Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCStatus.ClassId, RCStatus.InterfaceId, RCStatus.EventsId)> Public Class RCStatus : Inherits MarshalByRefObject

#Region "COM GUIDs"
    Public Const ClassId As String = "151FDC9D-2EFE-446e-8DCD-6DD618C1C3CF"
    Public Const InterfaceId As String = "EEAC9886-6419-45c5-9CBF-6EB8A0BD3BE4"
    Public Const EventsId As String = "38993437-7422-4e76-BF4D-5D46C335BE27"
#End Region

    Private m_ErrorFlag As Boolean
    Private m_TriggerComplete As Boolean
    Private m_PresetComplete As Boolean
    ''' <summary>
    ''' Friend, so other code in the assembly can record error text without going through the
    ''' LastError property.
    ''' </summary>
    Friend m_LastError As String
    Private m_Communicator As Communicator

    Public Property ErrorFlag() As Boolean
        Get
            ' Reading returns the flag and resets it to False, so a second read straight after
            ' returns False.
            Dim currentFlag As Boolean = m_ErrorFlag
            m_ErrorFlag = False
            Return currentFlag
        End Get
        Set(ByVal value As Boolean)
            ' Clearing the flag also clears the stored message through the LastError setter.
            If Not value Then
                LastError = ""
            End If
            m_ErrorFlag = value
        End Set
    End Property

    Public Property LastError() As String
        Get
            ' Returns the stored text and empties it; a message is returned once, and the next
            ' read gives an empty string.
            Dim currentError As String = m_LastError
            m_LastError = ""
            Return currentError
        End Get
        Set(ByVal value As String)
            m_LastError = value
        End Set
    End Property

    Public ReadOnly Property ValidNormalization() As Boolean
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.ValidNormalization
        End Get
    End Property

    Public ReadOnly Property TLSSettling() As Boolean
        Get
            m_Communicator.CheckConnected()
            ' Settling status comes from the service's LambdaZero flag, and the estimate below
            ' comes from EstimatedTimeToLambdaZero.
            Return m_Communicator.serviceClassObj.LambdaZero
        End Get
    End Property

    Public ReadOnly Property EstimatedTimeToTLSSettling() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.EstimatedTimeToLambdaZero
        End Get
    End Property

    Public ReadOnly Property InstrumentState() As ODACommon.eInstrumentStatus
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.InstrumentState
        End Get
    End Property

    Public Property TriggerComplete() As Boolean
        Get
            Return m_TriggerComplete
        End Get
        Set(ByVal value As Boolean)
            m_TriggerComplete = value
        End Set
    End Property

    Public Property PresetComplete() As Boolean
        Get
            Return m_PresetComplete
        End Get
        Set(ByVal value As Boolean)
            m_PresetComplete = value
        End Set
    End Property

    Public Function StatusLog() As RemoteStatusEntry()
        m_Communicator.CheckConnected()
        Dim index As Integer
        Dim entry As RemoteStatusEntry
        Dim entries() As RemoteStatusEntry
        Dim fields() As String
        Dim logLines() As String = m_Communicator.serviceClassObj.StatusLog()
        ' The array is sized from the upper bound, so an empty log gives an empty array and the
        ' loop never runs.
        entries = New RemoteStatusEntry(logLines.GetUpperBound(0)) {}
        For index = 0 To logLines.GetUpperBound(0)
            ' Splits into at most four fields, so any further '|' characters stay inside the last
            ' field. Field 2 must parse as an integer, which is cast to EventLogEntryType. Fields
            ' 0, 3 and 1 then go to the entry constructor in that order.
            fields = logLines(index).Split(CType("|", Char()), 4)
            entry = New RemoteStatusEntry(CType(CInt(fields(2)), EventLogEntryType), fields(0), fields(3), fields(1))
            entries(index) = entry
        Next
        Return entries
    End Function

    Public Sub New()
        MyBase.New()
        m_TriggerComplete = False
        m_PresetComplete = False
        m_ErrorFlag = False
        m_LastError = ""
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
