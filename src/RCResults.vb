' Reads measurement results from the connected service: X start, stop, increment and per-point
' values, fiber lengths, and Y arrays for graphing. Group delay is handled as one point fewer than
' the X grid, with each point placed half an increment past its sample. XStart, XStop,
' XValueFromPointIndex and YData all adjust that case the same way. Every member checks the
' connection first, so SetParent must supply the Communicator beforehand.
Option Explicit On 

Imports Agilent.LWD.Solnono.InstrumentObjects

<Serializable(), _
System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never), _
ComClass(RCResults.ClassId, RCResults.InterfaceId, RCResults.EventsId)> Public Class RCResults : Inherits MarshalByRefObject

#Region " COM GUIDs "
    Public Const ClassId As String = "36FBB1A7-B374-4105-A48E-D0E630A8A9F5"
    Public Const InterfaceId As String = "2062DC47-E13B-407d-AE48-1394E676A3E8"
    Public Const EventsId As String = "3E6C1498-34C6-4e99-835A-A39EF01CE17B"
#End Region

    Private m_Communicator As Communicator

    ''' <summary>
    ''' The index is bounds-checked for the requested measurement type before any X value is
    ''' computed; XStart and XStop make no such check.
    ''' </summary>
    Public Function XValueFromPointIndex(ByVal measurementType As ODACommon.eMeasurementType, ByVal PointIndex As Integer) As Double
        m_Communicator.CheckConnected()
        m_Communicator.serviceClassObj.CheckIfPointIndexInBounds(measurementType, PointIndex)
        If measurementType = ODACommon.eMeasurementType.GroupDelay Then
            ' For example, with an increment of 10, point 3 at 1530 reports 1535 for group delay.
            Return m_Communicator.serviceClassObj.GetXValueFromPointIndex(PointIndex) + m_Communicator.serviceClassObj.GetXIncrement() / 2
        End If
        Return m_Communicator.serviceClassObj.GetXValueFromPointIndex(PointIndex)
    End Function

    Public Function XStart(ByVal measurementType As ODACommon.eMeasurementType) As Double
        m_Communicator.CheckConnected()
        If measurementType = ODACommon.eMeasurementType.GroupDelay Then
            Return m_Communicator.serviceClassObj.GetXStartVal() + m_Communicator.serviceClassObj.GetXIncrement() / 2
        End If
        Return m_Communicator.serviceClassObj.GetXStartVal()
    End Function

    Public Function XStop(ByVal measurementType As ODACommon.eMeasurementType) As Double
        m_Communicator.CheckConnected()
        If measurementType = ODACommon.eMeasurementType.GroupDelay Then
            ' Works out to stop minus half an increment. With start 1500, stop 1600 and increment
            ' 10, group delay spans 1505 to 1595.
            Return m_Communicator.serviceClassObj.GetXStopVal() - m_Communicator.serviceClassObj.GetXIncrement() + m_Communicator.serviceClassObj.GetXIncrement() / 2
        End If
        Return m_Communicator.serviceClassObj.GetXStopVal()
    End Function

    Public ReadOnly Property Increment() As Double
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.GetXIncrement()
        End Get
    End Property

    Public Function FiberLength(ByVal MeasNormType As ODACommon.eMeasNormDataType, ByVal PortNum As ODACommon.eODAPort) As Double
        m_Communicator.CheckConnected()
        Return m_Communicator.serviceClassObj.GetFiberLengthResults(MeasNormType, PortNum)
    End Function

    Public Function YData(ByVal measurementType As ODACommon.eMeasurementType, ByVal PortNum As ODACommon.eODAPort) As Double()
        m_Communicator.CheckConnected()
        Dim data() As Double = m_Communicator.serviceClassObj.GetDataForGraph(measurementType, PortNum)
        ' A Nothing result becomes a one-element array holding 0.0 rather than Nothing.
        If data Is Nothing Then
            ReDim data(0)
        Else
            Dim index As Integer
            ' Everything from the first NaN onward is discarded: [1, 2, NaN, 4] becomes [1, 2],
            ' and a NaN at index 0 leaves an empty array.
            For index = 0 To data.GetUpperBound(0)
                If Double.IsNaN(data(index)) Then
                    ReDim Preserve data(index - 1)
                    Exit For
                End If
            Next
        End If
        ' Group delay drops its final point to match the shortened X range. The length check keeps
        ' a single-element array, such as the Nothing placeholder, intact.
        If measurementType = ODACommon.eMeasurementType.GroupDelay AndAlso data.Length > 1 Then
            ReDim Preserve data(data.Length - 2)
        End If
        Return data
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
