Public Class ResultItemCollection
    Implements IResultItemCollection

    Public Overridable ReadOnly Property Collection As Collections.ObjectModel.Collection(Of IResultItem) Implements IResultItemCollection.Collection

    Public Sub New()
        _Collection = New Collections.ObjectModel.Collection(Of IResultItem)
    End Sub

    Public Overridable ReadOnly Property Count As Integer Implements IResultItemCollection.Count
        Get
            Return Collection.Count
        End Get
    End Property

    Public Overridable Sub Add(resultItem As IResultItem) Implements IResultItemCollection.Add
        Collection.Add(resultItem)
    End Sub

    Public Overridable Sub Clear() Implements IResultItemCollection.Clear
        Collection.Clear()
    End Sub

    Public Overridable Function SumResults(timestep As ResultTimeStepType) As Double() Implements IResultItemCollection.SumResults
        'Add each result to the specified one, where necessary creating a replacement result
        Dim result As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
        For Each resitem In Collection
            result = SumResultItemLoad(timestep, result, resitem)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns the sum of the result items that use the specified fuel source
    ''' </summary>
    ''' <param name="timestep"></param>
    ''' <param name="fs">The fuel source that needs to be present for the results to be summed into the output array</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function SumResultsForAFuelSource(timestep As ResultTimeStepType, fs As TPDx2021.IFuelSource) As Double() Implements IResultItemCollection.SumResultsForAFuelSource
        If fs Is Nothing Then
            Throw New ArgumentNullException(NameOf(fs))
        End If

        'Add each result to the specified one, where necessary creating a replacement result
        Dim result As Double() = ArrayHelpers.SetupNewResultsArray(timestep)
        For Each resitem In Collection
            ' Is compares references, so only items holding this exact fuel source instance
            ' are summed. An equal but separate instance is skipped.
            If resitem.FuelSource Is fs Then result = SumResultItemLoad(timestep, result, resitem)
        Next

        Return result
    End Function

    ''' <summary>
    ''' Calculate the CO2 emissions (kgCO2) using the appropriate multiplication factor (e.g. Or for electricity displacement by PV)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CalculateCO2Emissions(timestep As ResultTimeStepType) As Double() Implements IResultItemCollection.CalculateCO2Emissions
        Return CalculateMonthlyConsumptionMultipliedByFactors(True, timestep)
    End Function

    ''' <summary>
    ''' Calculate the primary energy consumption (kWh) using the appropriate multiplication factor (e.g. Or for electricity displacement by PV)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function CalculatePrimaryEnergyConsumption(timestep As ResultTimeStepType) As Double() Implements IResultItemCollection.CalculatePrimaryEnergyConsumption
        Return CalculateMonthlyConsumptionMultipliedByFactors(False, timestep)
    End Function

    Public Overridable Function PeakAnnualResult() As Double Implements IResultItemCollection.PeakAnnualResult
        ' This is the peak of the combined hourly load across all items, not the sum of each
        ' item's own peak.
        Return SumResults(ResultTimeStepType.Hourly).Max
    End Function

#Region " Helper Methods "

    Protected Shared Function SumResultItemLoad(timestep As ResultTimeStepType, result() As Double, _set As IResultItem) As Double()
        Dim val() As Single

        Select Case timestep

            Case ResultTimeStepType.Hourly
                val = _set.HourlyValues
            Case ResultTimeStepType.Daily
                val = _set.DailyValues
            Case ResultTimeStepType.Weekly
                val = _set.WeeklyValues
            Case ResultTimeStepType.Monthly
                val = _set.MonthlyValues
            Case ResultTimeStepType.Annual
                ' The annual value is wrapped in a one-element array so it adds into
                ' result(0).
                val = {_set.AnnualValue}

        End Select

        ' The result array is changed in place and returned, so callers can simply reassign
        ' it.
        ArrayHelpers.AddSecondArrayValsToFirst(result, val)
        Return result
    End Function

    Protected Function CalculateMonthlyConsumptionMultipliedByFactors(isCO2FactorsCalc As Boolean, timestep As ResultTimeStepType) As Double()

        'Set the array for the result for the right number of members for the timestep
        Dim result As Double() = ArrayHelpers.SetupNewResultsArray(timestep)

        'Go through each of the members of the collection
        For Each m In Me.Collection

            'get the correct monthly factors
            Dim facs() As Double = GetCorrectMonthlyFactors(isCO2FactorsCalc, m)

            'Add the output to the specific results array
            For mth = 0 To 11

                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        ' m(mth) is a monthly value in Wh. Dividing by 1000 gives kWh, which
                        ' is then multiplied by the per-kWh factor. For example, 50,000 Wh
                        ' with a factor of 0.2 gives 50 × 0.2 = 10.
                        result(mth) += m(mth) / 1000 * facs(mth) 'in kgCO2/kWh * Wh then convert to kWh using /1000
                    Case ResultTimeStepType.Annual
                        result(0) += m(mth) / 1000 * facs(mth)
                    Case Else
                        ' This is reached only inside the loop, so an empty collection returns
                        ' the fresh array without throwing, even for an hourly timestep.
                        Throw New NotImplementedException("As the CO2/PE factors are monthly, this method only handles the annual and monthly timesteps.")

                End Select
            Next
        Next

        Return result

    End Function

    ''' <summary>
    ''' PV panels never read their own FuelSource here. Any other item must have a non-null
    ''' FuelSource, or this throws NullReferenceException.
    ''' </summary>
    Protected Shared Function GetCorrectMonthlyFactors(isCO2FactorsCalc As Boolean, resultItem As IResultItem) As Double()
        If isCO2FactorsCalc Then
            If resultItem.ComponentType = ResultComponentType.PVPanel Then
                'We know that electricity is the theoretical saving and return factors of the panels (displaced [export] and not displaced [the rest])
                Return TPDx2021.FuelSourceDefaults.DisplacedElectricityCO2Factors(True)
            Else
                Return resultItem.FuelSource.MonthlyCO2Factors
            End If
        Else
            If resultItem.ComponentType = ResultComponentType.PVPanel Then
                'We know that electricity is the theoretical saving and return factors of the panels (displaced [export] and not displaced [the rest])
                Return TPDx2021.FuelSourceDefaults.DisplacedElectricityPEFactors(True)
            Else
                Return resultItem.FuelSource.MonthlyPEFactors
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds all of the hourly values along with annotation in columns for S through to B.
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="col"></param>
    ''' <param name="collectionNameString"></param>
    ''' <remarks></remarks>
    Public Overridable Sub AddResultsToDataDump(ByRef data(,) As String, ByRef col As Integer, collectionNameString As String, Optional buildingarea As Single = 0) Implements IResultItemCollection.AddResultsToDataDump

        Dim buildingenergy As Single
        For Each _set In Collection

            'Use the name if it is known
            Dim nmstring As String = ""
            Try
                ' Both casts run in turn, and a failed CType throws, which is caught, so
                ' nmstring keeps whatever the cast that worked gave. If both casts work, the
                ' BaseGroup name set below wins.
                Dim cpt As TPDx2021.compBase = CType(_set.GetObject, TPDx2021.compBase)
                nmstring = cpt?.Name
            Catch ex As Exception
            End Try

            'Use the name if it is known
            Try
                Dim flg As TPDx2021.BaseGroup = CType(_set.GetObject, TPDx2021.BaseGroup)
                nmstring = flg?.Name
            Catch ex As Exception
            End Try
            ' In VB a Nothing string compares equal to "", so a null name from cpt?.Name or
            ' flg?.Name also falls back to the collection name alone.
            If nmstring <> "" Then
                data(col, 6) = String.Format("{0} {1}", nmstring, collectionNameString)
            Else
                data(col, 6) = collectionNameString
            End If

            'Annual value
            buildingenergy = _set.AnnualValue
            ' With an area of zero this column is left as it was. Otherwise annual Wh / (1000
            ' × area) gives kWh per unit area, so 120,000 Wh over 10 gives 12.
            If buildingarea <> 0.0! Then
                'annual GHSA area
                data(col, 4) = CStr(buildingenergy / (1000.0! * buildingarea))
            End If

            'Annual value
            data(col, 5) = CStr(buildingenergy / 1000.0!)

            'Fuel source and Primary energy (if data is available)
            If _set.FuelSource IsNot Nothing Then
                data(col, 7) = _set.FuelSource.Name.Replace(",", "_")
                ' ToString uses the current culture, which may write a decimal comma.
                ' Replacing it gives a point, and the name above has its commas replaced so no
                ' cell holds a comma.
                data(col, 8) = _set.FuelSource.CO2Factor.ToString.Replace(",", ".")
            Else
                data(col, 7) = "N/A"
                data(col, 8) = "N/A"
            End If

            'Store the units tag
            data(col, 9) = "Wh"

            'Hourly values
            Dim hourlyvals As Single() = _set.HourlyValues
            ' HourlyValues must hold at least 8760 values, and data's second dimension must
            ' reach index 8769, since hours start at row 10.
            For a As Integer = 0 To 8759
                data(col, a + 10) = hourlyvals(a).ToString.Replace(",", ".")
            Next

            'next column
            col += 1
        Next

    End Sub

    Protected Function CalculateAuxMonthlyConsumptionMultipliedByFactors(isCO2FactorsCalc As Boolean, timestep As ResultTimeStepType) As Double()

        'Set the array for the result for the right number of members for the timestep
        Dim result As Double() = ArrayHelpers.SetupNewResultsArray(timestep)

        'Check if there are members in the collection
        If Collection.Count > 0 Then

            'Sum everything
            Dim monres() As Double = SumResults(ResultTimeStepType.Monthly)

            'get the correct monthly factors
            Dim facs() As Double = GetCorrectMonthlyFactors(isCO2FactorsCalc, Collection.First)

            'Add the output to the specific results array
            For mth = 0 To 11

                Select Case timestep
                    Case ResultTimeStepType.Monthly
                        result(mth) += monres(mth) / 1000 * facs(mth) 'in kgCO2/kWh * Wh then convert to kWh using /1000
                    Case ResultTimeStepType.Annual
                        result(0) += monres(mth) / 1000 * facs(mth)
                    Case Else
                        Throw New NotImplementedException("As the CO2/PE factors are monthly, this method only handles the annual and monthly timesteps.")

                End Select
            Next
        End If

        Return result

    End Function

    Protected Function AuxSumResultsForAFuelSource(timestep As ResultTimeStepType, fs As TPDx2021.IFuelSource) As Double()

        If fs Is Nothing Then
            Throw New ArgumentNullException(NameOf(fs))
        End If

        'Add each result to the specified one, where necessary creating a replacement result
        Dim result() As Double

        'Don't make the assumption that all the results have the same fuel source (even though that should be the case).
        If Collection.Count > 0 AndAlso Collection(0).FuelSource Is fs Then
            result = SumResults(timestep)
        Else
            result = ArrayHelpers.SetupNewResultsArray(timestep)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Copies data from on results collection to another using the same fuel sources
    ''' </summary>
    ''' <param name="itemToCopy"></param>
    ''' <param name="fsrc"></param>
    ''' <remarks></remarks>
    Public Overridable Sub Copy(itemToCopy As IResultItemCollection, fsrc As Generic.Dictionary(Of TPDx2021.IFuelSource, TPDx2021.IFuelSource)) Implements IResultItemCollection.Copy

        If itemToCopy Is Nothing Then
            Throw New ArgumentNullException(NameOf(itemToCopy))
        End If

        If fsrc Is Nothing Then
            Throw New ArgumentNullException(NameOf(fsrc))
        End If

        For Each cpt In itemToCopy.Collection
            ' Every item must be a ResultItem, or CType throws InvalidCastException. fsrc is
            ' passed on to the ResultItem constructor. Copied items are appended, and existing
            ' items are kept.
            Dim newitem As New ResultItem(CType(cpt, ResultItem), fsrc)
            Collection.Add(newitem)
        Next
    End Sub
    Public Overridable Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.SerialiseGeneric("Results", Me.Collection, Nothing)
    End Sub

#End Region

End Class
