' Holds the wizard state for a COM-created object: the wizard data, the CBDM, shading and daylight
' models, and a work type. Module code reaches this state through theApp once SetPointer has run.
' The state is exposed only as properties hidden from COM, so .NET code reads and replaces it. Two
' helpers hidden from COM convert between a day and month and the day of the year, using the same
' leap rule and month tables.
Imports System.Runtime.InteropServices
Imports TAS3D
Imports TasPeerWCFComm
''' <summary>
''' The three GUID constants identify the class, its interface and its events to COM clients.
''' Changing any of them breaks clients that were registered against the old values.
''' </summary>
<ComClass(TasUserPeerApp.ClassId, TasUserPeerApp.InterfaceId, TasUserPeerApp.EventsId)>
Public Class TasUserPeerApp

    Public Const ClassId As String = "bc721612-3ad3-48ab-8784-8f59d86faf3f"
    Public Const InterfaceId As String = "00025089-8697-4b03-926c-147184e835ed"
    Public Const EventsId As String = "d8c7315a-cbf3-4853-8b05-85fcfd6d3ef0"

    ''' <summary>
    ''' Each model field starts as a new instance, so its getter returns an object until a caller
    ''' sets Nothing through the property.
    ''' </summary>
    Private WzdDataField As New WizardData
    Private CBDMModelField As New CBDMModel
    Private shadingModelField As New ShadingModel
    Private daylightModelField As New DaylightModel
    ''' <summary>
    ''' Starts at the work type whose underlying value is 0.
    ''' </summary>
    Private wzdTypeField As TasPeerWCFComm.TasPeerWCFComm.WorkType = CType(0, TasPeerWCFComm.TasPeerWCFComm.WorkType)

    Sub New()

    End Sub
    ''' <summary>
    ''' Callers must use this before any module code reads T3dActiveDoc. It also makes theApp this
    ''' COM-created instance, so module code sees this object's wizard data.
    ''' </summary>
    Public Sub SetPointer(ByVal doc As TAS3D.T3DDocument)
        T3dActiveDoc = Nothing
        T3dActiveDoc = doc
        theApp = Me
    End Sub
    Public Sub LaunchWizard()

    End Sub
    Public Sub LaunchDaylightWizard()

    End Sub
    Public Sub LaunchCBDMWizard()

    End Sub
    <ComVisible(False)>
    Public Function GetYearDay(ByVal iDay As Integer, ByVal iMonth As Integer, ByVal iYear As Integer) As Integer
        ' Adds iDay to the lengths of all months before iMonth. For example, 5 March 2024 gives 31
        ' + 29 + 5 = 65, and 5 March 2023 gives 64. Neither argument is range-checked, so a month
        ' above 13 indexes past the tables.
        Dim numDays As Integer = 0

        Dim numDaysInMonth() As Integer = {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim numDaysInMonthLeap() As Integer = {31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}

        Dim isLeap As Boolean = False
        ' This is the remainder by 4. Every year divisible by 4 counts as leap here.
        If iYear - ((iYear \ 4) * 4) = 0 Then isLeap = True
        ' Turns the month number into the count of whole months before it, so January runs the
        ' loop zero times.
        iMonth -= 1

        numDays = iDay
        For imVar As Integer = 0 To iMonth - 1
            Dim numDaysThisMonth As Integer = numDaysInMonth(imVar)
            If isLeap Then numDaysThisMonth = numDaysInMonthLeap(imVar)
            numDays += numDaysThisMonth
        Next
        Return numDays
    End Function

    <ComVisible(False)>
    Public Function GetDayMonth(ByVal iYearDay As Integer, ByRef iDay As Integer, ByRef iMonth As Integer, ByVal iYear As Integer) As Boolean
        ' Never set to False, so the function always returns True.
        Dim rVal As Boolean = True

        Dim numDaysInMonth() As Integer = {31, 28, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim numDaysInMonthLeap() As Integer = {31, 29, 31, 30, 31, 30, 31, 31, 30, 31, 30, 31}
        Dim isLeap As Boolean = False
        If iYear - ((iYear \ 4) * 4) = 0 Then isLeap = True
        Dim numDaysSofar As Integer = 0
        Dim i As Integer = 0
        ' Subtracts month lengths until the remainder fits in the current month. For example, day
        ' 65 of 2024 gives 65 > 31, then 34 > 29, then 5 ≤ 31, which yields 5 March. A day of zero
        ' or less exits on the first pass, giving month 1 with iDay unchanged.
        Do
            iDay = iYearDay - numDaysSofar
            Dim numDaysToAdd As Integer = numDaysInMonth(i)
            If isLeap = True Then numDaysToAdd = numDaysInMonthLeap(i)
            If iDay <= numDaysToAdd Then
                Exit Do
            End If
            numDaysSofar += numDaysToAdd
            i += 1
        Loop While (i <= (11))
        iMonth = i + 1 ' to make >= 1
        Return rVal
    End Function
    <ComVisible(False)>
    Public Property WzdData As WizardData
        Get
            Return WzdDataField
        End Get
        Set(value As WizardData)
            WzdDataField = value
        End Set
    End Property
    <ComVisible(False)>
    Public Property cbdmData As CBDMModel
        Get
            Return CBDMModelField
        End Get
        Set(value As CBDMModel)
            CBDMModelField = value
        End Set
    End Property
    <ComVisible(False)>
    Public Property shadingModel As ShadingModel
        Get
            Return shadingModelField
        End Get
        Set(value As ShadingModel)
            shadingModelField = value
        End Set
    End Property
    <ComVisible(False)>
    Public Property daylightModel As DaylightModel
        Get
            Return daylightModelField
        End Get
        Set(value As DaylightModel)
            daylightModelField = value
        End Set
    End Property
    <ComVisible(False)>
    Public Property wzdType As TasPeerWCFComm.TasPeerWCFComm.WorkType
        Get
            Return wzdTypeField
        End Get
        Set(value As TasPeerWCFComm.TasPeerWCFComm.WorkType)
            wzdTypeField = value
        End Set
    End Property
End Class
