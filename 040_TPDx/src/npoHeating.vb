' Adds a stored system-type code to a one-boiler heating circuit and exports it into a TPD plant
' room. For some codes it presets boiler and group design values, then lays out a boiler → pump →
' group loop controlled by a sensor on the group. The code is saved after the base data.
Imports TPD

' virtual space heating circuit
Public Class npoHeating
    Inherits hcircOneBoiler

    ''' <summary>
    ''' The default of -1 matches no Case in Export, so the exported defaults stay unchanged.
    ''' </summary>
    Private SystemTypeField As Integer = -1

    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Leaves SystemType at -1 and skips the group-taking base constructor, so no heat group is
    ''' linked.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(heatgrp As HeatGroup, type As Integer)
        MyBase.New(heatgrp)
        SystemTypeField = type
    End Sub

    Public Property SystemType As Integer
        Get
            Return SystemTypeField
        End Get
        Set(value As Integer)
            SystemTypeField = value
        End Set
    End Property

    Public Overrides Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point)
        ' Needs HeatGroup to be set. Its TPDObject is read, not exported, so it must already be in
        ' the plant room.
        Me.HeatGroup.Name = String.Format(rm.GetString("FMT_NameHeatingCollection"), Name)
        Pump.Name = String.Format(rm.GetString("FMT_NamePump"), Name)
        Boiler.Name = String.Format(rm.GetString("FMT_NameBoiler"), Name)

        Dim hg As HeatingGroup = HeatGroup.TPDObject
        Dim pmp As TPD.Pump = Pump.Export(plnt, True)
        Dim b As MultiBoiler = Boiler.Export(plnt, True)
        ' Codes 1, 5 and 7 get the preset design values. Code 8 and any other value keep the
        ' exported defaults.
        Select Case SystemType
            Case 1, 5, 7
                b.Setpoint.Value = Temperature_CfromF(180.0)
                b.DesignDeltaT = DeltaT_CfromF(50)
                b.Duty.SizeFraction = 1.25

                ' The setpoint table is keyed on outside air temperature with points 20→180 and
                ' 50→150, so the setpoint falls as the outdoor temperature rises.
                Dim t As ProfileDataModifierTable = b.Setpoint.AddModifierTable
                t.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierDeltaT
                t.Clear()
                t.SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariableOutsideAirTemp)
                t.AddPoint(Temperature_CfromF(20.0), Temperature_CfromF(180.0))
                t.AddPoint(Temperature_CfromF(50.0), Temperature_CfromF(150.0))

                hg.DesignDeltaT = DeltaT_CfromF(50)
                hg.MinimumReturnTemp = 0
#Disable Warning BC40000 ' Type or member is obsolete
                b.DesignPressureDrop = 100
#Enable Warning BC40000 ' Type or member is obsolete
                hg.DesignPressureDrop = 201.1
                pmp.Pressure = 500.0
            Case 8

        End Select
        ' Boiler, pump and group sit 100 units apart in one row starting at the offset.
        b.SetPosition(offset.X, offset.Y)
        pmp.SetPosition(offset.X + 100, offset.Y)
        hg.SetPosition(offset.X + 200, offset.Y)

        plnt.AddPipe(b, 1, pmp, 1)
        plnt.AddPipe(pmp, 1, hg, 1)
        plnt.AddPipe(hg, 1, b, 1)
        ' One controller drives the pump from group port 1. Output is limited to 0–1, with band
        ' 0.1 and setpoint 0.2, enabled on every calendar day type.
        Dim ctrl As TPD.PlantController = plnt.AddController()
        ctrl.AddControlArc(pmp)
        Dim sensorArc As TPD.PlantSensorArc = ctrl.AddSensorArcToComponent(hg, 1)
        ctrl.SetPosition(offset.X + 180, offset.Y + 110)
        ctrl.Band = 0.1
        ctrl.ControlType = 0
        ctrl.Gradient = 1.0
        ctrl.Max = 1.0
        ctrl.Min = 0.0
        ctrl.SensorArc1 = sensorArc
        ctrl.SensorType = 10
        ctrl.Setpoint = 0.2

        For l1 As Integer = 1 To plnt.GetEnergyCentre().GetCalendar().GetDayTypeCount()
            Dim dayType As PlantDayType = plnt.GetEnergyCentre().GetCalendar().GetDayType(l1)
            ctrl.AddDayType(dayType)
        Next
    End Sub

    ''' <summary>
    ''' The base data comes first and SystemType second. Reading uses this same order.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)

        node.Serialise("SystemType", SystemTypeField)
    End Sub

End Class
