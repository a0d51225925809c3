Option Strict On
Option Explicit On 

Imports Agilent.LWD.Solnono
Imports Agilent.LWD.Solnono.InstrumentObjects

'RCSystem - System Class
<Serializable(), _
ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), _
Microsoft.VisualBasic.ComClass(RCSystem.ClassId, RCSystem.InterfaceId, RCSystem.EventsId) _
> Public Class RCSystem
	Inherits MarshalByRefObject
#Region " COM GUIDs "
	' These  GUIDs provide the COM identity for this class 
	' and its COM interfaces. If you change them, existing 
	' clients will no	longer be able to access the class.
	Public Const ClassId As String = "7F9048D9-D1B5-4b71-9700-21914C73E48F"
	Public Const InterfaceId As String = "0197E3D5-069D-46f3-9618-58CB7613A006"
	Public Const EventsId As String = "EE545BCE-655C-463f-B592-4048EA2E8AB7"
#End Region

#Region " Communication references "
	''' <summary>
	''' Nothing until SetParent runs. Every member that reaches the instrument goes through it, so
	''' such calls made before SetParent fail with a null reference.
	''' </summary>
	Private m_Communicator As Communicator

	''' <summary>
	''' Initialize
	''' </summary>
	Public Sub New()
		' Identity is created here rather than in SetParent, so the Identity property never
		' returns Nothing. It gets its communicator only when SetParent runs.
		m_Identity = New RCIdentity
	End Sub

	''' <summary>
	''' Initialize communications with the particular command processor
	''' </summary>
	''' <param name="localCommunicator">Command processor class</param>
	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
		' The child must be given the same communicator, or its properties would dereference
		' Nothing.
		m_Identity.SetParent(localCommunicator)
	End Sub
#End Region

	Private m_Identity As RCIdentity
	Public ReadOnly Property Identity() As RCIdentity
		Get
			Identity = m_Identity
		End Get
	End Property

  Public Sub Preset()
    m_Communicator.CheckConnected()
    ' Preset needs both a connection and an idle instrument. Both checks run before any state is
    ' touched.
    m_Communicator.CheckInstrumentIdle()
    ' The flag is cleared before the request goes out, so a True left from an earlier preset is
    ' not read as this one having finished.
    m_Communicator.Status.PresetComplete = False
    m_Communicator.serviceClassObj.PresetNotify()
  End Sub

  Public Sub LaserState(ByVal onOffState As ODACommon.enumOnOff)
    ' Unlike Preset and RealTimePortMonitor, only the connection is checked. No idle check is made
    ' before the laser request is forwarded.
    m_Communicator.CheckConnected()
    m_Communicator.serviceClassObj.LaserStateNotify(onOffState)
  End Sub

  Public Sub RealTimePortMonitor() 'DriftMonitorNotify
    m_Communicator.CheckConnected()
    m_Communicator.CheckInstrumentIdle()
    m_Communicator.serviceClassObj.DriftMonitorNotify()
  End Sub

End Class

'RCIdentity
<Serializable(), _
ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
Microsoft.VisualBasic.ComClass(RCIdentity.ClassId, RCIdentity.InterfaceId, RCIdentity.EventsId) _
> _
Public Class RCIdentity
	Inherits MarshalByRefObject

#Region " COM GUIDs "
	' These  GUIDs provide the COM identity for this class 
	' and its COM interfaces. If you change them, existing 
	' clients will no	longer be able to access the class.
	Public Const ClassId As String = "2F5365C3-8A92-4629-A877-E67637B928FB"
	Public Const InterfaceId As String = "2640CE0A-3E32-45cc-B373-85672970A717"
	Public Const EventsId As String = "89CB7A0C-727A-4a2b-BF3E-E957A0BF30C2"
#End Region

#Region " Communication references "
	Private m_Communicator As Communicator

	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
	End Sub
#End Region

	''' <summary>
	''' Get the product name (OTDR, Software Modules Panel, and EOFR)
	''' </summary>
	''' <value>String containing the product name AQ8114</value>
	''' <remarks>
	'''	Inherits the product name from configuration information on the local or 
	''' remote (si) computer
	''' </remarks>
	Public ReadOnly Property ProductName() As String
		Get
			' Each identity getter checks the connection before reading from the service.
			m_Communicator.CheckConnected()
			ProductName = m_Communicator.serviceClassObj.ProductName
		End Get
	End Property

	''' <summary>
	''' Get product ID
	''' </summary>
	''' <value>String containing the product version AQ-1722B</value>
	''' <remarks>Returns a text string containing the product name and version 
	''' as displayed:  "AQ1722B"</remarks>
	Public ReadOnly Property ProductId() As String
		Get
			m_Communicator.CheckConnected()
			ProductId = m_Communicator.serviceClassObj.ProductId
		End Get
	End Property

	''' <summary>
	''' Get Company name
	''' </summary>
	''' <value>String containing the name of the company where the software was 
	''' produced</value>
	''' <remarks>
	''' Inherits the company name from configuration information on the local or 
	''' remote (si) computer</remarks>
	Public ReadOnly Property CompanyName() As String
		Get
			m_Communicator.CheckConnected()
			CompanyName = m_Communicator.serviceClassObj.CompanyName
		End Get
	End Property

	''' <summary>
	''' Get the Product (OTDR, Software Modules Panel, EOFR) version
	''' </summary>
	''' <value>String containing the product version 010.000.000.029</value>
	''' <remarks>
	'''	Inherits the software version number from configuration information on the  
	'''	remote (si) computer
	''' </remarks>
	Public ReadOnly Property ProductVersion() As String
		Get
			m_Communicator.CheckConnected()
			ProductVersion = m_Communicator.serviceClassObj.ProductVersion
		End Get
	End Property

	''' <summary>
	''' Get .NET Remoting version
	''' </summary>
	''' <value>String containing the .NET remoting version 002.000.000.001 </value>
	Public ReadOnly Property RemotingVersion() As String
		Get
			' Reads from RCWinControl, not serviceClassObj, and does not call CheckConnected
			' first.
			RemotingVersion = m_Communicator.RCWinControl.GetVersionNumber()
		End Get
	End Property

End Class
