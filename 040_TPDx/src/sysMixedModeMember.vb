' Models a mixed-mode HVAC system member made of a heat exchanger, fresh-air, extract and terminal
' fans, terminal cooling and heating coils, a pre-heat coil and a linked zone. Building it with a
' parent creates and names the components, sets their default efficiency and SFP values, and
' registers them in the base Components list through InitComponents. A single-zone parent under
' the UKBR Studio client also gets InitBRUKL system types. Serialise moves each component by
' element name and the zone by index into the project's zones. After a read it rebuilds Components
' so the list points at the instances just read.
Imports System.Xml.Serialization

Public Class sysMixedModeMember

    Inherits HVACSystemMember

    Private ExchangerField As compExchanger = Nothing

    Private FreshAirFanField As compFan = Nothing

    Private ExtractFanField As compFan = Nothing

    Private TerminalFanField As compFan = Nothing

    Private CoolingCoilField As compCoolCoil = Nothing

    Private HeatingCoilField As compHeatCoil = Nothing

    Private PreHeatCoilField As compPreHeat = Nothing

    Private ZoneField As Zone = Nothing

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Does not run Init, so every component field except the lazily created pre-heat coil stays
    ''' Nothing until Serialise fills it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal parent As sysMixedMode)
        MyBase.New()
        Me.ParentField = parent
        Call Init()
    End Sub

    ''' <summary>
    ''' Parent must already be set, because the BRUKL check at the end reads Parent.Zones. The
    ''' pre-heat coil is not created here; InitComponents creates it through the PreHeatCoil getter.
    ''' </summary>
    Private Sub Init()
        ExchangerField = New compExchanger
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        TerminalFanField = New compFan(Me, False, True, False)
        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)

        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")
        TerminalFanField.Name = rm.GetString("LBL_TerminalFan")
        CoolingCoilField.Name = rm.GetString("LBL_TerminalCoolingCoil")
        HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")

        ' Defaults: 70% sensible exchanger efficiency, and SFPs of 1.2, 0.9 and 0.6 for the
        ' fresh-air, extract and terminal fans, all sized fans.
        Exchanger.SensibleEfficiency = 0.7
        FreshAirFanField.SFP = 1.2
        FreshAirFan.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.9
        ExtractFan.FanType = tpdxEnums.FanType.Sized
        TerminalFanField.SFP = 0.6
        TerminalFanField.FanType = tpdxEnums.FanType.Sized

        ' Must follow component creation, since Components stores references to the current field
        ' instances.
        InitComponents()

        ' AndAlso means Parent.Zones is only read when the client is UKBR Studio.
        If (tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio) AndAlso _
            (Me.Parent.Zones.Count = 1) Then
            InitBRUKL()
        End If
    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx.hvacType.Fcs
        PumpConfigType.Type = enumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx.DemandControlType.None
        CoolingConfigType.Type = hvacTypeCooling.Pacsdt
        DHWConfigType.Type = hvacTypeDHW.DFng
        heatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvihchr
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first lets this be called again, as after a Serialise read, without adding
        ' duplicate entries.
        Me.Components.Clear()
        Me.Components.Add(Me.ExchangerField)
        Me.Components.Add(Me.FreshAirFanField)
        Me.Components.Add(Me.ExtractFanField)
        Me.Components.Add(Me.TerminalFanField)
        Me.Components.Add(Me.CoolingCoilField)
        Me.Components.Add(Me.HeatingCoilField)
        ' Goes through the property rather than the field, so a missing pre-heat coil is created
        ' before it is added.
        Me.Components.Add(Me.PreHeatCoil)
        MyBase.InitComponents()
    End Sub

    ''' <summary>
    ''' Each component runs its own InitSpecial first, so the notional SFPs below win. For example,
    ''' a notional fresh-air fan ends at 1.0 rather than its default 1.2.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        TerminalFan.InitSpecial(type)
        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)

        Select Case type
            Case tpdxEnums.InitType.Notional
                FreshAirFan.SFP = 1.0
                ExtractFan.SFP = 0.8
                TerminalFan.SFP = 0.5
        End Select
    End Sub

    ''' <summary>
    ''' Creates the pre-heat coil on first read, so callers never get Nothing from this getter.
    ''' </summary>
    <OurCategory("LBL_Components"), OurDisplayName("LBL_PreHeatCoil")>
     Public Property PreHeatCoil() As compPreHeat
        Get
            If PreHeatCoilField Is Nothing Then PreHeatCoilField = New compPreHeat
            Return PreHeatCoilField
        End Get
        Set(value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_ExtractFan")>
      Public Property ExtractFan() As compFan
        Get
            Return Me.ExtractFanField
        End Get
        Set(value As compFan)
            Me.ExtractFanField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_FreshAirFan")>
     Public Property FreshAirFan() As compFan
        Get
            Return Me.FreshAirFanField
        End Get
        Set(value As compFan)
            Me.FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_TerminalFan")>
      Public Property TerminalFan() As compFan
        Get
            Return Me.TerminalFanField
        End Get
        Set(value As compFan)
            Me.TerminalFanField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_Exchanger")>
     Public Property Exchanger() As compExchanger
        Get
            Return Me.ExchangerField
        End Get
        Set(value As compExchanger)
            Me.ExchangerField = value
        End Set
    End Property


    <OurCategory("LBL_Components"), OurDisplayName("LBL_HeatingCoil")>
     Public Property HeatingCoil() As compHeatCoil
        Get
            Return Me.HeatingCoilField
        End Get
        Set(value As compHeatCoil)
            Me.HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_CoolingCoil")>
     Public Property CoolingCoil() As compCoolCoil
        Get
            Return Me.CoolingCoilField
        End Get
        Set(value As compCoolCoil)
            Me.CoolingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
    Public Overrides Property Zone() As Zone
        Get
            Return Me.ZoneField
        End Get
        Set(value As Zone)
            Me.ZoneField = value
        End Set
    End Property


    ''' <summary>
    ''' Only the fresh-air and extract fans follow the occupancy schedule; the terminal fan and the
    ''' coils are left unchanged.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Passed as the callback to SerialiseIndex, which uses it to assign the zone it resolves on
    ''' read.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        ' Creates a missing pre-heat coil before any reading or writing. When writing, Components
        ' is rebuilt so it includes the new coil. When reading, that rebuild is left to the end of
        ' this method.
        If Me.PreHeatCoilField Is Nothing Then
            Me.PreHeatCoilField = New compPreHeat
            If node.Type <> XmlWrapper.WRType.Read Then InitComponents()
        End If

        MyBase.Serialise(node)
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compFan)("TerminalFan", TerminalFanField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        ' The zone is stored as its position in TheProject.Zones rather than as a copy, so the
        ' project's zones must already be present when reading.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        ' Reading may replace the component fields with new instances, so Components is rebuilt to
        ' reference them.
        If node.Type = XmlWrapper.WRType.Read Then
            Call Me.InitComponents()
        End If
    End Sub

End Class
