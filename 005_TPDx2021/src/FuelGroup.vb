''' <summary>
''' Represents a fuel group in a plant room tied to an optional fuel source. The plant-room
''' constructor gives it a name unique among the room's fuel groups, Export adds it to a TPD plant
''' room once, and GetResults reads demand from the exported object.
''' </summary>
Public Class FuelGroup
    Inherits BaseGroup

    Public AlreadyExported As Boolean = False

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        FuelSource = Nothing
        Name = RM.GetString("LBL_NewFuelGroup")
        TypeField = tpdxEnums.GroupType.Fuel
        Dim nc As Integer = 0
restart:
        For Each g As FuelGroup In pl.FuelGroups
            If g IsNot Me Then
                If g.Name = Name Then
                    nc += 1
                    Name = RM.GetString("LBL_NewFuelGroup") & " " & nc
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

    Public Overrides Function Clone(pl As Plantroom) As BaseGroup
        ' Name and GUID are assigned after the constructor's renaming, so the clone carries the
        ' source's values and shares its fuel source.
        Return New FuelGroup(pl) With {.GUID = GUID, .Name = Name, .TPDxID = TPDxID, .FuelSource = FuelSource}
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
        If AlreadyExported Then
            Return TPDObject
        End If
        If plnt Is Nothing Then Throw New ArgumentNullException("plnt")
        Dim g As TPD.FuelGroup = plnt.AddFuelGroup
        g.Name = Name
        ' The link is made only when the fuel source already holds a TPD object, so fuel sources
        ' must be exported before this group to be connected.
        If FuelSource IsNot Nothing AndAlso FuelSource.TPDObject IsNot Nothing Then
            g.SetFuelSource(1, FuelSource.TPDObject)
        End If
        GUID = g.GUID

        TPDObject = g
        Return g
    End Function

    Public Overrides Function GetResults() As Object
        Dim samp As Array = CType(TPDObject, TPD.FuelGroup).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.FuelGroupDemand, FuelSource, samp)

    End Function

    Public Sub SetFuelSource(y As IFuelSource)
        FuelSource = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' Writes the fuel source as an entry of the plant room's list; on read, the value is
        ' restored through SetFuelSource.
        node.SerialiseIndex(Of IFuelSource)("FuelSource", PlantRoom.FuelSources, FuelSource, AddressOf SetFuelSource)
        node.Serialise("AlreadyExported", Me.AlreadyExported)
    End Sub

End Class
