' Defines two air-system components and a list editor. Each component holds user-entered values
' that a property grid shows as converted strings, Clone copies, Export writes to a TPD system
' object and Serialise saves. The heating coil stores its duty as a number in which -1 means
' sized, and it can export either as a heating coil or as the heating side of a DX coil. Its group
' and design-condition links are remapped through dictionaries when cloned and saved against
' plantroom collections. The optimiser stores minimum fresh air in l/s and converts it for display
' to the chosen flow unit using zone area or volume, and the combo supplies the two behaviour
' labels that the optimiser's behaviour setter recognises.
Imports TPD

''' <summary>
''' Both exports read the duty, setpoint and group links held here, and both choose between a sized
''' and an actual duty by comparing the Duty display string with the sized label.
''' </summary>
Public Class compHeatCoil
    Inherits compBase


    ''' <summary>
    ''' Holds the duty in the converter's base unit, or -1 to mean sized. Duty, DutyValue and both
    ''' exports test for this sentinel, so an actual duty of exactly -1 cannot be stored.
    ''' </summary>
    Protected DutyField As Double = 0
    Private DeltaTField As Double = 8
    Private TargetTempField As Double = 15
    Private HeatingGroupField As HeatGroup = Nothing
    Private RefGroupField As RefGroup = Nothing
    Private FuelGroupField As FuelGroup = Nothing
    Private ElecGroupField As ElecGroup = Nothing
    Private SizeFractionField As Double = 1
    Private designConditionField As DesignCondition = Nothing
    ''' <summary>
    ''' Stored, cloned and serialised but not read by either export; HasTargetTemp is the flag that
    ''' decides whether TargetTemp is written.
    ''' </summary>
    Private HasSetpointField As Boolean = False
    Private HasTargetTempField As Boolean = False

    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager


    Sub New()
        MyBase.New()

        Init()
    End Sub
    ''' <summary>
    ''' The parent matters because under UKBRStudio the HeatingGroup setter writes into
    ''' ParentObject.RegsObject.
    ''' </summary>
    Sub New(ByVal sys As HVACBase)
        MyBase.New()

        Me.ParentObject = sys
        Init()
    End Sub
    Protected Overrides Sub Init()
        Name = rm.GetString("LBL_HeatingCoil")

        ' Default to sized 
        DutyField = -1
    End Sub


    ''' <summary>
    ''' Only the Notional init type changes anything, by resetting the duty to sized; other types
    ''' leave every field as it is.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Select Case type

            Case tpdxEnums.InitType.Notional
                ' Default to sized 
                DutyField = -1
        End Select
    End Sub

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.HeatCoil
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Overridable Property HasSetpoint As Boolean
        Get
            Return HasSetpointField
        End Get
        Set(value As Boolean)
            HasSetpointField = value
        End Set
    End Property
    <ComponentModel.Browsable(False)>
    Public Overridable Property HasTargetTemp As Boolean
        Get
            Return HasTargetTempField
        End Get
        Set(value As Boolean)
            HasTargetTempField = value
        End Set
    End Property
    <ComponentModel.Browsable(False)>
    Public Property DeltaT As Double
        Get
            Return DeltaTField
        End Get
        Set(value As Double)
            DeltaTField = value
        End Set
    End Property

    ''' <summary>
    ''' Reading and writing both go through Converter with the same unit code, so the grid shows and
    ''' accepts DeltaT in the same unit.
    ''' </summary>
    <OurDisplayName("LBL_DeltaT")>
    Public Property DeltaTConv As String
        Get
            Return Converter.GetStringByValue(DeltaTField, 22)
        End Get
        Set(ByVal value As String)
            Dim d As Double
            d = Converter.GetValueByString(value, 22)
            DeltaTField = d
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property TargetTemp As Double
        Get
            Return TargetTempField
        End Get
        Set(value As Double)
            TargetTempField = value
        End Set
    End Property


    <OurDisplayName("LBL_Setpoint")>
    Public Property TargetTempConv As String
        Get
            Return Converter.GetStringByValue(TargetTempField, 21)
        End Get
        Set(ByVal value As String)
            Dim d As Double
            d = Converter.GetValueByString(value, 21)
            TargetTempField = d
        End Set
    End Property

    ''' <summary>
    ''' The getter shows the sized label for -1 and formats any other value through the converter.
    ''' </summary>
    <OurDisplayName("LBL_Duty"),
        ComponentModel.Editor(GetType(SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property Duty As String
        Get
            Dim S As String = ""
            If DutyField = -1 Then
                S = rm.GetString("LBL_Sized")
            Else
                S = Converter.GetStringByValue(DutyField, 51)
            End If
            Return S
        End Get
        Set(ByVal value As String)
            ' Under Systems and NPOStudio, the sized label stores -1, the value label stores a
            ' starting duty of 5000, and any other text is parsed. Under UKBRStudio every input
            ' forces sized. For any other client the assignment is ignored.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    Dim d As Double
                    If value = rm.GetString("LBL_Sized") Then
                        DutyField = -1
                    Else
                        If value = rm.GetString("LBL_Value") Then
                            DutyField = 5000
                        Else
                            d = Converter.GetValueByString(value, 51)
                            DutyField = d
                        End If
                    End If

                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Sized (-1) reads as 0 here, so a caller cannot tell a sized coil from one with zero duty by
    ''' this value alone.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public ReadOnly Property DutyValue As Double
        Get

            If DutyField = -1 Then
                Return 0
            End If
            Return DutyField

        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property HeatingGroup As HeatGroup
        Get
            Return HeatingGroupField
        End Get
        Set(value As HeatGroup)
            HeatingGroupField = value

            ' Under UKBRStudio the group's regs object is mirrored onto the parent system's regs
            ' object, and clearing the group clears it there too. The Set methods further down
            ' assign the field without this step.
            If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                If value IsNot Nothing Then
                    DirectCast(ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = DirectCast(value.RegsObject, BRUKL_HeatCirc)
                Else
                    DirectCast(ParentObject.RegsObject, BRUKL_System).BRUKL_HeatCirc = Nothing
                End If
            End If

        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property RefrigerantGroup As RefGroup
        Get
            Return RefGroupField
        End Get
        Set(value As RefGroup)
            RefGroupField = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property FuelGroup As FuelGroup
        Get
            Return FuelGroupField
        End Get
        Set(value As FuelGroup)
            FuelGroupField = value
        End Set
    End Property
    <ComponentModel.Browsable(False)>
    Public Property ElecGroup As ElecGroup
        Get
            Return ElecGroupField
        End Get
        Set(value As ElecGroup)
            ElecGroupField = value
        End Set
    End Property
    ''' <summary>
    ''' Applied to the sized duty on export. It has no effect for an actual duty and is not exported
    ''' under UKBRStudio.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    Public Property SizeFraction As Double
        Get
            Return SizeFractionField
        End Get
        Set(value As Double)
            SizeFractionField = value
        End Set
    End Property
    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFractionEx As String
        Get
            Return Converter.GetStringByValue(SizeFractionField, 213)
        End Get
        Set(ByVal value As String)
            SizeFractionField = Converter.GetValueByString(value, 213)
        End Set
    End Property
    <ComponentModel.Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return designConditionField
        End Get
        Set(value As DesignCondition)
            designConditionField = value
        End Set
    End Property

    Public Overrides Function Clone(ByVal sys As HVACBase,
                                   ByVal srcs As Dictionary(Of FuelSource, FuelSource),
                                   ByVal dcs As Dictionary(Of DesignCondition, DesignCondition),
                                   ByVal circs As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim btmp As New compHeatCoil
        btmp.GroupType = Me.GroupType
        ' The duty field is copied, then set again through its display string, so the copy passes
        ' the same launch-client rules as user input. Under UKBRStudio the clone is always sized.
        btmp.DutyField = DutyField
        btmp.Duty = Duty
        btmp.GUID = Me.GUID
        btmp.Name = Me.Name
        btmp.HasSetpoint = Me.HasSetpoint
        btmp.HasTargetTemp = Me.HasTargetTemp
        btmp.TargetTemp = Me.TargetTemp
        btmp.DeltaT = Me.DeltaT
        btmp.SizeFraction = Me.SizeFraction
        ' The parent is set before HeatingGroup is assigned because that property's setter writes
        ' into ParentObject.RegsObject under UKBRStudio.
        btmp.ParentObject = sys
        ' These lookups index dcs and circs directly, so the dictionaries must contain every
        ' non-null design condition, heating, refrigerant and electrical group. When a dictionary
        ' is Nothing, that link is skipped and stays Nothing on the copy.
        If DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            btmp.DesignCondition = dcs(DesignCondition)
        End If
        If (Me.HeatingGroup IsNot Nothing) And (circs IsNot Nothing) Then
            btmp.HeatingGroup = DirectCast(circs(HeatingGroup), HeatGroup)
        End If
        If (Me.RefrigerantGroup IsNot Nothing) And (circs IsNot Nothing) Then
            btmp.RefrigerantGroup = DirectCast(circs(RefrigerantGroup), RefGroup)
        End If
        If (Me.ElecGroup IsNot Nothing) And (circs IsNot Nothing) Then
            btmp.ElecGroup = DirectCast(circs(ElecGroup), ElecGroup)
        End If
        ' Only the fuel group is checked with AndAlso and ContainsKey, so a fuel group absent from
        ' circs leaves the copy without one instead of raising.
        If Me.FuelGroup IsNot Nothing AndAlso circs IsNot Nothing AndAlso circs.ContainsKey(FuelGroup) Then
            btmp.FuelGroup = DirectCast(circs(FuelGroup), FuelGroup)
        End If

        Return btmp
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim sys As TPD.HeatingCoil

        If bAdd Then
            sys = DirectCast(obj, TPD.System).AddHeatingCoil
        Else
            sys = DirectCast(obj, HeatingCoil)
        End If
        If HasTargetTemp Then
            sys.Setpoint.Value = TargetTemp
        End If
        ' Group links are only ever set here, never cleared, so when a group is Nothing an updated
        ' coil keeps whatever link it already had.
        If Me.ElecGroup IsNot Nothing Then
            sys.SetElectricalGroup1(ElecGroup.TPDObject)
        End If
        If Me.FuelGroup IsNot Nothing Then
            sys.SetFuelGroup(FuelGroup.TPDObject)
        End If
        If Me.HeatingGroup IsNot Nothing Then
            sys.SetHeatingGroup(HeatingGroup.TPDObject)
        End If
        ' The choice follows the -1 sentinel through the display string. For example, DutyField -1
        ' gives a sized duty with the size fraction, while 7500 gives an actual duty of 7500.
        If Duty = rm.GetString("LBL_Sized") Then
            sys.Duty.Type = tpdSizedVariable.tpdSIZEDVAR_TYPE_Sized

            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                sys.Duty.SizeFraction = SizeFractionField
            End If
            If Me.DesignCondition IsNot Nothing Then
                sys.Duty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            sys.Duty.Type = tpdSizedVariable.tpdSIZEDVAR_TYPE_Actual
            sys.Duty.Value = DutyField
        End If

        ' The GUID and TPDObject are taken from the exported object, so later lookups by either of
        ' them find this TPD coil.
        Me.GUID = sys.GUID
        TPDObject = sys

        Return sys
    End Function


    ''' <summary>
    ''' Export as a DX coil of the TPD system
    ''' </summary>
    ''' <param name="obj">TPD system, or the DX coil to update</param>
    ''' <param name="bAdd">True to add the new object</param>
    ''' <returns>the TPD DX coil object</returns>
    ''' <remarks>current component specs will be exported</remarks>
    Public Overridable Function ExportDXHeatingCoil(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim sys As TPD.DXCoil

        If bAdd Then
            sys = DirectCast(obj, TPD.System).AddDXCoil
        Else
            sys = DirectCast(obj, DXCoil)
        End If
        If HasTargetTemp Then
            sys.HeatingSetpoint.Value = TargetTemp
        End If

        ' Only the refrigerant group is linked; the electrical, fuel and heating groups that
        ' Export uses are not written to a DX coil.
        If RefrigerantGroup IsNot Nothing Then
            sys.SetRefrigerantGroup(RefrigerantGroup.TPDObject)
        End If

        If Duty = rm.GetString("LBL_Sized") Then
            sys.HeatingDuty.Type = tpdSizedVariable.tpdSIZEDVAR_TYPE_Sized
            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                sys.HeatingDuty.SizeFraction = SizeFractionField
            End If
            If Me.DesignCondition IsNot Nothing Then
                sys.HeatingDuty.AddDesignCondition(DesignCondition.TPDObject)
            End If
        Else
            sys.HeatingDuty.Type = tpdSizedVariable.tpdSIZEDVAR_TYPE_Actual
            sys.HeatingDuty.Value = DutyField
        End If

        ' The cooling side is set to an actual duty of zero and a fixed setpoint on every export,
        ' whatever the component holds.
        sys.CoolingDuty.Type = tpdSizedVariable.tpdSIZEDVAR_TYPE_Actual
        sys.CoolingDuty.Value = 0
        sys.CoolingSetpoint.Value = 150

        Me.GUID = sys.GUID
        TPDObject = sys

        Return sys
    End Function

    ''' <summary>
    ''' These assign the backing field only. Serialise passes them to SerialiseIndex, so a heating
    ''' group assigned through them skips the UKBRStudio regs update in the HeatingGroup property.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        designConditionField = y
    End Sub

    Public Sub SetHeatingGroup(y As HeatGroup)
        HeatingGroupField = y
    End Sub

    Public Sub SetRefGroup(y As RefGroup)
        RefGroupField = y
    End Sub
    Public Sub SetFuelGroup(y As FuelGroup)
        FuelGroupField = y
    End Sub
    Public Sub SetElecGroup(y As ElecGroup)
        ElecGroupField = y
    End Sub

    ''' <summary>
    ''' The base class is serialised first, then each value under a fixed node name. Group and
    ''' design-condition links go through SerialiseIndex together with the matching plantroom
    ''' collection rather than being written directly.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Duty", DutyField)
        node.Serialise("DeltaT", DeltaTField)
        node.Serialise("TargetTemp", TargetTempField)
        node.SerialiseIndex(Of HeatGroup)("HeatingGroup", TheProject.Plantroom.HeatGroups, Me.HeatingGroupField, AddressOf SetHeatingGroup)
        node.SerialiseIndex(Of RefGroup)("RefGroup", TheProject.Plantroom.RefrigerantGroups, Me.RefGroupField, AddressOf SetRefGroup)
        node.SerialiseIndex(Of FuelGroup)("FuelGroup", TheProject.Plantroom.FuelGroups, Me.FuelGroupField, AddressOf SetFuelGroup)
        node.SerialiseIndex(Of ElecGroup)("ElecGroup", TheProject.Plantroom.ElectricGroups, Me.ElecGroupField, AddressOf SetElecGroup)
        node.Serialise("SizeFraction", SizeFractionField)
        node.SerialiseIndex(Of DesignCondition)("designCondition", TheProject.Plantroom.DesignConditions, Me.designConditionField, AddressOf Me.SetDesignCondition)
        node.Serialise("HasSetpoint", HasSetpointField)
        node.Serialise("HasTargetTemp", HasTargetTempField)
    End Sub

End Class
''' <summary>
''' Minimum fresh air is always stored in l/s; FlowType only selects the unit in which it is shown
''' and entered.
''' </summary>
Public Class compOptimiser
    Inherits compBase

    Private MinFreshAirField As Double = 0
    Private MaxFreshAirField As Double = 0
    Private SetpointField As Double = 0
    Private CapacityField As Double = 0
    ''' <summary>
    ''' In BehaviourEx, 0 maps to the fresh-air-only label and 1 to the optimiser label.
    ''' </summary>
    Private BehaviourField As Integer = 1
    Private FlowTypeField As Integer = 4
    ''' <summary>
    ''' -1000 means not used; HighLimitShutoffConv shows and accepts the not-used label for this
    ''' value.
    ''' </summary>
    Private HighLimitShutoffField As Double = -1000

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager


    Sub New()
        MyBase.New()

        Init()
    End Sub
    ''' <summary>
    ''' Overrides the field initialisers, so every new optimiser starts with a setpoint of 150 and a
    ''' capacity of 1000.
    ''' </summary>
    Protected Overrides Sub Init()
        Name = rm.GetString("LBL_MixingBox")

        MinFreshAir = 0
        MaxFreshAir = 0
        Setpoint = 150
        Capacity = 1000
    End Sub


    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    <ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Optimiser
        End Get
    End Property

    <ComponentModel.Browsable(False)>
    Public Property MinFreshAir As Double
        Get
            Return MinFreshAirField
        End Get
        Set(value As Double)
            MinFreshAirField = value
        End Set
    End Property
    <ComponentModel.Browsable(False)>
    Public Property Behaviour As tpdxEnums.MixingBoxType
        Get
            Return CType(BehaviourField, tpdxEnums.MixingBoxType)
        End Get
        Set(value As tpdxEnums.MixingBoxType)
            BehaviourField = value
        End Set
    End Property

    <OurDisplayName("LBL_Behaviour")>
    <OptimiserDescription("thisstringisnotused")>
    <ComponentModel.Editor(GetType(OptimiserTypeCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property BehaviourEx As String
        Get
            ' Values other than 0 or 1 display as an empty string. In the setter, text that
            ' matches neither label leaves the behaviour unchanged.
            Dim s As String = ""
            Select Case BehaviourField
                Case 0
                    s = rm.GetString("LBL_FreshAirOnly")
                Case 1
                    s = rm.GetString("LBL_Optimiser")
            End Select
            Return s
        End Get
        Set(ByVal value As String)
            Select Case value
                Case rm.GetString("LBL_FreshAirOnly")
                    BehaviourField = 0
                Case rm.GetString("LBL_Optimiser")
                    BehaviourField = 1
            End Select
        End Set
    End Property


    <OurDisplayName("LBL_MinimumFreshAir"),
        ComponentModel.Editor(GetType(SizedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property MinFreshAirConv As String
        Get
            Dim s As String = ""
            ' Flow types without a case here display as an empty string, including
            ' LitrePerSecForced, which the setter does accept.
            Select Case FlowType
                Case tpdxEnums.FanType.Sized
                    s = rm.GetString("LBL_Sized")

                Case tpdxEnums.FanType.LitrePerSec
                    s = Converter.GetStringByValue(MinFreshAir, 153)

                ' Divides the stored l/s by the zone area, or by the summed member zone areas when
                ' the parent has no zone. For example, 60 l/s over members of 20 and 10 m² shows
                ' 2. A total area of zero makes the division give an infinite or NaN value.
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    Dim a As Double = 0.0
                    If ParentObject.Zone IsNot Nothing Then
                        a = ParentObject.Zone.Area
                    Else
                        Dim fs As HVACSystem
                        fs = DirectCast(ParentObject, HVACSystem)
                        For Each m As HVACSystemMember In fs.Members
                            a += m.Zone.Area
                        Next
                    End If
                    s = Converter.GetStringByValue(MinFreshAir / a, 104)

                ' For example, 100 l/s in a volume of 300 m³ gives 100/1000/300*3600 = 1.2 air
                ' changes per hour.
                Case tpdxEnums.FanType.AirChangesPerHour
                    Dim vol As Double = 0.0
                    If ParentObject.Zone IsNot Nothing Then
                        vol = ParentObject.Zone.Volume
                    Else
                        Dim fs As HVACSystem
                        fs = DirectCast(ParentObject, HVACSystem)
                        For Each m As HVACSystemMember In fs.Members
                            vol += m.Zone.Volume
                        Next
                    End If
                    'convert to litre per sec, 1m3/s=1000l/s
                    s = Converter.GetStringByValue(MinFreshAir / 1000 / vol * 3600, 212)
            End Select
            Return s
        End Get
        Set
            Dim d As Double = 0
            ' Choosing the Sized label from any other mode switches the flow type to Sized and
            ' leaves the stored flow unchanged.
            If Value = rm.GetString("LBL_Sized") Then
                If FlowType <> tpdxEnums.FanType.Sized Then
                    FlowType = tpdxEnums.FanType.Sized
                    If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
                End If
                Exit Property
            End If
            Select Case FlowType
                Case tpdxEnums.FanType.Sized
                    ' While the mode is sized, any typed value only switches it to LitrePerSec and
                    ' refreshes the grid. The number itself is dropped and must be entered again.
                    If value <> rm.GetString("LBL_Sized") AndAlso FlowType <> tpdxEnums.FanType.LitrePerSec Then
                        FlowType = tpdxEnums.FanType.LitrePerSec
                        If ActiveGrid IsNot Nothing Then ActiveGrid.Refresh()
                    End If
                    Exit Property
                Case tpdxEnums.FanType.LitrePerSec, tpdxEnums.FanType.LitrePerSecForced
                    d = Converter.GetValueByString(Value, 153)
                ' Inverts the getter: 2 l/s/m² over 30 m² stores 60 l/s. Air changes reverse the
                ' same way, so 1.2 over 300 m³ stores 100 l/s.
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    Dim a As Double = 0.0
                    If ParentObject.Zone IsNot Nothing Then
                        a = ParentObject.Zone.Area
                    Else
                        Dim fs As HVACSystem
                        fs = DirectCast(ParentObject, HVACSystem)
                        For Each m As HVACSystemMember In fs.Members
                            a += m.Zone.Area
                        Next
                    End If
                    d = Converter.GetValueByString(value, 104) * a
                Case tpdxEnums.FanType.AirChangesPerHour
                    Dim vol As Double = 0.0
                    If ParentObject.Zone IsNot Nothing Then
                        vol = ParentObject.Zone.Volume
                    Else
                        Dim fs As HVACSystem
                        fs = DirectCast(ParentObject, HVACSystem)
                        For Each m As HVACSystemMember In fs.Members
                            vol += m.Zone.Volume
                        Next
                    End If
                    'convert to litre per sec, 1m3/s=1000l/s
                    d = Converter.GetValueByString(value, 212) * vol * 1000 / 3600
            End Select
            ' For a flow type with no case above, d stays 0, so the stored minimum fresh air is
            ' reset to 0.
            MinFreshAirField = d
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property MaxFreshAir As Double
        Get
            Return MaxFreshAirField
        End Get
        Set(value As Double)
            MaxFreshAirField = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same converter code as the LitrePerSec mode, whatever FlowType is set to.
    ''' </summary>
    <ComponentModel.Browsable(False),
    OurDisplayName("LBL_MaxFreshAir")>
    Public Property MaxFreshAirConv As String
        Get
            Return Converter.GetStringByValue(MaxFreshAirField, 153)
        End Get
        Set(ByVal value As String)
            Dim d As Double
            d = Converter.GetValueByString(value, 153)
            MaxFreshAirField = d
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property FlowType As tpdxEnums.FanType
        Get
            Return CType(FlowTypeField, tpdxEnums.FanType)
        End Get
        Set(value As tpdxEnums.FanType)
            FlowTypeField = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns a display string, but the setter expects the FanTypeItem chosen in the
    ''' editor and casts to it. The grid is refreshed only when the type actually changes, since
    ''' that changes how MinFreshAirConv reads.
    ''' </summary>
    <OurDisplayName("LBL_FlowRateUnits"),
        ComponentModel.Editor(GetType(FanTypeCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property FlowTypeEx As Object
        Get
            Return New FanTypeItem(CType(FlowTypeField, tpdxEnums.FanType), Nothing).ToString()
        End Get
        Set(ByVal value As Object)
            Dim i As FanTypeItem = CType(value, FanTypeItem)
            If FlowTypeField <> i.Type Then
                FlowTypeField = i.Type
                i.RefreshGrid()
            End If
        End Set
    End Property

    <ComponentModel.Browsable(False),
    OurDisplayName("LBL_SetpointDegC")>
    Public Property Setpoint As Double
        Get
            Return SetpointField
        End Get
        Set
            SetpointField = Value
        End Set
    End Property


    <ComponentModel.Browsable(False),
    OurDisplayName("LBL_Capacity")>
    Public Property Capacity As Double
        Get
            Return CapacityField
        End Get
        Set
            CapacityField = Value
        End Set
    End Property

    Public Property HighLimitShutoff As Double
        Get
            Return HighLimitShutoffField
        End Get
        Set(value As Double)
            HighLimitShutoffField = value
        End Set
    End Property

    <OurDisplayName("LBL_HighLimitShutoff"),
        ComponentModel.Editor(GetType(ValueNotUsedCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property HighLimitShutoffConv As String
        Get
            If HighLimitShutoffField = -1000 Then
                Return rm.GetString("LBL_NotUsed")
            Else
                Return Converter.GetStringByValue(HighLimitShutoffField, 21)
            End If
        End Get
        Set(ByVal value As String)
            ' Starts at the -1000 sentinel, so the not-used label stores "not used" and any other
            ' text is parsed by the converter.
            Dim d As Double = -1000
            If value <> rm.GetString("LBL_NotUsed") Then
                d = Converter.GetValueByString(value, 21)
            End If
            HighLimitShutoffField = d
        End Set
    End Property


    ''' <summary>
    ''' Copies the stored values only. Neither sys nor the dictionaries are read, and the optimiser
    ''' has no group or design-condition fields to remap.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase,
                                   ByVal srcs As Dictionary(Of FuelSource, FuelSource),
                                   ByVal dcs As Dictionary(Of DesignCondition, DesignCondition),
                                   ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim btmp As New compOptimiser
        btmp.GroupType = Me.GroupType
        btmp.GUID = Me.GUID
        btmp.MinFreshAir = Me.MinFreshAir
        btmp.MaxFreshAir = Me.MaxFreshAir
        btmp.Setpoint = Me.Setpoint
        btmp.Capacity = Me.Capacity
        btmp.FlowType = Me.FlowType
        btmp.Behaviour = Me.Behaviour
        btmp.HighLimitShutoff = Me.HighLimitShutoff
        Return btmp
    End Function

    ''' <summary>
    ''' Writes minimum fresh air, MaxFreshAir as the design flow rate, the setpoint and the
    ''' capacity. Behaviour, flow type and high-limit shutoff are not sent to the TPD optimiser.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim sys As Optimiser

        If bAdd Then
            sys = DirectCast(obj, TPD.System).AddOptimiser
        Else
            sys = DirectCast(obj, Optimiser)
        End If
        sys.MinFreshAirRate.Value = Me.MinFreshAir
        sys.DesignFlowRate.Value = Me.MaxFreshAir
        sys.Setpoint.Value = SetpointField
        sys.Capacity = CapacityField
        Me.GUID = sys.guid
        TPDObject = sys
        Return sys
    End Function

    ''' <summary>
    ''' Saves the raw fields, so Behaviour and FlowType go out as their integer codes and the -1000
    ''' shutoff sentinel is kept unchanged.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("MinFreshAir", MinFreshAirField)
        node.Serialise("MaxFreshAir", MaxFreshAirField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("Behaviour", BehaviourField)
        node.Serialise("FlowType", FlowTypeField)
        node.Serialise("HighLimitShutoff", HighLimitShutoffField)
    End Sub


End Class

''' <summary>
''' Supplies the behaviour labels for BehaviourEx. They come from the same resource keys that its
''' setter compares against, so each selection maps to 0 or 1.
''' </summary>
<Runtime.InteropServices.ComVisible(False)>
Public Class OptimiserTypeCombo
    Inherits GridComboBox
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        ' Returns the selected label string rather than a number, matching the string type that
        ' BehaviourEx accepts.
        Return ListBox.SelectedItem()
    End Function


    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)

        Dim tlist As New List(Of String)

        tlist.Add(rm.GetString("LBL_FreshAirOnly"))
        tlist.Add(rm.GetString("LBL_Optimiser"))

        DataList = tlist
    End Sub

End Class
