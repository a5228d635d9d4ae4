''' <summary>
''' Represents an electrical group in a plant room, optionally tied to a fuel source and carrying an
''' integer-backed group type. The plant-room constructor makes the name unique among the room's
''' electrical groups. Export adds the group to a TPD plant room once and links the fuel source only
''' if that source has already been exported. GetResults reads the exported object, so it must
''' follow Export. Serialise stores the fuel source by its place in the plant room's fuel source
''' list. On read, it assigns a type to groups stored with type 0 whose name matches one of two
''' localized labels.
''' </summary>
Public Class ElecGroup
    Inherits BaseGroup

    Private ElectricalGroupTypeField As Integer

    Public AlreadyExported As Boolean = False

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        FuelSource = Nothing
        Name = RM.GetString("LBL_NewElectricalGroup")
        TypeField = tpdxEnums.GroupType.Electrical
        Dim nc As Integer = 0
restart:
        ' Restarts the scan after each rename so that an earlier group already holding the new
        ' suffix is also caught.
        For Each g As ElecGroup In pl.ElectricGroups
            If g IsNot Me Then
                If g.Name = Name Then
                    nc += 1
                    Name = RM.GetString("LBL_NewElectricalGroup") & " " & nc
                    GoTo restart
                End If
            End If
        Next
    End Sub

    Private _FuelSource As IFuelSource
    Public Property FuelSource() As IFuelSource
        Get
            Return _FuelSource
        End Get
        Set(ByVal value As IFuelSource)
            _FuelSource = value
        End Set
    End Property

    Public Property ElectricalGroupType() As TPD.tpdElectricalGroupType
        Get
            Return ElectricalGroupTypeField
        End Get
        Set(ByVal value As TPD.tpdElectricalGroupType)
            ElectricalGroupTypeField = value
        End Set
    End Property


    Public Overrides Function Clone(pl As Plantroom) As BaseGroup
        ' The initializer runs after the constructor's renaming. The clone therefore keeps the
        ' source's name, GUID and fuel source reference, while AlreadyExported starts as False.
        Return New ElecGroup(pl) With {.GUID = GUID, .Name = Name, .ElectricalGroupType = ElectricalGroupType, .TPDxID = TPDxID, .FuelSource = FuelSource}
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
        ' This check comes before the null check, so an already exported group returns its cached
        ' TPD object even when plnt is Nothing.
        If AlreadyExported Then
            Return TPDObject
        End If
        If plnt Is Nothing Then Throw New ArgumentNullException("plnt")
        Dim g As TPD.ElectricalGroup = plnt.AddElectricalGroup
        g.Name = Name
        g.ElectricalGroupType = ElectricalGroupType
        If FuelSource IsNot Nothing AndAlso FuelSource.TPDObject IsNot Nothing Then
            g.SetFuelSource(1, FuelSource.TPDObject)
        End If
        GUID = g.GUID
        TPDObject = g
        Return g
    End Function

    Public Overrides Function GetResults() As Object
        Dim samp As Array = CType(TPDObject, TPD.ElectricalGroup).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.ElecGroupDemand, FuelSource, samp)
    End Function

    Public Sub SetFuelSource(y As IFuelSource)
        FuelSource = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.SerialiseIndex(Of IFuelSource)("FuelSource", PlantRoom.FuelSources, FuelSource, AddressOf SetFuelSource)

        node.Serialise("ElectricalGroupType", Me.ElectricalGroupTypeField)
        node.Serialise("AlreadyExported", Me.AlreadyExported)
        If node.Type = XmlWrapper.WRType.Read Then
            ' Applies only when reading. A stored type of 0 becomes 1 or 4 when the name equals
            ' the matching localized label, and any other name keeps 0.
            If Me.ElectricalGroupTypeField = 0 AndAlso Name = RM.GetString("LBL_ElectricalGroupFans") Then
                ElectricalGroupType = 1
            ElseIf Me.ElectricalGroupTypeField = 0 AndAlso Name = RM.GetString("LBL_ElectricalGroupDirectElectric") Then
                ElectricalGroupType = 4
            End If
        End If
    End Sub

End Class
