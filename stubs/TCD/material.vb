' Stand-in for the host's TCD type library (constructions database): a material layer of a library construction.
<DataContract(IsReference:=True)>
Public Class material
    <DataMember> Public Property name As String = ""
    <DataMember> Public Property description As String = ""
    ''' <summary>2 opaque, 3 transparent, 4 gas.</summary>
    <DataMember> Public Property type As Integer
    <DataMember> Public Property width As Single
    <DataMember> Public Property conductivity As Single
    <DataMember> Public Property convectionCoefficient As Single
    <DataMember> Public Property density As Single
    <DataMember> Public Property externalEmissivity As Single
    <DataMember> Public Property externalLightReflectance As Single
    <DataMember> Public Property externalSolarReflectance As Single
    <DataMember> Public Property internalEmissivity As Single
    <DataMember> Public Property internalLightReflectance As Single
    <DataMember> Public Property internalSolarReflectance As Single
    <DataMember> Public Property isBlind As Boolean
    <DataMember> Public Property lightTransmittance As Single
    <DataMember> Public Property solarTransmittance As Single
    <DataMember> Public Property specificHeat As Single
    <DataMember> Public Property vapourDiffusionFactor As Single
End Class
