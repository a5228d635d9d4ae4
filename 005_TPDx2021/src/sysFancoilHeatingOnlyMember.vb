' Represents one zone's share of a heating-only fancoil system and owns six components: a heat
' exchanger, supply, extract and terminal fans, a terminal heating coil and a preheat coil. Init
' builds and names them with default fan SFPs, InitComponents registers them in the Components
' list, and InitSpecial resets them for a given initialisation type. The ECVAV setting lives on
' the parent system, so all members of one system share it. After a TPD run, RetreieveResults
' checks the system GUID and reads monthly heating demand from the matching heating coil.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Microsoft.VisualBasic

Public Class sysFancoilHeatingOnlyMember
    Inherits HVACSystemMember


    Private ExchangerField As compExchanger = Nothing
    Private FreshAirFanField As compFan = Nothing
    Private ExtractFanField As compFan = Nothing
    Private TerminalFanField As compFan = Nothing
    Private HeatingCoilField As compHeatCoil = Nothing
    Private PreHeatCoilField As compPreHeat = Nothing
    Private ZoneField As Zone = Nothing


    Public Sub New(ByVal parent As sysFancoilHeatingOnly)
        MyBase.New(parent)
        Init()
    End Sub

    ''' <summary>
    ''' Casts Parent to the fancoil system type so that its ECVAV flag can be reached.
    ''' </summary>
    Private ReadOnly Property MyParent() As sysFancoilHeatingOnly
        Get
            Return CType(Parent, sysFancoilHeatingOnly)
        End Get
    End Property

    Private Sub Init()
        ExchangerField = New compExchanger(Me, False)
        FreshAirFanField = New compFan(Me, False, True, True)
        ExtractFanField = New compFan(Me, False, True, True)
        TerminalFanField = New compFan(Me, False, True, False)
        HeatingCoilField = New compHeatCoil(Me)
        PreHeatCoilField = New compPreHeat(Me)

        ExchangerField.Name = RM.GetString("LBL_Exchanger")
        FreshAirFanField.Name = RM.GetString("LBL_SupplyFan")
        ExtractFanField.Name = RM.GetString("LBL_ExtractFan")
        TerminalFanField.Name = RM.GetString("LBL_TerminalFan")
        HeatingCoilField.Name = RM.GetString("LBL_TerminalHeatingCoil")
        PreHeatCoilField.Name = RM.GetString("LBL_PreHeatCoil")

        ' Default specific fan powers are 0.9 for the supply fan, 0.6 for the extract fan and 0.5
        ' for the terminal fan, all of the sized type; Notional initialisation later replaces them
        ' with 1, 0.8 and 0.3.
        FreshAirFanField.SFP = 0.9
        FreshAirFanField.FanType = tpdxEnums.FanType.Sized
        ExtractFanField.SFP = 0.6
        ExtractFanField.FanType = tpdxEnums.FanType.Sized
        TerminalFanField.SFP = 0.5
        TerminalFanField.FanType = tpdxEnums.FanType.Sized
        Exchanger.HeatingOnly = True

        ' The component objects must already exist here, because this call adds the field objects
        ' to the list; it runs before the UK category defaults are applied.
        InitComponents()

        ' UK categories are applied only when the parent system has exactly one zone at
        ' construction time.
        If (tpdxMisc.LCUKBR AndAlso Parent.Zones.Count = 1) Then
            InitBRUKL()
        End If

    End Sub

    Public Overrides Sub InitBRUKL()
        HVACType.Type = TPDx2021.HvacType.Fancoil
        PumpConfigType.Type = EnumPumpConfig.VSPMultipleSensorsInSystem
        DemandControlType.Type = TPDx2021.DemandControlType.None
        DHWConfigType.Type = hvacTypeDHW.DFng
        HeatingConfigType.Type = hvacTypeHeating.BNBNG
        HeatSourceConfigType.Type = hvacHeatSource.LTHWb
        FanType.Type = hvacTypeFan.NBcmvho
        ZoneFanTypeSupplyExtract.Type = hvacTypeZoneFan.NoZonalAirDistributionNoEquivalentSystem
        ZoneFanTypeTerminal.Type = hvacTypeZoneFan.NBfcu
        HeatRecType.Type = hvacTypeHeatRec.PHE
    End Sub

    ''' <summary>
    ''' Each component is reset first and the Notional SFP values are written afterwards, so they
    ''' override whatever the component's own InitSpecial set; other init types keep the component
    ''' values.
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        Exchanger.InitSpecial(type)
        FreshAirFan.InitSpecial(type)
        ExtractFan.InitSpecial(type)
        TerminalFan.InitSpecial(type)
        HeatingCoil.InitSpecial(type)
        PreHeatCoil.InitSpecial(type)

        Select Case type
            Case tpdxEnums.InitType.Notional
                'override from system fan settings
                FreshAirFan.SFP = 1
                ExtractFan.SFP = 0.8
                TerminalFan.SFP = 0.3
        End Select
    End Sub

    Public Overrides Sub InitComponents()
        ' Clearing first keeps the list free of duplicates and stale objects when this is called
        ' again, for example after a read replaces the fields; the base call runs after all six
        ' are added.
        Components.Clear()


        Components.Add(ExchangerField)
        Components.Add(FreshAirFanField)
        Components.Add(ExtractFanField)
        Components.Add(TerminalFanField)
        Components.Add(HeatingCoilField)
        Components.Add(PreHeatCoilField)
        MyBase.InitComponents()
    End Sub

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_ExtractFan")> _
    Property ExtractFan() As compFan
        Get
            Return ExtractFanField
        End Get
        Set(ByVal value As compFan)
            ExtractFanField = value
        End Set
    End Property


    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_SupplyFan")> _
    Property FreshAirFan() As compFan
        Get
            Return FreshAirFanField
        End Get
        Set(ByVal value As compFan)
            FreshAirFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_TerminalFan")> _
    Property TerminalFan() As compFan
        Get
            Return TerminalFanField
        End Get
        Set(ByVal value As compFan)
            TerminalFanField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_PreHeatCoil")> _
    Property PreHeatCoil() As compPreHeat
        Get
            Return PreHeatCoilField
        End Get
        Set(ByVal value As compPreHeat)
            PreHeatCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Exchanger")> _
    Property Exchanger() As compExchanger
        Get
            Return ExchangerField
        End Get
        Set(ByVal value As compExchanger)
            ExchangerField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_HeatingCoil")> _
    Property HeatingCoil() As compHeatCoil
        Get
            Return HeatingCoilField
        End Get
        Set(ByVal value As compHeatCoil)
            HeatingCoilField = value
        End Set
    End Property

    <OurCategory("LBL_Components")> _
    <OurDisplayName("LBL_Zone")> _
    Public Overrides Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal value As Zone)
            ZoneField = value
        End Set
    End Property


    ''' <summary>
    ''' Hidden from the grid; it reads and writes the parent system's flag, so changing it on one
    ''' member changes it for every member of the same system.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Property ECVAV() As Boolean
        Get
            Return MyParent.ECVAV
        End Get
        Set(ByVal value As Boolean)
            MyParent.ECVAV = value
        End Set
    End Property

    <OurCategory("LBL_System")> _
    <OurDisplayName("LBL_ECVAV")> _
    <OurDescription("STR_ThisWillHaveNoEffectOnResultsUnlessDSM")> _
    <Editor(GetType(YesNoCombo), GetType(UITypeEditor))> _
    Property ECVAVDisplay() As String
        Get
            ' Maps the flag to localised Yes/No text for the combo editor. On write, only an exact
            ' match with the localised Yes sets True; any other string, including an empty one,
            ' sets False.
            If MyParent.ECVAV Then
                Return RM.GetString("LBL_Yes")
            Else
                Return RM.GetString("LBL_No")
            End If
        End Get
        Set(ByVal value As String)
            If value = RM.GetString("LBL_Yes") Then
                MyParent.ECVAV = True
            Else
                MyParent.ECVAV = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the supply and extract fans follow the occupancy schedule, and the terminal fan, coils
    ''' and exchanger are left unscheduled here; both fans' TPDObject must already be set.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)
        FreshAirFan.TPDObject.SetSchedule(sched)
        ExtractFan.TPDObject.SetSchedule(sched)
    End Sub

    Public Sub SetZone(ByVal y As Zone)
        ZoneField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)

        ' Each component is written or read under its own element name, passing this member in an
        ' argument array that matches the owner parameter the component constructors take in Init.
        node.Serialise(Of compExchanger)("Exchanger", ExchangerField, New Object() {Me})
        node.Serialise(Of compFan)("FreshAirFan", FreshAirFanField, New Object() {Me})
        node.Serialise(Of compFan)("ExtractFan", ExtractFanField, New Object() {Me})
        node.Serialise(Of compFan)("TerminalFan", TerminalFanField, New Object() {Me})
        node.Serialise(Of compHeatCoil)("HeatingCoil", HeatingCoilField, New Object() {Me})
        node.Serialise(Of compPreHeat)("PreHeatCoil", PreHeatCoilField, New Object() {Me})
        node.SerialiseIndex(Of Zone)("Zone", Project.Zones, ZoneField, AddressOf SetZone)

        ' A read may have placed new component objects in the fields, so the list is rebuilt to
        ' reference them.
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If
    End Sub

    Public Overrides Sub RetreieveHeatingDemandResults(ByVal tpdComp As TPD.SystemComponent)
        ' TryCast yields Nothing for any other component type or a missing component, in which
        ' case the coil binding and MonthlyHeating stay unchanged; otherwise the coil is bound
        ' before its demand is read.
        Dim coil As TPD.HeatingCoil = TryCast(tpdComp, TPD.HeatingCoil)
        If coil IsNot Nothing Then
            HeatingCoil.TPDObject = coil
            MonthlyHeating = HeatingCoil.getHeatingDemandFromHeatingCoil()
        End If
    End Sub

    Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)
        ' Results are accepted only from the TPD system whose GUID equals this member's GUID; any
        ' other system throws before anything is read.
        If tpdSystem.GUID = GUID Then
            'OK
        Else
            Throw New Exception("Retreiving Results for the incorrect air side system!")
        End If

        ' The heating coil is found in the TPD system by the GUID of this member's coil component.
        RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(HeatingCoil.GUID))

    End Sub

End Class
