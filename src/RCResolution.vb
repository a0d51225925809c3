Option Explicit On 

Imports Agilent.LWD.Solnono
Imports Agilent.LWD.Solnono.InstrumentObjects

'RCResolutionSwept
<Serializable(), _
 ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
 Microsoft.VisualBasic.ComClass(RCResolutionSwept.ClassId, RCResolutionSwept.InterfaceId, RCResolutionSwept.EventsId) _
> Public Class RCResolutionSwept
	Inherits MarshalByRefObject
#Region " COM GUIDs "
	' These  GUIDs provide the COM identity for this class 
	' and its COM interfaces. If you change them, existing 
	' clients will no	longer be able to access the class.
	Public Const ClassId As String = "1C6A3988-ABFF-4ce2-887C-5AEF3E2456EB"
	Public Const InterfaceId As String = "55C1729A-5675-477d-B2EA-8688B06F5EDD"
	Public Const EventsId As String = "2EB6BCE6-673A-48dd-9797-FE3F93BB477C"
#End Region

#Region " Communication references "
	''' <summary>
	''' Nothing until SetParent runs, which RCResolution.SetParent calls.
	''' </summary>
	Private m_Communicator As Communicator

	''' <summary>
	''' Initialize
	''' </summary>
	Public Sub New()
	End Sub

	''' <summary>
	''' Initialize communications with the particular command processor.
	''' </summary>
	''' <param name="localCommunicator">Command processor class</param>
	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
	End Sub
#End Region

	''' <summary>
	''' Gets or sets the number of trace points available in the swept mode measurement
	''' </summary>
	''' <value>An integer: 1001, 2001, 10001, 20001, and 40001</value>
	''' <remarks>
	''' The values reported or set with these command protocols are derived from 
	''' the trace point number selected.  
	''' </remarks>
	Public Property TracePoints() As ODAResolution.eTracePointsSweptMode
		Get
			m_Communicator.CheckConnected()
			' CType does not validate enum values. A count the enum has no member for comes back
			' as an unnamed numeric value instead of raising an error.
			TracePoints = CType(m_Communicator.serviceClassObj.StepCountSweptMode, ODAResolution.eTracePointsSweptMode)
		End Get
		Set(ByVal Value As ODAResolution.eTracePointsSweptMode)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			' The enum's underlying integer is sent as the step count. It is only written after
			' both the connection and idle checks return.
			m_Communicator.serviceClassObj.StepCountSweptMode = CInt(Value)
		End Set
	End Property

End Class

'RCResolutionStepped
<Serializable(), _
 ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
 Microsoft.VisualBasic.ComClass(RCResolutionStepped.ClassId, RCResolutionStepped.InterfaceId, RCResolutionStepped.EventsId) _
> Public Class RCResolutionStepped
	Inherits MarshalByRefObject

#Region " COM GUIDs "
	Public Const ClassId As String = "80E213AF-07D7-4ed8-95E9-853915D0FB16"
	Public Const InterfaceId As String = "F02E165B-C37B-457c-8D54-B2AE5AC1BBA8"
	Public Const EventsId As String = "787C3920-73D7-4050-AE02-D446E66C2B97"
#End Region

#Region " Communication references "
	Private m_Communicator As Communicator

	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
	End Sub
#End Region

	''' <summary>
	''' Gets or sets the increment value.
	''' </summary>
	''' <value>Double</value>
	''' <remarks>
	'''	The value sets the frequency step between measurement points. Minimum and maximum 
	''' values can be obtained by the ValidIncrement command protocol.
	''' </remarks>
	Public Property Increment() As Double
		Get
			m_Communicator.CheckConnected()
			' Passed through unscaled, unlike RCResolution.RFModulationFrequency, which converts
			' between Hz and MHz.
			Increment = m_Communicator.serviceClassObj.StepSizeSteppedMode
		End Get
		Set(ByVal Value As Double)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			m_Communicator.serviceClassObj.StepSizeSteppedMode = Value
		End Set
	End Property

	''' <summary>
	''' Get or Set the RF modulation auto mode state. Setting it true or false establishes 
	''' the setting.
	''' </summary>
	''' <value>Boolean: true, false</value>
	''' <remarks>
	''' When true, the best effort is made to lock the modulation frequency change 
	''' when the resolution is changed.<br></br> 
	''' When false, the modulation frequency does not change when the resolution is 
	''' changed. <br></br>
	''' When read, the value is reported as 1 (true) or 0 (false), representing the current 
	''' setting of Auto mode.
	''' </remarks>
	Public Property AutoModulationFrequency() As Boolean
		Get
			m_Communicator.CheckConnected()
			AutoModulationFrequency = m_Communicator.serviceClassObj.AutoModulationFrequency
		End Get
		Set(ByVal Value As Boolean)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			m_Communicator.serviceClassObj.AutoModulationFrequency = Value
		End Set
	End Property

	''' <summary>
	''' Returns the valid increments for use with the Increment command protocol.
	''' </summary>
	''' <param name="Minimum">Double that outputs the minimum increment</param>
	''' <param name="Maximum">Double that outputs the maximum increment</param>
	''' <param name="DefaultValue">Double the value that is displayed as the default 
	''' using the controls of the GUI</param>
	Public Sub ValidIncrement(ByRef Minimum As Double, ByRef Maximum As Double, ByRef DefaultValue As Double)
		' The service fills the three ByRef arguments directly. No unit scaling is applied, unlike
		' ValidRFModulationFrequency.
		m_Communicator.CheckConnected()
		m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.Frequency, Minimum, Maximum, DefaultValue)
	End Sub
	
	Public Sub ValidTracePoints(ByRef Minimum As Integer, ByRef Maximum As Integer)
		' Receives the service's default value, which is discarded, so callers get only the
		' bounds.
		Dim DefaultValue As Integer
		m_Communicator.CheckConnected()
		m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.Data, Minimum, Maximum, DefaultValue)
	End Sub
End Class

'RCResolution
<Serializable(), _
 ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
 Microsoft.VisualBasic.ComClass(RCResolution.ClassId, RCResolution.InterfaceId, RCResolution.EventsId) _
> Public Class RCResolution
	Inherits MarshalByRefObject

#Region " COM GUIDs "
	Public Const ClassId As String = "4853459C-D321-492a-AAE4-9E1D2E1AF786"
	Public Const InterfaceId As String = "4E1367DA-0C3B-4309-9F69-35AB7009BCCA"
	Public Const EventsId As String = "31B43F57-069C-4f98-9D40-1AABCCD1CF16"

#End Region

#Region " Communication references "
	Private m_Communicator As Communicator

	Public Sub New()
		' Both children are created here and never replaced, so Stepped and Swept never return
		' Nothing.
		m_Stepped = New RCResolutionStepped
		m_Swept = New RCResolutionSwept
	End Sub

	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
		' Each child keeps its own communicator reference, so SetParent has to pass it down to
		' both.
		m_Stepped.SetParent(localCommunicator)
		m_Swept.SetParent(localCommunicator)
	End Sub
#End Region

  ''' <summary>
  ''' Gets or sets the effective modulation frequency (in MHz)
  ''' </summary>
  ''' <value>Double</value>
  ''' <remarks>
  ''' Setting the RF Modulation Frequency value directly sets the value. <br></br> 
  ''' Unless the Auto Modulation Frequency is active, in which case the command 
  ''' to set the value must be accompanied by the resolution value.
  ''' <br></br> 
  ''' When reading the value, if there is no specific value set then the command protocol 
  ''' calculates and returns an estimated effective modulation frequency based on the 
  ''' resolution.
  ''' </remarks>
  Public Property RFModulationFrequency() As Double
    Get
      m_Communicator.CheckConnected()
      ' The service holds the frequency in Hz, while this property works in MHz. For example,
      ' 1,500,000 Hz reads as 1.5.
      RFModulationFrequency = m_Communicator.serviceClassObj.RFModulationFrequency / 1000000
    End Get
    Set(ByVal Value As Double)
      m_Communicator.CheckConnected()
      m_Communicator.CheckInstrumentIdle()
      ' MHz is converted back to Hz before writing: 2.5 is sent as 2,500,000.
      m_Communicator.serviceClassObj.RFModulationFrequency = Value * 1000000
    End Set
  End Property

  ''' <summary>
  ''' Returns the valid RF frequencies at the current resolution
  ''' </summary>
  ''' <param name="Minimum">Double that outputs the minimum frequency</param>
  ''' <param name="Maximum">Double that outputs the maximum frequency</param>
  ''' <param name="DefaultValue">Double the value that is displayed as the default 
  ''' using the controls of the GUI</param>
  Public Sub ValidRFModulationFrequency(ByRef Minimum As Double, ByRef Maximum As Double, ByRef DefaultValue As Double)
    ' The service reports in Hz into these locals. Whatever the caller passed in Minimum, Maximum
    ' and DefaultValue is ignored.
    Dim MinHzValue As Double
    Dim MaxHzValue As Double
    Dim DefaultHzValue As Double

    m_Communicator.CheckConnected()
    m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.RFModSetting, MinHzValue, MaxHzValue, DefaultHzValue)

    ' All three are scaled to MHz to match RFModulationFrequency. For example, a maximum of
    ' 3,000,000 Hz is returned as 3.
    Minimum = MinHzValue / 1000000
    Maximum = MaxHzValue / 1000000
    DefaultValue = DefaultHzValue / 1000000
  End Sub

	Private m_Stepped As RCResolutionStepped
	Public ReadOnly Property Stepped() As RCResolutionStepped
		Get
			Stepped = m_Stepped
		End Get
	End Property

	Private m_Swept As RCResolutionSwept
	Public ReadOnly Property Swept() As RCResolutionSwept
		Get
			Swept = m_Swept
		End Get
	End Property

End Class
