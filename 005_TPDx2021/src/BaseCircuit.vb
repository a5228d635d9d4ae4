' Defines the base type for plant circuits, and a type converter that chooses which of a circuit's
' properties appear when it is expanded in a property grid. A circuit is bound to one Plantroom
' when it is constructed. It may also have a parent circuit, and it then shares that circuit's
' plantroom. It holds a name, a length, lock and export flags, and a component collection.
' Cloning, export, result retrieval and property transfer are overridable, and the base versions
' do nothing, assert, or report an error. Serialise writes only the scalar fields, and
' GetComponentGUID maps a TPD component to its GUID text.
Option Explicit On

Imports System.Resources
Imports System.ComponentModel

Imports EDSL.Controls.CommonDialogs
Imports EDSL.Controls
Imports TasConv

<TypeConverter(GetType(CircuitConverter))> _
Public Class BaseCircuit
    Implements IXmlSerialise

    ''' <summary>
    ''' Holds the scalar fields that Serialise writes; the parent, components and plantroom are not
    ''' written.
    ''' </summary>
    Private NameField As String = ""
    Private ParentField As BaseCircuit = Nothing
    Private CircuitLengthField As Double = 0
    Private ComponentsField As New Collection(Of compBase)
    Private LockedField As Boolean = False
    Private AlreadyExportedField As Boolean = False
    Private PlantroomField As Plantroom

#Region "Construction"
    ''' <summary>
    ''' Every circuit starts with a length of 100, whichever constructor is used.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom)
        PlantroomField = pl
        TasAssert(pl IsNot Nothing)
        Try
            CircuitLengthField = 100
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Chains to the plantroom constructor through parent.PlantRoom, so parent must not be Nothing,
    ''' and the child always shares its parent's plantroom.
    ''' </summary>
    Public Sub New(ByVal parent As BaseCircuit)
        Me.New(parent.PlantRoom)
        ParentField = parent
    End Sub
#End Region
    <Browsable(False)>
    Public ReadOnly Property PlantRoom As Plantroom
        Get
            Return PlantroomField
        End Get
    End Property
    Private BRUKL_HVACMonitoringField As Boolean = False
    <Browsable(False)>
    Public Property AlreadyExported As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set
            AlreadyExportedField = Value
        End Set
    End Property
    <Browsable(False)>
    Public Property BRUKL_HVACMonitoring As Boolean
        Get
            Return BRUKL_HVACMonitoringField
        End Get
        Set(value As Boolean)
            BRUKL_HVACMonitoringField = value
        End Set
    End Property

    ''' <summary>
    ''' The collection is created once per instance and only exposed here; callers add and remove
    ''' components in place.
    ''' </summary>
    <Browsable(False)> Public Overridable ReadOnly Property Components As Collection(Of compBase)
        Get
            Return ComponentsField
        End Get
    End Property

    <Browsable(False)> Public ReadOnly Property Parent As BaseCircuit
        Get
            Return ParentField
        End Get
    End Property

#Region "Properties"
    <Browsable(False)> Public Overridable Property CircuitLength As Double
        Get
            Return CircuitLengthField
        End Get
        Set(ByVal value As Double)
            CircuitLengthField = value
        End Set
    End Property
    ''' <summary>
    ''' Text form of CircuitLength for the grid; the getter and setter pass the same converter code
    ''' so that an edited string turns back into a Double.
    ''' </summary>
    <Browsable(False)> <OurCategory("LBL_Circuit")> <OurDisplayName("LBL_CircuitLength")> _
    Public Property CircuitLengthConv As String
        Get
            Return Converter.GetStringByValue(CircuitLength, 12, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 12, -1, 0)
            CircuitLength = d
        End Set
    End Property
    ''' <summary>
    ''' The base reports Unassigned; TypeStr is derived from this value, so a subclass that
    ''' overrides Type also changes the displayed type name.
    ''' </summary>
    <Browsable(False)> Public Overridable ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.Unassigned
        End Get
    End Property
    <Browsable(False)> Public Overridable Property Locked As Boolean
        Get
            Return LockedField
        End Get
        Set(ByVal value As Boolean)
            LockedField = value
        End Set
    End Property
    <OurDisplayName("LBL_Type")> <OurCategory("LBL_Circuit")> Public ReadOnly Property TypeStr As String
        Get
            Return CircuitTypeToString(Type)
        End Get
    End Property

#End Region

    Public Overridable Sub Clear()
    End Sub

#Region "Grouping"

    <OurDisplayName("LBL_Name")> <OurCategory("LBL_Circuit")> Public Property Name As String
        Get
            Return NameField
        End Get
        Set(ByVal Value As String)
            NameField = Value
        End Set
    End Property
    <Browsable(False)> Public Overridable ReadOnly Property GroupTypes As Integer
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Base Clone variants assert and return Nothing; a copy is produced only by a subclass
    ''' override, which gets maps from old to new fuel sources, renewables and groups so the copy
    ''' can point at the cloned objects.
    ''' </summary>
    Public Overridable Function Clone(ByVal pl As Plantroom, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), _
        ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        TasAssert(False)
        Return Nothing
    End Function
    Public Overridable Function Clone(ByVal parent As BaseCircuit, ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), _
        ByVal renews As Dictionary(Of Renewable, Renewable), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        TasAssert(False)
        Return Nothing
    End Function

#End Region

#Region "EXPORT"

    Public Overridable Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)
    End Sub

#End Region 'EXPORT

    ''' <summary>
    ''' Reached only for a circuit type with no override: it shows an error box and returns Nothing,
    ''' so callers must handle a Nothing result.
    ''' </summary>
    Public Overridable Function RetrieveResults(ByVal doc As TPD.TPDDoc) As Collection(Of ResultContainer)
        MsgBox(RM.GetString("STR_ErrorIncorrectAssignmentOfCircuit"), , RM.GetString("LBL_Error"))
        Return Nothing
    End Function

    ''' <summary>
    ''' Tests the concrete TPD component types in order and casts to read GUID; any other type, and
    ''' Nothing (for which every TypeOf test is False), gives an empty string.
    ''' </summary>
    Public Function GetComponentGUID(ByVal comp As TPD.PlantComponent) As String
        If TypeOf comp Is TPD.MultiBoiler Then
            Return CStr(DirectCast(comp, TPD.MultiBoiler).GUID)

        ElseIf TypeOf comp Is TPD.Pump Then
            Return CStr(DirectCast(comp, TPD.Pump).GUID)

        ElseIf TypeOf comp Is TPD.HeatingGroup Then
            Return CStr(DirectCast(comp, TPD.HeatingGroup).GUID)

        ElseIf TypeOf comp Is TPD.DHWGroup Then
            Return CStr(DirectCast(comp, TPD.DHWGroup).GUID)

        ElseIf TypeOf comp Is TPD.MultiChiller Then
            Return CStr(DirectCast(comp, TPD.MultiChiller).GUID)

        ElseIf TypeOf comp Is TPD.CoolingGroup Then
            Return CStr(DirectCast(comp, TPD.CoolingGroup).GUID)

        ElseIf TypeOf comp Is TPD.CHP Then
            Return CStr(DirectCast(comp, TPD.CHP).GUID)

        ElseIf TypeOf comp Is TPD.Tank Then
            Return CStr(DirectCast(comp, TPD.Tank).GUID)

        ElseIf TypeOf comp Is TPD.HeatExchanger Then
            Return CStr(DirectCast(comp, TPD.HeatExchanger).GUID)

        ElseIf TypeOf comp Is TPD.AbsorptionChiller Then
            Return CStr(DirectCast(comp, TPD.AbsorptionChiller).GUID)

        Else
            Return ""

        End If
    End Function

    Public Overridable Sub InitComponents()
    End Sub

    ''' <summary>
    ''' Fixed default drawing size of 300 by 170, which subclasses may override.
    ''' </summary>
    <Browsable(False)> Public Overridable ReadOnly Property Size As Point
        Get
            Return New Point(300, 170)
        End Get
    End Property

    ''' <summary>
    ''' Writes the five scalar fields under fixed element names; reading them back depends on these
    ''' names staying unchanged.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("CircuitLength", CircuitLengthField)
        node.Serialise("Locked", LockedField)
        node.Serialise("AlreadyExported", AlreadyExportedField)
        node.Serialise("BRUKL_HVACMonitoring", BRUKL_HVACMonitoringField)
    End Sub

    ''' <summary>
    ''' The base only logs a debug message and returns Nothing, so a caller that transfers
    ''' properties must check for Nothing before using the result.
    ''' </summary>
    Public Overridable Function CreatePropertyTransferStorePlant() As PropertyTransferStorePlant
        DBGMSG("Debug message: Couldn't create property transfer store plant")
        Return Nothing
    End Function

    Public Overridable Sub ApplyPropertyTransferStorePlant(ByVal ptsp As PropertyTransferStorePlant)
        DBGMSG("Debug message: Couldn't apply property transfer store plant")
    End Sub

End Class

''' <summary>
''' Shows only the expanded properties whose localized display name is on a fixed list, and drops
''' all other properties.
''' </summary>
Public Class CircuitConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
        ' Starts from the standard expandable list and rebuilds it, keeping the base order of the
        ' properties that pass.
        Dim col As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
        Dim finalCol As New Generic.List(Of PropertyDescriptor)(col.Count)
        value.GetType()

        For Each prop As PropertyDescriptor In col
            ' Matching is on DisplayName against resource strings, so it follows the current
            ' language; if two resource strings are the same, the first Case that matches decides.
            Select Case prop.DisplayName
                Case RM.GetString("LBL_Name")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_Description")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_Type")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_AbsorptionChiller")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_BackupChiller"), RM.GetString("LBL_BackupCS")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_Boiler"), RM.GetString("LBL_HeatingSource")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_AirSourceHeatPumpNoDash")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_WaterSourceHeatPumpNoDash")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_VerticalBorehole")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_CoolingTower")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_SlinkyCoil")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_DryCooler")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_Chiller"), RM.GetString("LBL_CoolingSource")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_CHP")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_CoolingGroup")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_DHWGroup"), RM.GetString("LBL_HWSGroup")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_HeatingGroup")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_RefrigerantGroup")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_Priority")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_Pump")
                    ' The pump entries are shown only when LCUKBR() is False, while the timer
                    ' switch and secondary circulation pump power entries further down are shown
                    ' only when it is True.
                    If Not LCUKBR() Then
                        finalCol.Add(prop)
                    End If
                Case RM.GetString("LBL_BoilerPump")
                    If Not LCUKBR() Then
                        finalCol.Add(prop)
                    End If
                Case RM.GetString("LBL_CHPPump")
                    If Not LCUKBR() Then
                        finalCol.Add(prop)
                    End If
                Case RM.GetString("LBL_DHWGroupPump")
                    If Not LCUKBR() Then
                        finalCol.Add(prop)
                    End If
                Case RM.GetString("LBL_Tank")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_PrimaryTank")
                    finalCol.Add(prop)
                Case RM.GetString("LBL_SecondaryTank")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_SHWPanel")
                    finalCol.Add(prop)

                Case RM.GetString("LBL_TimerSwitch"), RM.GetString("LBL_SecondaryCirculationPumpPower")
                    If LCUKBR() Then
                        finalCol.Add(prop)
                    End If

            End Select
        Next

        ' The True argument makes the returned collection read-only.
        Return New PropertyDescriptorCollection(finalCol.ToArray(), True)
    End Function

End Class
