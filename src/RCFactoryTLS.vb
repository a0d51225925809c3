Option Strict On
Option Explicit On 

Imports Agilent.LWD.Solnono
Imports Agilent.LWD.Solnono.InstrumentObjects

'RCFactoryTLS
<Serializable(), _
 ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
 Microsoft.VisualBasic.ComClass(RCFactoryTLS.ClassId, RCFactoryTLS.InterfaceId, RCFactoryTLS.EventsId) _
> Public Class RCFactoryTLS
    Inherits MarshalByRefObject
#Region " COM GUIDs "
    Public Const ClassId As String = "2B5EBB96-A151-487a-90B4-B518721240FF"
    Public Const InterfaceId As String = "2E2DAB0E-D3EA-4562-9928-51DF0C2CA61A"
    Public Const EventsId As String = "8A0AB60D-B604-4faa-BA7D-31F2459DECF4"
#End Region

#Region " Communication references "
    ''' <summary>
    ''' Nothing until SetParent runs, so every member below fails before then.
    ''' </summary>
    Private m_Communicator As Communicator

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub
#End Region

    ''' <summary>
    ''' Gets or Sets the Factory TLS output power to be used in conjunction
    ''' with the TLSSweptMargin when set to true when using the Factory TLS
    ''' </summary>
    ''' <value>Boolean</value>
    ''' <remarks>
    ''' Gets or sets the state of the use of the custom factory TLS setup when
    ''' setup is accessed from GUI to set the factory TLS values
    ''' </remarks>
    Public Property UseCustomSettings(ByVal password As String) As Boolean
        Get
            m_Communicator.CheckConnected()
            ' The password goes to the service on every get and set, making this an indexed
            ' property: callers write UseCustomSettings(password) = True.
            UseCustomSettings = m_Communicator.serviceClassObj.FactoryTLSUseCustomSettings(password)
        End Get
        Set(ByVal Value As Boolean)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            m_Communicator.serviceClassObj.FactoryTLSUseCustomSettings(password) = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Factory TLS output power.
    ''' </summary>
    ''' <value>Double</value>
    ''' <remarks>
    ''' This feature is primarily used by the Factory to set a specific output power when making 
    ''' certain measurements. <br></br>
    ''' Output power is typically greater when in one of the Factory TLS modes than in standard
    ''' TLS mode.
    ''' </remarks>
    Public Property Power() As Double
        Get
            m_Communicator.CheckConnected()
            Power = m_Communicator.serviceClassObj.FactoryTLSPower
        End Get
        Set(ByVal Value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            ' The same value is written to TLSHighPower first and then to FactoryTLSPower, while
            ' the getter reads only FactoryTLSPower. If the first write throws, FactoryTLSPower
            ' keeps its old value.
            m_Communicator.serviceClassObj.TLSHighPower = Value
            m_Communicator.serviceClassObj.FactoryTLSPower = Value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the source Margin (effective dynamic range) while using the Factory TLS capabilities.
    ''' </summary>
    ''' <value>Double in dB, called TLSSweptMargin in legacy commands</value>
    ''' <remarks>
    ''' Value is set in dB. <br></br>
	''' The output power is typically greater when in one of the Factory TLS modes than in 
	''' standard TLS mode.
    ''' </remarks>
    Public Property SweptMargin() As Double
        Get
            m_Communicator.CheckConnected()
            SweptMargin = m_Communicator.serviceClassObj.FactoryTLSSweptMargin
        End Get
        Set(ByVal Value As Double)
            m_Communicator.CheckConnected()
            m_Communicator.CheckInstrumentIdle()
            ' The margin is in dB and is passed through unscaled.
            m_Communicator.serviceClassObj.FactoryTLSSweptMargin = Value
        End Set
    End Property
    Private Sub CheckConnected()
        m_Communicator.CheckConnected()
    End Sub
End Class
