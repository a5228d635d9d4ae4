' Property-grid converter for renewables that decides which sub-properties are shown. It takes the
' default property list from ExpandableObjectConverter and filters it by the renewable's Type and
' each property's localised display name. PV and SHW panels hide their geometry fields unless
' PanelCalcType is SpecifyValues. SHW panels also hide the design flow rate under one launch
' client. Turbines show every property.
Imports System.ComponentModel

Public Class RenewableConverter
    Inherits ExpandableObjectConverter
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext,
                                           ByVal value As Object,
                                           ByVal attributes() As System.Attribute) _
                             As PropertyDescriptorCollection
        Dim Renewable As Renewable = CType(value, Renewable)

        Dim attrs As PropertyDescriptorCollection =
        MyBase.GetProperties(context, value, attributes)
        Dim props As New List(Of PropertyDescriptor)(attrs.Count)
        For Each p As PropertyDescriptor In attrs
            ' Type is checked once per property. A Type other than PV, SHW or Turbine adds
            ' nothing, so such a renewable shows no sub-properties.
            Select Case Renewable.Type
                Case tpdxEnums.RenewableType.PV
                    ' This relies on a PV-typed renewable being a PVPanel; otherwise the cast
                    ' throws.
                    Dim PV As PVPanel = CType(Renewable, PVPanel)
                    ' Matching uses resource strings, so it depends on the display-name attributes
                    ' resolving through the same resources. Inclination, orientation, reflectance
                    ' and area appear only when PanelCalcType is SpecifyValues, and every other
                    ' property is always kept.
                    Select Case p.DisplayName
                        Case rm.GetString("LBL_Inclination")
                            If PV.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_Orientation")
                            If PV.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_SolarReflectance")
                            If PV.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_SurfaceArea")
                            If PV.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case Else
                            props.Add(p)
                    End Select
                Case tpdxEnums.RenewableType.SHW
                    ' This relies on an SHW-typed renewable being an SHWPanel; otherwise the cast
                    ' throws.
                    Dim SHW As SHWPanel = CType(Renewable, SHWPanel)
                    Select Case p.DisplayName
                        Case rm.GetString("LBL_DesignFlowRatePerM2LS")
                            ' The flow rate per square metre is hidden whenever the launch client
                            ' is UKBRStudio, regardless of PanelCalcType.
                            If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_PanelInclination")
                            ' The four panel geometry properties follow the same SpecifyValues
                            ' rule as PV, under their own SHW labels.
                            If SHW.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_PanelOrientation")
                            If SHW.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_PanelSolarReflectance")
                            If SHW.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case rm.GetString("LBL_PanelSurfaceArea")
                            If SHW.PanelCalcType = tpdxEnums.PanelCalcType.SpecifyValues Then
                                props.Add(p)
                            End If
                        Case Else
                            props.Add(p)
                    End Select
                Case tpdxEnums.RenewableType.Turbine
                    ' Turbines keep every property the base converter returns.
                    props.Add(p)
            End Select

        Next
        ' The True argument makes the returned collection read-only.
        Return New PropertyDescriptorCollection(props.ToArray, True)
    End Function 'GetProperties


End Class
