' Models one fan-coil air-side system member that owns seven components: a heat exchanger, supply,
' extract and terminal fans, and cooling, heating and pre-heat coils. The constructor runs Init,
' which builds, names and sizes these components and then registers them in the base Components
' list through InitComponents. When LCUKBR() holds and the parent has one zone, Init also applies
' the BRUKL classification defaults. Serialisation writes the components and a zone index, and
' after a read it rebuilds Components. Results come back through RetreieveResults, which finds the
' heating coil by GUID and fills MonthlyHeating.
Imports System.ComponentModel

Public Class sysFancoilMember
    Inherits HVACSystemMember

#Region "Constructors"
    ''' <summary>
    ''' The base constructor runs first, so Parent is already set when Init reads Parent.Zones.
    ''' </summary>
    Public Sub New(ByVal parent As sysFancoil)
        MyBase.New(parent)
        Init()
    End Sub
#End Region

#Region "Properties"
    Private ReadOnly Property MyParent As sysFancoil
        Get
            Return CType(Parent, sysFancoil)
        End Get
    End Property
#End Region

#Region "Members"
    ''' <summary>
    ''' Components take Me as owner. They are named and sized before InitComponents, so the list
    ''' holds these exact instances.
    ''' </summary>
    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        TerminalFanField = New compFan(Me, False, True, False)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        TerminalFanField.Name = RM.GetString("LBL_TerminalFan")
        CoolingCoilField.Name = RM.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = RM.GetString("LBL_TerminalHeatingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        ' Default specific fan powers are 1 for supply, 0.6 for extract and 0.5 for terminal, and
        ' all three fans are Sized. InitSpecial may overwrite these values later.
        FreshAirFanField.SFP = 1
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.6
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        TerminalFanField.SFP = 0.5
        TerminalFanField.FanType = tpdxEnums.FanType.Sized


        InitComponents()

        ' With zero or several zones the classification types are not set here, and they keep
        ' whatever the base gives them.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.Fancoil
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvhc
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NBfcu
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub


#Region "Members"
    ''' <summary>
    ''' Each component handles the init type first. For Notional the fan SFPs are then forced to 1,
    ''' 0.8 and 0.3, so the extract fan goes from 0.6 to 0.8 and the terminal fan from 0.5 to 0.3.
    ''' Other init types leave SFP to the components.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        TerminalFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)
        Select Case type
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1
                ExtractFan.SFP = 0.8
                TerminalFan.SFP = 0.3
        End Select
    End Sub

    ''' <summary>
    ''' Clearing first means repeated calls, from Init and after a read, never leave duplicate
    ''' entries. The base InitComponents runs only once the list is filled.
    ''' </summary>
    Public Overrides Sub InitComponents()
        Components.Clear()
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(TerminalFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoilField)
        MyBase.InitComponents()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Serialisation and InitComponents use these fields directly. A property setter replaces only
    ''' the field, and Components keeps the earlier instance until InitComponents runs again.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private TerminalFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set
            ExtractFanField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set
            FreshAirFanField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_TerminalFan")>
    Public Property TerminalFan As compFan
        Get
            Return TerminalFanField
        End Get
        Set
            TerminalFanField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set
            PreHeatCoilField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set
            ExchangerField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_HeatingCoil")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set
            HeatingCoilField = Value
        End Set
    End Property
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_CoolingCoil")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set
            CoolingCoilField = Value
        End Set
    End Property
    ''' <summary>
    ''' The zone is kept on this member, not on the parent. SetZone is the callback that restores it
    ''' on read.
    ''' </summary>
    Private ZoneField As Zone = Nothing
    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set
            ZoneField = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the parent sysFancoil's flag, so the value is shared with anything else
    ''' that reads the parent's ECVAV. It is hidden from the property grid in favour of
    ''' ECVAVDisplay.
    ''' </summary>
    <Browsable(False)>
    Public Property ECVAV As Boolean
        Get
            Return MyParent.ECVAV
        End Get
        Set(value As Boolean)
            MyParent.ECVAV = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the flag to the localised Yes/No strings. On set, any text other than the exact
    ''' localised Yes, including an empty string, stores False.
    ''' </summary>
    <OurCategory("LBL_System")>
    <OurDisplayName("LBL_ECVAV")>
    <OurDescription("STR_ThisWillHaveNoEffectOnResultsUnlessDSM")>
    <Editor(GetType(YesNoCombo), GetType(Drawing.Design.UITypeEditor))>
    Public Property ECVAVDisplay As String
        Get
            If MyParent.ECVAV Then Return RM.GetString("LBL_Yes")
            Return RM.GetString("LBL_No")
        End Get
        Set
            If Value = RM.GetString("LBL_Yes") Then
                MyParent.ECVAV = True
            Else
                MyParent.ECVAV = False
            End If
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' The supply fan always takes the occupancy schedule. The extract fan takes it only while the
    ''' pre-heat coil's ReferenceEnabled is false.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        If Not PreHeatCoil.ReferenceEnabled Then
            ExtractFan.TPDObject.SetSchedule(sched)
        End If
    End Sub

#End Region

    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

#Region "Serialisation"
    ''' <summary>
    ''' Each component is written with Me as its construction argument. The zone is stored as its
    ''' index in Project.Zones and restored through SetZone. After a read the fields may hold new
    ''' instances, so InitComponents rebuilds Components to match them.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Exchanger", ExchangerField, New Object() {Me})
        node.Serialise("FreshAirFan", FreshAirFanField, New Object() {Me})
        node.Serialise("ExtractFan", ExtractFanField, New Object() {Me})
        node.Serialise("TerminalFan", TerminalFanField, New Object() {Me})
        node.Serialise("CoolingCoil", CoolingCoilField, New Object() {Me})
        node.Serialise("HeatingCoil", HeatingCoilField, New Object() {Me})
        node.Serialise("PreHeatCoil", PreHeatCoilField, New Object() {Me})
        node.SerialiseIndex(Of Zone)("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub
#End Region

#End Region

#Region "Review Results"
    ''' <summary>
    ''' Acts only when tpdComp is a TPD.HeatingCoil. Nothing or any other component type leaves
    ''' HeatingCoil.TPDObject and MonthlyHeating unchanged.
    ''' </summary>
    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim myTpdComp As TPD.HeatingCoil = TryCast(tpdComp, TPD.HeatingCoil)
        If myTpdComp IsNot Nothing Then
            HeatingCoil.TPDObject = myTpdComp
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If
    End Sub

    ''' <summary>
    ''' The GUID comparison stops results from a different system being applied to this member. The
    ''' heating coil is then looked up in that system by its own GUID, and a missing coil yields no
    ''' update.
    ''' </summary>
    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        If CType(tpdSystem, TPD.ISystem).GUID <> GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If
        RetreieveHeatingDemandResults(CType(tpdSystem, TPD.ISystem).GetComponentByGUID(HeatingCoil.GUID))
    End Sub

#End Region



End Class
