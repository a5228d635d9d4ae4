''' <summary>
''' Reads the active TPD document's energy centre and builds a tree of CompGroup objects in
''' ComponentGroups, with one group per plant room. InitialiseModel walks each plant room twice:
''' first the flattened plant components, from which it takes refrigerant groups with their DX coils
''' and heat pumps, plus boilers; then the flattened system components, from which it takes
''' exchangers and the chilled beams inside system zones. FillPlantCompCol and FillSystemCompCol do
''' the recursive flattening. RetrieveDicTBDZoneValues is called at most once per InitialiseModel
''' call, when the first chilled beam appears, to load zone limits and radiant proportions from the
''' linked TBD files. The public Has* flags record which kinds of item the last InitialiseModel call
''' found, so callers should read them and ComponentGroups only after that call.
''' </summary>
Public Class Model

#Region "Properties & Variables"
    ''' <summary>
    ''' Cleared at the start of each InitialiseModel call that has an active document; only
    ''' ComponentGroups is filled by the code here.
    ''' </summary>
    Public Property Components As New Collections.ObjectModel.Collection(Of Comp)
    ''' <summary>
    ''' Top-level plant-room groups, in the order the energy centre reports its plant rooms; nested
    ''' groups and components hang off their PlantSide, SystemSide and Group collections.
    ''' </summary>
    Public Property ComponentGroups As New Collections.ObjectModel.Collection(Of CompGroup)
    ''' <summary>
    ''' Supplies localised message text, such as the message thrown when a plant room has no
    ''' simulation data.
    ''' </summary>
    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Each Has* flag is True only if the last InitialiseModel call met at least one such item; all
    ''' are reset to False at the start of every call, even when no document is open.
    ''' </summary>
    Public HasPlantRooms As Boolean = False
    Public HasHeatPumps As Boolean = False
    Public HasDXCoils As Boolean = False
    Public HasBoilers As Boolean = False
    Public HasExchangers As Boolean = False
    Public HasChilledBeams As Boolean = False
#End Region

#Region "Subs & Functions"
    ''' <summary>
    ''' Rebuilds ComponentGroups from the active document, replacing earlier results, and throws
    ''' ApplicationException when a plant room lacks simulation data.
    ''' </summary>
    Public Sub InitialiseModel()
        HasPlantRooms = False
        HasHeatPumps = False
        HasDXCoils = False
        HasBoilers = False
        HasExchangers = False
        HasChilledBeams = False

        ' The flags are reset before this early exit but the collections are cleared after it, so
        ' with no document all flags read False while ComponentGroups keeps whatever the previous
        ' call built.
        If (tpdiGlobals.tpdActiveDoc Is Nothing) Then
            Exit Sub
        End If

        ' Clearing first makes a repeat call a refresh rather than an append of duplicate groups.
        ComponentGroups.Clear() 'Clear CompList before Initialisation or Refresh
        Components.Clear() 'Clear CompList before Initialisation or Refresh

        Dim tpdEnergyCentre As TPD.EnergyCentre = tpdiGlobals.tpdActiveDoc.EnergyCentre
        ' Starts empty and is replaced by the loaded TBD zone data only when the first chilled
        ' beam is found; it is then shared by all later plant rooms in this call.
        Dim TBDZoneDic As New Dictionary(Of String, TBDZoneValue)
        ' TPD collections are 1-based here, so a count of 0 skips the loop and leaves
        ' HasPlantRooms False.
        For iPlantRoom = 1 To tpdEnergyCentre.GetPlantRoomCount()

            HasPlantRooms = True
            Dim tpdPlantRoom As TPD.PlantRoom = tpdEnergyCentre.GetPlantRoom(iPlantRoom)

            Dim PlantCompCol As New Collections.ObjectModel.Collection(Of TPD.PlantComponent)

            ' Throwing here leaves earlier plant rooms already in ComponentGroups and some flags
            ' possibly set, so a caller that catches it sees a partial model.
            If tpdPlantRoom.GetSimulationData = 0 Then
                Throw New ApplicationException(rm.GetString("STR_NoSimulationDataFound"))
            End If

            ' Flattens nested plant component groups so that the loop below sees every component
            ' at any depth, with each group listed before its members.
            For iPlantComp As Integer = 1 To tpdPlantRoom.GetComponentCount
                FillPlantCompCol(tpdPlantRoom.GetComponent(iPlantComp), PlantCompCol)
            Next

            Dim PlantGroup As New CompGroup
            PlantGroup.Name = tpdPlantRoom.Name
            ' Plant-room groups get an empty GUID; all other groups use their TPD object's GUID.
            PlantGroup.GUID = ""
            PlantGroup.TPDObjectPointer = tpdPlantRoom
            PlantGroup.Type = ComponentType.plantRoom
            ComponentGroups.Add(PlantGroup)

            ' Only refrigerant groups, boiler plants and multi-boilers are mapped; any other plant
            ' component type is ignored.
            For Each PlantComp As TPD.PlantComponent In PlantCompCol

                ' A refrigerant group becomes a sub-group on the plant room's PlantSide, with its
                ' DX coils on its own SystemSide and the heat pump it feeds on its own PlantSide.
                If TypeOf (PlantComp) Is TPD.RefrigerantGroup Then 'Refrigerant
                    Dim tpdRG As TPD.RefrigerantGroup = PlantComp

                    Dim PlantSubGroup As New CompGroup

                    PlantSubGroup.Name = tpdRG.Name
                    PlantSubGroup.GUID = tpdRG.GUID
                    PlantSubGroup.TPDObjectPointer = tpdRG
                    PlantSubGroup.Type = ComponentType.refrigerantGroup
                    PlantGroup.PlantSide.Add(PlantSubGroup)
                    For iRGC = 1 To tpdRG.GetComponentCount()
                        Dim tpdSysComp As TPD.SystemComponent = tpdRG.GetComponent(iRGC)
                        ' DXCoilUnit is tested before DXCoil, so an object matching both is mapped
                        ' as a dxCoilUnit.
                        If TypeOf (tpdSysComp) Is TPD.DXCoilUnit Then
                            HasDXCoils = True
                            Dim tpdDXCU As TPD.DXCoilUnit = tpdSysComp
                            Dim DXCoilComp As New DXCoilComp
                            ' Appends the first zone load's name to tell identical units apart,
                            ' e.g. unit "DX1" serving zone load "Office" becomes "DX1 (Office)".
                            If tpdDXCU.GetZone() IsNot Nothing AndAlso tpdDXCU.GetZone().GetZoneLoadCount > 0 Then
                                DXCoilComp.Name = tpdDXCU.Name & " (" & tpdDXCU.GetZone().GetZoneLoad(1).Name & ")"
                            Else
                                DXCoilComp.Name = tpdDXCU.Name
                            End If
                            DXCoilComp.GUID = tpdDXCU.GUID
                            DXCoilComp.TPDObjectPointer = tpdDXCU
                            DXCoilComp.Type = ComponentType.dxCoilUnit
                            ' Only the cooling duty's sizing type is checked, and heating capacity
                            ' follows the same branch. Sized values are divided by 1000 (12500
                            ' becomes 12.5), and unsized duties (None or Size) are marked with -1.
                            Select Case tpdDXCU.CoolingDuty.Type
                                Case TPD.tpdSizedVariable.tpdSizedVariableValue,
                                     TPD.tpdSizedVariable.tpdSizedVariableSizeDone
                                    DXCoilComp.CoolingCapacity = tpdDXCU.CoolingDuty.Value / 1000
                                    DXCoilComp.HeatingCapacity = tpdDXCU.HeatingDuty.Value / 1000
                                Case TPD.tpdSizedVariable.tpdSizedVariableNone
                                    DXCoilComp.CoolingCapacity = -1
                                    DXCoilComp.HeatingCapacity = -1
                                Case TPD.tpdSizedVariable.tpdSizedVariableSize
                                    DXCoilComp.CoolingCapacity = -1
                                    DXCoilComp.HeatingCapacity = -1
                            End Select
                            DXCoilComp.AppliedUnit = tpdDXCU.ProductName
                            PlantSubGroup.SystemSide.Add(DXCoilComp)
                        ElseIf TypeOf (tpdSysComp) Is TPD.DXCoil Then
                            HasDXCoils = True
                            Dim tpdDXC As TPD.DXCoil = tpdSysComp
                            Dim DXCoilComp As New DXCoilComp
                            DXCoilComp.Name = tpdDXC.Name
                            DXCoilComp.GUID = tpdDXC.GUID
                            DXCoilComp.TPDObjectPointer = tpdDXC
                            DXCoilComp.Type = ComponentType.dxCoil
                            Select Case tpdDXC.CoolingDuty.Type
                                Case TPD.tpdSizedVariable.tpdSizedVariableValue,
                                     TPD.tpdSizedVariable.tpdSizedVariableSizeDone
                                    DXCoilComp.CoolingCapacity = tpdDXC.CoolingDuty.Value / 1000
                                    DXCoilComp.HeatingCapacity = tpdDXC.HeatingDuty.Value / 1000
                                Case TPD.tpdSizedVariable.tpdSizedVariableNone
                                    DXCoilComp.CoolingCapacity = -1
                                    DXCoilComp.HeatingCapacity = -1
                                Case TPD.tpdSizedVariable.tpdSizedVariableSize
                                    DXCoilComp.CoolingCapacity = -1
                                    DXCoilComp.HeatingCapacity = -1
                            End Select
                            DXCoilComp.AppliedUnit = tpdDXC.ProductName
                            PlantSubGroup.SystemSide.Add(DXCoilComp)
                        End If
                    Next
                    ' Only the first pipe on the first output port is followed, and only the
                    ' component directly downstream of it is examined for a heat pump.
                    Dim tpdPipe As TPD.Pipe = tpdRG.GetOutputPipe(1, 1)
                    If tpdPipe IsNot Nothing Then
                        Dim tpdPC As TPD.PlantComponent = tpdPipe.GetDownstreamComponent
                        ' AirSourceHeatPump is tested before the general HeatPump type, so an
                        ' object matching both is typed as air source.
                        If TypeOf (tpdPC) Is TPD.AirSourceHeatPump Then
                            HasHeatPumps = True
                            Dim tpdASHPComp As TPD.AirSourceHeatPump = tpdPC
                            Dim ASHPComp As New HeatPumpComp
                            ASHPComp.Name = tpdASHPComp.Name
                            ASHPComp.GUID = tpdASHPComp.GUID
                            ASHPComp.TPDObjectPointer = tpdASHPComp
                            ASHPComp.Type = ComponentType.airSourceHeatPump
                            Select Case tpdASHPComp.CoolingCapacity.Type
                                Case TPD.tpdSizedVariable.tpdSizedVariableValue,
                                     TPD.tpdSizedVariable.tpdSizedVariableSizeDone
                                    ASHPComp.CoolingCapacity = tpdASHPComp.CoolingCapacity.Value / 1000
                                    ASHPComp.HeatingCapacity = tpdASHPComp.HeatingCapacity.Value / 1000
                                Case TPD.tpdSizedVariable.tpdSizedVariableNone
                                    ASHPComp.CoolingCapacity = -1
                                    ASHPComp.HeatingCapacity = -1
                                Case TPD.tpdSizedVariable.tpdSizedVariableSize
                                    ASHPComp.CoolingCapacity = -1
                                    ASHPComp.HeatingCapacity = -1
                            End Select
                            ' Centrifugal and VSD chiller types are folded into the electric type,
                            ' so consumers of Method see only the remaining heat pump types.
                            ASHPComp.Method = tpdASHPComp.Type
                            If ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpCentrifugalChiller Then ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpElectric
                            If ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpVSDChiller Then ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpElectric
                            ' Counts every component in the refrigerant group, not only the DX
                            ' coils mapped above.
                            ASHPComp.AttachedUnits = tpdRG.GetComponentCount()
                            ASHPComp.AppliedUnit = tpdASHPComp.ProductName
                            PlantSubGroup.PlantSide.Add(ASHPComp)
                        ElseIf TypeOf (tpdPC) Is TPD.HeatPump Then
                            HasHeatPumps = True
                            Dim tpdASHPComp As TPD.HeatPump = tpdPC
                            Dim ASHPComp As New HeatPumpComp
                            ASHPComp.Name = tpdASHPComp.Name
                            ASHPComp.GUID = tpdASHPComp.GUID
                            ASHPComp.TPDObjectPointer = tpdASHPComp
                            ASHPComp.Type = ComponentType.waterSourceHeatPump
                            Select Case tpdASHPComp.CoolingCapacity.Type
                                Case TPD.tpdSizedVariable.tpdSizedVariableValue,
                                     TPD.tpdSizedVariable.tpdSizedVariableSizeDone
                                    ASHPComp.CoolingCapacity = tpdASHPComp.CoolingCapacity.Value / 1000
                                    ASHPComp.HeatingCapacity = tpdASHPComp.HeatingCapacity.Value / 1000
                                Case TPD.tpdSizedVariable.tpdSizedVariableNone
                                    ASHPComp.CoolingCapacity = -1
                                    ASHPComp.HeatingCapacity = -1
                                Case TPD.tpdSizedVariable.tpdSizedVariableSize
                                    ASHPComp.CoolingCapacity = -1
                                    ASHPComp.HeatingCapacity = -1
                            End Select
                            ASHPComp.Method = tpdASHPComp.Type
                            If ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpCentrifugalChiller Then ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpElectric
                            If ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpVSDChiller Then ASHPComp.Method = TPD.tpdHeatPumpType.tpdHeatPumpElectric
                            ASHPComp.AttachedUnits = tpdRG.GetComponentCount()
                            ASHPComp.AppliedUnit = tpdASHPComp.ProductName
                            PlantSubGroup.PlantSide.Add(ASHPComp)
                        End If
                    End If
                ElseIf TypeOf (PlantComp) Is TPD.BoilerPlant Then 'Takes care of BoilerPlant (not refrigerant), but maybe fan coils or whatever can be downstream
                    ' Boilers are attached directly to the plant room's PlantSide with no capacity
                    ' values; a multi-boiler follows the same shape with a different Type.
                    HasBoilers = True
                    Dim tpdBoilerPlant As TPD.BoilerPlant = PlantComp

                    Dim BoilerComp As New BoilerComp
                    BoilerComp.Name = tpdBoilerPlant.Name
                    BoilerComp.GUID = tpdBoilerPlant.GUID
                    BoilerComp.TPDObjectPointer = tpdBoilerPlant
                    BoilerComp.Type = ComponentType.singleBoiler
                    BoilerComp.AppliedUnit = tpdBoilerPlant.ProductName
                    PlantGroup.PlantSide.Add(BoilerComp)
                ElseIf TypeOf (PlantComp) Is TPD.MultiBoiler Then 'Takes care of Multiboiler (not refrigerant), but maybe fan coils or whatever can be downstream
                    HasBoilers = True
                    Dim tpdMultiBoilerPlant As TPD.MultiBoiler = PlantComp

                    Dim BoilerComp As New BoilerComp
                    BoilerComp.Name = tpdMultiBoilerPlant.Name
                    BoilerComp.GUID = tpdMultiBoilerPlant.GUID
                    BoilerComp.TPDObjectPointer = tpdMultiBoilerPlant
                    BoilerComp.Type = ComponentType.multiBoiler
                    BoilerComp.AppliedUnit = tpdMultiBoilerPlant.ProductName
                    PlantGroup.PlantSide.Add(BoilerComp)
                End If
            Next

            ' System components are flattened per plant room in the same way as plant components,
            ' recursing into component groups.
            Dim SysCompCol As New Collections.ObjectModel.Collection(Of TPD.SystemComponent)
            For iSystem = 1 To tpdPlantRoom.GetSystemCount()
                Dim tpdSys As TPD.System = tpdPlantRoom.GetSystem(iSystem)
                For iComponent = 1 To tpdSys.GetComponentCount()
                    FillSystemCompCol(tpdSys.GetComponent(iComponent), SysCompCol)
                Next
            Next

            ' Cooling and heating groups keyed by GUID, so that chilled beams sharing a TPD group
            ' land in one CompGroup; it is rebuilt for each plant room.
            Dim CompGroups As New Dictionary(Of String, CompGroup)
            For Each SysComp As TPD.SystemComponent In SysCompCol
                ' An exchanger is kept only if both a supply and an extract fan can be found next
                ' to it.
                If TypeOf (SysComp) Is TPD.Exchanger Then 'we know there will ony be AHUs or FCUs or HWS or ... referred to in the TPD structure > looping through BaseComp Types and making a duct list assumes a blank ductlist for every NOT found duct
                    Dim tpdExchanger As TPD.Exchanger = SysComp
                    HasExchangers = True
                    Dim ExchangerComp As New ExchangerComp
                    ExchangerComp.Name = tpdExchanger.Name
                    ExchangerComp.GUID = tpdExchanger.GUID
                    ExchangerComp.TPDObjectPointer = tpdExchanger
                    ExchangerComp.Type = ComponentType.exchanger
                    ExchangerComp.AppliedUnit = tpdExchanger.ProductName
                    Dim tpdSupplyFan As TPD.Fan = Nothing
                    ' The supply fan is looked for downstream of output port 1; if none is found
                    ' there, upstream of input port 1. TryCast yields Nothing when the neighbour
                    ' is not a fan.
                    If tpdExchanger.GetOutPutPortCount > 0 And tpdExchanger.GetOutputDuctCount(1) > 0 Then
                        tpdSupplyFan = TryCast(tpdExchanger.GetOutputDuct(1, 1).GetDownstreamComponent, TPD.Fan)
                    End If
                    If tpdSupplyFan Is Nothing AndAlso tpdExchanger.GetInputPortCount > 0 And tpdExchanger.GetInputDuctCount(1) > 0 Then
                        tpdSupplyFan = TryCast(tpdExchanger.GetInputDuct(1, 1).GetUpstreamComponent, TPD.Fan)
                    End If
                    If tpdSupplyFan IsNot Nothing Then
                        ExchangerComp.SupplyFan.Name = tpdSupplyFan.Name
                        ExchangerComp.SupplyFan.GUID = tpdSupplyFan.GUID
                        ExchangerComp.SupplyFan.TPDObjectPointer = tpdSupplyFan
                        ExchangerComp.SupplyFan.Type = ComponentType.supplyfan
                        ExchangerComp.SupplyFan.DesignFlowRate = tpdSupplyFan.DesignFlowRate.Value
                    Else
                        ExchangerComp.SupplyFan.Name = ""
                        ExchangerComp.SupplyFan.GUID = ""
                        ExchangerComp.SupplyFan.TPDObjectPointer = Nothing
                        ExchangerComp.SupplyFan.Type = ComponentType.supplyfan
                        ExchangerComp.SupplyFan.DesignFlowRate = 0
                    End If
                    Dim tpdExtractFan As TPD.Fan = Nothing
                    ' The extract fan is looked for upstream of input port 2 and then downstream
                    ' of output port 2, the reverse order of the supply search.
                    If tpdExchanger.GetInputPortCount > 1 And tpdExchanger.GetInputDuctCount(2) > 0 Then
                        tpdExtractFan = TryCast(tpdExchanger.GetInputDuct(2, 1).GetUpstreamComponent, TPD.Fan)
                    End If
                    If tpdExtractFan Is Nothing AndAlso tpdExchanger.GetOutputPortCount > 1 And tpdExchanger.GetOutputDuctCount(2) > 0 Then
                        tpdExtractFan = TryCast(tpdExchanger.GetOutputDuct(2, 1).GetDownstreamComponent, TPD.Fan)
                    End If
                    If tpdExtractFan IsNot Nothing Then
                        ExchangerComp.ExtractFan.Name = tpdExtractFan.Name
                        ExchangerComp.ExtractFan.GUID = tpdExtractFan.GUID
                        ExchangerComp.ExtractFan.TPDObjectPointer = tpdExtractFan
                        ExchangerComp.ExtractFan.Type = ComponentType.extractfan
                        ExchangerComp.ExtractFan.DesignFlowRate = tpdExtractFan.DesignFlowRate.Value
                    Else
                        ExchangerComp.ExtractFan.Name = ""
                        ExchangerComp.ExtractFan.GUID = ""
                        ExchangerComp.ExtractFan.TPDObjectPointer = Nothing
                        ExchangerComp.ExtractFan.Type = ComponentType.extractfan
                        ExchangerComp.ExtractFan.DesignFlowRate = 0
                    End If
                    ' An exchanger missing either fan is dropped, although HasExchangers has
                    ' already been set to True for it.
                    If tpdExtractFan IsNot Nothing And tpdSupplyFan IsNot Nothing Then PlantGroup.SystemSide.Add(ExchangerComp)
                End If

                ' Chilled beams are found only as zone components inside system zones; other zone
                ' component types are ignored.
                If TypeOf (SysComp) Is TPD.SystemZone Then 'we know there will ony be AHUs or FCUs or HWS or ... referred to in the TPD structure > looping through BaseComp Types and making a duct list assumes a blank ductlist for every NOT found duct
                    Dim tpdSysZone As TPD.SystemZone = SysComp
                    For iSysZoneComp = 1 To tpdSysZone.GetZoneComponentCount
                        Dim tpdSysZoneComp As TPD.ZoneComponent = tpdSysZone.GetZoneComponent(iSysZoneComp)
                        If TypeOf (tpdSysZoneComp) Is TPD.ChilledBeam Then
                            ' The TBD files are opened only for the first chilled beam in the
                            ' whole call, because HasChilledBeams stays True afterwards.
                            If Not HasChilledBeams Then TBDZoneDic = RetrieveDicTBDZoneValues()
                            HasChilledBeams = True
                            Dim tpdChilledBeam As TPD.ChilledBeam = tpdSysZoneComp
                            Dim ChilledBeamComp As New ChilledBeamComp
                            ' Uses the same naming rule as the DX coil unit, suffixing the first
                            ' zone load's name when there is one.
                            If tpdChilledBeam.GetZone() IsNot Nothing AndAlso tpdChilledBeam.GetZone().GetZoneLoadCount > 0 Then
                                ChilledBeamComp.Name = tpdChilledBeam.Name & " (" & tpdChilledBeam.GetZone().GetZoneLoad(1).Name & ")"
                            Else
                                ChilledBeamComp.Name = tpdChilledBeam.Name
                            End If
                            ChilledBeamComp.GUID = tpdChilledBeam.GUID
                            ChilledBeamComp.TPDObjectPointer = tpdChilledBeam
                            ChilledBeamComp.Type = ComponentType.chilledbeam

                            ' Unlike the DX and heat pump capacities, beam duties are stored
                            ' unscaled, with -1 marking an unsized duty; heating again follows the
                            ' cooling duty's sizing type.
                            Select Case tpdChilledBeam.CoolingDuty.Type
                                Case TPD.tpdSizedVariable.tpdSizedVariableValue,
                                     TPD.tpdSizedVariable.tpdSizedVariableSizeDone
                                    ChilledBeamComp.ChilledBeamData.tpdZoneCoolingLoad = tpdChilledBeam.CoolingDuty.Value
                                    ChilledBeamComp.ChilledBeamData.tpdZoneHeatingLoad = tpdChilledBeam.HeatingDuty.Value
                                Case TPD.tpdSizedVariable.tpdSizedVariableNone
                                    ChilledBeamComp.ChilledBeamData.tpdZoneCoolingLoad = -1
                                    ChilledBeamComp.ChilledBeamData.tpdZoneHeatingLoad = -1
                                Case TPD.tpdSizedVariable.tpdSizedVariableSize
                                    ChilledBeamComp.ChilledBeamData.tpdZoneCoolingLoad = -1
                                    ChilledBeamComp.ChilledBeamData.tpdZoneHeatingLoad = -1
                            End Select
                            ChilledBeamComp.AppliedUnit = tpdChilledBeam.ProductName

                            ' The zone supply air volume is taken from the system zone's fresh air
                            ' value.
                            ChilledBeamComp.ChilledBeamData.tpdZoneSupplyAirVolume = tpdSysZone.FreshAir.Value

                            ' Zone name, limits and radiant proportions are filled only when the
                            ' system zone has exactly one zone load; otherwise they are left unset
                            ' here.
                            If tpdSysZone.GetZoneLoadCount() = 1 Then
                                Dim zoneLoad As TPD.ZoneLoad = tpdSysZone.GetZoneLoad(1)
                                ' The TPD zone load GUID is matched against TBD zone GUIDs, the
                                ' keys of RetrieveDicTBDZoneValues.
                                If TBDZoneDic.ContainsKey(zoneLoad.GUID) Then
                                    Dim TBDZoneVal As TBDZoneValue = TBDZoneDic(zoneLoad.GUID)
                                    ChilledBeamComp.ChilledBeamData.tpdZoneName = zoneLoad.Name
                                    ChilledBeamComp.ChilledBeamData.tpdZoneUpperLimit = TBDZoneVal.UpperLimit
                                    ChilledBeamComp.ChilledBeamData.tpdZoneLowerLimit = TBDZoneVal.LowerLimit
                                    ChilledBeamComp.ChilledBeamData.tbdCoolingRadiantProportion = TBDZoneVal.CoolingRadiantProportion
                                    ChilledBeamComp.ChilledBeamData.tbdHeatingRadiantProportion = TBDZoneVal.HeatingRadiantProportion
                                Else
                                    ' When no TBD zone matches, the fallback limits are 24 and 20,
                                    ' and -1 marks the radiant proportions as unknown.
                                    ChilledBeamComp.ChilledBeamData.tpdZoneName = "Unknown"
                                    ChilledBeamComp.ChilledBeamData.tpdZoneUpperLimit = 24
                                    ChilledBeamComp.ChilledBeamData.tpdZoneLowerLimit = 20
                                    ChilledBeamComp.ChilledBeamData.tbdCoolingRadiantProportion = -1
                                    ChilledBeamComp.ChilledBeamData.tbdHeatingRadiantProportion = -1
                                End If
                            End If

                            ' A beam can belong to a cooling group, a heating group, both or
                            ' neither, and it is added to each group it has.
                            Dim tpdCoolingGroup As TPD.CoolingGroup = tpdChilledBeam.GetCoolingGroup()
                            Dim tpdHeatingGroup As TPD.HeatingGroup = tpdChilledBeam.GetHeatingGroup()

                            If tpdCoolingGroup IsNot Nothing Then
                                ' Reuses the CompGroup built for an earlier beam in the same group
                                ' and plant room, so that each TPD group appears once under
                                ' PlantGroup.Group.
                                If CompGroups.ContainsKey(tpdCoolingGroup.GUID) Then
                                    Dim CompGroup As CompGroup = CompGroups(tpdCoolingGroup.GUID)
                                    CompGroup.SystemSide.Add(ChilledBeamComp)
                                    ChilledBeamComp.CoolingGroupParent = CompGroup
                                Else
                                    Dim CompGroup As New CompGroup
                                    CompGroup.Name = tpdCoolingGroup.Name
                                    CompGroup.GUID = tpdCoolingGroup.GUID
                                    CompGroup.TPDObjectPointer = tpdCoolingGroup
                                    CompGroup.Type = ComponentType.coolingGroup
                                    CompGroup.SystemSide.Add(ChilledBeamComp)
                                    CompGroups.Add(CompGroup.GUID, CompGroup)
                                    PlantGroup.Group.Add(CompGroup)
                                    ChilledBeamComp.CoolingGroupParent = CompGroup
                                End If
                            End If

                            If tpdCoolingGroup IsNot Nothing Then
                                ' Flow temperature comes from the first input pipe, and the return
                                ' is flow plus the design delta T, e.g. 14 + 3 = 17. A zero delta
                                ' T would leave the two equal, so the return is forced to flow +
                                ' 3.
                                ChilledBeamComp.ChilledBeamData.tpdCoolingfluidCp = tpdCoolingGroup.GetInputPipe(1, 1).GetFluid.SpecificHeatCapacity
                                ChilledBeamComp.ChilledBeamData.tpdChilledWaterFlowTemp = tpdCoolingGroup.GetInputPipe(1, 1).GetTemp(1)
                                ChilledBeamComp.ChilledBeamData.tpdChilledWaterReturnTemp = ChilledBeamComp.ChilledBeamData.tpdChilledWaterFlowTemp + tpdCoolingGroup.DesignDeltaT
                                If ChilledBeamComp.ChilledBeamData.tpdChilledWaterFlowTemp = ChilledBeamComp.ChilledBeamData.tpdChilledWaterReturnTemp Then ChilledBeamComp.ChilledBeamData.tpdChilledWaterReturnTemp = ChilledBeamComp.ChilledBeamData.tpdChilledWaterFlowTemp + 3
                            End If

                            If tpdHeatingGroup IsNot Nothing Then
                                If CompGroups.ContainsKey(tpdHeatingGroup.GUID) Then
                                    Dim CompGroup As CompGroup = CompGroups(tpdHeatingGroup.GUID)
                                    CompGroup.SystemSide.Add(ChilledBeamComp)
                                    ChilledBeamComp.HeatingGroupParent = CompGroup
                                Else
                                    Dim CompGroup As New CompGroup
                                    CompGroup.Name = tpdHeatingGroup.Name
                                    CompGroup.GUID = tpdHeatingGroup.GUID
                                    CompGroup.TPDObjectPointer = tpdHeatingGroup
                                    CompGroup.Type = ComponentType.heatingGroup
                                    CompGroup.SystemSide.Add(ChilledBeamComp)
                                    CompGroups.Add(CompGroup.GUID, CompGroup)
                                    PlantGroup.Group.Add(CompGroup)
                                    ChilledBeamComp.HeatingGroupParent = CompGroup
                                End If
                            End If

                            If tpdHeatingGroup IsNot Nothing Then
                                ' For heating the return is flow minus the design delta T, e.g. 45
                                ' - 10 = 35. A zero delta T falls back to flow - 10.
                                ChilledBeamComp.ChilledBeamData.tpdHeatingfluidCp = tpdHeatingGroup.GetInputPipe(1, 1).GetFluid.SpecificHeatCapacity
                                ChilledBeamComp.ChilledBeamData.tpdHotWaterFlowTemp = tpdHeatingGroup.GetInputPipe(1, 1).GetTemp(1)
                                ChilledBeamComp.ChilledBeamData.tpdHotWaterReturnTemp = ChilledBeamComp.ChilledBeamData.tpdHotWaterFlowTemp - tpdHeatingGroup.DesignDeltaT
                                If ChilledBeamComp.ChilledBeamData.tpdHotWaterFlowTemp = ChilledBeamComp.ChilledBeamData.tpdHotWaterReturnTemp Then ChilledBeamComp.ChilledBeamData.tpdHotWaterReturnTemp = ChilledBeamComp.ChilledBeamData.tpdHotWaterFlowTemp - 10
                                ' tpdIsActive is set only in this heating branch, so a beam with
                                ' only a cooling group is not marked active here.
                                ChilledBeamComp.ChilledBeamData.tpdIsActive = True
                            End If

                            ' The beam is also added to the plant room's SystemSide, so it is
                            ' reachable both there and through any cooling or heating group above.
                            PlantGroup.SystemSide.Add(ChilledBeamComp)

                        End If
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds a map from TBD zone GUID to zone values by opening, read-only, every TBD file
    ''' referenced by the energy centre's TSD data entries; it returns an empty map when no document
    ''' is active.
    ''' </summary>
    Public Function RetrieveDicTBDZoneValues() As Dictionary(Of String, TBDZoneValue)
        Dim ZoneDicSDDSData As New Dictionary(Of String, TBDZoneValue)
        If tpdiGlobals.tpdActiveDoc IsNot Nothing Then
            ' TSD data entries are 1-based, while TBD zones below are 0-based.
            For TSDDataCount = 1 To CInt(tpdiGlobals.tpdActiveDoc.EnergyCentre.GetTSDDataCount)
                Dim TSDData As TPD.ITSDData = tpdiGlobals.tpdActiveDoc.EnergyCentre.GetTSDData(TSDDataCount)

                Dim tbdFile As String = TSDData.TBDPath
                ' A file that cannot be opened read-only is skipped with no error, so its zones
                ' simply fall back to the defaults used by InitialiseModel.
                If EDSL.Controls.FileAccess.TryOpenFileReadOnly(tbdFile, False) Then
                    Dim tbdDocument As TBD.TBDDocument = New TBD.TBDDocument
                    tbdDocument.openReadOnly(tbdFile)
                    Dim tbdBuilding As TBD.Building = tbdDocument.Building
                    Dim zoneIndex As Integer = 0
                    ' Zones are walked from index 0 until GetZone returns Nothing, so the first
                    ' missing index ends the scan.
                    Do While Not tbdBuilding.GetZone(zoneIndex) Is Nothing
                        Dim tbdZone As TBD.zone
                        tbdZone = tbdBuilding.GetZone(zoneIndex)

                        Dim tbdHeatingEmitter As TBD.Emitter
                        Dim tbdCoolingEmitter As TBD.Emitter
                        Dim tbdIC As TBD.InternalCondition
                        Dim myTBDZoneVal As New TBDZoneValue
                        myTBDZoneVal.Name = tbdZone.name
                        myTBDZoneVal.Description = tbdZone.description
                        myTBDZoneVal.GUID = tbdZone.GUID
                        ' Wide limits of 150 and -50 are kept for zones with no internal
                        ' condition, and their radiant proportions are left unset.
                        myTBDZoneVal.UpperLimit = 150
                        myTBDZoneVal.LowerLimit = -50
                        ' Only internal condition 0 is read, for both the delta T limits and the
                        ' heating and cooling emitters.
                        If tbdZone.GetIC(0) IsNot Nothing Then
                            myTBDZoneVal.UpperLimit = tbdZone.GetUpperLimitForDeltaT
                            myTBDZoneVal.LowerLimit = tbdZone.GetLowerLimitForDeltaT
                            tbdIC = tbdZone.GetIC(0)
                            tbdHeatingEmitter = tbdIC.GetHeatingEmitter
                            tbdCoolingEmitter = tbdIC.GetCoolingEmitter

                            myTBDZoneVal.HeatingRadiantProportion = tbdHeatingEmitter.radiantProportion
                            myTBDZoneVal.CoolingRadiantProportion = tbdCoolingEmitter.radiantProportion
                        End If
                        ' The first zone seen for a GUID wins, so a zone repeated in a later file
                        ' or entry keeps its earlier values.
                        If Not ZoneDicSDDSData.ContainsKey(tbdZone.GUID) Then ZoneDicSDDSData.Add(tbdZone.GUID, myTBDZoneVal)

                        zoneIndex += 1
                    Loop
                    ' Releases the COM document after reading each file so that the file is not
                    ' held open.
                    Call EDSL.Controls.FileAccess.ClearCOMObject(tbdDocument)
                    tbdDocument = Nothing
                End If
            Next
        End If
        Return ZoneDicSDDSData
    End Function

    ''' <summary>
    ''' Appends the component and then, if it is a component group, recurses into its members depth
    ''' first, so a group precedes its contents.
    ''' </summary>
    Public Sub FillPlantCompCol(tpdPlantComp As TPD.PlantComponent, tpdPlantCompCol As Collections.ObjectModel.Collection(Of TPD.PlantComponent))
        Try
            Dim tpdPlantComponent As TPD.PlantComponent
            tpdPlantComponent = tpdPlantComp
            tpdPlantCompCol.Add(tpdPlantComponent)
        Catch ex As Exception
        End Try

        Try
            Dim tpdPlantCompGroup As TPD.PlantComponentGroup
            ' For a component that is not a group this conversion throws; the empty Catch turns
            ' that into the leaf case with nothing further added.
            tpdPlantCompGroup = tpdPlantComp
            For iComponent As Integer = 1 To tpdPlantCompGroup.GetComponentCount
                ' Reassigning the parameter only affects this call's local copy, since it is
                ' passed ByVal.
                tpdPlantComp = tpdPlantCompGroup.GetComponent(iComponent)
                FillPlantCompCol(tpdPlantComp, tpdPlantCompCol)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same flattening as FillPlantCompCol for system components: each item is added and then
    ''' expanded if it converts to a component group.
    ''' </summary>
    Public Sub FillSystemCompCol(tpdSystemComp As TPD.SystemComponent, tpdSystemCompCol As Collections.ObjectModel.Collection(Of TPD.SystemComponent))
        Try
            Dim tpdSystemComponent As TPD.SystemComponent
            tpdSystemComponent = tpdSystemComp
            tpdSystemCompCol.Add(tpdSystemComponent)
        Catch ex As Exception
        End Try

        Try
            Dim tpdSystemCompGroup As TPD.ComponentGroup
            ' A failed conversion for a non-group component is swallowed, which ends recursion for
            ' that branch.
            tpdSystemCompGroup = tpdSystemComp
            For iComponent As Integer = 1 To tpdSystemCompGroup.GetComponentCount
                tpdSystemComp = tpdSystemCompGroup.GetComponent(iComponent)
                FillSystemCompCol(tpdSystemComp, tpdSystemCompCol)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Sub ImportData()

    End Sub
#End Region

End Class
