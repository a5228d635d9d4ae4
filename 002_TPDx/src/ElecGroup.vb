' Models an electrical group that may link to a FuelSource and holds an electrical group type.
' Export adds an ElectricalGroup to the TPD plant room and sets its name and type. If the fuel
' source has already been exported, Export also attaches it as electricity. The new object is kept
' in TPDObject and its GUID copied back for GetResults. The public AlreadyExported flag is also
' serialised, and it makes Export return the stored object instead of adding another. Serialise
' writes the fuel source as an index into the plant room's FuelSources list.
Option Explicit On
Option Strict Off

Imports TPD = Interop.TPD


Public Class ElecGroup
    Inherits BaseGroup

    Private FuelSourceField As FuelSource = Nothing
    ''' <summary>
    ''' Held as a raw Integer; the property casts to and from the TPD enum, and Serialise writes
    ''' this integer directly.
    ''' </summary>
    Private ElectricalGroupTypeField As Integer
    Public AlreadyExported As Boolean = False

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Name = RM.GetString("LBL_NewElectricalGroup")
        TypeField = TypeOfGroups.tpdGrpElectrical
    End Sub

    Public Property FuelSource() As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal Value As FuelSource)
            FuelSourceField = Value
        End Set
    End Property


    Public Property ElectricalGroupType() As TPD.tpdElectricalGroupType
        Get
            Return CType(ElectricalGroupTypeField, TPD.tpdElectricalGroupType)
        End Get
        Set(ByVal value As TPD.tpdElectricalGroupType)
            ElectricalGroupTypeField = CInt(value)
        End Set
    End Property

    Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup

        ' Only GUID, Name, type and TPDxID are copied. The clone has no fuel source and
        ' AlreadyExported is False.
        Return New ElecGroup(pl) With {.GUID=GUID, .Name=Name, .ElectricalGroupType=Me.ElectricalGroupType, .TPDxID=TPDxID}

    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object

        ' Nothing in this class resets the flag, so once it is true every call returns the earlier
        ' TPDObject.
        If AlreadyExported Then Return TPDObject

        Dim itm As TPD.ElectricalGroup = CType(plnt, TPD.IPlantRoom).AddElectricalGroup
        With itm
            .Name = Name
            CType(itm, TPD.IElectricalGroup).ElectricalGroupType = Me.ElectricalGroupType
            ' A fuel source with no TPDObject yet is skipped, and the group is exported unlinked.
            If FuelSource IsNot Nothing AndAlso FuelSource.TPDObject IsNot Nothing Then _
                itm.SetFuelSource(TPD.tpdFuelSourceType.Electricity, FuelSource.TPDObject)
            GUID = .GUID
        End With

        TPDObject = itm

        Return itm


    End Function

    Public Overrides Function GetResults() As Object
        Dim v As Array = CType(TPDObject, TPD.ElectricalGroup).GetResultsData(TPD.tpdResultsPeriod.pdANNUAL, TPD.tpdCombinerType.tpdResults_Sum_, 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.ElecGroupDemand, FuelSource, v)
    End Function


    Public Sub SetFuelSource(ByVal y As FuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The fuel source is stored by its position in PlantRoom.FuelSources, with SetFuelSource
        ' passed so the wrapper can assign the reference.
        node.SerialiseIndex(Of FuelSource)("FuelSource", PlantRoom.FuelSources, FuelSourceField, AddressOf Me.SetFuelSource)
        node.Serialise("ElectricalGroupType", ElectricalGroupTypeField)
        node.Serialise("AlreadyExported", AlreadyExported)

        ' Only for XML nodes, a type still ET_Unknown is inferred by comparing Name with localised
        ' labels. For example, an unknown type named with the fans label becomes ET_Fans. A
        ' renamed group keeps ET_Unknown.
        If node.Type = XmlWrapper.NodeType.Xml Then
            If ElectricalGroupTypeField = TPD.tpdElectricalGroupType.ET_Unknown AndAlso Name = RM.GetString("LBL_ElectricalGroupFans") Then ElectricalGroupType = TPD.tpdElectricalGroupType.ET_Fans
            If ElectricalGroupTypeField = TPD.tpdElectricalGroupType.ET_Unknown AndAlso Name = RM.GetString("LBL_ElectricalGroupDirectElectric") Then ElectricalGroupType = TPD.tpdElectricalGroupType.ET_DirectElectric
        End If


    End Sub
End Class
