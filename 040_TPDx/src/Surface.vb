''' <summary>
''' Represents one numbered surface of a project zone, with its area, its PV, solar and displacement
''' eligibility flags, and an optional link to a renewable. Export finds the TPD zone load whose
''' GUID matches the surface's zone, marks the matching TPD surface according to the renewable's
''' type, and adds that zone load to the renewable's TPD object. Clone rebuilds the surface against
''' new zone and renewable instances through lookup maps. Serialise writes the zone and renewable as
''' entries indexed into the project's zone and renewable lists, so those lists must already hold
''' the linked objects.
''' </summary>
Public Class Surface
    Implements IXmlSerialise
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Sets the zone and the other values directly; Renewable stays Nothing until it is assigned
    ''' separately.
    ''' </summary>
    Public Sub New(ByVal _zone As Zone, ByVal pv As Boolean, ByVal solar As Boolean, ByVal disp As Boolean, ByVal num As Integer, ByVal _area As Double)
        Zone = _zone
        PVEligible = pv
        SolarEligible = solar
        DisplacementEligible = disp
        Number = num
        Area = _area
    End Sub

    Private bRemoveField As Boolean = False
    Public Property bRemove() As Boolean
        Get
            Return bRemoveField
        End Get
        Set(ByVal Value As Boolean)
            bRemoveField = Value
        End Set
    End Property

    Private RenewableField As Renewable = Nothing
    Property Renewable() As Renewable
        Get
            Return RenewableField
        End Get
        Set(ByVal Value As Renewable)
            RenewableField = Value
        End Set
    End Property

    Private ZoneField As Zone = Nothing
    Public Property Zone() As Zone
        Get
            Return ZoneField
        End Get
        Set(ByVal Value As Zone)
            ZoneField = Value
        End Set
    End Property


    Private PVEligibleField As Boolean = False
    Public Property PVEligible() As Boolean
        Get
            Return PVEligibleField
        End Get
        Set(ByVal Value As Boolean)
            PVEligibleField = Value
        End Set
    End Property

    Private SolarEligibleField As Boolean = False
    Public Property SolarEligible() As Boolean
        Get
            Return SolarEligibleField
        End Get
        Set(ByVal Value As Boolean)
            SolarEligibleField = Value
        End Set
    End Property

    Private DisplacementEligibleField As Boolean = False
    Public Property DisplacementEligible() As Boolean
        Get
            Return DisplacementEligibleField
        End Get
        Set(ByVal Value As Boolean)
            DisplacementEligibleField = Value
        End Set
    End Property

    Private NumberField As Integer = 0
    Public Property Number() As Integer
        Get
            Return NumberField
        End Get
        Set(ByVal Value As Integer)
            NumberField = Value
        End Set
    End Property

    Private AreaField As Double = 0
    Public Property Area() As Double
        Get
            Return AreaField
        End Get
        Set(ByVal Value As Double)
            AreaField = Value
        End Set
    End Property

    Private BENameField As String = ""
    Public Property BEName() As String
        Get
            Return BENameField
        End Get
        Set(ByVal Value As String)
            BENameField = Value
        End Set
    End Property

    ''' <summary>
    ''' Export the surfaces to the project zone, re-export the renewable
    ''' </summary>
    ''' <param name="doc"></param>
    Public Sub Export(doc As TPD.TPDDoc)
        'Find TPD zoneload
        Dim tpdzl As TPD.ZoneLoad = Nothing
        ' The TSD data and zone load collections are indexed from 1, so the loops run from 1 to
        ' the count inclusive.
        For es As Integer = 1 To doc.EnergyCentre.GetTSDDataCount
            Dim tsd As TPD.TSDData = doc.EnergyCentre.GetTSDData(es)
            For z As Integer = 1 To tsd.GetZoneLoadCount
                Dim tpdzlx As TPD.ZoneLoad = tsd.GetZoneLoad(z)
                ' The zone is matched by GUID, not by object, so a zone load from any TSD data
                ' entry can match.
                If tpdzlx.GUID = Zone.GUID Then
                    tpdzl = tpdzlx
                    Exit For
                End If
            Next
            ' The inner Exit For leaves only the zone-load loop, so this check stops the outer
            ' loop at the first match.
            If tpdzl IsNot Nothing Then Exit For
        Next

        ' Nothing is exported when no zone load matches or the surface has no renewable.
        If tpdzl IsNot Nothing AndAlso Renewable IsNot Nothing Then
            Select Case Renewable.Type
                Case tpdxEnums.RenewableType.PV
                    ' Every TPD surface whose SurfaceNumber equals Number is marked. For example,
                    ' with surfaces numbered 1 to 5 and Number 3, only surface 3 is set.
                    For s As Integer = 1 To tpdzl.GetSurfaceCount
                        Dim tpds As TPD.SurfaceLoad = tpdzl.GetSurface(s)
                        If tpds.SurfaceNumber = Number Then
                            tpds.Marked = 4
                        End If
                    Next
                    ' The whole zone load is added to the renewable's TPD object, not just the
                    ' marked surface.
                    Renewable.TPDObject.AddZoneLoad(tpdzl)
                Case tpdxEnums.RenewableType.SHW
                    For s As Integer = 1 To tpdzl.GetSurfaceCount
                        Dim tpds As TPD.SurfaceLoad = tpdzl.GetSurface(s)
                        If tpds.SurfaceNumber = Number Then
                            tpds.Marked = 2
                        End If
                    Next
                    Renewable.TPDObject.AddZoneLoad(tpdzl)
                ' Renewable types other than PV and SHW leave the TPD document unchanged.
                Case Else

            End Select
        End If

    End Sub

    Public Function Clone(zones As Dictionary(Of String, Zone), renews As Dictionary(Of Renewable, Renewable)) As Surface
        ' Looking up the zone GUID throws KeyNotFoundException if the map lacks it. BEName and
        ' bRemove are not copied, so the clone keeps their defaults.
        Dim s As New Surface(zones(Zone.GUID), PVEligible, SolarEligible, DisplacementEligible, Number, Area)
        Dim rr As Renewable = Nothing
        ' A renewable missing from the map leaves the clone with no renewable rather than sharing
        ' the original.
        If Renewable IsNot Nothing AndAlso renews.ContainsKey(Renewable) Then
            rr = renews(Renewable)
        End If
        s.Renewable = rr
        Return s
    End Function

    Public Sub SetZone(y As Zone)
        ZoneField = y
    End Sub
    Public Sub SetRenewable(y As Renewable)
        RenewableField = y
    End Sub
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise

        ' Contains compares instances, so a zone with an equal GUID but a different object is
        ' swapped for the project's own instance. First throws if no project zone has that GUID.
        If Not TheProject.Zones.Contains(ZoneField) Then    're-link unloaded elements
            ZoneField = TheProject.Zones.First(Function(x) x.GUID = ZoneField.GUID)
        End If
        ' SetZone is passed as the setter delegate because the zone is stored as an index into
        ' TheProject.Zones.
        node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)
        node.Serialise("PVEligible", PVEligibleField)
        node.Serialise("SolarEligible", SolarEligibleField)
        node.Serialise("DisplacementEligible", DisplacementEligibleField)
        node.Serialise("Number", NumberField)
        node.Serialise("Area", AreaField)

        ' The renewable is indexed into the plantroom's renewable list in the same way as the
        ' zone, using SetRenewable as the setter.
        node.SerialiseIndex(Of Renewable)("Renewable", TheProject.Plantroom.Renewables, RenewableField, AddressOf SetRenewable)
        node.Serialise("BEName", BENameField)
        node.Serialise("bRemove", bRemoveField)
    End Sub

End Class
