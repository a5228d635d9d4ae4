' Stand-in for the host's TBD type library: a construction, its layers (1-based, layer 1 inside, the last outside) and the values worked out from them.
<DataContract(IsReference:=True)>
Public Class Construction
    ' Surface resistances (m2K/W) and the linearised radiation coefficient 4*sigma*T^3 at 283 K.
    Private Const Rsi As Double = 0.13
    Private Const Rse As Double = 0.04
    Private Const Hr0 As Double = 5.14

    <DataMember> Public Property name As String = ""
    <DataMember> Public Property type As ConstructionTypes = ConstructionTypes.ltCONSTR_OPAQUE
    <DataMember> Public Property additionalHeatTransfer As Single
    <DataMember> Private layers As New List(Of material)
    <DataMember> Private widths As New List(Of Single)

    Public Function AddMaterial() As material
        Dim m As New material()
        layers.Add(m)
        widths.Add(0)
        Return m
    End Function

    ''' <summary>Layer index (1-based); Nothing past the last one.</summary>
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

    Private Function LayerWidth(i As Integer) As Double
        Return If(widths(i) > 0, widths(i), layers(i).width)
    End Function

    ''' <summary>Thermal resistance of layer i (0-based): conduction for solids, convection plus radiation between the neighbouring faces for a gas.</summary>
    Private Function LayerResistance(i As Integer) As Double
        Dim m = layers(i)
        If m.type = 4 Then
            Dim e1 As Double = If(i > 0, layers(i - 1).externalEmissivity, 0.9)
            Dim e2 As Double = If(i < layers.Count - 1, layers(i + 1).internalEmissivity, 0.9)
            ' hr0/(1/e1 + 1/e2 - 1) written so that it runs on through 0 (and below) instead of stopping there
            Dim d As Double = e1 + e2 - e1 * e2
            Dim hr As Double = If(d <> 0, Hr0 * e1 * e2 / d, 0)
            Dim h As Double = m.convectionCoefficient + hr
            Return If(h > 0, 1 / h, 0)
        End If
        If m.conductivity <= 0 Then Return 0
        Return LayerWidth(i) / m.conductivity
    End Function

    Private Function LayersResistance() As Double
        Dim r As Double = 0
        For i = 0 To layers.Count - 1
            r += LayerResistance(i)
        Next
        Return r
    End Function

    ''' <summary>Conductance of the layers alone (W/m2K).</summary>
    Public Property conductance As Single
        Get
            Dim r = LayersResistance()
            Return If(r > 0, CSng(1 / r), 0)
        End Get
        Set(value As Single) ' worked out from the layers; a value given is not kept
        End Set
    End Property

    ''' <summary>U-value with standard inside and outside surface resistances (the kind asked for is not told apart).</summary>
    Public Function GetUValue(kind As Integer) As Single
        Return CSng(1 / (Rsi + LayersResistance() + Rse))
    End Function

    Private ReadOnly Property Outer As material
        Get
            Return If(layers.Count = 0, Nothing, layers(layers.Count - 1))
        End Get
    End Property

    Public Property externalEmissivity As Single
        Get
            Return If(Outer Is Nothing, 0, Outer.externalEmissivity)
        End Get
        Set(value As Single) ' worked out from the layers; a value given is not kept
        End Set
    End Property

    Public Property externalSolarAbsorptanceExtSurf As Single
        Get
            Return If(Outer Is Nothing, 0, 1 - Outer.externalSolarReflectance - Outer.solarTransmittance)
        End Get
        Set(value As Single) ' worked out from the layers; a value given is not kept
        End Set
    End Property

    ''' <summary>Light transmittance through all transparent layers, inter-reflections included.</summary>
    Public Property lightTransmittance As Single
        Get
            Return CSng(Transmit(Function(m) m.lightTransmittance, Function(m) m.externalLightReflectance, Function(m) m.internalLightReflectance))
        End Get
        Set(value As Single) ' worked out from the layers; a value given is not kept
        End Set
    End Property

    ''' <summary>
    ''' Glazing values by number: 1 light transmittance, 9 total solar energy transmittance (direct
    ''' transmittance plus the inward-flowing part of what the panes absorb); other numbers give the direct solar transmittance.
    ''' </summary>
    Public Function GetGlazingValues(index As Integer) As Single
        Select Case index
            Case 1
                Return lightTransmittance
            Case 9
                Dim tau = Transmit(Function(m) m.solarTransmittance, Function(m) m.externalSolarReflectance, Function(m) m.internalSolarReflectance)
                Dim u As Double = GetUValue(0)
                Dim g As Double = tau
                ' Resistance from the outside up to each layer's middle; the inward part of its absorbed heat is U times that.
                Dim rOut As Double = Rse
                Dim incoming As Double = 1
                For i = layers.Count - 1 To 0 Step -1
                    Dim ri = LayerResistance(i)
                    Dim m = layers(i)
                    If m.type <> 4 Then
                        Dim a = Math.Max(0, 1 - m.solarTransmittance - m.externalSolarReflectance)
                        g += incoming * a * u * (rOut + ri / 2)
                        incoming *= m.solarTransmittance
                    End If
                    rOut += ri
                Next
                Return CSng(g)
            Case Else
                Return CSng(Transmit(Function(m) m.solarTransmittance, Function(m) m.externalSolarReflectance, Function(m) m.internalSolarReflectance))
        End Select
    End Function

    ''' <summary>Transmittance of the stack of non-gas layers, outside to inside, with multiple reflections between them.</summary>
    Private Function Transmit(t As Func(Of material, Double), rExt As Func(Of material, Double), rInt As Func(Of material, Double)) As Double
        Dim tau As Double = 1
        Dim rBack As Double = 0 ' reflectance, seen from inside, of the layers passed so far
        Dim first = True
        For i = layers.Count - 1 To 0 Step -1
            Dim m = layers(i)
            If m.type = 4 Then Continue For
            If first Then
                tau = t(m)
                rBack = rInt(m)
                first = False
            Else
                Dim denom = 1 - rBack * rExt(m)
                tau = tau * t(m) / denom
                rBack = rInt(m) + t(m) * t(m) * rBack / denom
            End If
        Next
        Return If(first, 0, tau)
    End Function
End Class
