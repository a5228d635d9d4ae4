' Base class for systems and their members, holding identity GUIDs, twelve monthly operable-hour
' counts, the component list and an export exclusion flag, and serialising those fields. Name,
' Zone and RegsObject are placeholders that return Nothing and ignore writes until a subclass
' overrides them. ApplyOccupancySchedule only shows an error box unless a subclass overrides it.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

<System.ComponentModel.TypeConverter(GetType(SystemConverter))>
Public Class HVACBase
    Implements IXmlSerialise
    Private GUIDField As String = ""
    Private MonthlyNumOperableHoursField As New Collection(Of Integer)
    Private ComponentsField As New Collection(Of compBase)
    Private TPDxGUIDField As String = ""
    Private ExcludeFromExportField As Boolean = False

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Public Overridable Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        MsgBox("sub not overridden...", MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
    End Sub

    <Browsable(False)>
    Overridable ReadOnly Property IsAshrae As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Clears the list, then refills it from schedule months 1 to 12. The list is zero-based, so
    ''' entry 0 holds the value the schedule returns for month 1.
    ''' </summary>
    Public Sub SetOperableHours(ByVal sched As TPD.PlantSchedule)
        MonthlyNumOperableHoursField.Clear()
        For i As Integer = 1 To 12
            MonthlyNumOperableHoursField.Add(sched.GetNumMonthlyOperableHours(i))
        Next
    End Sub

    <Browsable(False)>
    Public Overridable ReadOnly Property TypeStr As String
        Get
            If LaunchClient = tpdxEnums.LaunchClientType.IESVE Then
                Return rm.GetString("LBL_Imported")
            Else
                Return rm.GetString("LBL_UnassignedNoGaps")
            End If
        End Get
    End Property

    <Browsable(False)>
    Public Property TPDxGUID As String
        Get
            ' Created on first read. Serialise writes the field directly, so an object whose
            ' TPDxGUID was never read is written with an empty value.
            If String.IsNullOrEmpty(TPDxGUIDField) Then
                TPDxGUIDField = System.Guid.NewGuid().ToString()
            End If
            Return TPDxGUIDField
        End Get
        Set(ByVal value As String)
            TPDxGUIDField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property ExcludeFromExport As Boolean
        Get
            Return ExcludeFromExportField
        End Get
        Set(ByVal value As Boolean)
            ExcludeFromExportField = value
        End Set
    End Property


    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_Name")>
    Public Overridable Property Name As String
        Get
            Return Nothing
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overridable Property Zone As Zone
        Get
            Return Nothing
        End Get
        Set(ByVal value As Zone)

        End Set
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Default Public Property MonthlyNumOperableHours(ByVal month As Integer) As Integer
        Get
            Return MonthlyNumOperableHoursField(month)
        End Get
        Set(ByVal value As Integer)
            MonthlyNumOperableHoursField(month) = value
        End Set
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public ReadOnly Property NumOperableHours As Integer
        Get
            Dim tot As Integer = 0

            ' Count converts to Boolean, so an empty list gives 0. A non-empty list is summed over
            ' indices 0 to 11 and needs at least twelve entries; twelve months of 200 hours give
            ' 2400.
            If MonthlyNumOperableHoursField.Count Then
                For i As Integer = 0 To 11
                    tot += MonthlyNumOperableHoursField(i)
                Next
            End If

            Return tot
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Components As Collection(Of compBase)
        Get
            Return ComponentsField
        End Get
    End Property

    <Browsable(False)>
    Public Overridable Property RegsObject As RegulationObject
        Get
            Return Nothing
        End Get
        Set(ByVal value As RegulationObject)
        End Set
    End Property

    Overridable Sub ClearSystem(ByVal newType As tpdxEnums.SystemType)
    End Sub

    ''' <summary>
    ''' Points every component back at this object as its owner. sysPFPVAVMember rebuilds its list
    ''' first and then calls this.
    ''' </summary>
    Overridable Sub InitComponents()
        For Each itm As compBase In Components
            itm.ParentObject = Me
        Next
    End Sub

    Overridable Sub InitSpecial(ByVal type As tpdxEnums.InitType)
    End Sub

    Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("GUID", GUIDField)
        node.Serialise("MonthlyNumOperableHour", MonthlyNumOperableHoursField)
        node.Serialise("TPDxGUID", TPDxGUIDField)
        node.Serialise("ExcludeFromExport", ExcludeFromExportField)
    End Sub
End Class
