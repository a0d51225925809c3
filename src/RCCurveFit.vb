' Fits named curves to evenly spaced samples by passing requests through the Communicator's
' service object, and reads each fit's short name, description, equation text and catalog from the
' same service. SetParent must supply the communicator first, which the parent RCAnalysis does.
' Calculate builds the X values locally, hands the arrays to the service, then returns the
' equation's first line and full text through its ByRef arguments.
Option Strict Off
Option Explicit On

Imports System.ComponentModel

<Serializable(), EditorBrowsableAttribute(EditorBrowsableState.Never), _
ComClass(RCCurveFit.ClassId, RCCurveFit.InterfaceId, RCCurveFit.EventsId)> _
Public Class RCCurveFit
    Inherits MarshalByRefObject

    Public Const ClassId As String = "88F970F3-7887-497a-9238-2F28302F1350"
    Public Const InterfaceId As String = "7E6C1137-8DF9-4e16-85F3-E9CDFAD45269"
    Public Const EventsId As String = "93C61219-7757-429c-B099-9393DEDD3E5F"

    Private m_Communicator As Communicator

    Private ReadOnly Property Equation(ByVal CurveFitName As String) As String
        Get
            m_Communicator.CheckConnected()
            Return m_Communicator.serviceClassObj.CurveFitEquation(CurveFitName)
        End Get
    End Property

    Public Function ShortName(ByVal CurveFitName As String) As String
        m_Communicator.CheckConnected()
        Return m_Communicator.serviceClassObj.CurveFitShortName(CurveFitName)
    End Function

    Public Function Description(ByVal CurveFitName As String) As String
        m_Communicator.CheckConnected()
        Return m_Communicator.serviceClassObj.CurveFitDescription(CurveFitName)
    End Function

    Public Function Calculate(ByVal CurveFitName As String, ByVal XStartPoint As Double, ByVal XIncrement As Double, ByRef InputActualData() As Double, ByRef GeneralForm As String, ByRef Equation As String) As Double()
        Dim i As Integer
        m_Communicator.CheckConnected()
        ' Every work array is sized to the input, so an empty input gives empty arrays and the
        ' loop below never runs.
        Dim Answer(InputActualData.Length - 1) As Double
        Dim LowerLimit, UpperLimit As Integer
        Dim NewXValues(InputActualData.Length - 1), ApproxData(InputActualData.Length - 1), ErrorData(InputActualData.Length - 1) As Double


        LowerLimit = 0
        UpperLimit = InputActualData.Length - 1

        For i = 0 To InputActualData.GetUpperBound(0)
            ' Start 2 and increment 0.5 over three points give X values 2, 2.5 and 3.
            NewXValues(i) = XStartPoint + (i * XIncrement)
        Next i

        ' Answer is passed to the service and returned unchanged by this method, so its values
        ' come only from this call; the limits span every input index.
        m_Communicator.serviceClassObj.CurveFitComputation(CurveFitName, NewXValues, InputActualData, ApproxData, Answer, LowerLimit, UpperLimit)
        GeneralForm = GeneralFormEq(CurveFitName)
        Equation = m_Communicator.serviceClassObj.CurveFitEquation(CurveFitName)

        Return Answer

    End Function

    Private ReadOnly Property GeneralFormEq(ByVal CurveFitName As String) As String
        Get
            Dim StrSpliter() As Char
            Dim Val As String
            Dim ArrayVal(100) As String

            Val = m_Communicator.serviceClassObj.CurveFitEquation(CurveFitName)
            StrSpliter = New Char() {ControlChars.Cr}
            ' The split on carriage returns keeps at most 100 pieces. Only the text before the
            ' first carriage return is returned, or the whole string when there is none.
            ArrayVal = Val.Split(StrSpliter, ArrayVal.Length - 1)

            Return (ArrayVal(0))
        End Get
    End Property

    Public ReadOnly Property Catalog() As String()
        Get
            Return m_Communicator.serviceClassObj.CurveFitCatalog()
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Friend Sub SetParent(ByVal localCommunicator As Communicator)
        m_Communicator = localCommunicator
    End Sub

End Class
