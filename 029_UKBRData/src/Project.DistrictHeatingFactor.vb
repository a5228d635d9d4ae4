Imports UKBRData.InternalGains
Imports UKBRData.IESolar
Imports TPDx
Imports UKBRData.ConditionedZone
Imports Microsoft.VisualBasic.ApplicationServices
Imports TPDx.tpdxEnums

Partial Public Class Project
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Reads fuel / fuel code properties from the XML and returns the CO2 factor or Primary energy factor based on PurposeCode.
    ''' Currently implemented for District Heating to align with RD
    ''' </summary>
    ''' <param name="fs"></param>
    ''' <returns></returns>
    Public Function GetDistrictHeatingPrimaryEnergyFactor(fs As FuelSource) As Single
        ' Any fuel type other than 13 keeps this at 0, so the method returns 0.
        Dim PrimaryEnergyFactor As Double = 0
        ' purpose code 13 = DistrictHeating
        If fs.Type = 13 Then
            ' Outside 0.19–0.4 the factor is held at the end values 0.85 or 1.34.
            If fs.CO2Factor <= 0.19 Then
                PrimaryEnergyFactor = 0.85
            ElseIf fs.CO2Factor >= 0.4 Then
                PrimaryEnergyFactor = 1.34
            Else
                ' Example: CO2 0.295 is halfway, giving 0.85 + 0.5 × 0.49 = 1.095.
                PrimaryEnergyFactor = HelperClasses.HeatingGeneratorFuelType.LinearInterpolation(0.19, 0.4, 0.85, 1.34, fs.CO2Factor)
            End If
        End If
        'rounding is in-line with RD
        PrimaryEnergyFactor = Math.Round(PrimaryEnergyFactor, 3)
        Return CSng(PrimaryEnergyFactor)
    End Function

End Class
