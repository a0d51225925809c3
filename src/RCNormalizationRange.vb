Option Strict On
Option Explicit On 

Imports Agilent.LWD.Solnono
Imports Agilent.LWD.Solnono.InstrumentObjects

'RCNormalizationSwept
<Serializable(), _
ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
Microsoft.VisualBasic.ComClass(RCNormalizationSwept.ClassId, RCNormalizationSwept.InterfaceId, RCNormalizationSwept.EventsId) _
> Public Class RCNormalizationSwept
	Inherits MarshalByRefObject

#Region " COM GUIDs "
	Public Const ClassId As String = "BF144356-34DA-409e-9BE2-E2E13E846A8E"
	Public Const InterfaceId As String = "51131BF0-0087-417a-87BB-C0A20A80D2F0"
	Public Const EventsId As String = "723F76A7-0076-4081-9F31-3C651873F57A"
#End Region

#Region " Communication references "
	''' <summary>
	''' Set by RCNormalizationRange.SetParent and Nothing until then.
	''' </summary>
	Private m_Communicator As Communicator
	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
	End Sub
#End Region

  ''' <summary>
  ''' Gets or sets the length of the buffer for storing the data of a measurement
  ''' </summary>
  ''' <value>ODAResolution.eTracePointsSweptMode</value>
  ''' <remarks>
  ''' The values reported or set with these command protocols are derived from the 
  ''' trace point number selected.
  ''' </remarks>
  Public Property TracePoints() As ODAResolution.eTracePointsSweptMode
    Get
      m_Communicator.CheckConnected()
      ' Reads the normalization count, which is kept apart from the measurement count read by
      ' RCResolutionSwept.TracePoints. CType does not check that the number matches an enum
      ' member.
      TracePoints = CType(m_Communicator.serviceClassObj.NormalizationStepCountSweptMode, ODAResolution.eTracePointsSweptMode)
    End Get
    Set(ByVal Value As ODAResolution.eTracePointsSweptMode)
      m_Communicator.CheckConnected()
      m_Communicator.CheckInstrumentIdle()
      ' Writes the enum's underlying integer, only after the connection and idle checks.
      m_Communicator.serviceClassObj.NormalizationStepCountSweptMode = CInt(Value)
    End Set
  End Property

End Class

'RCNormalizationStepped
<Serializable(), _
ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
Microsoft.VisualBasic.ComClass(RCNormalizationStepped.ClassId, RCNormalizationStepped.InterfaceId, RCNormalizationStepped.EventsId) _
> Public Class RCNormalizationStepped
	Inherits MarshalByRefObject

#Region " COM GUIDs "
	Public Const ClassId As String = "62331D49-0018-4637-ADB1-18D6A4CF2A87"
	Public Const InterfaceId As String = "08F72FAD-37CF-4656-B561-E400381202EC"
	Public Const EventsId As String = "5AE6DFB9-A5CC-4602-9AB4-C578498D6C51"
#End Region

#Region " Communication references "
	Private m_Communicator As Communicator
	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
	End Sub
#End Region

  ''' <summary>
  ''' Gets or sets the normalization increment value.
  ''' </summary>
  ''' <value>Double</value>
  ''' <remarks>
  ''' Sets the increment value used in auto normalization.<br></br> 
  ''' NOTE: The maximum number of trace points is calculated rather than controlled 
  ''' directly as a parameter.
  ''' </remarks>
  Public Property Increment() As Double
    Get
      m_Communicator.CheckConnected()
      ' Normalization step size, kept apart from RCResolutionStepped.Increment. No unit scaling is
      ' applied.
      Increment = m_Communicator.serviceClassObj.NormalizationStepSizeSteppedMode
    End Get
    Set(ByVal Value As Double)
      m_Communicator.CheckConnected()
      m_Communicator.CheckInstrumentIdle()
      m_Communicator.serviceClassObj.NormalizationStepSizeSteppedMode = Value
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
    ' Sends the same Frequency validation request as RCResolutionStepped.ValidIncrement. No
    ' normalization-specific kind is used.
    m_Communicator.CheckConnected()
    m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.Frequency, Minimum, Maximum, DefaultValue)
  End Sub

End Class

'RCNormalizationRange
<Serializable(), _
ComponentModel.EditorBrowsableAttribute(ComponentModel.EditorBrowsableState.Never), _
Microsoft.VisualBasic.ComClass(RCNormalizationRange.ClassId, RCNormalizationRange.InterfaceId, RCNormalizationRange.EventsId) _
> Public Class RCNormalizationRange
	Inherits MarshalByRefObject

#Region " COM GUIDs "
	Public Const ClassId As String = "3D9A0792-4E81-4769-9DDA-5ADA18195919"
	Public Const InterfaceId As String = "D358D0FC-5372-49e6-98C5-DAF3805FAF72"
	Public Const EventsId As String = "5CC6C487-D314-44ff-876D-538E904CE060"
#End Region

#Region " Communication references "
	Private m_Communicator As Communicator

	Public Sub New()
		' Children are created here and never replaced, so Stepped and Swept never return Nothing.
		m_Stepped = New RCNormalizationStepped
		m_Swept = New RCNormalizationSwept
	End Sub

	Friend Sub SetParent(ByVal localCommunicator As Communicator)
		m_Communicator = localCommunicator
		' Both children hold their own reference and must get the same communicator.
		m_Stepped.SetParent(localCommunicator)
		m_Swept.SetParent(localCommunicator)
	End Sub
#End Region

	''' <summary>
	''' Executes the clear modulator bias condition in the Modulator Bias Setup
	''' </summary>
	Public Sub ClearModBias()
    ' Each clear action needs a connection and an idle instrument before the service is asked to
    ' discard data.
    m_Communicator.CheckConnected()
		m_Communicator.CheckInstrumentIdle()
		m_Communicator.serviceClassObj.ClearModBias()
	End Sub

	''' <summary>
	''' Clears all PDA data at the specified port.
	''' </summary>
	''' <param name="PortNum">port number</param>
	Public Sub ClearPDA(ByVal PortNum As ODACommon.eODAPort)
		m_Communicator.CheckConnected()
		m_Communicator.CheckInstrumentIdle()
		m_Communicator.serviceClassObj.ClearPDA(PortNum)
	End Sub

	''' <summary>
	''' Clears the group delay (GDT) and the insertion loss/trace offsets at a specified 
	''' port for the Group Delay and Insertion Loss applications
	''' </summary>
	''' <param name="PortNum">port number </param>
	Public Sub ClearGDAndInsertionLossOffsets(ByVal PortNum As ODACommon.eODAPort)
		m_Communicator.CheckConnected()
		m_Communicator.CheckInstrumentIdle()
		m_Communicator.serviceClassObj.ClearGDAndInsertionLossOffsets(PortNum)
	End Sub

	''' <summary>
	''' Gets or sets the value of a status selection in the Normalization Range setup
	''' </summary>
	''' <value>Boolean</value>
	''' <remarks>See the operating or reference documentation for a description of the 
	''' user interface controls associated with this method, procedure, or triggering 
	''' condition. This command functions similarly to those activities.</remarks>
	Public Property UseCustomNormalization() As Boolean
		Get
			m_Communicator.CheckConnected()
			UseCustomNormalization = m_Communicator.serviceClassObj.NormalizationUseCustomSettings
		End Get
		Set(ByVal Value As Boolean)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			' Written only when connected and idle, like every other setter in this class.
			m_Communicator.serviceClassObj.NormalizationUseCustomSettings = Value
		End Set
	End Property

	''' <summary>
	''' Gets or sets the start value of the normalization range, or calibration range
	''' </summary>
	''' <value>Double</value>
	Public Property XStart() As Double
		Get
			m_Communicator.CheckConnected()
			' Start and stop are read and written independently. The limits for both come from
			' ValidStartStop.
			XStart = m_Communicator.serviceClassObj.NormalizationStart
		End Get
		Set(ByVal Value As Double)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			m_Communicator.serviceClassObj.NormalizationStart = Value
		End Set
	End Property

	''' <summary>
	''' Gets or Sets the stop value of the normalization, or calibration range
	''' </summary>
	''' <value>Double</value>
	Public Property XStop() As Double
		Get
			m_Communicator.CheckConnected()
			XStop = m_Communicator.serviceClassObj.NormalizationStop
		End Get
		Set(ByVal Value As Double)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			m_Communicator.serviceClassObj.NormalizationStop = Value
		End Set
	End Property

	''' <summary>
	''' Returns the validation information for the start and stop value of the normalization 
	''' range in the units of the normalization domain
	''' </summary>
	''' <param name="Minimum">Double that outputs the minimum value</param>
	''' <param name="Maximum">Double that outputs the maximum value</param>
	Public Sub ValidStartStop(ByRef Minimum As Double, ByRef Maximum As Double)
    ' Receives the service's default value, which is discarded. Callers get only Minimum and
    ' Maximum, in the units of the normalization domain.
    Dim DefaultValue As Double
    m_Communicator.CheckConnected()
		' The caller's Minimum and Maximum variables are passed straight through ByRef for the
		' service to fill.
		m_Communicator.serviceClassObj.ValidDataCheck(ODACommon.eValidateDataType.NormalizationStartStop, Minimum, Maximum, DefaultValue)
	End Sub

	''' <summary>
	''' Gets or sets the PDA setting.
	''' </summary>
	''' <value>Boolean 0 or 1</value>
	''' <remarks>
	''' If 0 is returned, then the PDA is Off.<br></br> 
	''' If 1 is returned, then the PDA is On.<br></br>
	''' You can send the PDA setting as a boolean or as on/1 and off/0</remarks>
	Public Property PDAEnabled() As Boolean
		Get
			m_Communicator.CheckConnected()
			PDAEnabled = m_Communicator.serviceClassObj.PDAEnabled
		End Get
		Set(ByVal Value As Boolean)
			m_Communicator.CheckConnected()
			m_Communicator.CheckInstrumentIdle()
			m_Communicator.serviceClassObj.PDAEnabled = Value
		End Set
	End Property

	Private m_Stepped As RCNormalizationStepped
	Public ReadOnly Property Stepped() As RCNormalizationStepped
		Get
			Stepped = m_Stepped
		End Get
	End Property

	Private m_Swept As RCNormalizationSwept
	Public ReadOnly Property Swept() As RCNormalizationSwept
		Get
			Swept = m_Swept
		End Get
	End Property

End Class
