' Stand-in for the host's TCD type library (constructions database): a library construction, its values as stored and its layers (1-based) with their widths.
<DataContract(IsReference:=True)>
Public Class Construction
    <DataMember> Public Property name As String = ""
    ''' <summary>1 opaque, 2 glazing.</summary>
    <DataMember> Public Property type As Integer = 1
    <DataMember> Public Property conductance As Single
    <DataMember> Public Property externalBlind As Integer
    <DataMember> Public Property externalEmissivity As Single
    <DataMember> Public Property externalSolarAbsorptanceExtSurf As Single
    <DataMember> Public Property externalSolarAbsorptanceIntSurf As Single
    <DataMember> Public Property internalBlind As Integer
    <DataMember> Public Property internalEmissivity As Single
    <DataMember> Public Property internalSolarAbsorptanceExtSurf As Single
    <DataMember> Public Property internalSolarAbsorptanceIntSurf As Single
    <DataMember> Public Property lightTransmittance As Single
    <DataMember> Public Property solarTransmittance As Single
    <DataMember> Public Property timeConstant As Single
    <DataMember> Public Property additionalHeatTransfer As Single
    <DataMember> Public Property FFactor As Single
    <DataMember> Private layers As New List(Of material)
    <DataMember> Private widths As New List(Of Single)

    Public Function AddMaterial() As material
        Dim m As New material()
        layers.Add(m)
        widths.Add(0)
        Return m
    End Function

    ''' <summary>1-based; Nothing past the last one.</summary>
    Public ReadOnly Property materials(index As Integer) As material
        Get
            If index < 1 OrElse index > layers.Count Then Return Nothing
            Return layers(index - 1)
        End Get
    End Property

    ''' <summary>The width of layer index as built into this construction (0 until set).</summary>
    Public Property materialWidth(index As Integer) As Single
        Get
            If index < 1 OrElse index > widths.Count Then Return 0
            Return widths(index - 1)
        End Get
        Set(value As Single)
            If index >= 1 AndAlso index <= widths.Count Then widths(index - 1) = value
        End Set
    End Property
End Class
