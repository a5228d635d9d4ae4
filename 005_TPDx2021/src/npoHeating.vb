''' <summary>
''' Models a baseline heating circuit with one boiler. On export it builds a closed boiler, pump and
''' heating-group loop in a TPD plant room, using fixed design values and an outdoor-temperature
''' reset on the boiler setpoint. Both constructors call Init, and only the second also sets the
''' system type, which Serialise writes after the base data. Export renames the pump and boiler from
''' the circuit name before exporting them.
''' </summary>
Public Class npoHeating
    Inherits hcircOneBoiler

    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Init()

    End Sub

    Public Sub New(pl As Plantroom, heatgrp As HeatGroup, type As Integer)
        MyBase.New(pl, heatgrp)
        m_systype = type
        Init()
    End Sub

    Private Sub Init()
        Name = RM.GetString("LBL_BaselineHeatingCircuit")
        InitComponents()

    End Sub

    ''' <summary>
    ''' Stays -1 unless the three-argument constructor or the SystemType setter assigns it.
    ''' </summary>
    Private m_systype As Integer = -1

    Public Property SystemType As Integer
        Get
            Return m_systype
        End Get
        Set(value As Integer)
            m_systype = value
        End Set
    End Property
    Public Overrides ReadOnly Property Type As tpdxEnums.CircuitType
        Get
            Return tpdxEnums.CircuitType.H_NPOBoiler
        End Get
    End Property

    Public Overrides Sub Export(plnt As TPD.PlantRoom, offset As Point)

        Pump.Name = FmtStr("FMT_NamePump", Name)
        Boiler.Name = FmtStr("FMT_NameBoiler", Name)

        ' The heat group's TPDObject must already hold a TPD.HeatingGroup, or DirectCast throws.
        Dim hgrp As TPD.HeatingGroup = DirectCast(HeatGroup.TPDObject, TPD.HeatingGroup)
        Dim pmp As TPD.Pump = DirectCast(Pump.Export(plnt, True), TPD.Pump)
        Dim bl As TPD.MultiBoiler = DirectCast(Boiler.Export(plnt, True), TPD.MultiBoiler)

        hgrp.Name = FmtStr("FMT_NameHeatingCollection", Name)
        bl.Setpoint.Value = Temperature_CfromF(180)
        bl.DesignDeltaT = DeltaT_CfromF(50)

        bl.Duty.SizeFraction = 1.25

        ' The reset table maps outside temperature to setpoint: 20°F outdoors gives 180°F and 50°F
        ' gives 150°F, so the setpoint falls 1°F per 1°F of outdoor rise.
        Dim tbl As TPD.ProfileDataModifierTable = bl.Setpoint.AddModifierTable()
        tbl.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdModifierMultiplyReset
        tbl.Clear()
        tbl.SetVariable(1, TPD.tpdProfileDataVariableType.tpdVariableTypeOutsideTemperature)
        tbl.AddPoint(Temperature_CfromF(20), Temperature_CfromF(180))
        tbl.AddPoint(Temperature_CfromF(50), Temperature_CfromF(150))
        pmp.PartLoad.GetModifier(1).Clear()

        hgrp.DesignDeltaT = DeltaT_CfromF(50)
        hgrp.MinimumReturnTemp = 0
        hgrp.VariableFlowCapacity = -1

        bl.DesignPressureDrop = 150.55
        hgrp.DesignPressureDrop = 150.55
        pmp.Pressure = 361.32

        ' Places the parts left to right, 100 units apart, starting at offset.
        bl.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 100, offset.Y)
        hgrp.SetPosition(offset.X + 200, offset.Y)

        ' These pipes close the loop boiler, pump, group, boiler, each joined on port 1.
        plnt.AddPipe(bl, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, hgrp, 1)
        plnt.AddPipe(hgrp, 1, bl, 1)

    End Sub


    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("SystemType", m_systype)

    End Sub
End Class
