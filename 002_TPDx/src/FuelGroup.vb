' Models a fuel group that may link to a FuelSource. Export adds a FuelGroup to the TPD plant
' room, attaches the fuel source when it has been exported, and stores the result in TPDObject and
' GUID for GetResults. The serialised AlreadyExported flag makes repeated exports return the
' stored object.
Option Explicit On
Option Strict Off

Imports TPD = Interop.TPD


Public Class FuelGroup
    Inherits BaseGroup

    Private FuelSourceField As FuelSource = Nothing
    Public AlreadyExported As Boolean = False

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Name = RM.GetString("LBL_NewFuelGroup")
        TypeField = TypeOfGroups.tpdGrpFuel
    End Sub

    Public Property FuelSource() As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal Value As FuelSource)
            FuelSourceField = Value
        End Set
    End Property

    Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup

        ' Only GUID, Name and TPDxID are copied, so the clone starts with no fuel source and
        ' AlreadyExported set to False.
        Return New FuelGroup(pl) With {.GUID=GUID, .Name=Name, .TPDxID=TPDxID}

    End Function
    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object

        ' Nothing in this class clears the flag, so later calls return the first TPDObject.
        If AlreadyExported Then Return TPDObject

        Dim itm As TPD.FuelGroup = CType(plnt, TPD.IPlantRoom).AddFuelGroup
        With itm
            .Name = Name
            ' Attached only when the fuel source exists and already has a TPDObject; otherwise the
            ' group is exported without one.
            If FuelSource IsNot Nothing AndAlso FuelSource.TPDObject IsNot Nothing Then _
                itm.SetFuelSource(TPD.tpdFuelSourceType.Electricity, FuelSource.TPDObject)
            GUID = .GUID
        End With

        TPDObject = itm

        Return itm


    End Function

    Public Overrides Function GetResults() As Object
        Dim v As Array = CType(TPDObject, TPD.FuelGroup).GetResultsData(TPD.tpdResultsPeriod.pdANNUAL, TPD.tpdCombinerType.tpdResults_Sum_, 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.FuelGroupDemand, FuelSource, v)
    End Function


    Public Sub SetFuelSource(ByVal y As FuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The fuel source is written as an index into PlantRoom.FuelSources, with SetFuelSource as
        ' the setter callback.
        node.SerialiseIndex(Of FuelSource)("FuelSource", PlantRoom.FuelSources, FuelSourceField, AddressOf Me.SetFuelSource)
        node.Serialise("AlreadyExported", AlreadyExported)
    End Sub
End Class
