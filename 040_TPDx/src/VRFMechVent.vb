''' <summary>
''' Builds and holds the components of one system member: an exchanger, fresh-air and extract fans,
''' cooling and heating coils, a lazily created pre-heat coil and, when LaunchClient is not
''' UKBRStudio, a terminal fan. Init creates, names and sizes them, InitComponents rebuilds the base
''' Components list from the fields, and Serialise reads or writes each field and then rebuilds that
''' list after a read. The property setters never touch Components, so InitComponents must run after
''' a component is replaced for the list to show it. ExtractFanType has no storage here and is read
''' from and written to the parent sysVRFMechVent. PropertyTransferStore is a separate flat record
''' of fan and exchanger values, each group with a Set flag, serialised field by field and
''' adjustable for UKBRStudio through AmendForUKBR.
''' </summary>
Public Class sysVRFMechVentMember
    Inherits HVACSystemMember

    ''' <summary>
    ''' Resource lookup used by Init to name each component from an LBL_ key.
    ''' </summary>
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private CoolingCoilField As compCoolCoil = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private TerminalFlowRateField As Double = 0

    ''' <summary>
    ''' Not created by Init; the PreHeatCoil getter or Serialise creates it on first need.
    ''' </summary>
    Private PreHeatCoilField As compPreHeat = Nothing

    ''' <summary>
    ''' Created by Init only when LaunchClient is not UKBRStudio; otherwise it stays Nothing until
    ''' the Fan getter runs.
    ''' </summary>
    Private FanField As compFan = Nothing


    ''' <summary>
    ''' Assigned through the Zone property or SetZone, the latter being the setter callback when the
    ''' zone reference is read.
    ''' </summary>
    Private ZoneField As Zone = Nothing


    ''' <summary>
    ''' Runs no Init, so every component field stays Nothing until Serialise reads it or it is
    ''' assigned.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds the default components with no parent, so the UKBRStudio single-zone step at the end
    ''' of Init is skipped.
    ''' </summary>
    Public Sub New(bNotional As Boolean)

        Init(bNotional)
    End Sub

    ''' <summary>
    ''' The parent is set before Init because Init's last step reads the parent's zones.
    ''' </summary>
    Public Sub New(parent As sysVRFMechVent, Optional bNotional As Boolean = False)

        Me.ParentField = parent
        Init(bNotional)

    End Sub

    ''' <summary>
    ''' Builds and names the default components. The coil names, and whether a terminal fan is
    ''' created, depend on LaunchClient. Under UKBRStudio the last step reads Parent.Zones when
    ''' ParentField has been set, and is skipped otherwise.
    ''' </summary>
    Private Sub Init(bNotional As Boolean)


        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            ExchangerField = New compExchanger()

        Else
            ExchangerField = New compExchanger(True)
        End If

        ' Both ventilation fans take the same constructor arguments; their SFP and sizing are set
        ' further down.
        FreshAirFanField = New compFan(Me, 0, 1, 0)
        ExtractFanField = New compFan(Me, 0, 1, 0)

        CoolingCoilField = New compCoolCoil(Me)
        HeatingCoilField = New compHeatCoil(Me)

        ' GetString returns Nothing for a missing key, so a missing resource leaves that component
        ' without a name.
        ExchangerField.Name = rm.GetString("LBL_Exchanger")
        FreshAirFanField.Name = rm.GetString("LBL_FreshAirFan")
        ExtractFanField.Name = rm.GetString("LBL_ExtractFan")


        ' Under UKBRStudio the coils get terminal names and no terminal fan is built; elsewhere
        ' both coils share the DX coil label and a sized terminal fan with SFP 0.6 is created.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            CoolingCoilField.Name = rm.GetString("LBL_TerminalCoolingCoil")
            HeatingCoilField.Name = rm.GetString("LBL_TerminalHeatingCoil")
        Else
            CoolingCoilField.Name = rm.GetString("LBL_DXCoil")
            HeatingCoilField.Name = rm.GetString("LBL_DXCoil")

            FanField = New compFan(Me, True, 1, 0)
            FanField.SFP = 0.6
            FanField.FanType = tpdxEnums.FanType.Sized
        End If

        ' Defaults are SFP 1.2 for the fresh-air fan and 0.9 for the extract fan, both sized;
        ' InitSpecial with Notional later replaces these SFPs.
        FreshAirFanField.SFP = 1.2
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized

        ExtractFanField.SFP = 0.9
        ExtractFanField.FanType = tpdxEnums.FanType.Sized


        ' Must run after every field above exists, since InitComponents adds the fields exactly as
        ' they stand at that moment.
        InitComponents()

        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            If Parent IsNot Nothing AndAlso Parent.Zones.Count = 1 Then
                InitBRUKL()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Overwrites the member's type selections with one fixed set of enum values; Init calls it
    ''' only under UKBRStudio and only when the parent has exactly one zone.
    ''' </summary>
    Public Overrides Sub InitBRUKL()

        Me.HVACType.Type = TPDx.hvacType.Smss
        Me.PumpConfigType.Type = enumPumpConfig.CSP
        Me.DemandControlType.Type = TPDx.DemandControlType.None
        Me.CoolingConfigType.Type = hvacTypeCooling.SmsaciVRF
        Me.DHWConfigType.Type = hvacTypeDHW.DFng
        Me.HeatingConfigType.Type = hvacTypeHeating.BNBNG
        Me.HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        Me.FanType.Type = hvacTypeFan.NBolufcurwa

    End Sub

    ''' <summary>
    ''' Passes the init type to the exchanger, both ventilation fans and both coils first, so the
    ''' Notional values set below override whatever those components chose; the pre-heat coil and
    ''' terminal fan are not passed on, and the five components must not be Nothing.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

        Exchanger.InitSpecial(type)

        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)

        CoolingCoil.InitSpecial(type)
        HeatingCoil.InitSpecial(type)


        ' Only Notional changes anything here: fresh-air SFP becomes 1.0 and extract SFP 0.8,
        ' replacing Init's 1.2 and 0.9.
        Select Case type
            Case Is = tpdxEnums.InitType.Notional
                ' SFPs based on Exchanger/Extract Fan Type. Temp solution until mor eplant selection options built into style template
                FreshAirFan.SFP = 1.0
                ExtractFan.SFP = 0.8
                Select Case ExtractFanType
                    Case tpdxEnums.ExtractFanType.Remote

                    Case tpdxEnums.ExtractFanType.Local

                    Case tpdxEnums.ExtractFanType.None

                End Select

        End Select

    End Sub

    Public Overrides Sub InitComponents()

        ' Clearing first lets repeated calls, such as those from Serialise, rebuild the list
        ' instead of appending duplicates.
        Components.Clear()

        Components.Add(ExchangerField)

        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)

        Components.Add(CoolingCoilField)
        Components.Add(HeatingCoilField)

        ' Goes through the property rather than the field, so a missing pre-heat coil is created
        ' before it is added.
        Components.Add(PreHeatCoil)
        ' The terminal fan is listed only outside UKBRStudio, matching Init, which builds it only
        ' there.
        If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            Components.Add(FanField)
        End If
        ' The base call runs after the list is complete, so it sees every component added above.
        MyBase.InitComponents()

    End Sub

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_DXTerminalFan")> _
    Public Property Fan() As compFan
        Set(ByVal value As compFan)
            FanField = value
        End Set
        Get
            ' Lazily creates a terminal fan with the same arguments Init uses, but without Init's
            ' name, SFP 0.6 or sized type; the new fan is not added to Components until
            ' InitComponents runs again.
            If FanField Is Nothing Then
                FanField = New compFan(Me, True, 1, 0)
            End If
            Return FanField
        End Get
    End Property



    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_ExtractFan")> _
    Public Property ExtractFan() As compFan
        Set(ByVal value As compFan)
            ExtractFanField = value
        End Set
        Get
            Return ExtractFanField
        End Get
    End Property


    <OurCategory("LBL_Components")>
    <OurDisplayName("LBL_FreshAirFan")>
    Public Property FreshAirFan() As compFan
        Set(ByVal value As compFan)
            FreshAirFanField = value
        End Set
        Get
            Return FreshAirFanField
        End Get
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_PreHeatCoil")> _
    Public Property PreHeatCoil() As compPreHeat
        Set(ByVal value As compPreHeat)
            PreHeatCoilField = value
        End Set
        Get
            ' Created on first read so callers, InitComponents included, never receive Nothing;
            ' the new coil joins Components only when InitComponents next runs.
            If PreHeatCoilField Is Nothing Then
                PreHeatCoilField = New compPreHeat()
            End If
            Return PreHeatCoilField
        End Get
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Exchanger")> _
    Public Property Exchanger() As compExchanger
        Set(ByVal value As compExchanger)
            ExchangerField = value
        End Set
        Get
            Return ExchangerField
        End Get
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_DXHeating")> _
    Public Property HeatingCoil() As compHeatCoil
        Set(ByVal value As compHeatCoil)
            HeatingCoilField = value
        End Set
        Get
            Return HeatingCoilField
        End Get
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_DXCooling")> _
    Public Property CoolingCoil() As compCoolCoil
        Set(ByVal value As compCoolCoil)
            CoolingCoilField = value
        End Set
        Get
            Return CoolingCoilField
        End Get
    End Property

    ''' <summary>
    ''' Plain stored reference; the getter does not consult the parent or the project.
    ''' </summary>
    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone() As Zone
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
        Get
            Return ZoneField
        End Get
    End Property

    ''' <summary>
    ''' Only stored and serialised; nothing in this class derives it from the zone or the fans, so
    ''' it stays 0 until set or loaded.
    ''' </summary>
    <ComponentModel.Browsable(True)> _
    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_TerminalFlowRate")> _
    Public Property TerminalFlowRate() As Double
        Set(ByVal value As Double)
            TerminalFlowRateField = value
        End Set
        Get
            Return TerminalFlowRateField
        End Get
    End Property

    ''' <summary>
    ''' Both accessors go to the parent, which must be a sysVRFMechVent: a parent of another type
    ''' throws InvalidCastException, and a missing parent throws NullReferenceException.
    ''' </summary>
    <OurCategory("LBL_System")>
    <ComponentModel.DisplayName("Part L: Extract Fan Type")>
    Public Property ExtractFanType As tpdxEnums.ExtractFanType
        Set(value As tpdxEnums.ExtractFanType)
            CType(Parent, sysVRFMechVent).ExtractFanType = value
        End Set
        Get
            Return CType(Parent, sysVRFMechVent).ExtractFanType
        End Get
    End Property


    ''' <summary>
    ''' Hands the same occupancy schedule to the TPD objects of the fresh-air and extract fans only;
    ''' the coils, exchanger and terminal fan are not given it here, and both fans must already have
    ''' TPD objects.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)


        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    ''' <summary>
    ''' Setter callback passed to SerialiseIndex, so a zone resolved from TheProject.Zones is stored
    ''' straight into the field.
    ''' </summary>
    Public Sub SetZone(y As Zone)
        Me.ZoneField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)

        ' A member without a pre-heat coil gets one here; on write the Components list is rebuilt
        ' at once so the base serialisation includes the coil, while on read the rebuild waits
        ' until every field has been loaded.
        If PreHeatCoilField Is Nothing Then
            PreHeatCoilField = New compPreHeat()
            If node.Type <> XmlWrapper.WRType.Read Then
                InitComponents()
            End If
        End If

        MyBase.Serialise(node)

        ' These element names are the keys written to and read from the file; renaming one stops
        ' files that use the current name from loading that field.
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField)
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField)
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField)
        node.Serialise(Of compCoolCoil)("CoolingCoil", CoolingCoilField)
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField)
        node.Serialise("TerminalFlowRate", TerminalFlowRateField)

        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField)
        node.Serialise(Of compFan)("Fan", FanField)
        ' The zone reference is resolved against TheProject.Zones, so the project's zones must be
        ' available when this member is read.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)

        ' After a read every field holds its loaded object, and rebuilding here makes Components
        ' reflect those objects.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub


End Class

''' <summary>
''' Flat record of supply fan, extract fan, exchanger and terminal fan values, each group paired
''' with a Boolean Set flag that this class only stores, clears in the constructor and serialises.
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
    ''' Serialised as this integer; the TerminalFanFlowSizeType property converts it to and from
    ''' tpdxEnums.FanType.
    ''' </summary>
    Private TerminalFanFlowSizeTypeField As Integer
    Private TerminalFanFlowRateField As Double
    Private TerminalFanFlowRateACHField As Double
    Private TerminalFanFlowRatePerAreaField As Double
    Private TerminalFanSFPField As Double
    Private TerminalFanHeatGainField As Double

    Public Sub New()
        SupplyFanSet = False
        ExtractFanSet = False
        ExchangerSet = False
        TerminalFanSet = False
    End Sub

    Public Property SupplyFanSet As Boolean
        Set(value As Boolean)
            SupplyFanSetField = value
        End Set
        Get
            Return SupplyFanSetField
        End Get
    End Property

    Public Property SupplyFanSFP As Double
        Set(value As Double)
            SupplyFanSFPField = value
        End Set
        Get
            Return SupplyFanSFPField
        End Get
    End Property

    Public Property SupplyFanHeatGain As Double
        Set(value As Double)
            SupplyFanHeatGainField = value
        End Set
        Get
            Return SupplyFanHeatGainField
        End Get
    End Property

    Public Property ExtractFanSet As Boolean
        Set(value As Boolean)
            ExtractFanSetField = value
        End Set
        Get
            Return ExtractFanSetField
        End Get
    End Property

    Public Property ExtractFanSFP As Double
        Set(value As Double)
            ExtractFanSFPField = value
        End Set
        Get
            Return ExtractFanSFPField
        End Get
    End Property

    Public Property ExtractFanHeatGain As Double
        Set(value As Double)
            ExtractFanHeatGainField = value
        End Set
        Get
            Return ExtractFanHeatGainField
        End Get
    End Property

    Public Property ExchangerSet As Boolean
        Set(value As Boolean)
            ExchangerSetField = value
        End Set
        Get
            Return ExchangerSetField
        End Get
    End Property

    Public Property ExchangerSensEff As Double
        Set(value As Double)
            ExchangerSensEffField = value
        End Set
        Get
            Return ExchangerSensEffField
        End Get
    End Property

    Public Property ExchangerLateEff As Double
        Set(value As Double)
            ExchangerLateEffField = value
        End Set
        Get
            Return ExchangerLateEffField
        End Get
    End Property


    Public Property TerminalFanSet As Boolean
        Set(value As Boolean)
            TerminalFanSetField = value
        End Set
        Get
            Return TerminalFanSetField
        End Get
    End Property

    Public Property TerminalFanFlowSizeType As tpdxEnums.FanType
        Set(value As tpdxEnums.FanType)
            TerminalFanFlowSizeTypeField = CInt(value)
        End Set
        Get
            Return CType(TerminalFanFlowSizeTypeField, tpdxEnums.FanType)
        End Get
    End Property

    Public Property TerminalFanFlowRate As Double
        Set(value As Double)
            TerminalFanFlowRateField = value
        End Set
        Get
            Return TerminalFanFlowRateField
        End Get
    End Property

    Public Property TerminalFanFlowRateACH As Double
        Set(value As Double)
            TerminalFanFlowRateACHField = value
        End Set
        Get
            Return TerminalFanFlowRateACHField
        End Get
    End Property

    Public Property TerminalFanFlowPerArea As Double
        Set(value As Double)
            TerminalFanFlowRatePerAreaField = value
        End Set
        Get
            Return TerminalFanFlowRatePerAreaField
        End Get
    End Property

    Public Property TerminalFanSFP As Double
        Set(value As Double)
            TerminalFanSFPField = value
        End Set
        Get
            Return TerminalFanSFPField
        End Get
    End Property

    Public Property TerminalFanHeatGain As Double
        Set(value As Double)
            TerminalFanHeatGainField = value
        End Set
        Get
            Return TerminalFanHeatGainField
        End Get
    End Property

    ''' <summary>
    ''' Zeroes all three fan heat gains and the exchanger's latent efficiency, keeping SFPs,
    ''' sensible efficiency, flow rates and Set flags; a sized terminal fan switches to air changes
    ''' per hour. For example, Sized with ACH 0 becomes AirChangesPerHour with 8, Sized with ACH 4
    ''' keeps 4, and any other size type keeps both its type and its ACH.
    ''' </summary>
    Public Sub AmendForUKBR()

        SupplyFanHeatGain = 0
        ExtractFanHeatGain = 0
        TerminalFanHeatGain = 0
        ExchangerLateEff = 0

        If TerminalFanFlowSizeType = tpdxEnums.FanType.Sized Then

            TerminalFanFlowSizeType = tpdxEnums.FanType.AirChangesPerHour

            If TerminalFanFlowRateACH = 0 Then
                TerminalFanFlowRateACH = 8
            End If

        End If

    End Sub


    ''' <summary>
    ''' Reads or writes every field, Set flags included, under fixed element names; the per-area
    ''' flow is stored as TerminalFanFlowRatePerArea, although its property is named
    ''' TerminalFanFlowPerArea.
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
        node.Serialise("TerminalFanFlowRatePerArea", TerminalFanFlowRatePerAreaField)
        node.Serialise("TerminalFanSFP", TerminalFanSFPField)
        node.Serialise("TerminalFanHeatGain", TerminalFanHeatGainField)

    End Sub

End Class
