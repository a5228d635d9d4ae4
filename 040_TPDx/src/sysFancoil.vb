Imports System.Collections.ObjectModel
Imports System.Resources
''' <summary>
''' Represents a Fan Coil unit including support for Sub-zones, add-on Heating and Add-on Cooling coils.
''' </summary>
Public Class sysFancoil
    Inherits HVACSystem

    ''' <summary>
    ''' ECVAV defaults to False, so the terminal fans get no variable flow control unless it is set.
    ''' </summary>
    Private ECVAVField As Boolean = False
    Private rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Get the Type of system (Fancoil)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property Type As TPDx.tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysFancoil
        End Get
    End Property

    ''' <summary>
    ''' Get a string describing the System type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property TypeStr As String
        Get
            Return rm.GetString("LBL_Fancoil")
        End Get
    End Property

    ''' <summary>
    ''' Get/Set whether the terminal fan uses electronic variable flow control.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_System")>
    Public Overridable Property ECVAV As Boolean
        Get
            Return ECVAVField
        End Get
        Set(value As Boolean)
            ECVAVField = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Zones associated with the HVAC System.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <OurCategory("LBL_System")>
    <System.ComponentModel.Browsable(False)>
    Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As ObjectModel.Collection(Of Zone))
            ' First remove members that no longer have a Zone object.
            MyBase.Zones = value
            Dim mem As sysFancoilMember
            ' This loop runs backwards, so removing a member does not skip the one that moves into
            ' its index.
            For i As Integer = Members.Count - 1 To 0 Step -1
                mem = Members(i)
                If Zones.Contains(mem.Zone) = False Then Members.Remove(mem)
            Next
            ' Check that all Zone objects have a HVACSystemMember object.
            Dim z As Zone
            ' Every zone gets System set to this system, including zones that already had a
            ' member.
            For i As Integer = Zones.Count - 1 To 0 Step -1
                z = Zones(i)
                z.System = Me
                ' Check whether a member exists for the Entering Zone.
                Dim found As Boolean = False
                For j As Integer = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then
                        found = True
                        Exit For
                    End If
                Next
                ' If the Member doesn't exist then add one.
                If found = False Then
                    ' Members created here keep the constructor defaults; only AddZone copies the
                    ' first member's components.
                    Dim newMember As New sysFancoilMember(Me, False)
                    newMember.Zone = z
                    Members.Add(newMember)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Adds a Zone object to the System Zone Collection and additionally adds a SystemMember object to the members collection.
    ''' </summary>
    ''' <param name="_zone">The Zone to add</param>
    ''' <remarks></remarks>
    Public Overrides Sub AddZone(_zone As Zone)
        ' Add the Zone to the Zones collection
        If Zones.Contains(_zone) = False Then
            ' A zone already in Zones is ignored, so adding it twice neither duplicates it nor
            ' resets its member.
            Zones.Add(_zone)
            _zone.System = Me
            ' Check to see whether this Zone already has a corresponding SystemMember object
            Dim found As Boolean = False
            For i = 0 To Members.Count - 1
                If Members.Item(i).Zone Is _zone Then
                    found = True
                    Exit For
                End If
            Next i
            ' If no corresponding SystemMember object already exsists then add one
            If found = False Then
                Dim sysMem As New sysFancoilMember(Me, False)
                sysMem.Zone = _zone
                ' The first member in Members serves as the template. The very first zone added
                ' keeps the constructor defaults.
                If Members.Count > 0 Then
                    Dim sysMems As sysFancoilMember = Members.First()
                    ' Copy the previously added System Member to the new one (except Zone which will have already been initialised from the constructor)
                    sysMem.Description = sysMems.Description
                    ' Each component is cloned rather than assigned, so the new member does not
                    ' hold the first member's component objects.
                    sysMem.ExtractFan = CType(sysMems.ExtractFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                    sysMem.FreshAirFan = CType(sysMems.FreshAirFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                    sysMem.TerminalFan = CType(sysMems.TerminalFan.Clone(Me, Nothing, Nothing, Nothing), compFan)
                    sysMem.HeatingCoil = CType(sysMems.HeatingCoil.Clone(Me, Nothing, Nothing, Nothing), compHeatCoil)
                    sysMem.CoolingCoil = CType(sysMems.CoolingCoil.Clone(Me, Nothing, Nothing, Nothing), compCoolCoil)
                    sysMem.Exchanger = CType(sysMems.Exchanger.Clone(Me, Nothing, Nothing, Nothing), compExchanger)
                    sysMem.PreHeatCoil = CType(sysMems.PreHeatCoil.Clone(Me, Nothing, Nothing, Nothing), compPreHeat)

                    ' The clones get no group maps, so groups are copied from the first member
                    ' here, and only when it has one. The exchanger gets no group copied.
                    If sysMems.ExtractFan.ElecGroup IsNot Nothing Then
                        sysMem.ExtractFan.ElecGroup = sysMems.ExtractFan.ElecGroup
                    End If
                    If sysMems.FreshAirFan.ElecGroup IsNot Nothing Then
                        sysMem.FreshAirFan.ElecGroup = sysMems.FreshAirFan.ElecGroup
                    End If
                    If sysMems.TerminalFan.ElecGroup IsNot Nothing Then
                        sysMem.TerminalFan.ElecGroup = sysMems.TerminalFan.ElecGroup
                    End If
                    If sysMems.HeatingCoil.HeatingGroup IsNot Nothing Then
                        sysMem.HeatingCoil.HeatingGroup = sysMems.HeatingCoil.HeatingGroup
                    End If
                    If sysMems.CoolingCoil.CoolGroup IsNot Nothing Then
                        sysMem.CoolingCoil.CoolGroup = sysMems.CoolingCoil.CoolGroup
                    End If
                    If sysMems.PreHeatCoil.HeatingGroup IsNot Nothing Then
                        sysMem.PreHeatCoil.HeatingGroup = sysMems.PreHeatCoil.HeatingGroup
                    End If

                    ' InitComponents runs after all components and groups are assigned. The coil
                    ' parent objects are set only after it.
                    sysMem.InitComponents()
                    ' Set the Parent Objects of the New Member Coils in the Copy.
                    sysMem.HeatingCoil.ParentObject = Me
                    sysMem.CoolingCoil.ParentObject = Me
                    ' Set the System object for the Zone.
                    sysMem.Zone.System = Me
                End If
                ' The member is added whether or not a template was copied.
                Members.Add(sysMem)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the HVAC System object to a TPD object.
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="plant"></param>
    ''' <remarks></remarks>
    Public Overrides Sub Export(doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
        ' The UK BR client gets one TPD system per member, with a separate variant for NI
        ' regulations. Every other client gets the single grouped system from ExportOther.
        If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
            If Model.RegsCountry = tpdxEnums.RegsType.NI Then ExportNIBR(doc, plant) Else ExportUKBR(doc, plant)

        Else
            ExportOther(doc, plant)
        End If
    End Sub
  Public Sub ExportUKBR(doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
    Dim sys As TPD.System
    Dim ctrlOAFlow As TPD.Controller
    Dim ctrlRghtTbl As TPD.Controller
    Dim ctrlLftTbl As TPD.Controller
    Dim ctrlRghtTbl_sens As TPD.SensorArc
    Dim ctrlLftTbl_sens As TPD.SensorArc
    Dim ctrlLftTbl_sens_ef As TPD.SensorArc
    Dim day As TPD.PlantDayType
    Dim ctrlRghtTbl_sens_ef As TPD.SensorArc

    ' Each member becomes its own TPD system. The first step copies the fresh air fan flow onto
    ' the extract fan in the member itself, so the model keeps the balanced flow after export, not
    ' only the TPD copy.
    For Each member As sysFancoilMember In Members
      member.ExtractFan.FlowRate = member.FreshAirFan.FlowRate


      ' Create the UKBR Template
      sys = plant.AddSystem()
      ' Copy the GUID of the Underlying System for Import purposes
      member.GUID = sys.GUID
      ' Set the Multiplicity of the System.
      sys.Multiplicity = member.Multiplicity
      ' Give the System a Name
      sys.Name = TypeStr & " - " & member.Zone.Name

      ' default system components required in all variations of Fancoil systems
      Dim jc1 As TPD.Junction = sys.AddJunction()
      Dim jc2 As TPD.Junction = sys.AddJunction()
      Dim jc3 As TPD.Junction = sys.AddJunction()
      Dim jc4 As TPD.Junction = sys.AddJunction()

      ' export main system components
      Dim hc As TPD.HeatingCoil = CType(member.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
      Dim cc As TPD.CoolingCoil = CType(member.CoolingCoil.Export(sys, True), TPD.CoolingCoil)
      Dim ex As TPD.Exchanger = CType(member.Exchanger.Export(sys, True), TPD.Exchanger)
      Dim fs As TPD.Fan = CType(member.FreshAirFan.Export(sys, True), TPD.Fan)
      Dim fe As TPD.Fan = CType(member.ExtractFan.Export(sys, True), TPD.Fan)
      Dim ft As TPD.Fan = CType(member.TerminalFan.Export(sys, True), TPD.Fan)
      Dim z1 As TPD.SystemZone = member.Zone.Export(sys, True)

      ' create controllers
      Dim ECon1 As TPD.Controller = sys.AddController() 'comp1
      Dim ECon2 As TPD.Controller = sys.AddController() 'comp1
      ctrlRghtTbl = sys.AddController()
      ctrlLftTbl = sys.AddController()
      ctrlOAFlow = sys.AddController()

      ' set component positions
      jc1.SetPosition(100, 110)
      jc2.SetPosition(100, 190)
      jc3.SetPosition(360, 100)
      jc4.SetPosition(360, 200)
      hc.SetPosition(480, 90)
      cc.SetPosition(440, 90)
      ex.SetPosition(160, 100)
      fs.SetPosition(240, 100)
      fe.SetPosition(240, 190)
      ft.SetPosition(520, 90)
      z1.SetPosition(630, 70)
      ECon1.SetPosition(590, 130)
      ECon2.SetPosition(560, 150)
      ctrlRghtTbl.SetPosition(150, 280)
      ctrlLftTbl.SetPosition(380, 280)
      ctrlOAFlow.SetPosition(265, 250)

      ' set duct directions
      fe.SetDirection(TPD.tpdDirection.tpdDirectionVertical)
      jc2.SetDirection(TPD.tpdDirection.tpdDirectionVertical)
      jc4.SetDirection(TPD.tpdDirection.tpdDirectionVertical)

      ' mixing of pre-heated and fresh air
      Dim d2 As TPD.Duct

      ' d2 is the duct entering the exchanger's supply side in both branches. ctrlRghtTbl
      ' therefore always senses the outside air just before the exchanger, after pre-heat when it
      ' is enabled.
      If member.PreHeatCoil.Enabled Then
        Dim PreHeatCoil As TPD.HeatingCoil = CType(member.PreHeatCoil.Export(sys, True), TPD.HeatingCoil)
        PreHeatCoil.SetPosition(130, 100)
        sys.AddDuct(jc1, 1, PreHeatCoil, 1)
        d2 = sys.AddDuct(PreHeatCoil, 1, ex, 1)
      Else
        d2 = sys.AddDuct(jc1, 1, ex, 1)
      End If


      ' UKBR template extension: recirculation PAU
      sys.AddDuct(ex, 1, fs, 1)
      sys.AddDuct(fs, 1, jc3, 1)

      ' flow paths from energy recovery PAU to AHU1 and to AHU2
      Dim d6 As TPD.Duct = sys.AddDuct(jc3, 1, cc, 1)
      Dim d7 As TPD.Duct = sys.AddDuct(cc, 1, hc, 1)
      sys.AddDuct(hc, 1, ft, 1)
      sys.AddDuct(ft, 1, z1, 1)
      Dim d8 As TPD.Duct = sys.AddDuct(z1, 1, jc4, 1)
      ' Return air from the zone splits at jc4: part recirculates into jc3, and part goes to the
      ' extract fan and the exchanger.
      sys.AddDuct(jc4, 1, jc3, 1)

      ' flow path back to PAU and from AHU to PAU extract
      sys.AddDuct(jc4, 1, fe, 1)
      ' p8 is the extract air entering the exchanger's second port. ctrlRghtTbl senses it against
      ' d2.
      Dim p8 As TPD.Duct = sys.AddDuct(fe, 1, ex, 2)
      sys.AddDuct(ex, 2, jc2, 1)

      ' extract air after passing through the heat/cool recovery
      d8.AddNode(730, 100)
      d8.AddNode(730, 210)

      ' Controller and arcs for fan A - the PAU mixing coil
      Dim caPreHeat As TPD.ControlArc = ECon1.AddControlArc(hc)
      Dim caCoolCoil As TPD.ControlArc = ECon2.AddControlArc(cc)
      ' ctrlOAFlow drives the exchanger from the two table controllers chained to it, using the
      ' Average control type set below.
      ctrlOAFlow.AddControlArc(ex)
      ctrlOAFlow.AddChainArc(ctrlRghtTbl)
      ctrlOAFlow.AddChainArc(ctrlLftTbl)

      ' thermal sensors for the recirculation PAU SA temp (heating control)
      Dim sa As TPD.SensorArc = ECon1.AddSensorArcToComponent(z1, 1)
      Dim SAref As TPD.SensorArc = ECon2.AddSensorArcToComponent(z1, 1)

      ctrlRghtTbl_sens = ctrlRghtTbl.AddSensorArc(d2)
      ctrlRghtTbl_sens_ef = ctrlRghtTbl.AddSensorArc(p8)
      ctrlLftTbl_sens = ctrlLftTbl.AddSensorArc(d7)
      ctrlLftTbl_sens_ef = ctrlLftTbl.AddSensorArc(d6)

      caPreHeat.AddNode(490, 140)
      caCoolCoil.AddNode(450, 160)
      SAref.AddNode(645, 160)
      sa.AddNode(645, 140)

      ' Controllers for the cooling and heating coils
      ECon2.Band = 1.0#
      ' ECon2 drives the cooling coil and ECon1 the heating coil, both from the zone sensor. They
      ' differ in gradient sign (1 against -1) and in preset sensor type.
      ECon2.ControlType = TPD.tpdControlType.tpdControlTypeFail
      ECon2.Gradient = 1.0#
      ECon2.Max = 1.0#
      ECon2.Min = 0.0#
      ECon2.SensorArc1 = SAref
      ECon2.SensorType = TPD.tpdSensorType.tpdSensorTypePreset
      ECon2.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetMax

      ECon1.Band = 1.0#
      ECon1.ControlType = TPD.tpdControlType.tpdControlTypeFail
      ECon1.Gradient = -1
      ECon1.Max = 1.0#
      ECon1.Min = 0.0#
      ECon1.SensorArc1 = sa
      ECon1.SensorType = TPD.tpdSensorType.tpdSensorTypePreset
      ECon1.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetHeatingLoad

      ctrlOAFlow.ControlType = TPD.tpdControlType.tpdControlTypeAverage
      ctrlRghtTbl.ControlType = TPD.tpdControlType.tpdControlTypePInjection
      ctrlRghtTbl.Setpoint = 1.0#
      ctrlRghtTbl.Band = 1.0#
      ctrlRghtTbl.Gradient = 1.0#
      ctrlRghtTbl.Max = 1.0#
      ctrlRghtTbl.Min = 0.0#
      ctrlRghtTbl.SensorArc1 = ctrlRghtTbl_sens
      ctrlRghtTbl.SensorArc2 = ctrlRghtTbl_sens_ef
      ctrlRghtTbl.SensorType = TPD.tpdSensorType.tpdSensorTypeThermal

      ctrlLftTbl.ControlType = TPD.tpdControlType.tpdControlTypePInjection
      ctrlLftTbl.Setpoint = 0.0#
      ctrlLftTbl.Band = 1.0#
      ctrlLftTbl.Gradient = 1.0#
      ctrlLftTbl.Max = 1.0#
      ctrlLftTbl.Min = 0.0#
      ctrlLftTbl.SensorArc1 = ctrlLftTbl_sens
      ctrlLftTbl.SensorArc2 = ctrlLftTbl_sens_ef
      ctrlLftTbl.SensorType = TPD.tpdSensorType.tpdSensorTypeThermal

      ' now add in the day types
      For j As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
        ' Day types are read from 1 up to the count inclusive. A controller created above but
        ' missing from this loop gets no day types.
        day = doc.EnergyCentre.GetCalendar.GetDayType(j)
        ECon2.AddDayType(day)
        ECon1.AddDayType(day)
        ctrlRghtTbl.AddDayType(day)
        ctrlLftTbl.AddDayType(day)
        ctrlOAFlow.AddDayType(day)

      Next

      ' Electronic Variable Flow on Terminal fan
      Dim ctrld As TPD.Controller = Nothing
      ' The terminal fan controller exists only when ECVAV is set. It needs its own day type loop
      ' because the shared loop above has already run.
      If ECVAV = True Then
        ctrld = sys.AddController
        ctrld.AddControlArc(ft)
        Dim sensray As TPD.SensorArc = ctrld.AddSensorArcToComponent(z1, 1)
        ctrld.Band = 1.0#
        ctrld.ControlType = TPD.tpdControlType.tpdControlTypeFail
        ctrld.Gradient = -1
        ctrld.Max = 1.0#

        ' The output of the variable flow controller is held between 0.6 and 1.0.
        ctrld.Min = 0.6

        ctrld.SensorArc1 = sensray
        ctrld.SensorType = TPD.tpdSensorType.tpdSensorTypePreset
        ctrld.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetCoolingLoad
        For j As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount
          day = doc.EnergyCentre.GetCalendar.GetDayType(j)
          ctrld.AddDayType(day)
        Next
        ctrld.SetPosition(620, 150)
      End If
    Next

  End Sub
  ' NI version is a combination of UKBR version and PreBR version
  Public Sub ExportNIBR(doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
    Dim sys As TPD.System
    Dim ctrlOAFlow As TPD.Controller
    Dim ctrlRghtTbl As TPD.Controller
    Dim ctrlLftTbl As TPD.Controller
    Dim day As TPD.PlantDayType

    ' As in ExportUKBR, each member gets its own TPD system, and the extract fan flow is set equal
    ' to the fresh air fan flow on the member itself.
    For Each member As sysFancoilMember In Members
      member.ExtractFan.FlowRate = member.FreshAirFan.FlowRate
      ' Create the UKBR Template
      sys = plant.AddSystem()
      ' Copy the GUID of the Underlying System for Import purposes
      member.GUID = sys.GUID
      ' Set the Multiplicity of the System.
      sys.Multiplicity = member.Multiplicity
      ' Give the System a Name
      sys.Name = TypeStr & " - " & member.Zone.Name

      ' default system components required in all variations of Fancoil systems
      Dim jc1 As TPD.Junction = sys.AddJunction()
      Dim jc2 As TPD.Junction = sys.AddJunction()
      Dim jc3 As TPD.Junction = sys.AddJunction()
      Dim jc4 As TPD.Junction = sys.AddJunction()

      ' export main system components
      Dim hc As TPD.HeatingCoil = CType(member.HeatingCoil.Export(sys, True), TPD.HeatingCoil)
      Dim cc As TPD.CoolingCoil = CType(member.CoolingCoil.Export(sys, True), TPD.CoolingCoil)
      Dim fs As TPD.Fan = CType(member.FreshAirFan.Export(sys, True), TPD.Fan)
      Dim ft As TPD.Fan = CType(member.TerminalFan.Export(sys, True), TPD.Fan)
      Dim z1 As TPD.SystemZone = member.Zone.Export(sys, True)

      ' Extract fan and local exchanger take vary depending on whether there is a pre-heat coil
      Dim fe As TPD.Fan = Nothing
      ' fe and ex stay Nothing when the pre-heat coil's ReferenceEnabled is True, and so do ECon4,
      ' ctrlRghtTbl, ctrlLftTbl and ctrlOAFlow below. ctrlfs is the reverse: it exists only when
      ' the flag is True. Every later use of these must stay inside a branch on the same flag, or
      ' it dereferences Nothing.
      Dim ex As TPD.Exchanger = Nothing


      ' Extract fan pressure
      If member.PreHeatCoil.ReferenceEnabled Then
        ' There's no separate extract fan so increase the pressure on the fresh air fan
        fs.Pressure += member.ExtractFan.Pressure

      Else
        ' create the exchanger and extract fan
        ex = CType(member.Exchanger.Export(sys, True), TPD.Exchanger)
        fe = CType(member.ExtractFan.Export(sys, True), TPD.Fan)
      End If

      ' set component positions
      jc1.SetPosition(100, 110)
      jc2.SetPosition(100, 190)
      jc3.SetPosition(360, 100)
      jc4.SetPosition(360, 200)
      hc.SetPosition(480, 90)
      cc.SetPosition(440, 90)
      fs.SetPosition(240, 100)
      ft.SetPosition(520, 90)
      z1.SetPosition(630, 70)
      ' Positions for ex and fe are set only when those components were created.
      If member.PreHeatCoil.ReferenceEnabled = False Then
        ex.SetPosition(160, 100)
        fe.SetPosition(240, 190)
        fe.SetDirection(TPD.tpdDirection.tpdDirectionVertical)
      End If
      jc2.SetDirection(TPD.tpdDirection.tpdDirectionVertical)
      jc4.SetDirection(TPD.tpdDirection.tpdDirectionVertical)

      ' another couple of controllers and positions for PreBR stuff
      Dim ECon1 As TPD.Controller = sys.AddController() 'comp1
      ECon1.SetPosition(590, 130)
      Dim ECon2 As TPD.Controller = sys.AddController() 'comp1
      ECon2.SetPosition(560, 150)
      Dim ECon4 As TPD.Controller = Nothing
      ctrlRghtTbl = Nothing
      ctrlLftTbl = Nothing
      ctrlOAFlow = Nothing
      If member.PreHeatCoil.ReferenceEnabled = False Then
        ECon4 = sys.AddController()
        ECon4.SetPosition(400, 160)
        ctrlRghtTbl = sys.AddController()
        ctrlRghtTbl.SetPosition(150, 280)
        ctrlLftTbl = sys.AddController()
        ctrlLftTbl.SetPosition(380, 280)
        ctrlOAFlow = sys.AddController()
        ctrlOAFlow.SetPosition(265, 250)
      End If

      ' OK, here's the differences.   First, a heating coil that serves only as a set-point device
      Dim hs As TPD.HeatingCoil = sys.AddHeatingCoil()
      hs.SetPosition(210, 100)

      ' the setpoint of the heating coil "hs" depends on whether a PreHeat coil has been included
      If member.PreHeatCoil.ReferenceEnabled Then
        ' hs is acting as a preheat coil
        hs.Setpoint.Value = 16.49 + member.Zone.LowerLimit - 17
      Else
        ' Without a pre-heat coil the setpoint is the fixed 16.49. With one, it moves by the
        ' zone's LowerLimit minus 17. For example, a LowerLimit of 19 gives 18.49, and a
        ' LowerLimit of 17 gives the same 16.49.
        hs.Setpoint.Value = 16.49
      End If

      ' next, the heating coil object is only acting as a setpoint device, so it will probably not require
      ' a heating group or fuel group or elecgroup for it's fuel-burn information
      ' BUT, need to look just in case so we still import

      Dim egp As ElecGroup
      ' The three groups are applied in the order electric, fuel, heat, each only when present on
      ' the member's heating coil.
      If member.HeatingCoil.ElecGroup IsNot Nothing Then
        egp = member.HeatingCoil.ElecGroup
        hs.SetHeatingGroup(egp.TPDObject)
      End If

      Dim fgp As FuelGroup
      If member.HeatingCoil.FuelGroup IsNot Nothing Then
        fgp = member.HeatingCoil.FuelGroup
        hs.SetHeatingGroup(fgp.TPDObject)
      End If
      Dim hgp As HeatGroup
      If member.HeatingCoil.HeatingGroup IsNot Nothing Then
        hgp = member.HeatingCoil.HeatingGroup
        hs.SetHeatingGroup(hgp.TPDObject)
      End If

      ' the duty, which is kinda irrelevant for this object is set to be zero by deafult so not exported to tpd
      ' except if we change it, so...
      hs.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariableSize


      ' if it's a pre-heat coil, 
      If member.PreHeatCoil.ReferenceEnabled Then
        ' hs always sits directly before the fresh air fan. With a pre-heat reference it takes
        ' outside air straight from jc1; otherwise it takes air after the exchanger.
        sys.AddDuct(jc1, 1, hs, 1)
      Else
        sys.AddDuct(jc1, 1, ex, 1)
        sys.AddDuct(ex, 1, hs, 1)
      End If

      ' d1 is the air leaving hs. It feeds ctrlfs's sensor in the pre-heat case and ctrlLftTbl's
      ' sensor otherwise.
      Dim d1 As TPD.Duct = sys.AddDuct(hs, 1, fs, 1)

      ' controller for speed of fresh air fan balanced flow
      Dim ctrlfs As TPD.Controller = Nothing

      ' With a pre-heat reference, the fresh air fan flow is based on zone volume air changes
      ' under its own controller ctrlfs, which takes the place of the exchanger controllers.
      If member.PreHeatCoil.ReferenceEnabled Then
        z1.FreshAir.Type = TPD.tpdSizedVariable.tpdSizedVariableConstant
        z1.FreshAir.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFromFreshAir
        fs.DesignFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableConstant
        fs.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFromACHZoneVolume
        fs.MinimumFlowRate.Type = TPD.tpdSizedVariable.tpdSizedVariableConstant
        fs.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateFromACHZoneVolume
        ctrlfs = sys.AddController()
        ctrlfs.SetPosition(250, 50)
        ctrlfs.AddControlArc(fs)
        ctrlfs.SensorArc1 = ctrlfs.AddSensorArc(d1)
        ctrlfs.Setpoint = 150
      End If

      sys.AddDuct(fs, 1, jc3, 1)
      sys.AddDuct(jc3, 1, cc, 1)
      sys.AddDuct(cc, 1, hc, 1)
      sys.AddDuct(hc, 1, ft, 1)
      sys.AddDuct(ft, 1, z1, 1)
      Dim d8 As TPD.Duct = sys.AddDuct(z1, 1, jc4, 1)
      sys.AddDuct(jc4, 1, jc3, 1)
      Dim p7 As TPD.Duct = Nothing

      ' flow path back to PAU and from AHU to PAU extract
      If member.PreHeatCoil.ReferenceEnabled Then
        ' p7 is the duct carrying extract air toward the outlet: jc4 to jc2 directly when there is
        ' no exchanger, otherwise the extract fan to the exchanger's second port. ctrlRghtTbl
        ' senses it only in the second case.
        p7 = sys.AddDuct(jc4, 1, jc2, 1)
      Else
        sys.AddDuct(jc4, 1, fe, 1)
        p7 = sys.AddDuct(fe, 1, ex, 2)
        sys.AddDuct(ex, 2, jc2, 1)
      End If


      ' extract air after passing through the heat/cool recovery
      d8.AddNode(730, 100)
      d8.AddNode(730, 210)


      ' control arcs for the heating and cooling coils
      ECon1.AddControlArc(hc).AddNode(490, 140)
      ECon2.AddControlArc(cc).AddNode(450, 160)

      If member.PreHeatCoil.ReferenceEnabled = False Then
        ' at this point, add the thermal high limit control object, that influenced ECon1
        Dim caCoolCoil2 As TPD.ControlArc = ECon4.AddChainArc(ECon2)
        ' ECon4 takes ECon2's output on port 0 and applies the Not control type. ctrlOAFlow then
        ' uses it as its switching input.
        ECon4.ControlType = TPD.tpdControlType.tpdControlTypeNot
        ECon4.Setpoint = 0.001
        ECon4.Band = 0.001
        caCoolCoil2.ControlPort = 0

        ' the exchanger controller takes the switcher object ECon4 and the two table controllers
        ' as the chain of inputs to this controller
        ctrlOAFlow.AddControlArc(ex)
        Dim chainSwitch As TPD.ControlArc = ctrlOAFlow.AddChainArc(ECon4)
        Dim chainRght As TPD.ControlArc = ctrlOAFlow.AddChainArc(ctrlRghtTbl)
        Dim chainLft As TPD.ControlArc = ctrlOAFlow.AddChainArc(ctrlLftTbl)

        ctrlOAFlow.ControlType = TPD.tpdControlType.tpdControlTypeLinearPreset
        ' ctrlOAFlow reads its chain inputs by port: 0 is the ECon4 switch, 1 the left table and 2
        ' the right table. Changing a port number swaps which input plays which role.
        chainSwitch.ControlPort = 0
        chainLft.ControlPort = 1
        chainRght.ControlPort = 2
        ctrlRghtTbl.SensorArc1 = ctrlRghtTbl.AddSensorArc(p7)
        Call tpdxMisc.SetupASCtrl(ctrlRghtTbl, tpdxEnums.CtrlSetup.AlwaysReturnOne, 0, 0)
        ctrlLftTbl.SensorArc1 = ctrlLftTbl.AddSensorArc(d1)
        ' This branch runs only without a pre-heat coil, so the hs.Setpoint.Value passed here is
        ' always 16.49. It must be read after hs's setpoint is assigned above.
        Call tpdxMisc.SetupASCtrl(ctrlLftTbl, tpdxEnums.CtrlSetup.TempHighZero, hs.Setpoint.Value, 1)
        ex.Flags = ex.Flags Or 1
      End If
      ' thermal sensors for the recirculation PAU SA temp (cooling control)
      Dim SAref As TPD.SensorArc = ECon2.AddSensorArcToComponent(z1, 1)
      ' ECon2 and ECon1 get sensor arcs on the zone whichever branch ran. Cooling is set up as
      ' ThermUL and heating as ThermLL.
      SAref.AddNode(645, 160)
      ECon2.SensorArc1 = SAref
      Call tpdxMisc.SetupASCtrl(ECon2, tpdxEnums.CtrlSetup.ThermUL, 0, 1.0#)
      ' thermal sensors for the recirculation PAU SA temp (heating control)
      Dim sa As TPD.SensorArc = ECon1.AddSensorArcToComponent(z1, 1)
      sa.AddNode(645, 140)
      ECon1.SensorArc1 = sa
      Call tpdxMisc.SetupASCtrl(ECon1, tpdxEnums.CtrlSetup.ThermLL, 0, 1.0#)

      ' now add in the day types
      For j As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
        day = plant.GetEnergyCentre.GetCalendar.GetDayType(j)
        ECon2.AddDayType(day)
        ECon1.AddDayType(day)
        ' The day type loop follows the same flag the controllers were created with: ctrlfs in one
        ' case, and the table, exchanger and switch controllers in the other.
        If member.PreHeatCoil.ReferenceEnabled Then
          ctrlfs.AddDayType(day)
        Else
          ctrlRghtTbl.AddDayType(day)
          ctrlLftTbl.AddDayType(day)
          ctrlOAFlow.AddDayType(day)
          ECon4.AddDayType(day)
        End If
      Next

      ' Electronic Variable Flow on Terminal fan
      Dim ctrld As TPD.Controller = Nothing
      If ECVAV = True Then
        ctrld = sys.AddController
        ctrld.SetPosition(620, 150)
        ctrld.AddControlArc(ft)
        ctrld.SensorArc1 = ctrld.AddSensorArcToComponent(z1, 1)
        ' Here the terminal fan controller is set up through SetupASCtrl with 0.6 and 0.5, instead
        ' of the explicit settings ExportUKBR uses.
        Call tpdxMisc.SetupASCtrl(ctrld, tpdxEnums.CtrlSetup.ThermBothL, 0.6, 0.5)

        For j As Integer = 1 To plant.GetEnergyCentre.GetCalendar.GetDayTypeCount
          day = plant.GetEnergyCentre.GetCalendar.GetDayType(j)
          ctrld.AddDayType(day)
        Next
      End If
    Next
  End Sub
  ''' <summary>
  ''' Builds one TPD system for the whole fan coil system, with a component group repeated once per
  ''' member. The exchanger, ducts and pre-heat coil come from the first member only.
  ''' </summary>
  Public Sub ExportOther(doc As TPD.TPDDoc, ByVal plant As TPD.PlantRoom)
      ' Create the System Object
      Dim sys As TPD.System = plant.AddSystem()
      ' The system-level GUID is set here, rather than each member's GUID as in the per-member
      ' exports. Members(0) below requires at least one member; an empty collection throws.
      GUID = sys.GUID
      ' Note the System object will be bespoke and not sub-typed within the TPD
      sys.Name = TypeStr & " - " & Name
      ' Exchangers, Valves, and Duct arcs cannot be grouped.
      Dim exMemFirst As sysFancoilMember = Members(0)
      Dim jc1 As TPD.Junction = sys.AddJunction()
      Dim jc2 As TPD.Junction = sys.AddJunction()
      Dim ex As TPD.Exchanger = exMemFirst.Exchanger.Export(sys, True)
      Dim fn As TPD.Fan = sys.AddFan()
      Dim fs As TPD.Fan = sys.AddFan()
      Dim z1 As TPD.SystemZone = sys.AddSystemZone()
      Dim caFan As TPD.Controller = sys.AddController
      Dim caSfan As TPD.Controller = sys.AddController
      Dim caMFan As TPD.Controller = sys.AddController
      jc1.SetPosition(100, 110)
      jc2.SetPosition(100, 190)
      ex.SetPosition(160, 100)
      fn.SetPosition(240, 100)
      fs.SetPosition(240, 190)
      z1.SetPosition(380, 80)
      caFan.SetPosition(150, 280)
      caSfan.SetPosition(380, 280)
      caMFan.SetPosition(265, 250)

      ' Duct direction
      fs.SetDirection(TPD.tpdDirection.tpdDirectionVertical)
      jc2.SetDirection(TPD.tpdDirection.tpdDirectionVertical)

      ' Export Components
      Dim pHeatCoil As TPD.HeatingCoil = Nothing
      Dim d2 As TPD.Duct
      ' Whether the pre-heat coil exists depends on the first member alone. The same flag decides
      ' below whether cMems gets a seventh entry.
      If exMemFirst.PreHeatCoil.Enabled Then
        ' Export the Pre-Heat Coil and add Ducts
        pHeatCoil = exMemFirst.PreHeatCoil.Export(sys, True)
        pHeatCoil.SetPosition(130, 100)
        sys.AddDuct(jc1, 1, pHeatCoil, 1)
        d2 = sys.AddDuct(pHeatCoil, 1, ex, 1)
      Else
        d2 = sys.AddDuct(jc1, 1, ex, 1)
      End If
      sys.AddDuct(ex, 1, fn, 1)
      sys.AddDuct(fn, 1, z1, 1)
      Dim ds As TPD.Duct = sys.AddDuct(z1, 1, fs, 1)
      Dim d5 As TPD.Duct = sys.AddDuct(fs, 1, ex, 2)
      sys.AddDuct(ex, 2, jc2, 1)
      ' Extract Air after passing through the heat/cool recovery
      ds.AddNode(470, 110)
      ds.AddNode(470, 210)

      ' Controller and Arcs
      caMFan.AddControlArc(ex)
      caMFan.AddChainArc(caFan)
      caMFan.AddChainArc(caSfan)
      ' caFan compares the air entering the exchanger (d2) with the extract air returning to it
      ' (d5). caSfan senses the zone.
      Dim ssOA As TPD.SensorArc = caFan.AddSensorArc(d2)
      Dim ssRet As TPD.SensorArc = caFan.AddSensorArc(d5)
      Dim ssSA As TPD.SensorArc = caSfan.AddSensorArcToComponent(z1, 1)
      caMFan.ControlType = TPD.tpdControlType.tpdControlTypeAverage
      caFan.ControlType = TPD.tpdControlType.tpdControlTypePInjection
      caFan.Setpoint = 1.0#
      caFan.Band = 1.0#
      caFan.Gradient = 1.0#
      caFan.Max = 1.0#
      caFan.Min = 0.0#
      caFan.SensorArc1 = ssOA
      caFan.SensorArc2 = ssRet
      caFan.SensorType = TPD.tpdSensorType.tpdSensorTypeThermal
      caSfan.Band = 1.0#
      caSfan.ControlType = TPD.tpdControlType.tpdControlTypeFail
      caSfan.Gradient = -1
      caSfan.Max = 1.0#
      caSfan.Min = 0.0#
      caSfan.SensorArc1 = ssSA
      caSfan.SensorType = TPD.tpdSensorType.tpdSensorTypePreset
      caSfan.SensorPresetType = TPD.tpdSensorPresetType.tpdSensorPresetMax
      caSfan.Setpoint = -1

      ' Add Day Types
      Dim dayType As TPD.PlantDayType
      ' Every controller in cMems2 needs to be in this loop to receive the calendar's day types.
      For iDay As Integer = 1 To doc.EnergyCentre.GetCalendar.GetDayTypeCount()
        dayType = doc.EnergyCentre.GetCalendar.GetDayType(iDay)
        caFan.AddDayType(dayType)
        caSfan.AddDayType(dayType)
        caMFan.AddDayType(dayType)
      Next

      ' Add the System components
      Dim cIndx As Int16 = 6
      ' The order of cMems (junctions, exchanger, fans, zone) must not change, because the member
      ' loop below finds each member's fans and zone by their position in this list.
      Dim cMems(5) As TPD.SystemComponent
      cMems(0) = CType(jc1, TPD.SystemComponent)
      cMems(1) = CType(jc2, TPD.SystemComponent)
      cMems(2) = CType(ex, TPD.SystemComponent)
      cMems(3) = CType(fn, TPD.SystemComponent)
      cMems(4) = CType(fs, TPD.SystemComponent)
      cMems(5) = CType(z1, TPD.SystemComponent)
      ' The pre-heat coil is appended last and cIndx grows to 7 with it, so the first six
      ' positions, and the offsets used per member, stay fixed.
      If exMemFirst.PreHeatCoil.Enabled Then
        ReDim Preserve cMems(cIndx)
        cMems(cIndx) = CType(pHeatCoil, TPD.SystemComponent)
        cIndx += 1
      End If
      Dim cMems2(2) As TPD.Controller
      cMems2(0) = caFan
      cMems2(1) = caSfan
      cMems2(2) = caMFan
      Dim grp As TPD.ComponentGroup = sys.AddGroup(cMems, cMems2)
      ' The group is repeated once per member, which is why member components are indexed in
      ' blocks of cIndx.
      grp.SetMultiplicity(Members.Count)

      ' Loop through members
      Dim mFan As TPD.Fan
      Dim mFanE As TPD.Fan
      Dim mZone As TPD.SystemZone
      For Each mem As sysFancoilMember In Members

        mem.ExtractFan.FlowRate = mem.FreshAirFan.FlowRate

        ' Export Multiple Instances
        mFan = CType(mem.FreshAirFan.Export(grp.GetComponent((Members.IndexOf(mem) * cIndx) + 4), False), TPD.Fan)
        ' The GetComponent offsets depend on the order of cMems and on cIndx being the number of
        ' components per member. With a pre-heat coil cIndx is 7, so for the member at index 1 the
        ' fresh air fan, extract fan and zone are read from components 11, 12 and 13. Without one
        ' cIndx is 6, giving 10, 11 and 12.
        mFanE = CType(mem.ExtractFan.Export(grp.GetComponent((Members.IndexOf(mem) * cIndx) + 5), False), TPD.Fan)
        mZone = mem.Zone.Export(grp.GetComponent((Members.IndexOf(mem) * cIndx) + 6), False)
        ' Each member's terminal fan and both coils are exported together as one fan coil unit
        ' inside that member's zone.
        Dim fCoilUnit As TPD.FanCoilUnit = New compFanCoilUnit(mem, mem.TerminalFan, mem.HeatingCoil, mem.CoolingCoil, tpdxEnums.ZoneCompPositionType.Terminal, False).Export(mZone, True)

        ' Set speed control method
        If ECVAV = True Then
          fCoilUnit.ControlMethod = TPD.tpdFancoilControlMethod.tpdFancoilVariable
        Else
          fCoilUnit.ControlMethod = TPD.tpdFancoilControlMethod.tpdFancoilFixed
        End If
        ' For a sized terminal fan, the flow is sized from the fan's DeltaT for both values, with
        ' the coils' design conditions added when present. Otherwise the fan's fixed flow rate is
        ' used.
        If mem.TerminalFan.FanType = tpdxEnums.FanType.Sized Then
          ' If sized then use Delta T and Design Conditions method of sizing for the main Fan
          mZone.FlowRate.Method = TPD.tpdSizeFlowMethod.tpdSizeFlowFromDeltaT
          mZone.FlowRate.SizeValue1 = mem.TerminalFan.SizingDeltaT
          mZone.FlowRate.SizeValue2 = mem.TerminalFan.SizingDeltaT
          ' add any sizing conditions from the sub-group heating and cooling coils
          If mem.HeatingCoil.DesignCondition IsNot Nothing Then fCoilUnit.DesignFlowRate.AddDesignCondition(mem.HeatingCoil.DesignCondition.TPDObject)
          If mem.CoolingCoil.DesignCondition IsNot Nothing Then fCoilUnit.DesignFlowRate.AddDesignCondition(mem.CoolingCoil.DesignCondition.TPDObject)
        Else
          fCoilUnit.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateFromFlowRate
          fCoilUnit.DesignFlowRate.Value = mem.TerminalFan.FlowRate
        End If

        ' Set fresh air fan flow
        If mem.FreshAirFan.FanType = tpdxEnums.FanType.Sized Then
          ' Sized fresh air fans leave both the supply and extract fans to be sized, and base the
          ' unit's minimum flow on zone air changes. Otherwise the fresh air fan's flow rate
          ' becomes the unit's minimum flow.
          mFan.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateToBeSized
          mFanE.DesignFlowType = TPD.tpdFlowRateType.tpdFlowRateToBeSized
          fCoilUnit.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateFromACHZoneVolume
        Else
          fCoilUnit.MinimumFlowType = TPD.tpdFlowRateType.tpdFlowRateFromFlowRate
          fCoilUnit.MinimumFlowRate.Value = mem.FreshAirFan.FlowRate
        End If

        ' Set the Multiplicity
        sys.Multiplicity = mem.Multiplicity

      Next

    End Sub

    ''' <summary>
    ''' Clone a system - all components are cloned and a whole new object produced.
    ''' </summary>
    ''' <param name="zoneLookup">The new Zones that were produced as part of the job clone.</param>
    ''' <returns>A Clone of the current system.</returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone(ByVal zoneLookup As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        ' Create a new System object
        Dim cloneSys As New sysFancoil()
        ' Assign values to the clone from the current system.
        cloneSys.Description = Description
        cloneSys.Multiplicity = Multiplicity
        cloneSys.Name = Name
        ' The clone keeps this system's GUID.
        cloneSys.GUID = GUID
        cloneSys.ExcludeFromExport = ExcludeFromExport
        ' Additional Item for Fancoil
        cloneSys.ECVAV = ECVAV
        ' Copy the Zones collection
        Dim newZones As New Collection(Of Zone)()
        For Each z As Zone In Zones
            ' Every zone of this system must be in zoneLookup under its GUID, otherwise the
            ' dictionary lookup throws KeyNotFoundException.
            newZones.Add(zoneLookup(z.GUID))
        Next
        ' Assigning Zones runs the setter, which gives cloneSys one default member per zone. The
        ' loop below then replaces those members' components with clones of this system's members.
        cloneSys.Zones = newZones
        ' Clone the Member Properties
        For Each member As sysFancoilMember In cloneSys.Members
            ' Clone each of the member values to the corresponding cloned zone member.
            Dim mems As sysFancoilMember = FindMemberByGUID(member.Zone.GUID)
            ' The source member is looked up by the cloned zone's GUID, while zoneLookup is keyed
            ' by the original zone's GUID.
            member.Description = mems.Description
            ' Unlike AddZone, which passes Nothing, these component clones are given the dcs and
            ' grps maps.
            member.ExtractFan = CType(mems.ExtractFan.Clone(cloneSys, Nothing, dcs, grps), compFan)
            member.FreshAirFan = CType(mems.FreshAirFan.Clone(cloneSys, Nothing, dcs, grps), compFan)
            member.TerminalFan = CType(mems.TerminalFan.Clone(cloneSys, Nothing, dcs, grps), compFan)
            member.HeatingCoil = CType(mems.HeatingCoil.Clone(cloneSys, Nothing, dcs, grps), compHeatCoil)
            member.CoolingCoil = CType(mems.CoolingCoil.Clone(cloneSys, Nothing, dcs, grps), compCoolCoil)
            member.Exchanger = CType(mems.Exchanger.Clone(cloneSys, Nothing, dcs, grps), compExchanger)
            member.PreHeatCoil = CType(mems.PreHeatCoil.Clone(cloneSys, Nothing, dcs, grps), compPreHeat)
            ' Initialise the Components
            member.InitComponents()
            ' Reset the Parent Objects of the Clone Coils.
            member.HeatingCoil.ParentObject = cloneSys
            member.CoolingCoil.ParentObject = cloneSys
            ' Set the System object for the Zone.
            member.Zone.System = cloneSys
        Next
        If RegsObject IsNot Nothing Then cloneSys.RegsObject = Me.RegsObject.Clone
        Return cloneSys
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        'Based on HP system - sysFancoil should have same properties.
        Try
            ' The first member stands for all members. With an empty Members this line throws, and
            ' the Catch falls back to the base implementation.
            Dim m As sysFancoilMember = Members(0)
            ' Supply Fan
            Me.PropertyTransferStore.SupplyFanSet = True
            Me.PropertyTransferStore.SupplyFanSFP = m.FreshAirFan.SFP
            Me.PropertyTransferStore.SupplyFanHeatGain = m.FreshAirFan.HeatGainFactor

            ' Extract Fan
            Me.PropertyTransferStore.ExtractFanSet = True
            Me.PropertyTransferStore.ExtractFanSFP = m.ExtractFan.SFP
            Me.PropertyTransferStore.ExtractFanHeatGain = m.ExtractFan.HeatGainFactor

            ' Exchanger
            Me.PropertyTransferStore.ExchangerSet = True
            Me.PropertyTransferStore.ExchangerSensEff = m.Exchanger.SensibleEfficiency
            Me.PropertyTransferStore.ExchangerLateEff = m.Exchanger.LatentEfficiency

            ' Fan Coil Fan
            Me.PropertyTransferStore.TerminalFanSet = True
            ' Only the flow figure that matches the fan type is stored. A sized fan stores none,
            ' so a sized flow rate is never transferred.
            If m.TerminalFan.FanType = tpdxEnums.FanType.AirChangesPerHour Then
                Me.PropertyTransferStore.TerminalFanFlowRateACH = m.TerminalFan.FlowRateACH
            ElseIf m.TerminalFan.FanType = tpdxEnums.FanType.LitrePerSecPerMetreSq Then
                Me.PropertyTransferStore.TerminalFanFlowPerArea = m.TerminalFan.FlowRatePerMetreSq
            ElseIf m.TerminalFan.FanType <> tpdxEnums.FanType.Sized Then
                'We don't overwrite flow Rate if sized.
                Me.PropertyTransferStore.TerminalFanFlowRate = m.TerminalFan.FlowRate
            End If
            Me.PropertyTransferStore.TerminalFanSFP = m.TerminalFan.SFP
            Me.PropertyTransferStore.TerminalFanHeatGain = m.TerminalFan.HeatGainFactor
            Me.PropertyTransferStore.TerminalFanFlowSizeType = m.TerminalFan.FanType

            ' If for UKBR Studio then amend this
            If LaunchClient = TPDx.tpdxEnums.LaunchClientType.UKBRStudio Then Me.PropertyTransferStore.AmendForUKBR()
        Catch
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub

    Public Overrides Sub ApplyPropertyTransferStore()
        Dim ts As PropertyTransferStore
        Try
            ' Each section is written to every member only when its Set flag is True.
            ts = Me.PropertyTransferStore
            If ts.SupplyFanSet = True Then
                For Each m As sysFancoilMember In Members
                    m.FreshAirFan.SFP = ts.SupplyFanSFP
                    m.FreshAirFan.HeatGainFactor = ts.SupplyFanHeatGain
                Next
            End If
            If ts.ExtractFanSet = True Then
                For Each m As sysFancoilMember In Members
                    m.ExtractFan.SFP = ts.ExtractFanSFP
                    m.ExtractFan.HeatGainFactor = ts.ExtractFanHeatGain
                Next
            End If
            If ts.ExchangerSet = True Then
                For Each m As sysFancoilMember In Members
                    m.Exchanger.SensibleEfficiency = ts.ExchangerSensEff
                    m.Exchanger.LatentEfficiency = ts.ExchangerLateEff
                Next
            End If
            If ts.TerminalFanSet = True Then
                For Each m As sysFancoilMember In Members
                    m.TerminalFan.SFP = ts.TerminalFanSFP
                    ' A stored flow of exactly 0 is skipped, leaving the member's own value
                    ' unchanged.
                    If ts.TerminalFanFlowRateACH <> 0 Then m.TerminalFan.FlowRateACH = ts.TerminalFanFlowRateACH
                    If ts.TerminalFanFlowRate <> 0 Then m.TerminalFan.FlowRate = ts.TerminalFanFlowRate
                    If ts.TerminalFanFlowPerArea <> 0 Then m.TerminalFan.FlowRatePerMetreSq = ts.TerminalFanFlowPerArea
                    m.TerminalFan.HeatGainFactor = ts.TerminalFanHeatGain
                    ' The fan type is assigned after the flow values.
                    m.TerminalFan.FanType = ts.TerminalFanFlowSizeType
                Next
            End If
        Catch ex As Exception
            ' Any exception hands over to the base implementation, and members already updated
            ' keep their new values.
            MyBase.ApplyPropertyTransferStore()
        End Try
    End Sub


    ''' <summary>
    ''' Serialise the system object to/from the sql database.
    ''' </summary>
    ''' <param name="node">The xml node to serialise.</param>
    ''' <remarks></remarks>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' ECVAV is read or written after the base fields. When reading into the class, components
        ' are initialised only once all fields are loaded.
        MyBase.Serialise(node)
        node.Serialise("ECVAV", ECVAVField)
        If node.Type = XmlWrapper.WRType.Read Then
            ' Need to call subsequent to this the initialisation of components and generation of groups 
            Me.InitComponents()
        End If
    End Sub

End Class
