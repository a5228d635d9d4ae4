' Prompts for a TPD model file, walks every plant room in its energy centre and, for each
' refrigerant group, sums hourly loads and electricity from its DX coil units, fan-served DX coils
' and the heat pump fed by its first output pipe. Each group's totals go into a HeatPumpData
' record that is collected in a HeatPumpEfficiencyData object. Heat SSEEF and Cool SSEER are then
' derived as demand divided by consumption. If any heat pump was met, the user picks a CSV path
' and the collection writes the file. The whole run happens inside the form's Load handler, and
' the application ends as soon as it returns.
Imports System.Windows.Forms
Imports EDSL.Controls.FileAccess
Imports System.String

Public Class Form1

    ''' <summary>
    ''' Runs the whole tool before the form is ever displayed: pick a file, calculate, then stop the
    ''' application with End, whether or not a file was chosen.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Setup dialog
        Me.OpenFileDialog1.Title = "Select TPD file to calculate Heat SSEEF and Cool SSEER Values"
        ' Starts browsing in the project path held in the VB settings store under the
        ' TasManager/CurrentProject/Path key.
        Me.OpenFileDialog1.InitialDirectory = GetSetting("TasManager", "CurrentProject", "Path")
        Me.OpenFileDialog1.Filter = "tpd files (*.tpd)|*.tpd"
        Me.OpenFileDialog1.FileName = ""
        Me.OpenFileDialog1.FilterIndex = 1
        ' Restores the working directory after the dialog closes, so browsing does not change the
        ' process's current folder.
        Me.OpenFileDialog1.RestoreDirectory = True

        'Get tpd file to process.
        If Me.OpenFileDialog1.ShowDialog() = DialogResult.OK Then

            'Set wait cursor
            Me.Cursor = Cursors.WaitCursor

            'Calculate heat pump efficiencies.
            CalcEfficiency(Me.OpenFileDialog1.FileName, Me.OpenFileDialog1.SafeFileName)

            'Set normal cursor
            Me.Cursor = Cursors.Default

        End If

        'Close the form
        End

    End Sub

    ''' <summary>
    ''' Opens the model read-only, fills one HeatPumpData per refrigerant group, and offers to save
    ''' a CSV only when at least one group feeds an air or water source heat pump. strPath is the
    ''' full path and strFileName its bare name, which is swapped out to build the default output
    ''' path.
    ''' </summary>
    Private Sub CalcEfficiency(ByVal strPath As String, ByVal strFileName As String)

        Dim tpdDoc As TPD.TPDDoc = New TPD.TPDDocClass
        Dim ec As TPD.EnergyCentre
        Dim pr As TPD.PlantRoom
        Dim pc As TPD.PlantComponent
        Dim refCircuit As TPD.RefrigerantGroup
        Dim sc As TPD.SystemComponent
        ' Owns the list of per-circuit records and later writes them out through WriteFile.
        Dim hpEfficiency As HeatPumpEfficiencyData = New HeatPumpEfficiencyData()
        Dim strNewPath As String
        ' Set only when a group's first output pipe leads to an AirSourceHeatPump or HeatPump, and
        ' it decides between saving and the "no heat pumps" message.
        Dim bHeatPumpFound As Boolean = False


        'Create New file Path
        strNewPath = Strings.Replace(strPath, strFileName, "Heat SSEEF Cool SSEER.csv")

        'Check file is not open before reading.
        Do While IsFileOpenReadOnly(strPath)
            ' Loops while the helper reports the file as open, so the user can save and close it
            ' and then retry; Cancel leaves without reading anything.
            If MsgBox("Please save '" + strPath + "' and close before continuing.", vbOKCancel, "Close Systems file to Continue...") = vbCancel Then
                Exit Sub
            End If
        Loop

        ' Any exception from opening or reading the model ends the run with a message box, and no
        ' file is written.
        Try

            'Open tpd file in read only mode
            tpdDoc.OpenReadOnly(strPath)

            'Loop through HeatPumps in energy centre.
            ec = tpdDoc.EnergyCentre
            ' Plant rooms, components and results are all indexed from 1 through their counts.
            For n = 1 To ec.GetPlantRoomCount
                pr = ec.GetPlantRoom(n)
                For i = 1 To pr.GetComponentCount
                    pc = pr.GetComponent(i)
                    ' Only refrigerant groups are processed; every other plant component is
                    ' skipped.
                    If TypeOf pc Is TPD.RefrigerantGroup Then
                        'Is Refrigent Circuit
                        refCircuit = pc
                        ' The record is initialised and added to the collection as soon as it is
                        ' created, before any totals are added, so every refrigerant group gets an
                        ' entry even if no heat pump is found behind it.
                        Dim heatPumpData As HeatPumpData = New HeatPumpData
                        heatPumpData.Initialize()
                        hpEfficiency.HeatPumpDataCol.Add(heatPumpData)
                        heatPumpData.RefrigerantCircuitName = refCircuit.Name

                        ' First pass over the group's system components, which adds DX electricity
                        ' into the same four totals that the heat pump pass uses later.
                        For x = 1 To refCircuit.GetComponentCount
                            sc = refCircuit.GetComponent(x)
                            If TypeOf sc Is TPD.DXCoilUnit Then

                                'Calc using DXCoilUnit load and DXCoil outputs.
                                Dim dxCoilUnit As TPD.DXCoilUnit = sc
                                ' All four series use the same period and combiner and cover
                                ' entries 1 to 8760, so one index k lines them up across the
                                ' series.
                                Dim sensibleHeatingLoad As Array = dxCoilUnit.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 1, 1, 8760)
                                Dim sensibleCoolingLoad As Array = dxCoilUnit.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 2, 1, 8760)
                                Dim latentCoolingLoad As Array = dxCoilUnit.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 3, 1, 8760)
                                Dim electricity As Array = dxCoilUnit.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 4, 1, 8760)

                                For k = 1 To 8760
                                    ' Latent load is added into the cooling series first, so every
                                    ' test below uses total cooling.
                                    sensibleCoolingLoad(k) += latentCoolingLoad(k)
                                    ' Entries with zero electricity add nothing. Loads below zero
                                    ' match none of the branches and are left out too.
                                    If electricity(k) > 0 Then
                                        If sensibleHeatingLoad(k) > 0 And sensibleCoolingLoad(k) > 0 Then
                                            ' When both sides are loaded, the electricity is split
                                            ' by load share. For example, electricity 10, heating
                                            ' 3 and cooling 1 give 10×3/4 = 7.5 to heating and 2.5
                                            ' to cooling, and the same amounts go to both demand
                                            ' and consumption.
                                            heatPumpData.HeatingDemand += electricity(k) * (sensibleHeatingLoad(k) / (sensibleHeatingLoad(k) + sensibleCoolingLoad(k)))
                                            heatPumpData.HeatingConsumption += electricity(k) * (sensibleHeatingLoad(k) / (sensibleHeatingLoad(k) + sensibleCoolingLoad(k)))
                                            heatPumpData.CoolingDemand += electricity(k) * (sensibleCoolingLoad(k) / (sensibleHeatingLoad(k) + sensibleCoolingLoad(k)))
                                            heatPumpData.CoolingConsumption += electricity(k) * (sensibleCoolingLoad(k) / (sensibleHeatingLoad(k) + sensibleCoolingLoad(k)))
                                        ElseIf sensibleHeatingLoad(k) > 0 And sensibleCoolingLoad(k) = 0 Then
                                            ' When only heating is loaded, all of that entry's
                                            ' electricity counts as heating, and the cooling-only
                                            ' branch below mirrors this.
                                            heatPumpData.HeatingDemand += electricity(k)
                                            heatPumpData.HeatingConsumption += electricity(k)
                                        ElseIf sensibleHeatingLoad(k) = 0 And sensibleCoolingLoad(k) > 0 Then
                                            heatPumpData.CoolingDemand += electricity(k)
                                            heatPumpData.CoolingConsumption += electricity(k)
                                        ElseIf sensibleHeatingLoad(k) = 0 And sensibleCoolingLoad(k) = 0 Then
                                            ' When neither side has load, the electricity is
                                            ' shared equally: 10 gives 5 to heating and 5 to
                                            ' cooling.
                                            heatPumpData.HeatingDemand += (0.5 * electricity(k))
                                            heatPumpData.HeatingConsumption += (0.5 * electricity(k))
                                            heatPumpData.CoolingDemand += (0.5 * electricity(k))
                                            heatPumpData.CoolingConsumption += (0.5 * electricity(k))
                                        End If
                                    End If
                                Next

                            ElseIf TypeOf sc Is TPD.DXCoil Then

                                'Calc using DXCoil Only
                                'And test to see if their is a fan in output duct 1
                                'No then look to see if their is a fan in input duct
                                'If no fan discard it.
                                Dim dxCoil As TPD.DXCoil = sc
                                ' The coil's series are read by their own indices and are only
                                ' used when a fan is found next to the coil.
                                Dim heatingCapacity As Array = dxCoil.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 9, 1, 8760)
                                Dim coolingCapacity As Array = dxCoil.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 10, 1, 8760)
                                Dim electricity As Array = dxCoil.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 11, 1, 8760)
                                Dim fanElectricity As Array
                                Dim fan As TPD.Fan = Nothing
                                'Test to see if their is a fan in output duct 1
                                If dxCoil.GetOutPutPortCount > 0 And dxCoil.GetOutputDuctCount(1) > 0 Then
                                    fan = TryCast(dxCoil.GetOutputDuct(1, 1).GetDownstreamComponent(), TPD.Fan)
                                End If
                                'No supply fan so check input duct.
                                If (fan Is Nothing AndAlso dxCoil.GetInputPortCount > 0) And dxCoil.GetInputDuctCount(1) > 0 Then
                                    ' TryCast leaves fan as Nothing when the neighbouring
                                    ' component is not a Fan.
                                    fan = TryCast(dxCoil.GetInputDuct(1, 1).GetUpstreamComponent(), TPD.Fan)
                                End If

                                ' A DX coil with no adjacent fan adds nothing to the totals.
                                If fan IsNot Nothing Then
                                    fanElectricity = fan.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 9, 1, 8760)

                                    For k = 1 To 8760
                                        ' The coil's electricity is added into its cooling
                                        ' capacity before the tests, so the cooling side is judged
                                        ' on that sum.
                                        coolingCapacity(k) += electricity(k)
                                        ' Here the fan's electricity is what gets shared out,
                                        ' using the same four-way split as the DX coil unit
                                        ' branch, with heating and cooling capacity as the
                                        ' weights.
                                        If fanElectricity(k) > 0 Then
                                            If heatingCapacity(k) > 0 And coolingCapacity(k) > 0 Then
                                                heatPumpData.HeatingDemand += fanElectricity(k) * (heatingCapacity(k) / (heatingCapacity(k) + coolingCapacity(k)))
                                                heatPumpData.HeatingConsumption += fanElectricity(k) * (heatingCapacity(k) / (heatingCapacity(k) + coolingCapacity(k)))
                                                heatPumpData.CoolingDemand += fanElectricity(k) * (coolingCapacity(k) / (heatingCapacity(k) + coolingCapacity(k)))
                                                heatPumpData.CoolingConsumption += fanElectricity(k) * (coolingCapacity(k) / (heatingCapacity(k) + coolingCapacity(k)))
                                            ElseIf heatingCapacity(k) > 0 And coolingCapacity(k) = 0 Then
                                                heatPumpData.HeatingDemand += fanElectricity(k)
                                                heatPumpData.HeatingConsumption += fanElectricity(k)
                                            ElseIf heatingCapacity(k) = 0 And coolingCapacity(k) > 0 Then
                                                heatPumpData.CoolingDemand += fanElectricity(k)
                                                heatPumpData.CoolingConsumption += fanElectricity(k)
                                            ElseIf heatingCapacity(k) = 0 And coolingCapacity(k) = 0 Then
                                                heatPumpData.HeatingDemand += (0.5 * fanElectricity(k))
                                                heatPumpData.HeatingConsumption += (0.5 * fanElectricity(k))
                                                heatPumpData.CoolingDemand += (0.5 * fanElectricity(k))
                                                heatPumpData.CoolingConsumption += (0.5 * fanElectricity(k))
                                            End If
                                        End If
                                    Next

                                End If
                            End If
                        Next

                        'Now proceed to process Extract 
                        'Loop until pipe is found
                        Dim pipe As TPD.Pipe = refCircuit.GetOutputPipe(1, 1)
                        ' With no output pipe, the heat pump pass, the kWh scaling and the ratio
                        ' step are all skipped, so the record keeps raw DX sums and no SSEEF or
                        ' SSEER.
                        If pipe IsNot Nothing Then
                            Dim operativeComponent = pipe.GetDownstreamComponent

                            ' Only the component directly downstream of output pipe 1 is checked.
                            ' Any other type leaves the pipe's record with DX sums only, but still
                            ' scaled and divided below.
                            If TypeOf operativeComponent Is TPD.AirSourceHeatPump Then
                                'Only run if Heat Pumps are found
                                bHeatPumpFound = True

                                'Is Air Source Heat Pump
                                Dim heatPump As TPD.AirSourceHeatPump = operativeComponent
                                ' Name, type label, manufacturer and product are copied onto the
                                ' record for the output file.
                                heatPumpData.Name = heatPump.Name()
                                heatPumpData.Type = "Air Source Heat Pump"
                                heatPumpData.ManufacturerName = heatPump.ManufacturerName
                                heatPumpData.ProductName = heatPump.ProductName
                                Dim heatingLoad As Array = heatPump.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 1, 1, 8760)
                                Dim coolingLoad As Array = heatPump.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 2, 1, 8760)
                                Dim electricity As Array = heatPump.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 3, 1, 8760)

                                For j = 1 To 8760
                                    ' Demand takes the heat pump's full load every step, whatever
                                    ' the electricity, and adds to anything the DX pass put into
                                    ' the same fields.
                                    heatPumpData.HeatingDemand += heatingLoad(j)
                                    heatPumpData.CoolingDemand += coolingLoad(j)
                                    If electricity(j) > 0 Then
                                        ' Only consumption is split here; the shares follow the DX
                                        ' rule, so heating 3, cooling 1 and electricity 8 add 6 to
                                        ' heating consumption and 2 to cooling consumption.
                                        If heatingLoad(j) > 0 And coolingLoad(j) > 0 Then
                                            heatPumpData.HeatingConsumption += electricity(j) * (heatingLoad(j) / (heatingLoad(j) + coolingLoad(j)))
                                            heatPumpData.CoolingConsumption += electricity(j) * (coolingLoad(j) / (heatingLoad(j) + coolingLoad(j)))
                                        ElseIf heatingLoad(j) > 0 And coolingLoad(j) = 0 Then
                                            heatPumpData.HeatingConsumption += electricity(j)
                                        ElseIf heatingLoad(j) = 0 And coolingLoad(j) > 0 Then
                                            heatPumpData.CoolingConsumption += electricity(j)
                                        ElseIf heatingLoad(j) = 0 And coolingLoad(j) = 0 Then
                                            heatPumpData.HeatingConsumption += (0.5 * electricity(j))
                                            heatPumpData.CoolingConsumption += (0.5 * electricity(j))
                                        End If
                                    End If
                                Next

                            ElseIf TypeOf operativeComponent Is TPD.HeatPump Then

                                'Only run if Heat Pumps are found
                                bHeatPumpFound = True

                                'Is Water Source Heat Pump
                                Dim heatPump As TPD.HeatPump = operativeComponent
                                heatPumpData.Name = heatPump.Name()
                                heatPumpData.Type = "Water Source Heat Pump"
                                heatPumpData.ManufacturerName = heatPump.ManufacturerName
                                heatPumpData.ProductName = heatPump.ProductName
                                ' The water source heat pump reads its loads and electricity at
                                ' different result indices from the air source one, but totals
                                ' them the same way.
                                Dim heatingLoad As Array = heatPump.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 4, 1, 8760)
                                Dim coolingLoad As Array = heatPump.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 5, 1, 8760)
                                Dim electricity As Array = heatPump.GetResultsData(TPD.tpdResultsPeriod.VAV_Average, TPD.tpdCombinerType.tpdSum, 6, 1, 8760)

                                For j = 1 To 8760
                                    heatPumpData.HeatingDemand += heatingLoad(j)
                                    heatPumpData.CoolingDemand += coolingLoad(j)
                                    If electricity(j) > 0 Then
                                        If heatingLoad(j) > 0 And coolingLoad(j) > 0 Then
                                            heatPumpData.HeatingConsumption += electricity(j) * (heatingLoad(j) / (heatingLoad(j) + coolingLoad(j)))
                                            heatPumpData.CoolingConsumption += electricity(j) * (coolingLoad(j) / (heatingLoad(j) + coolingLoad(j)))
                                        ElseIf heatingLoad(j) > 0 And coolingLoad(j) = 0 Then
                                            heatPumpData.HeatingConsumption += electricity(j)
                                        ElseIf heatingLoad(j) = 0 And coolingLoad(j) > 0 Then
                                            heatPumpData.CoolingConsumption += electricity(j)
                                        ElseIf heatingLoad(j) = 0 And coolingLoad(j) = 0 Then
                                            heatPumpData.HeatingConsumption += (0.5 * electricity(j))
                                            heatPumpData.CoolingConsumption += (0.5 * electricity(j))
                                        End If
                                    End If
                                Next

                            End If

                            'Get values in kWh for Headings.
                            heatPumpData.HeatingDemand = heatPumpData.HeatingDemand / 1000
                            ' All four totals are divided by 1000 in the same way, so the ratios
                            ' below do not change with this scaling.
                            heatPumpData.HeatingConsumption = heatPumpData.HeatingConsumption / 1000
                            heatPumpData.CoolingDemand = heatPumpData.CoolingDemand / 1000
                            heatPumpData.CoolingConsumption = heatPumpData.CoolingConsumption / 1000

                            'Calc Efficiencies
                            heatPumpData.HeatSSEEF = heatPumpData.HeatingDemand / heatPumpData.HeatingConsumption
                            ' The efficiencies are plain ratios: heating demand 9000 and
                            ' consumption 3000 become 9 and 3 after scaling, giving a Heat SSEEF
                            ' of 3.
                            heatPumpData.CoolSSEER = heatPumpData.CoolingDemand / heatPumpData.CoolingConsumption

                        End If

                    End If

                Next

            Next

            'Create and save file.
            If bHeatPumpFound Then
                'GeneralEffortsPartL file so save dialog will be set to whatever file is currently open.
                SaveFileDialog1.Title = "Save Heat SSEEF and Cool SSEER CSV file"
                ' Both the folder and the suggested name are set to the default CSV path, which
                ' sits beside the model file.
                SaveFileDialog1.InitialDirectory = strNewPath
                SaveFileDialog1.FileName = strNewPath
                SaveFileDialog1.Filter = "csv files (*.csv)|*.csv"
                SaveFileDialog1.FilterIndex = 1

                ' If the user cancels, the calculation is thrown away and nothing is written.
                If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                    strNewPath = SaveFileDialog1.FileName
                    ' WriteFile receives both the source model path and the chosen CSV path.
                    hpEfficiency.WriteFile(strPath, strNewPath)
                End If

            Else
                ' Shown when no refrigerant group feeds a heat pump, even if DX totals were
                ' gathered.
                MsgBox("No Heat Pumps have been found in the model.", vbOKOnly + vbInformation, "HP SSEEF SSEER Calculator")
            End If

        Catch ex As Exception
            ' Reports only the exception message, and control then returns to the Load handler,
            ' which ends the application.
            MsgBox("Error: " + ex.Message, vbOKOnly + vbInformation, "HP SSEEF SSEER Calculator")
        End Try

    End Sub

End Class
