' Links a numbered zone surface, with PV, solar and displacement eligibility flags, to an optional
' Renewable. Export finds the TPD zone load whose GUID matches the zone, marks this surface number
' on it, and adds the zone load to the renewable's TPD panel. Clone rebuilds the surface through
' lookup maps, and Serialise writes the zone and renewable as indices into the model's lists.
Imports TPD

Public Class Surface
    Implements IXmlSerialise

    ''' <summary>
    ''' Serialise indexes into _Model.Zones and _Model.Plantroom.Renewables, so _Model must be set;
    ''' the one-argument constructor sets only this field.
    ''' </summary>
    Private _Model As Model
    Public Property bRemove As Boolean
    Public Property Renewable As Renewable = Nothing
    Public Property Zone As Zone = Nothing
    Public Property PVEligible As Boolean = False
    Public Property SolarEligible As Boolean = False
    Public Property DisplacementEligible As Boolean = False
    Public Property Number As Integer = 0
    Public Property Area As Double = 0
    Public Property BEName As String = ""
    Public Sub New(ByVal _model As Model)
        Me._Model = _model
    End Sub
    Public Sub New(ByVal _model As Model, ByVal _zone As Zone, ByVal pv As Boolean, ByVal solar As Boolean,
                   ByVal disp As Boolean, ByVal num As Integer, ByVal area As Double)
        Me._Model = _model
        Zone = _zone
        PVEligible = pv
        SolarEligible = solar
        DisplacementEligible = disp
        Number = num
        Me.Area = area
    End Sub

    Public Sub Export(ByVal doc As TPDDoc)
        ' Get best match zone load
        Dim thezl As ZoneLoad = Nothing
        ' Scans each TSD data set in order and takes the first zone load whose GUID equals this
        ' surface's zone, so Zone must not be Nothing. The inner Exit For leaves only the
        ' zone-load loop, which is why the outer check is needed.
        For tsdIndex = 1 To doc.EnergyCentre.GetTSDDataCount()
            Dim tsda = doc.EnergyCentre.GetTSDData(tsdIndex)
            For zl = 1 To tsda.GetZoneLoadCount()
                Dim zoneLoad = tsda.GetZoneLoad(zl)
                If zoneLoad.GUID = Zone.GUID Then
                    thezl = zoneLoad
                    Exit For
                End If
            Next
            If thezl IsNot Nothing Then Exit For
        Next
        If (thezl IsNot Nothing AndAlso Renewable IsNot Nothing) Then
            Select Case Renewable.Type
                Case tpdxEnums.RenewableType.PV
                    For s = 1 To thezl.GetSurfaceCount()
                        With thezl.GetSurface(s)
                            If .SurfaceNumber = Number Then
                                ' PV marks the matching surface with 4 and solar hot water marks
                                ' it with 2. The loop does not stop at the first match, so every
                                ' surface with this number is marked.
                                .Marked = 4
                            End If
                        End With
                    Next
                    ' DirectCast throws if TPDObject is not the panel type for the chosen case.
                    ' AddZoneLoad is then called late-bound through CObj.
                    With CObj(DirectCast(Renewable.TPDObject, TPD.PVPanel))
                        .AddZoneLoad(thezl)
                    End With
                Case tpdxEnums.RenewableType.SHW
                    For s = 1 To thezl.GetSurfaceCount()
                        With thezl.GetSurface(s)
                            If .SurfaceNumber = Number Then
                                .Marked = 2
                            End If
                        End With
                    Next
                    With CObj(DirectCast(Renewable.TPDObject, TPD.SolarPanel))
                        .AddZoneLoad(thezl)
                    End With
            End Select

        End If
    End Sub

    Public Function Clone(ByVal model As Model, ByVal zones As Dictionary(Of String, Zone),
                          ByVal renews As Dictionary(Of Renewable, Renewable)) As Surface
        ' zones maps GUIDs to zones of the target model, and a GUID missing from it makes the
        ' indexer throw. BEName and bRemove are not copied.
        Clone = New Surface(model, zones(Zone.GUID), PVEligible, SolarEligible, DisplacementEligible, Number, Area)
        Dim r As Renewable = Nothing
        ' A renewable missing from renews leaves the clone with no renewable instead of sharing
        ' the original one.
        If Renewable IsNot Nothing Then
            If renews.ContainsKey(Renewable) Then
                r = renews(Renewable)
            End If
        End If
        Clone.Renewable = r
    End Function
    Public Sub SetZone(ByVal y As Zone)
        Zone = y
    End Sub

    Public Sub SetRenewable(ByVal y As Renewable)
        Renewable = y
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseIndex(Of Zone)("Zone", _Model.Zones, _Zone, AddressOf SetZone)
        node.Serialise("PVEligible", _PVEligible)
        node.Serialise("SolarEligible", _SolarEligible)
        node.Serialise("DisplacementEligible", _DisplacementEligible)
        node.Serialise("Number", _Number)
        node.Serialise("Area", _Area)
        node.SerialiseIndex(Of Renewable)("Renewable", _Model.Plantroom.Renewables, _Renewable, AddressOf SetRenewable)
        node.Serialise("BEName", _BEName)
        node.Serialise("bRemove", _bRemove)
    End Sub
End Class
