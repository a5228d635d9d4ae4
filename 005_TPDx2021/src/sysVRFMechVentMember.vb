' Models one mechanical ventilation member of a VRF system, plus a flat store of fan and exchanger
' settings. The member's fields are created and named in Init, get default SFP values, and are
' gathered into the base Components list by InitComponents. When LCUKBR() is true, the terminal
' Fan is still created but is left out of Components, and with exactly one parent zone the BRUKL
' configuration types are set. Serialise reads and writes the same fields, then rebuilds
' Components. Results flow from a TPD system, matched by GUID, into the heating coil and
' MonthlyHeating.
Imports TPDx2021.tpdxEnums

Public Class sysVRFMechVentMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' Each component field is replaced with a real object in Init, which runs from the
    ''' constructor.
    ''' </summary>
    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    ''' <summary>
    ''' Only stored, exposed and serialised here; no calculation in this class reads it.
    ''' </summary>
    Private TerminalFlowRateField As Double = 0.0
    Private PreHeatCoilField As compPreHeat = Nothing
    ''' <summary>
    ''' The terminal fan is always constructed and serialised, but it joins Components only when
    ''' LCUKBR() is false.
    ''' </summary>
    Private FanField As compFan = Nothing
    Private ZoneField As Zone = Nothing

    ''' <summary>
    ''' MyBase.New must run before Init, because Init reads Parent.Zones when it decides on
    ''' InitBRUKL.
    ''' </summary>
    Public Sub New(parent As sysVRFMechVent)
        MyBase.New(parent)
        Init()
    End Sub

    Private Sub Init()
        ' The second compExchanger argument is the only difference between the two branches.
        If LCUKBR() Then
            ExchangerField = New compExchanger(Me, False)
        Else
            ExchangerField = New compExchanger(Me, True)
        End If
        FreshAirFanField = New compFan(Me, False, True, False)
        ExtractFanField = New compFan(Me, False, True, False)

        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        ' Unlike the supply and extract fans, this fan gets True as its first constructor
        ' argument. It is created in both branches, so the Fan property and Serialise never see
        ' Nothing after construction.
        FanField = New compFan(Me, True, True, False)
        ' Special default initialisation for DXCoil
        If LCUKBR() Then
            CoolingCoilField.Name = RM.GetString("LBL_TerminalCoolingCoil")
            HeatingCoilField.Name = RM.GetString("LBL_TerminalHeatingCoil")
        Else
            CoolingCoilField.Name = RM.GetString("LBL_DXCoil")
            HeatingCoilField.Name = RM.GetString("LBL_DXCoil")
            ' These terminal fan defaults apply only outside LCUKBR(); in the LCUKBR() branch the
            ' fan keeps whatever compFan sets.
            FanField.SFP = 0.6
            FanField.FanType = tpdxEnums.FanType.Sized
        End If

        ' These supply and extract defaults apply in both branches. InitSpecial with
        ' InitType.Notional later replaces them with 1.0 and 0.8.
        FreshAirFanField.SFP = 0.7
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.4
        ExtractFanField.FanType = tpdxEnums.FanType.Sized

        ' Must follow every field assignment, since Components holds the object references current
        ' at the time of this call.
        InitComponents()

        ' With zero zones or more than one, the configuration types keep whatever the base class
        ' gives them.
        If LCUKBR() AndAlso Parent.Zones.Count = 1 Then
            InitBRUKL()
        End If
    End Sub

    ''' <summary>
    ''' Sets every listed configuration type to a fixed value, overwriting any earlier choice.
    ''' </summary>
    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.SplitOrMultiSplitSystem
        PumpConfigType.Type = EnumPumpConfig.CSP
        Me.DemandControlType.Type = TPDx2021.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.VRFS
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBaocs
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    ''' <summary>
    ''' Forwards to six components; the terminal Fan receives no InitSpecial call here.
    ''' </summary>
    Public Overrides Sub InitSpecial(Type As InitType)
        Exchanger.InitSpecial(Type)
        FreshAirFan.InitSpecial(Type)
        ExtractFan.InitSpecial(Type)

        CoolingCoil.InitSpecial(Type)
        HeatingCoil.InitSpecial(Type)

        PreHeatCoil.InitSpecial(Type)
        ' Runs after the fans' own InitSpecial so that these SFP values win. Every other InitType
        ' keeps what the components set.
        Select Case Type
            Case InitType.Notional
                FreshAirFan.SFP = 1.0
                ExtractFan.SFP = 0.8
        End Select
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this run again, after Init and after each Serialise read, without
        ' adding duplicate entries.
        Components.Clear()

        ' Order of the list: exchanger, supply fan, extract fan, cooling coil, heating coil,
        ' pre-heat coil, then the terminal fan when it applies.
        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoilField)
        If Not LCUKBR() Then
            Components.Add(FanField)
        End If

        ' The base handling runs only after the list is complete.
        MyBase.InitComponents()
    End Sub

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DXTerminalFan")>
    Public Property Fan As compFan
        Get
            Return FanField
        End Get
        Set(value As compFan)
            ' Replacing a component through a setter does not update Components until
            ' InitComponents runs again.
            FanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
    Public Property ExtractFan As compFan
        Get
            Return ExtractFanField
        End Get
        Set(value As compFan)
            ExtractFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_SupplyFan")>
    Public Property FreshAirFan As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
    Public Property PreHeatCoil As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
    Public Property Exchanger As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DXHeating")>
    Public Property HeatingCoil As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_DXCooling")>
    Public Property CoolingCoil As compCoolCoil
        Get
            Return CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone As Zone
        Get
            Return ZoneField
        End Get
        Set(value As Zone)
            ZoneField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(True)>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalFlowRate")>
    Public Property TerminalFlowRate As Double
        Get
            Return TerminalFlowRateField
        End Get
        Set(value As Double)
            TerminalFlowRateField = value
        End Set
    End Property

    ''' <summary>
    ''' Only the supply and extract fans get the schedule; both TPDObject references must already be
    ''' set.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Used as the callback that assigns the zone when SerialiseIndex reads.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    ''' <summary>
    ''' One routine both writes and reads, chosen by node.Type; the string keys must stay stable for
    ''' existing files to load.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Exchanger", ExchangerField, Me)
        node.Serialise("FreshAirFan", FreshAirFanField, Me)
        node.Serialise("ExtractFan", ExtractFanField, Me)
        node.Serialise("CoolingCoil", CoolingCoilField, Me)
        node.Serialise("HeatingCoil", HeatingCoilField, Me)
        node.Serialise("TerminalFlowRate", TerminalFlowRateField)
        node.Serialise("PreHeatCoil", PreHeatCoilField, Me)
        node.Serialise("Fan", FanField, Me)
        ' The zone is saved as its index in Parent.Project.Zones rather than as the object itself.
        node.SerialiseIndex("Zone", Parent.Project.Zones, ZoneField, AddressOf SetZone)

        If node.Type = XmlWrapper.WRType.Read Then
            ' A file with no Fan entry leaves FanField Nothing, so the fan is rebuilt with the
            ' same arguments Init uses.
            If FanField Is Nothing Then
                FanField = New compFan(Me, True, True, False)
            End If
            ' Rebuilds Components so it points at the newly read objects instead of the ones Init
            ' created.
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(tpdComp As TPD.SystemComponent)
        Dim tpdHeatingCoil As TPD.HeatingCoil
        ' When the component is not a heating coil, TryCast yields Nothing and MonthlyHeating
        ' keeps its previous value.
        tpdHeatingCoil = TryCast(tpdComp, TPD.HeatingCoil)
        If tpdHeatingCoil IsNot Nothing Then
            ' The TPD object must be attached before getHeatingDemandFromHeatingCoil runs.
            HeatingCoil.TPDObject = tpdHeatingCoil
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()

        End If

    End Sub

    Public Overrides Sub RetreieveResults(tpdSystem As TPD.System)
        ' Guards against reading another system's results; a GUID mismatch throws before anything
        ' is touched.
        If DirectCast(tpdSystem, TPD.ISystem).GUID <> Me.GUID Then
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If
        ' Only heating demand is retrieved, using the heating coil's GUID to find its TPD
        ' component.
        RetreieveHeatingDemandResults(DirectCast(tpdSystem, TPD.ISystem).GetComponentByGUID(HeatingCoil.GUID))


    End Sub
End Class

''' <summary>
''' Holds fan and exchanger settings as plain values. Each group has a Set flag beside its values,
''' and the whole store is serialised through IXmlSerialise.
''' </summary>
Public Class PropertyTransferStore
    Implements IXmlSerialise

    Private SupplyFanSetField As Boolean
    Private SupplyFanSFPField As Double
    Private SupplyFanHeatGainField As Double
    Private ExtractFanSetField As Boolean
    Private ExtractFanSFPField As Double
    Private ExtractFanHeatGainField As Double
    Private ExchangerSetField As Boolean
    Private ExchangerSensEffField As Double
    Private ExchangerLateEffField As Double
    Private TerminalFanSetField As Boolean
    ''' <summary>
    ''' Kept as Integer so it serialises as a plain number; the property casts it to and from
    ''' FanType.
    ''' </summary>
    Private TerminalFanFlowSizeTypeField As Integer
    Private TerminalFanFlowRateField As Double
    Private TerminalFanFlowRateACHField As Double
    Private TerminalFanFlowRatePerAreaField As Double
    Private TerminalFanSFPField As Double
    Private TerminalFanHeatGainField As Double

    ''' <summary>
    ''' Only the Set flags are assigned; the numeric fields start at 0.0 by default.
    ''' </summary>
    Public Sub New()
        SupplyFanSet = False
        ExtractFanSet = False
        ExchangerSet = False
        TerminalFanSet = False
    End Sub

    Public Property SupplyFanSet As Boolean
        Get
            Return SupplyFanSetField
        End Get
        Set(value As Boolean)
            SupplyFanSetField = value
        End Set
    End Property
    Public Property SupplyFanSFP As Double
        Get
            Return SupplyFanSFPField
        End Get
        Set(value As Double)
            SupplyFanSFPField = value
        End Set
    End Property
    Public Property SupplyFanHeatGain As Double
        Get
            Return SupplyFanHeatGainField
        End Get
        Set(value As Double)
            SupplyFanHeatGainField = value
        End Set
    End Property

    Public Property ExtractFanSet As Boolean
        Get
            Return ExtractFanSetField
        End Get
        Set(value As Boolean)
            ExtractFanSetField = value
        End Set
    End Property
    Public Property ExtractFanSFP As Double
        Get
            Return ExtractFanSFPField
        End Get
        Set(value As Double)
            ExtractFanSFPField = value
        End Set
    End Property
    Public Property ExtractFanHeatGain As Double
        Get
            Return ExtractFanHeatGainField
        End Get
        Set(value As Double)
            ExtractFanHeatGainField = value
        End Set
    End Property

    Public Property ExchangerSet As Boolean
        Get
            Return ExchangerSetField
        End Get
        Set(value As Boolean)
            ExchangerSetField = value
        End Set
    End Property
    Public Property ExchangerSensEff As Double
        Get
            Return ExchangerSensEffField
        End Get
        Set(value As Double)
            ExchangerSensEffField = value
        End Set
    End Property
    Public Property ExchangerLateEff As Double
        Get
            Return ExchangerLateEffField
        End Get
        Set(value As Double)
            ExchangerLateEffField = value
        End Set
    End Property

    Public Property TerminalFanSet As Boolean
        Get
            Return TerminalFanSetField
        End Get
        Set(value As Boolean)
            TerminalFanSetField = value
        End Set
    End Property
    Public Property TerminalFanFlowSizeType As FanType
        Get
            Return CType(TerminalFanFlowSizeTypeField, FanType)
        End Get
        Set(value As FanType)
            TerminalFanFlowSizeTypeField = CInt(value)
        End Set
    End Property
    Public Property TerminalFanFlowRate As Double
        Get
            Return TerminalFanFlowRateField
        End Get
        Set(value As Double)
            TerminalFanFlowRateField = value
        End Set
    End Property
    Public Property TerminalFanFlowRateACH As Double
        Get
            Return TerminalFanFlowRateACHField
        End Get
        Set(value As Double)
            TerminalFanFlowRateACHField = value
        End Set
    End Property
    Public Property TerminalFanFlowPerArea As Double
        Get
            Return TerminalFanFlowRatePerAreaField
        End Get
        Set(value As Double)
            TerminalFanFlowRatePerAreaField = value
        End Set
    End Property
    Public Property TerminalFanSFP As Double
        Get
            Return TerminalFanSFPField
        End Get
        Set(value As Double)
            TerminalFanSFPField = value
        End Set
    End Property
    Public Property TerminalFanHeatGain As Double
        Get
            Return TerminalFanHeatGainField
        End Get
        Set(value As Double)
            TerminalFanHeatGainField = value
        End Set
    End Property

    ''' <summary>
    ''' Zeroes the three heat gains and the latent efficiency, and leaves the Set flags alone. A
    ''' Sized terminal fan is switched to AirChangesPerHour: with ACH 0.0 it becomes 8.0, while ACH
    ''' 3.0 stays 3.0. Any other size type is left unchanged.
    ''' </summary>
    Public Sub AmendForUKBR()
        SupplyFanHeatGain = 0.0
        ExtractFanHeatGain = 0.0
        TerminalFanHeatGain = 0.0
        ExchangerLateEff = 0.0
        If TerminalFanFlowSizeType = FanType.Sized Then
            TerminalFanFlowSizeType = FanType.AirChangesPerHour
            If TerminalFanFlowRateACH = 0.0 Then
                TerminalFanFlowRateACH = 8.0
            End If
        End If

    End Sub

    ''' <summary>
    ''' The same routine reads or writes each field under its own key.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("SupplyFanSet", SupplyFanSetField)
        node.Serialise("SupplyFanSFP", SupplyFanSFPField)
        node.Serialise("SupplyFanHeatGain", SupplyFanHeatGainField)

        node.Serialise("ExtractFanSet", ExtractFanSetField)
        node.Serialise("ExtractFanSFP", ExtractFanSFPField)
        node.Serialise("ExtractFanHeatGain", ExtractFanHeatGainField)

        node.Serialise("ExchangerSet", ExchangerSetField)
        node.Serialise("ExchangerSensEff", ExchangerSensEffField)
        node.Serialise("ExchangerLateEff", ExchangerLateEffField)

        node.Serialise("TerminalFanSet", TerminalFanSetField)
        node.Serialise("TerminalFanFlowSizeType", TerminalFanFlowSizeTypeField)
        node.Serialise("TerminalFanFlowRate", TerminalFanFlowRateField)
        node.Serialise("TerminalFanFlowRateACH", TerminalFanFlowRateACHField)
        ' This key differs from the property name TerminalFanFlowPerArea, so renaming the property
        ' must not change the key.
        node.Serialise("TerminalFanFlowRatePerArea", TerminalFanFlowRatePerAreaField)
        node.Serialise("TerminalFanSFP", TerminalFanSFPField)
        node.Serialise("TerminalFanHeatGain", TerminalFanHeatGainField)

    End Sub
End Class
