' Decides which properties of a renewable appear in a property grid, based on its kind and, for
' panels, on its calculation and efficiency settings. GetProperties takes the descriptors the base
' expandable converter would show, keeps or drops each one by comparing its display name with
' localised resource labels, and returns the survivors in their original order. For PV and solar
' hot water panels and for turbines, properties whose display name matches none of the listed
' labels are kept.
Imports System.ComponentModel

Public Class RenewableConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' The value must be a Renewable, a PV type must be a PVPanel and an SHW type an SHWPanel, or
    ''' the casts throw. A renewable whose Type matches none of the three cases gets an empty
    ''' collection.
    ''' </summary>
    Public Overrides Function GetProperties(context As ITypeDescriptorContext, value As Object, attributes() As Attribute) As PropertyDescriptorCollection
        'https://www.red-gate.com/simple-talk/dotnet/net-development/propertygrid-more-viewing-and-editing-property-values/

        Dim R As Renewable = CType(value, Renewable)

        ' Get the collection of properties
        Dim propertyDescriptorCollection As PropertyDescriptorCollection = MyBase.GetProperties(context, value, attributes)
        ' Convert the collection to a list so that we can manipulate it
        Dim propertyDescriptorList As List(Of PropertyDescriptor) = New List(Of PropertyDescriptor)(propertyDescriptorCollection.Count)

        ' Each display name is compared in order with the localised labels and the first matching
        ' Case decides, so filtering only works when display names come from the same resource
        ' strings.
        For Each pd As PropertyDescriptor In propertyDescriptorCollection
            ' Only add those properties that you want to appear in the object inspector
            Select Case R.Type
                Case tpdxEnums.RenewableType.PV
                    With DirectCast(R, PVPanel)
                        Select Case pd.DisplayName
                            Case tpdxGlobals.RM.GetString("LBL_Inclination") ' "Inclination (degrees)"
                                ' Inclination, orientation and surface area are shown only when
                                ' the panel geometry is entered by hand through SpecifyValues.
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_Orientation") ' "Orientation (degrees)"
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_SolarReflectance") ' "Solar Reflectance"
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                    ' Solar reflectance needs both SpecifyValues and the Detailed
                                    ' method; with SpecifyValues under StandardTestConditions it
                                    ' stays hidden.
                                    If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.Detailed Then propertyDescriptorList.Add(pd)
                                End If
                            Case tpdxGlobals.RM.GetString("LBL_SurfaceArea") ' "Surface Area"
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            ' The next five properties belong to the StandardTestConditions efficiency method and
                            ' are hidden under Detailed.
                            Case tpdxGlobals.RM.GetString("LBL_OutputAtSTC") ' "Output At STC (kW)"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.StandardTestConditions Then propertyDescriptorList.Add(pd)

                            Case tpdxGlobals.RM.GetString("LBL_DeratingFactor") ' "Derating Factor (%)"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.StandardTestConditions Then propertyDescriptorList.Add(pd)

                            Case tpdxGlobals.RM.GetString("LBL_PVModuleType") ' "PV Module Type"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.StandardTestConditions Then
                                    ' These three also need LCUKBR() to return True, so under
                                    ' StandardTestConditions they can be hidden while output and
                                    ' derating still show.
                                    If LCUKBR() Then propertyDescriptorList.Add(pd)
                                End If

                            Case tpdxGlobals.RM.GetString("LBL_PVVentilationStrategy") ' "PV Ventilation Strategy"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.StandardTestConditions Then
                                    If LCUKBR() Then propertyDescriptorList.Add(pd)
                                End If

                            Case tpdxGlobals.RM.GetString("LBL_PVOverShading") ' "PV Overshading"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.StandardTestConditions Then
                                    If LCUKBR() Then propertyDescriptorList.Add(pd)
                                End If

                            Case tpdxGlobals.RM.GetString("LBL_ACInverterSize") ' "AC Inverter Size (kW)"
                                ' The last three PV settings appear only under the Detailed
                                ' method, the reverse of the STC group above.
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.Detailed Then propertyDescriptorList.Add(pd)

                            Case tpdxGlobals.RM.GetString("LBL_EfficiencyProfile") ' "Efficiency Profile"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.Detailed Then propertyDescriptorList.Add(pd)

                            Case tpdxGlobals.RM.GetString("LBL_SolarConversionFactor") ' "Solar Conversion Factor"
                                If .EfficiencyMethod = tpdxEnums.PanelEfficiencyMethod.Detailed Then propertyDescriptorList.Add(pd)

                            Case Else
                                propertyDescriptorList.Add(pd)
                        End Select
                    End With
                Case tpdxEnums.RenewableType.SHW
                    With DirectCast(R, SHWPanel)
                        Select Case pd.DisplayName
                            ' Design flow rate has its own case but is kept for every SHW panel
                            ' whatever its calculation type, just as Case Else would keep it.
                            Case tpdxGlobals.RM.GetString("LBL_DesignFlowRatePerM2LS") ' "Design Rate Flow Per Square Meter (L/s)"
                                propertyDescriptorList.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PanelInclination") ' "Panel Inclination (degrees)"
                                ' The four SHW geometry properties follow the PV geometry rule and
                                ' are shown only with SpecifyValues, here with no
                                ' efficiency-method check.
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PanelOrientation") ' "Panel Orientation (degrees)"
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PanelSolarReflectance") ' "Panel Solar Reflectance"
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            Case tpdxGlobals.RM.GetString("LBL_PanelSurfaceArea") ' "Panel Surface Area (m2)"
                                If .PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then propertyDescriptorList.Add(pd)
                            Case Else
                                propertyDescriptorList.Add(pd)
                        End Select
                    End With
                ' Turbines keep every descriptor unfiltered.
                Case tpdxEnums.RenewableType.Turbine
                    'wind stuff
                    propertyDescriptorList.Add(pd)

            End Select
        Next

        ' Convert the list back to a collection and return it
        Return New PropertyDescriptorCollection(propertyDescriptorList.ToArray, True)
    End Function
End Class
