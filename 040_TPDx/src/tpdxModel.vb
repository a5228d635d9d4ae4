' Holds an HVAC project model: zones, zone groups, surfaces and systems, plus a Plantroom that
' owns the plant groups, fuel sources, design conditions, renewables and circuits. Clone builds a
' deep copy in dependency order, using dictionaries that map each original object to its copy so
' that cross-references in the copy are rewired to the new objects. PurgeBadData drops combined
' circuits whose linked sub-circuits are missing or whose groups are no longer in the plantroom.
' ReleaseAll clears every cached TPDObject and the shared globals that refer to the document.
' Serialise writes the fields through XmlWrapper while the global TheProject temporarily points at
' this model, and Plantroom gathers simulation results from a TPD document.
Imports System.Collections.ObjectModel
Imports System.Resources
Imports System.Windows.Forms.MessageBox
Imports TPDx.tpdxEnums
Imports TPDx.tpdxGlobals
Imports TPD
Imports Ionic.Zip

Public Class Model : Implements IXmlSerialise
    ''' <summary>
    ''' Shared by all Model instances; Serialise writes this one value for whichever model is being
    ''' serialised.
    ''' </summary>
    Public Shared ProjectDirectory As String = ""

    Private NameField As String = ""
    Private DescriptionField As String = ""
    ''' <summary>Global list of systems</summary>
    Private SystemsField As New Collection(Of HVACSystem)

    Private PlantroomField As New Plantroom

    ''' <summary>Global list of zones</summary>
    Private ZonesField As New Collection(Of Zone)

    Private ZonegroupsField As New Collection(Of ZoneGroup)

    ''' <summary>Global list of surfaces</summary>
    Private SurfacesField As New Collection(Of Surface)
    Private HasSimulatedField As Boolean = False
    Private TPDPathField As String = ""
    ''' <summary>
    ''' Only Serialise reads this field; no property in this class sets it.
    ''' </summary>
    Private TBDField As String = ""

    Private TBDsField As New Collection(Of String)
    Private TSDsField As New Collection(Of String)

    Private CreationObjectField As TPDCreationObject = Nothing
    ''' <summary>
    ''' Supplies the default labels that the Name and Description getters substitute for empty
    ''' values.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager
    Public Shared RegsCountry As RegsType = RegsType.NotRegs

    Property Name As String
        Get
            ' The getter stores the resource label back into the field, so after the first read
            ' the field is no longer empty. Serialise writes NameField directly, so an empty
            ' string is written if Name was never read.
            If NameField = "" Then
                NameField = rm.GetString("LBL_MyHVACSetup")
            End If
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Property Description As String
        Get
            ' Same lazy default as Name: the first read stores the resource label, and Serialise
            ' writes whatever the field holds at that moment.
            If DescriptionField = "" Then
                DescriptionField = rm.GetString("LBL_EnterADescriptionHere")
            End If
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Property TPDFilePath As String
        Get
            Return TPDPathField
        End Get
        Set(value As String)
            TPDPathField = value
        End Set
    End Property

    ''' <summary>
    ''' The setter swaps the collection reference. Code that still holds the old collection keeps
    ''' seeing the old one.
    ''' </summary>
    Property TBDFilePaths As Collection(Of String)
        Get
            Return TBDsField
        End Get
        Set(value As Collection(Of String))
            TBDsField = value
        End Set
    End Property


    Property HasSimulated As Boolean
        Get
            Return HasSimulatedField
        End Get
        Set(value As Boolean)
            HasSimulatedField = value
        End Set
    End Property

    Property Zones As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collection(Of Zone))
            ZonesField = value
        End Set
    End Property

    Property Surfaces As Collection(Of Surface)
        Get
            Return SurfacesField
        End Get
        Set(value As Collection(Of Surface))
            SurfacesField = value
        End Set
    End Property

    Property ZoneGroups As Collection(Of ZoneGroup)
        Get
            Return ZonegroupsField
        End Get
        Set(value As Collection(Of ZoneGroup))
            ZonegroupsField = value
        End Set
    End Property

    Property Systems As Collection(Of HVACSystem)
        Get
            Return SystemsField
        End Get
        Set(value As Collection(Of HVACSystem))
            SystemsField = value
        End Set
    End Property

    Property Plantroom As Plantroom
        Get
            Return PlantroomField
        End Get
        Set(value As Plantroom)
            PlantroomField = value
        End Set
    End Property

    Property TSDs As Collection(Of String)
        Get
            Return TSDsField
        End Get
        Set(value As Collection(Of String))
            TSDsField = value
        End Set
    End Property

    ''' <summary>Gets the zone (whether zone or system) of the given GUID</summary>
    Public Function ZoneByGUID(ByVal guid As String) As Zone
        For Each z As Zone In ZonesField
            If z.GUID = guid Then Return z
        Next
        For Each S As HVACSystem In SystemsField
            For Each z As Zone In S.Zones
                If z.GUID = guid Then Return z
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The return value is preset to Nothing, so a name with no match returns Nothing. With
    ''' duplicate names, the first group in collection order is returned.
    ''' </summary>
    Public Function ZoneGroupByName(ByVal name As String) As ZoneGroup
        ZoneGroupByName = Nothing
        For Each z As ZoneGroup In ZonegroupsField
            If z.Name = name Then Return z
        Next
    End Function

    ''' <summary>Creates the TPD document from the current model</summary>
    Public Sub CreateTPD()
        ' ActiveGrid is cleared before the creation object is built from this model and runs its
        ' task. Clone does the same.
        tpdxGlobals.ActiveGrid = Nothing
        Dim CreationObject As New TPDCreationObject(Me)
        CreationObject.PerformTask()
    End Sub

    ''' <summary>
    ''' Unlike CreateTPD, this keeps the new creation object in CreationObjectField, so the model
    ''' holds on to the most recent one it created.
    ''' </summary>
    Public Function GetCreationObject(ByVal gHW As Integer) As TPDCreationObject
        CreationObjectField = New TPDCreationObject(gHW, Me)
        Return CreationObjectField
    End Function

    ''' <summary>
    ''' The order of the loops matters. Each clone can only be rewired through maps that were
    ''' already filled: fuels before electric, fuel groups, renewables and circuits; conditions
    ''' before renewables and systems; every group kind into bases before zones, circuits and
    ''' systems; zones into myzones before systems and surfaces. The result is returned through the
    ''' function name.
    ''' </summary>
    Public Function Clone() As Model
        tpdxGlobals.ActiveGrid = Nothing
        Clone = New Model
        Dim fuels As New Dictionary(Of FuelSource, FuelSource)
        Dim bases As New Dictionary(Of BaseGroup, BaseGroup)
        Dim myzones As New Dictionary(Of String, Zone)
        Dim mygroups As New Dictionary(Of ZoneGroup, ZoneGroup)
        Dim conditions As New Dictionary(Of DesignCondition, DesignCondition)
        Dim renew As New Dictionary(Of Renewable, Renewable)
        Clone.HasSimulated = HasSimulated
        ' Copying through the getters stores the resource default labels in the clone as literal
        ' text when the source fields are empty.
        Clone.Name = Name
        Clone.Description = Description
        Clone.TPDFilePath = TPDFilePath
        For Each T As String In TBDFilePaths
            Clone.TBDFilePaths.Add(T)
        Next
        For Each T As String In TSDs
            Clone.TSDs.Add(T)
        Next
        ' Zone groups are cloned first so that zone clones can be pointed at their group copies
        ' through mygroups.
        For Each t As ZoneGroup In ZoneGroups
            Dim NewItem As ZoneGroup
            NewItem = t.Clone
            mygroups.Add(t, NewItem)
            Clone.ZoneGroups.Add(NewItem)
        Next
        For Each t As FuelSource In Plantroom.FuelSources
            Dim NewItem As FuelSource
            NewItem = t.Clone
            fuels.Add(t, NewItem)
            Clone.Plantroom.FuelSources.Add(NewItem)
        Next
        For Each t As DesignCondition In Plantroom.DesignConditions
            Dim NewCondition As DesignCondition
            NewCondition = t.Clone
            conditions.Add(t, NewCondition)
            Clone.Plantroom.DesignConditions.Add(NewCondition)
        Next
        For Each t As ElecGroup In Plantroom.ElectricGroups
            Dim NewItem As ElecGroup
            NewItem = t.Clone
            ' fuels.Item throws KeyNotFoundException when the group's fuel source is not one of
            ' Plantroom.FuelSources. The fuel group loop below checks ContainsKey first, and
            ' otherwise keeps whatever its clone already holds.
            If t.FuelSource IsNot Nothing Then NewItem.FuelSource = fuels.Item(t.FuelSource)
            ' Electric, DHW, heat, cool, refrigerant and fuel groups all go into the single bases
            ' map keyed by the original object. Adding the same object twice throws
            ' ArgumentException.
            bases.Add(t, NewItem)
            Clone.Plantroom.ElectricGroups.Add(NewItem)
        Next
        For Each t As Renewable In Plantroom.Renewables
            Dim NewItem As Renewable
            ' Renewables clone with the fuels map so their fuel links point at the copied fuel
            ' sources.
            NewItem = t.Clone(fuels)
            ' A panel's design condition is pointed at its copy, as components' are.
            If TypeOf NewItem Is PVPanel Then
                Dim dc As DesignCondition = DirectCast(NewItem, PVPanel).DesignCondition
                ' A condition that is not in this plantroom's DesignConditions becomes Nothing in
                ' the copy, rather than staying shared with the original model.
                DirectCast(NewItem, PVPanel).DesignCondition = If(dc IsNot Nothing AndAlso conditions.ContainsKey(dc), conditions(dc), Nothing)
            End If
            renew.Add(t, NewItem)
            Clone.Plantroom.Renewables.Add(NewItem)
        Next
        For Each t As DHWGroup In Plantroom.DHWGroups
            Dim NewItem As DHWGroup
            NewItem = t.Clone
            bases.Add(t, NewItem)
            Clone.Plantroom.DHWGroups.Add(NewItem)
        Next
        For Each t As HeatGroup In Plantroom.HeatGroups
            Dim NewItem As HeatGroup
            NewItem = t.Clone
            bases.Add(t, NewItem)
            Clone.Plantroom.HeatGroups.Add(NewItem)
        Next
        For Each t As CoolGroup In Plantroom.CoolGroups
            Dim NewItem As CoolGroup
            NewItem = t.Clone
            bases.Add(t, NewItem)
            Clone.Plantroom.CoolGroups.Add(NewItem)
        Next
        For Each t As RefGroup In Plantroom.RefrigerantGroups
            Dim NewItem As RefGroup
            NewItem = t.Clone
            bases.Add(t, NewItem)
            Clone.Plantroom.RefrigerantGroups.Add(NewItem)
        Next
        For Each t As FuelGroup In Plantroom.FuelGroups
            Dim NewItem As FuelGroup
            NewItem = t.Clone
            If t.FuelSource IsNot Nothing AndAlso fuels.ContainsKey(t.FuelSource) Then NewItem.FuelSource = fuels(t.FuelSource)
            bases.Add(t, NewItem)
            Clone.Plantroom.FuelGroups.Add(NewItem)
        Next
        For Each t As Zone In Zones
            Dim NewZone As Zone
            NewZone = t.Clone(bases, mygroups)
            ' Copies are keyed by GUID, not by object, so later clones look zones up by GUID. Two
            ' zones with the same GUID would make Add throw.
            myzones.Add(t.GUID, NewZone)
            Clone.Zones.Add(NewZone)
        Next
        ' Circuits are cloned after all groups and renewables exist, because they receive the
        ' fuels, renew and bases maps.
        For Each t As BaseCircuit In Plantroom.Circuits
            Dim NewCircuit As BaseCircuit
            NewCircuit = t.Clone(fuels, renew, bases)
            Clone.Plantroom.Circuits.Add(NewCircuit)
        Next
        For Each s As HVACSystem In Systems
            Dim NewSystem As HVACSystem
            NewSystem = s.Clone(myzones, bases, conditions)
            Clone.Systems.Add(NewSystem)
        Next
        For Each sfc As Surface In Surfaces
            Dim newsurface As Surface = sfc.Clone(myzones, renew)
            Clone.Surfaces.Add(newsurface)
        Next
    End Function

    ''' <summary>
    ''' Iterates from the last index down so a removal never shifts a circuit that has not been
    ''' visited yet. With three circuits, i runs 2, 1, 0, and removing index 2 leaves indices 0 and
    ''' 1 in place.
    ''' </summary>
    Public Sub PurgeBadData()

        'Check circuits for nothing attached and purge if required
        For i = Plantroom.Circuits.Count - 1 To 0 Step -1
            Select Case Plantroom.Circuits(i).Type
                ' These port and exchanger types are passed over explicitly. Types not named in
                ' the Select are likewise left untouched.
                Case CircuitType.SHW_Port, _
                    CircuitType.H_BoilerCHPPort, _
                    CircuitType.D_BoilerExch
                    Continue For
                Case CircuitType.HD_Boiler2TankSHW
                    Dim ckld As hdcircBoiler2TankSHW = Plantroom.Circuits(i)
                    ' The null checks must come before the ElseIf, because the ElseIf dereferences
                    ' each sub-circuit to read its group. VB's Or does not short-circuit, but
                    ' every operand here is a plain Is Nothing test.
                    If ckld.DHWCircuit Is Nothing Or _
                        ckld.HeatingCircuit Is Nothing Or _
                        ckld.SHWCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    ElseIf Not Plantroom.DHWGroups.Contains(ckld.DHWCircuit.DHWGroup) Or _
                        Not Plantroom.HeatGroups.Contains(ckld.HeatingCircuit.HeatGroup) Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    End If
                Case CircuitType.HD_BoilerCHP
                    Dim bcckld As hdcircBoilerCHP = Plantroom.Circuits(i)
                    If bcckld.DHWCircuit Is Nothing Or _
                        bcckld.HeatingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    ElseIf Not Plantroom.DHWGroups.Contains(bcckld.DHWCircuit.DHWGroup) Or _
                        Not Plantroom.HeatGroups.Contains(bcckld.HeatingCircuit.HeatGroup) Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    End If
                Case CircuitType.HD_BoilerTank
                    Dim btckld As hdcircBoilerTank = Plantroom.Circuits(i)
                    If btckld.DHWCircuit Is Nothing Or _
                        btckld.HeatingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    ElseIf Not Plantroom.DHWGroups.Contains(btckld.DHWCircuit.DHWGroup) Or _
                        Not Plantroom.HeatGroups.Contains(btckld.HeatingCircuit.HeatGroup) Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    End If
                Case CircuitType.HD_BoilerTankSHW
                    Dim tsckld As hdcircBoiler1TankSHW = Plantroom.Circuits(i)
                    If tsckld.DHWCircuit Is Nothing Or _
                        tsckld.HeatingCircuit Is Nothing Or _
                        tsckld.SHWCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    ElseIf Not Plantroom.DHWGroups.Contains(tsckld.DHWCircuit.DHWGroup) Or _
                        Not Plantroom.HeatGroups.Contains(tsckld.HeatingCircuit.HeatGroup) Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    End If
                Case CircuitType.HDC_CHP
                    ' The trigeneration case also requires a cooling sub-circuit whose CoolGroup
                    ' is still in CoolGroups.
                    Dim ckld As trigenCHPAbs = Plantroom.Circuits(i)
                    If ckld.DHWCircuit Is Nothing Or _
                        ckld.HeatingCircuit Is Nothing Or _
                        ckld.CoolingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    ElseIf Not Plantroom.DHWGroups.Contains(ckld.DHWCircuit.DHWGroup) Or _
                        Not Plantroom.HeatGroups.Contains(ckld.HeatingCircuit.HeatGroup) Or _
                        Not Plantroom.CoolGroups.Contains(ckld.CoolingCircuit.CoolGroup) Then
                        Plantroom.Circuits.Remove(Plantroom.Circuits(i))
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Clears TPDObject on components of systems and circuits, and on cool, DHW, electric and heat
    ''' groups, fuel sources, renewables, zones and design conditions. It then empties the global
    ''' custom fuel sources and document references and forces a garbage collection, so the dropped
    ''' references can be reclaimed at once.
    ''' </summary>
    Public Sub ReleaseAll()
        For Each s As HVACSystem In Systems
            For Each c As compBase In s.Components
                c.TPDObject = Nothing
            Next
        Next
        For Each T As BaseCircuit In Plantroom.Circuits
            For Each c As compBase In T.Components
                c.TPDObject = Nothing
            Next
        Next
        For Each t As CoolGroup In Plantroom.CoolGroups
            t.TPDObject = Nothing
        Next
        For Each t As DHWGroup In Plantroom.DHWGroups
            t.TPDObject = Nothing
        Next
        For Each t As ElecGroup In Plantroom.ElectricGroups
            t.TPDObject = Nothing
        Next
        For Each t As HeatGroup In Plantroom.HeatGroups
            t.TPDObject = Nothing
        Next
        For Each t As FuelSource In Plantroom.FuelSources
            t.TPDObject = Nothing
        Next
        For Each t As Renewable In Plantroom.Renewables
            t.TPDObject = Nothing
        Next
        For Each t As Zone In Zones
            t.TPDObject = Nothing
        Next
        For Each t As DesignCondition In Plantroom.DesignConditions
            t.TPDObject = Nothing
        Next
        For Each t As TPD.FuelSource In CustomFuelSources
        Next
        tpdxGlobals.CustomFuelSources.Clear()
        activeDoc = Nothing
        ExistingPlantroom = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Makes this model the global TheProject before setting the launch client type.
    ''' </summary>
    Public Sub ForceModel(ByVal type As LaunchClientType)
        TheProject = Me
        SetLaunchClient(type)
    End Sub

    ''' <summary>
    ''' Passes the tpdxModel argument, not the instance it is called on, to CopyProjectFromStudio.
    ''' </summary>
    Public Sub ExportTPDxModel(ByVal strPath As String, ByVal tpdxModel As Model)
        CopyProjectFromStudio(strPath, tpdxModel)
    End Sub

    Public Shared Sub ForceClient(ByVal type As LaunchClientType)
        SetLaunchClient(type)
    End Sub

    ''' <summary>
    ''' TheProject is swapped to this model for the duration, so nested serialisers that read the
    ''' global see this model, then it is restored. There is no Try/Finally, so if a nested call
    ''' throws, TheProject is left pointing at this model.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        Dim currentProject As Model
        currentProject = TheProject
        TheProject = Me
        node.Serialise("Name", NameField)
        node.Serialise("Description", DescriptionField)
        ' Zone groups are written before zones, and zones and surfaces before the plantroom and
        ' systems. Systems go through SerialiseGeneric, unlike the other collections.
        node.Serialise("ZoneGroup", ZonegroupsField)
        node.Serialise("Zone", ZonesField)
        node.Serialise("Surface", SurfacesField)
        node.Serialise("Plantroom", PlantroomField)
        node.SerialiseGeneric("System", SystemsField)
        node.Serialise("HasSimulated", HasSimulatedField)
        node.Serialise("TPDPath", TPDPathField)
        node.Serialise("TBD", TBDField)
        node.Serialise("TBDse", TBDsField)
        node.Serialise("TSDse", TSDsField)
        node.Serialise("ProjectDirectory", ProjectDirectory)
        TheProject = currentProject
    End Sub

End Class

''' <summary>
''' The collection properties are read-only, but each returns the live collection, so callers add to
''' and remove from the plantroom's own lists in place.
''' </summary>
Public Class Plantroom : Implements IXmlSerialise
    ''' <summary>Electric Groups defined by the user</summary>
    Private ElecGroupsField As New Collection(Of ElecGroup)
    ''' <summary>Heating Groups defined by the user</summary>
    Private HeatGroupsField As New Collection(Of HeatGroup)
    ''' <summary>Cool Groups defined by the user</summary>
    Private CoolGroupsField As New Collection(Of CoolGroup)
    ''' <summary>DHW Groups defined by the user</summary>
    Private DHWGroupsField As New Collection(Of DHWGroup)
    ''' <summary>Refrig Groups defined by the user</summary>
    Private RefGroupsField As New Collection(Of RefGroup)
    ''' <summary>Fuel Groups defined by the user</summary>
    Private FuelGroupsField As New Collection(Of FuelGroup)

    ''' <summary>Global list of circuits</summary>
    Private CircuitsField As New Collection(Of BaseCircuit)

    'Global these as they are sources for all.....
    Private FuelSourcesField As New Collection(Of FuelSource)

    Private DesignConditionsField As New Collection(Of DesignCondition)

    Private RenewablesField As New Collection(Of Renewable)
    ''' <summary>
    ''' The getter returns the first fuel source of grid-supplied type. When there is none, it
    ''' creates one and adds it to FuelSources, so the first read on such a plantroom grows that
    ''' collection by one, and later reads return that same object.
    ''' </summary>
    ReadOnly Property GridSuppliedElectricitySource() As FuelSource
        Get
            Dim fsrcGrid As FuelSource = Nothing
            For Each fsrc As FuelSource In FuelSources
                If fsrc.Type = FuelType.GridSuppliedElectricity Then
                    fsrcGrid = fsrc
                    Exit For
                End If
            Next
            If fsrcGrid Is Nothing Then
                fsrcGrid = New FuelSource(FuelType.GridSuppliedElectricity)
                FuelSources.Add(fsrcGrid)
            End If
            Return fsrcGrid
        End Get
    End Property
    ReadOnly Property ElectricGroups As Collection(Of ElecGroup)
        Get
            Return ElecGroupsField
        End Get
    End Property
    ReadOnly Property HeatGroups As Collection(Of HeatGroup)
        Get
            Return HeatGroupsField
        End Get
    End Property
    ReadOnly Property CoolGroups As Collection(Of CoolGroup)
        Get
            Return CoolGroupsField
        End Get
    End Property
    ReadOnly Property DHWGroups As Collection(Of DHWGroup)
        Get
            Return DHWGroupsField
        End Get
    End Property
    ReadOnly Property RefrigerantGroups As Collection(Of RefGroup)
        Get
            Return RefGroupsField
        End Get
    End Property

    ReadOnly Property FuelGroups As Collection(Of FuelGroup)
        Get
            Return FuelGroupsField
        End Get
    End Property

    ReadOnly Property FuelSources As Collection(Of FuelSource)
        Get
            Return FuelSourcesField
        End Get
    End Property

    ReadOnly Property Circuits As Collection(Of BaseCircuit)
        Get
            Return CircuitsField
        End Get
    End Property

    ReadOnly Property DesignConditions As Collection(Of DesignCondition)
        Get
            Return DesignConditionsField
        End Get
    End Property

    ReadOnly Property Renewables As Collection(Of Renewable)
        Get
            Return RenewablesField
        End Get
    End Property

    ''' <summary>
    ''' Results come from plant room 1 of the document's energy centre. Electric groups come first,
    ''' then each circuit's results, then one result per renewable.
    ''' </summary>
    Public Function RetrieveResults(ByVal doc As TPDDoc) As Collection(Of ResultContainer)
        RetrieveResults = New Collection(Of ResultContainer)
        Dim plant As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For Each group As ElecGroup In ElectricGroups
            ' Each electric group's TPDObject is re-resolved by GUID, replacing any earlier
            ' reference. It is set to Nothing when no component matches.
            group.TPDObject = GetElecGroupObject(plant, group.GUID)
            Dim groupTPD As ElectricalGroup = group.TPDObject
            RetrieveResults.Add(group.GetResults)
        Next
        For Each cir As BaseCircuit In Circuits
            Dim mresults As Collection(Of ResultContainer) = cir.RetrieveResults(doc)
            For Each mresult In mresults
                ' Every result from a circuit is tagged with that circuit's BRUKL_HVACMonitoring
                ' value before it is added.
                mresult.BRUKL_HVACMonitoring = cir.BRUKL_HVACMonitoring
            Next
            ' A circuit's results are appended in reverse. If it returns a, b, c, they are added
            ' as c, b, a.
            For v = mresults.Count - 1 To 0 Step -1
                RetrieveResults.Add(mresults(v))
            Next
        Next
        For Each rg As Renewable In Renewables
            RetrieveResults.Add(rg.RetrieveResults(doc))
        Next
    End Function
    ''' <summary>
    ''' TPD component indices run from 1 to GetComponentCount inclusive. Returns the first component
    ''' whose GUID equals the given one, or Nothing when none does.
    ''' </summary>
    Private Function GetElecGroupObject(ByVal plant As TPD.PlantRoom, ByVal guid As String) As PlantComponent
        Dim groupID As Integer = plant.GetComponentCount
        GetElecGroupObject = Nothing
        For e = 1 To groupID
            Dim testpc As PlantComponent = plant.GetComponent(e)
            Dim componentGUID As String = ""
            Try
                ' Components that are not electrical groups fail the cast. The exception is
                ' swallowed and componentGUID keeps its initial value, so the loop moves on. The
                ' GUID is read late-bound through CObj.
                componentGUID = CObj(CType(testpc, ElectricalGroup)).GUID
            Catch ex As Exception
            End Try
            If componentGUID = guid Then
                GetElecGroupObject = testpc
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Fuel sources and design conditions are written before renewables, the groups before
    ''' circuits. Renewables and circuits go through SerialiseGeneric.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("FuelSource", FuelSourcesField)
        node.Serialise("DesignCondition", DesignConditionsField)
        node.SerialiseGeneric("Renewable", RenewablesField)
        node.Serialise("ElecGroup", ElecGroupsField)
        node.Serialise("HeatGroup", HeatGroupsField)
        node.Serialise("CoolGroup", CoolGroupsField)
        node.Serialise("DHWGroup", DHWGroupsField)
        node.Serialise("RefGroup", RefGroupsField)
        node.Serialise("FuelGroup", FuelGroupsField)
        node.SerialiseGeneric("Circuit", CircuitsField)
    End Sub
End Class
