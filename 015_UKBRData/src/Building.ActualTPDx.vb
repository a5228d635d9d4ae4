' Prepares the actual-building models for NCM compliance runs. CreateNCMHeatingDesignDay adds a
' heating design day to a TBD building with a fixed zero-degree weather day and a new day type. It
' then copies every internal condition into a design-day variant with zeroed gains and constant
' thermostat profiles, and reassigns each zone to that copy. PrepareActualTPDx clones the source
' HVAC model, points it at the file set's TPD and TSD files, sizes flow rates and then coils, and
' moves monitored direct-electric zone heating into a new electric group.
' ExcludeNonShellAsBuiltSystems then runs on both the source and the clone, and the clone is
' stored in fs.TPDxTemplate.
Imports System.Xml.Serialization
Imports TPDx
Imports UKBRData.Functions

Partial Public Class Building
    Implements TPDx.IXmlSerialise

    ' 3rd October 2019 this region moved here from Building class
#Region "Model preparation"

    ''' <summary>
    ''' There is no error handling here, so an exception from any TBD call leaves before the result
    ''' is set to True at the end.
    ''' </summary>
    Public Function CreateNCMHeatingDesignDay(tbdBuilding As TBD.Building) As Boolean
        CreateNCMHeatingDesignDay = False
        Dim x As Integer, y As Integer
        Dim tbdIC As TBD.InternalCondition
        Dim tbdIChd As TBD.InternalCondition
        Dim tbdDayType As TBD.dayType, tbdNewDayType As TBD.dayType
        Dim tbdWeatherDay As TBD.WeatherDay
        Dim tbdCalendar As TBD.Calendar
        Dim tbdHeatingDesignDayInternalConditions As New System.Collections.ObjectModel.Collection(Of TBD.InternalCondition)

        tbdCalendar = tbdBuilding.GetCalendar

        ' The day type is created first because it is needed both by the design day below and by
        ' each copied internal condition in the later loop.
        tbdDayType = tbdCalendar.AddDayType()
        With tbdDayType
            .name = "NCM Design Day"
            .description = "NCM Heating Design Day for sizing the actual building heating load"
            .color = RGB(115, 115, 0)
        End With

        With tbdBuilding.AddHeatingDesignDay()
            .name = "NCM Design Day"

            With .GetDesignDay(0)
                .repetitions = 0
                .yearDay = 10
                .name = "NCM Heat Loss"
                .description = "Zero degree external temperature"
                .SetDayType(tbdDayType)

                tbdWeatherDay = .GetWeatherDay()

                ' The hours are indexed 1 to 24. Each hour gets 0 dry bulb, no radiation or cloud,
                ' humidity 100 and wind speed 3.
                For x = 1 To 24
                    tbdWeatherDay.globalRadiation(x) = 0
                    tbdWeatherDay.diffuseRadiation(x) = 0
                    tbdWeatherDay.cloudCover(x) = 0
                    tbdWeatherDay.dryBulb(x) = 0
                    tbdWeatherDay.humidity(x) = 100
                    tbdWeatherDay.windSpeed(x) = 3
                    tbdWeatherDay.windDirection(x) = 0
                Next x
            End With
        End With

        x = 0

        ' The existing conditions are collected into a list first. The loop stops at the first
        ' Nothing, so this keeps the conditions added below from being copied again.
        While Not tbdBuilding.GetIC(x) Is Nothing
            tbdIC = tbdBuilding.GetIC(x)
            tbdHeatingDesignDayInternalConditions.Add(tbdIC)
            x += 1
        End While

        For Each tbdIC In tbdHeatingDesignDayInternalConditions
            tbdIChd = tbdBuilding.AddIC(tbdIC)

            ' For example, a condition named "Office" becomes "Office NCM Design Day".
            tbdIChd.name = tbdIChd.name & " NCM Design Day"

            ' Day types are read from index 1 until Nothing. Every day type, including the new
            ' one, gets flag 0, and then only the NCM day type gets flag 1.
            y = 1
            While Not tbdCalendar.dayTypes(y) Is Nothing
                tbdNewDayType = tbdCalendar.dayTypes(y)
                tbdIChd.SetDayType(tbdNewDayType, 0)
                y += 1
            End While

            tbdIChd.SetDayType(tbdDayType, 1)

            ' The default IC is invisible in the IC setup dialog, so we don't need to add the tbdDayType
            ' or set it's profiles to 0

            With tbdIChd.GetInternalGain()
                ' Profiles 8 to 13 are each made constant with value, setback and factor all 0.
                With .GetProfile(8)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .setbackValue = 0
                    .value = 0
                    .factor = 0
                End With

                With .GetProfile(9)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .setbackValue = 0
                    .value = 0
                    .factor = 0
                End With

                With .GetProfile(10)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .setbackValue = 0
                    .value = 0
                    .factor = 0
                End With

                With .GetProfile(11)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .setbackValue = 0
                    .value = 0
                    .factor = 0
                End With

                With .GetProfile(12)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .setbackValue = 0
                    .value = 0
                    .factor = 0
                End With

                With .GetProfile(13)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .setbackValue = 0
                    .value = 0
                    .factor = 0
                End With
            End With

            With tbdIChd.GetThermostat()
                ' Profile 1 is constant at 150 for both value and setback, with factor 1.
                With .GetProfile(1)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .value = 150
                    .factor = 1
                    .setbackValue = 150
                End With

                Dim deltaT As Object = Nothing
                ' If the original condition has no zones, -50 is used. Otherwise the lower limit
                ' from its first zone is used when that zone returns a value.
                Dim lltDeltaT As Single = -50 'set default dummy lower limit for when no zones exist in NCM Design Day IC.
                If Not tbdIC.GetZone(0) Is Nothing Then deltaT = tbdIC.GetZone(0).GetLowerLimitForDeltaT
                If Not deltaT Is Nothing Then lltDeltaT = CSng(deltaT)

                With .GetProfile(2)
                    .type = TBD.ProfileTypes.CONSTANT_PROFILE
                    .value = lltDeltaT
                    .factor = 1
                    .setbackValue = lltDeltaT
                End With

                y = 0
                ' Every zone of the original condition is reassigned to the copy. This is why the
                ' copy's profiles must be set up before this loop.
                While Not tbdIC.GetZone(y) Is Nothing
                    tbdIC.GetZone(y).AssignIC(tbdIChd, True)
                    y += 1
                End While
            End With
        Next

        tbdHeatingDesignDayInternalConditions = Nothing

        CreateNCMHeatingDesignDay = True
    End Function

#End Region


    ''' <summary>
    ''' Returns the prepared clone. It returns Nothing after an error, or after a cancel when fs
    ''' does not hold the clone.
    ''' </summary>
    Public Function PrepareActualTPDx(fs As FileSet, Optional ByVal bgw As System.ComponentModel.BackgroundWorker = Nothing) As Model
        ' sCurr names the current step, so the error message shows where the failure happened.
        Dim sCurr As String = ""
        Dim actualTpdx As Model = Nothing

        Try

            sCurr = "Cloning source HVAC data"
            actualTpdx = Me.TPDxSource.Clone
            ' This is set through the Model type, not on the clone.
            Model.RegsCountry = Functions.GetTPDxRegsCountry(Me.Country)

            'get the location of the TPDFile belonging to the FileSet collection.
            actualTpdx.TPDFilePath = fs.TPDFile.FilePath

            'Make a list of .tsd files used in the FileSet collection. Add them to the TSDs file list
            actualTpdx.TSDs.Clear()

            ' TSD paths are added in building-set order, and duplicates are kept.
            For Each bldg As BuildingSet In fs.BuildingSet
                For Each tsdFile As FileDetails In bldg.TSDFiles
                    actualTpdx.TSDs.Add(tsdFile.FilePath)
                Next
            Next

            sCurr = "Sizing flowrates"
            ' Flow rates are sized before the coils in this sequence.
            SizeFlowRatesActual(actualTpdx, bgw)

            sCurr = "Sizing coils"
            SetupActualCoilSizing(actualTpdx)

            'Set up for single energy centre promise
            'Add heating zone to electric group, and electric to same group so it has no contibution to total electricity, but still is discount from electric chiller gains
            Dim electricFuel As FuelSource = Nothing
            ' The first monitored-electric fuel source is reused. A new one is created only when
            ' none exists.
            For Each fuelSrc As FuelSource In actualTpdx.Plantroom.FuelSources
                If fuelSrc.Type = tpdxEnums.FuelType.ftMonitoredElectric Then
                    electricFuel = fuelSrc
                    Exit For
                End If
            Next

            If electricFuel Is Nothing Then
                electricFuel = New FuelSource(tpdxEnums.FuelType.ftMonitoredElectric)
                actualTpdx.Plantroom.FuelSources.Add(electricFuel)
            End If

            ' A new group is added on each call, so repeated calls add more groups with the same
            ' name.
            Dim newElecGroup As New ElecGroup
            newElecGroup.FuelSource = electricFuel
            newElecGroup.Name = "Electrical Group - Monitored Direct Electric"

            actualTpdx.Plantroom.ElectricGroups.Add(newElecGroup)

            For Each s As HVACSystem In actualTpdx.Systems
                ' A RegsObject that is not a BRUKL_System makes CType fail. The Catch below
                ' reports that as an error at this step.
                If CType(s.RegsObject, BRUKL_System).HVACMonitoring = True Then
                    For Each mem As HVACSystemMember In s.Members
                        For Each c As compBase In mem.Components
                            If c.ComponentType = tpdxEnums.ComponentType.DirectElectric Then
                                CType(c, compZoneHeating).Group = newElecGroup
                            End If
                        Next
                    Next
                End If
            Next


            'Exclude systems not assumed in the shell from the model when the building is Shell and Core at the As Built stage.
            ExcludeNonShellAsBuiltSystems(TPDxSource)
            ' The source model is updated as well as the clone, so both carry the same export
            ' flags.
            ExcludeNonShellAsBuiltSystems(actualTpdx)

            ' This is reached only when every step has succeeded.
            fs.TPDxTemplate = actualTpdx
        Catch ex As Exception
            ' Errors are reported, not rethrown; fs.TPDxTemplate stays unset and the caller
            ' gets Nothing.
            MsgBox("Error at step: " & sCurr & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
            actualTpdx = Nothing
        End Try

        ' Cancellation is only checked after all steps; a cancel returns Nothing only when fs
        ' does not already hold the new model.
        If Not bgw Is Nothing Then
            ' A cancel after a successful run still returns the model, because fs already holds
            ' it. The same cancel after a failure returns Nothing, which actualTpdx already is.
            If bgw.CancellationPending AndAlso fs.TPDxTemplate IsNot actualTpdx Then
                Return Nothing
            End If
        End If

        Return actualTpdx
    End Function


    ''' <summary>
    ''' Every system gets its flag rewritten, so systems excluded by an earlier call are cleared
    ''' again when the conditions no longer hold.
    ''' </summary>
    Public Sub ExcludeNonShellAsBuiltSystems(tpdxModel As Model)
        For Each s As HVACSystem In tpdxModel.Systems
            If s Is Nothing = False Then
                Dim regsSystem As BRUKL_System = CType(s.RegsObject, BRUKL_System)
                ' And evaluates all three tests, so a system without a BRUKL_System regulation
                ' object fails here even when the building is not Shell and Core.
                If Me.Project.BRUKLData.Compliance.SHELL_AND_CORE = "YES" And Me.Project.BRUKLData.Compliance.eBR_STAGE = brStageType.AsBuilt And regsSystem.ShellAssumed.Type = ShellAssumedType.NO Then
                    s.ExcludeFromExport = True
                Else
                    s.ExcludeFromExport = False
                End If
            End If
        Next
    End Sub
End Class
