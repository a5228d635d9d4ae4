' Abstract base for an HVAC system that is shown in a property grid and saved to XML. It holds the
' system's identity: a GUID and a TPDxGUID that is created on first read. It also holds an export
' exclusion flag, a per-month list of operable hours and a component collection. Subclasses
' override the placeholder members such as Name, Zone, Type and RegsObject, which return Nothing
' or an unassigned type here. SetOperableHours has to run before the month indexer is read,
' because the list starts empty.
Imports System.ComponentModel
Imports TPD

<TypeConverter(GetType(SystemConverter))>
Public MustInherit Class HVACBase
Implements IXmlSerialise
    Protected Sub New
    End Sub
    <Browsable(False)>
    Public MustOverride ReadOnly Property Project As Model
    Public Overridable Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        ' This base version only shows an error box and changes nothing, so any system that
        ' supports occupancy scheduling has to replace it.
        MsgBox("sub not overridden...", , RM.GetString("LBL_Error"))
    End Sub
    <Browsable(False)>
    Public Overridable ReadOnly Property IsAshrae As Boolean
        Get
            Return False
        End Get
    End Property
    ''' <summary>
    ''' The list is rebuilt from scratch, so a second call replaces the values rather than appending
    ''' to them. Month 1 lands at index 0 and month 12 at index 11.
    ''' </summary>
    Public Sub SetOperableHours(sched As TPD.PlantSchedule)
        monthlyNumOperableHoursField.Clear
        For i As Integer = 1 To 12    'months=1-12
            monthlyNumOperableHoursField.Add(sched.GetNumMonthlyOperableHours(i))
        Next 
    End Sub
    <Browsable(False)>
    Public Overridable ReadOnly Property TypeStr As String
        Get
            ' The label depends on which client launched the program, not on any data held by the
            ' system.
            If LaunchClient = LaunchClientType.Systems Then
                Return RM.GetString("LBL_Imported")
            Else        'This allows desc to work in export 
                Return RM.GetString("LBL_UnassignedNoGaps")
            End If
        End Get
    End Property
    Private TPDxGUIDField As String = ""
    <Browsable(False)>
    Public Property TPDxGUID As String
        Get
            ' A new GUID is created on the first read of an unset value and then kept, so later
            ' reads return the same string. Setting the property replaces it.
            If String.IsNullOrEmpty(TPDxGUIDField) Then
                TPDxGUIDField = System.Guid.NewGuid.ToString
            End If
            Return TPDxGUIDField
        End Get
        Set(value As String)
            TPDxGUIDField = value
        End Set
    End Property
    Private ExcludeFromExportField As Boolean = False
    <Browsable(False)>
    Public Property ExcludeFromExport As Boolean
        Get
            Return ExcludeFromExportField
        End Get
        Set(value As Boolean)
            ExcludeFromExportField = value
        End Set
    End Property

#Region " IXmlSerialise "
    ' Overrides required so that serialisation procedure of further subclasses can link back to this serialiser
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' The backing fields are written directly, so saving never triggers TPDxGUID generation.
        ' The monthly list is written as it stands, which is empty if SetOperableHours was never
        ' called.
        node.Serialise("GUID", GUIDField)
        node.Serialise("MonthlyNumOperableHour",monthlyNumOperableHoursField)
        node.Serialise("TPDxGUID", TPDxGUIDField)
        node.Serialise("ExcludeFromExport", ExcludeFromExportField)
    End Sub
#End Region

#Region " Properties: Base "

    <OurCategory("LBL_System"), OurDisplayName("LBL_Name")>
    Public Overridable Property Name() As String
        Get
            Return Nothing
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    <OurCategory("LBL_System"), Browsable(False)>
    Public Overridable ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysUnassigned
        End Get
    End Property

	Public Overridable Property Zone() As Zone
		Get
			Return Nothing
		End Get
		Set(ByVal Value As Zone)
		End Set
	End Property


	Private GUIDField As String = ""
	<Browsable(False), OurCategory("LBL_System")>
	Public Property GUID() As String
		Get
			Return GUIDField
		End Get
		Set(ByVal Value As String)
			GUIDField = Value
		End Set
	End Property

	Private MonthlyNumOperableHoursField As New Collections.ObjectModel.Collection(Of Integer) 'To allow cooling scheduling, there is a determination per system per month of the number of hours a system is occupied.
	<Browsable(False), OurCategory("LBL_System")>
	Default Public Property MonthlyNumOperableHours(month As Integer) As Integer
		Get
			' The month argument is a zero-based list index, so January is 0. An index at or
			' beyond the list's count throws.
			Return MonthlyNumOperableHoursField(month)
		End Get
        Set(ByVal Value As Integer)
            MonthlyNumOperableHoursField(Month) = Value
		End Set
    End Property
    Public ReadOnly Property MonthlyNumOperableHoursFieldSize As Integer
        Get
            Return MonthlyNumOperableHoursField.Count
        End Get
    End Property

	<OurCategory("LBL_System"), Browsable(False)>
	Public ReadOnly Property NumOperableHours() As Integer
		Get
			Dim result As Integer = 0
			' An empty list gives 0. Otherwise the twelve entries are summed; for example, 200
			' hours in every month gives 2400.
			If MonthlyNumOperableHoursField.Count
				For i As Integer = 0 To 11
					result += Me.MonthlyNumOperableHours(i)
				Next
			End If
			Return result
		End Get
	End Property

#End Region  ' Properties: Base

#Region "Components"

    ''' <summary>
    ''' The base class never adds to this list; subclass InitComponents overrides fill it.
    ''' </summary>
    Private ComponentsField As New Collections.ObjectModel.Collection(Of compBase)
    <Browsable(False)>
    Public ReadOnly Property Components As Collections.ObjectModel.Collection(Of compBase)
        Get
            Return ComponentsField
        End Get
    End Property
    <Browsable(False)>
    Public Overridable Property RegsObject() As RegulationObject
        Get
            Return Nothing
        End Get
        Set(ByVal Value As RegulationObject)
        End Set
    End Property

    ''' <summary>
    ''' These are empty hooks, and each subclass decides what clearing and initialisation mean for
    ''' it.
    ''' </summary>
    Public Overridable Sub ClearSystem(newType As tpdxEnums.SystemType)
    End Sub

    Public Overridable Sub InitComponents
    End Sub

    Public Overridable Sub InitSpecial(type As tpdxEnums.InitType)
    End Sub

#End Region

End Class
