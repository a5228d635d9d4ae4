' Filters the properties a property grid shows when a circuit value is expanded in place.
' GetProperties takes the descriptors the base expandable converter returns and keeps those whose
' display name matches one of a fixed set of localized labels. It then wraps the kept descriptors
' in a new collection. Three pump entries also depend on the LaunchClient value.
Imports System.ComponentModel

''' <summary>
''' Decides which properties of a circuit show when it is expanded inside another object's grid row.
''' </summary>
Public Class CircuitConverter
    Inherits ExpandableObjectConverter

    ''' <summary>
    ''' A single reference to the project's resource manager. Each GetString call resolves against
    ''' the current UI culture, so which labels match follows the language active when the grid asks
    ''' for properties.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext,
                                            ByVal value As Object,
                                            ByVal attributes() As System.Attribute) _
                              As PropertyDescriptorCollection
        ' The base call supplies every property of value that passes the attributes filter. This
        ' method only removes entries, so the result keeps the base collection's order, not the
        ' order of the Case lines.
        Dim attrs As PropertyDescriptorCollection = _
           MyBase.GetProperties(context, value, attributes)
        ' Capacity is the base count because the filtered list can never be longer.
        Dim props As New List(Of PropertyDescriptor)(attrs.Count)
        ' Properties are kept by their displayed text. A property appears only if its display name
        ' equals one of the resource strings below, and every other property is left out of the
        ' expanded row.
        For Each p As PropertyDescriptor In attrs
            ' Case labels are tried top to bottom and the first equal string wins. For example,
            ' with a base list of Name, Pump and Cost under UKBRStudio, only Name is kept.
            Select Case p.DisplayName
                Case rm.GetString("LBL_Name")
                    props.Add(p)
                Case rm.GetString("LBL_Description")
                    props.Add(p)
                Case rm.GetString("LBL_Type")
                    props.Add(p)
                Case rm.GetString("LBL_AbsorptionChiller")
                    props.Add(p)
                Case rm.GetString("LBL_BackupChiller")
                    props.Add(p)
                Case rm.GetString("LBL_Boiler")
                    props.Add(p)
                Case rm.GetString("LBL_AirSourceHeatPumpNoDash")
                    props.Add(p)
                Case rm.GetString("LBL_WaterSourceHeatPumpNoDash")
                    props.Add(p)
                Case rm.GetString("LBL_VerticalBorehole")
                    props.Add(p)
                Case rm.GetString("LBL_CoolingTower")
                    props.Add(p)
                Case rm.GetString("LBL_SlinkyCoil")
                    props.Add(p)
                Case rm.GetString("LBL_DryCooler")
                    props.Add(p)
                Case rm.GetString("LBL_Chiller")
                    props.Add(p)
                Case rm.GetString("LBL_CHP")
                    props.Add(p)
                Case rm.GetString("LBL_CoolingGroup")
                    props.Add(p)
                Case rm.GetString("LBL_DHWGroup")
                    props.Add(p)
                Case rm.GetString("LBL_HeatingGroup")
                    props.Add(p)
                Case rm.GetString("LBL_RefrigerantGroup")
                    props.Add(p)


                Case rm.GetString("LBL_Priority")
                    props.Add(p)
                Case rm.GetString("LBL_Pump")
                    ' Pump entries are hidden when LaunchClient is UKBRStudio, and shown for every
                    ' other client.
                    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                        props.Add(p)
                    End If
                Case rm.GetString("LBL_BoilerPump")
                    ' Boiler and CHP pumps follow the same client rule as the plain pump entry.
                    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                        props.Add(p)
                    End If
                Case rm.GetString("LBL_CHPPump")
                    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                        props.Add(p)
                    End If
                ' Tank and panel entries are kept for every client.
                Case rm.GetString("LBL_Tank")
                    props.Add(p)
                Case rm.GetString("LBL_PrimaryTank")
                    props.Add(p)
                Case rm.GetString("LBL_SecondaryTank")
                    props.Add(p)
                Case rm.GetString("LBL_SHWPanel")
                    props.Add(p)
            End Select
        Next

        ' The returned collection is read-only.
        Return New PropertyDescriptorCollection(props.ToArray, True)
    End Function 'GetProperties
End Class
