' Holds one HVAC setup: zone groups, zones, surfaces, systems, a plantroom, and the TPD, TBD and
' TSD paths tied to it. Clone builds a deep copy in dependency order. It keeps dictionaries from
' each original object to its copy, so that later copies point at copied sources, groups,
' conditions, zones and renewables rather than the originals. PurgeBadData drops combined
' plantroom circuits whose linked circuits or groups are gone. ReleaseAll clears every held
' TPDObject plus the shared document state. Serialise runs every field through an XmlWrapper and
' then swaps PVPanel_v1 and sysExtractOnly_v1 items for their current classes.
Imports System.IO

Public Class Model
    Implements IXmlSerialise

    ''' <summary>
    ''' Shared by every Model instance, so Serialise writes the same value for whichever model is
    ''' being serialised.
    ''' </summary>
    Public Shared ProjectDirectory As String = ""

    Public Property Path As String = ""
    Private NameField As String = ""
    Private DescriptionField As String = ""
    Private SystemsField As New Collection(Of HVACSystem)
    ''' <summary>
    ''' The plantroom receives this model as its owner when the model is constructed, so a new Model
    ''' already has an empty plantroom that Clone fills.
    ''' </summary>
    Private PlantroomField As New Plantroom(Me)
    Private ZonesField As New Collection(Of Zone)
    Private ZonegroupsField As New Collection(Of ZoneGroup)
    Private SurfacesField As New Collection(Of Surface)

    Private HasSimulatedField As Boolean = False
    Private TPDPathField As String = ""
    Private TBDField As String = ""
    Private TBDsField As New Collection(Of String)
    Private TSDsField As New Collection(Of String)
    Private CreationObjectField As TPDCreationObject = Nothing

    Public Sub New()
    End Sub

    Public Property Name As String
        Get
            ' The getter stores the resource label the first time it finds an empty name, so
            ' reading Name changes NameField. Serialise writes NameField directly, so an empty
            ' name is written as empty unless Name was read first.
            If NameField = "" Then
                NameField = RM.GetString("LBL_MyHVACSetup")
            End If

            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Public Property Description As String
        Get
            ' Same lazy default as Name: the first read of an empty description stores the
            ' resource label in the field.
            If DescriptionField = "" Then
                DescriptionField = RM.GetString("LBL_EnterADescriptionHere")
            End If

            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Public Property TPDFilePath As String
        Get
            Return TPDPathField
        End Get
        Set(value As String)
            TPDPathField = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only only for the reference; callers add and remove entries in place, as Clone does on
    ''' the new model.
    ''' </summary>
    Public ReadOnly Property TBDFilePaths As Collection(Of String)
        Get
            Return TBDsField
        End Get
    End Property

    Public Property HasSimulated As Boolean
        Get
            Return HasSimulatedField
        End Get
        Set(ByVal value As Boolean)
            HasSimulatedField = value
        End Set
    End Property

    Public ReadOnly Property Zones As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
    End Property

    Public ReadOnly Property Surfaces As Collection(Of Surface)
        Get
            Return SurfacesField
        End Get
    End Property

    Public ReadOnly Property ZoneGroups As Collection(Of ZoneGroup)
        Get
            Return ZonegroupsField
        End Get
    End Property

    Public ReadOnly Property Systems As Collection(Of HVACSystem)
        Get
            Return SystemsField
        End Get
    End Property

    Public Property Plantroom As Plantroom
        Get
            Return PlantroomField
        End Get
        Set(value As Plantroom)
            PlantroomField = value
        End Set
    End Property

    Public ReadOnly Property TSDs As Collection(Of String)
        Get
            Return TSDsField
        End Get
    End Property

    ''' <summary>
    ''' Model-level zones are searched before each system's Zones, and the first GUID match wins. If
    ''' a GUID appears in both places, the model-level zone is returned. Nothing is returned when
    ''' there is no match.
    ''' </summary>
    Public Function ZoneByGUID(guid As String) As Zone
        For Each z As Zone In ZonesField
            If z.GUID = guid Then
                Return z
            End If
        Next

        For Each s As HVACSystem In SystemsField
            For Each z As Zone In s.Zones
                If z.GUID = guid Then
                    Return z
                End If
            Next
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' A linear scan that returns the first group whose name matches exactly, or Nothing when none
    ''' does.
    ''' </summary>
    Public Function ZoneGroupByName(name As String) As ZoneGroup
        Dim zg As ZoneGroup = Nothing
        For Each g As ZoneGroup In ZonegroupsField
            If g.Name = name Then
                zg = g
                Exit For
            End If
        Next

        Return zg
    End Function

    Public Sub CreateTPD()
        ActiveGrid = Nothing

        Dim t As New TPDCreationObject(Me)

        t.PerformTask()
    End Sub

    ''' <summary>
    ''' Replaces any earlier stored creation object with one built on the gHW handle. Unlike
    ''' CreateTPD it does not call PerformTask, so the caller must run it.
    ''' </summary>
    Public Function GetCreationObject(gHW As Integer) As TPDCreationObject
        CreationObjectField = New TPDCreationObject(gHW, Me)
        Return CreationObjectField
    End Function

    ''' <summary>
    ''' srcs is ByRef. When Nothing is passed, a new dictionary is assigned back, so the caller
    ''' always ends up with the mapping from original to copied fuel sources. A dictionary that
    ''' already holds one of this plantroom's sources makes the Add below throw on the duplicate
    ''' key.
    ''' </summary>
    Public Function Clone(ByRef srcs As Dictionary(Of IFuelSource, IFuelSource)) As Model
        ActiveGrid = Nothing
        Dim result As New Model
        If srcs Is Nothing Then
            srcs = New Dictionary(Of IFuelSource, IFuelSource)
        End If
        ' groupMap is typed on BaseGroup, so one dictionary resolves electric, DHW, heat, cool,
        ' refrigerant and fuel groups for the zone, circuit and system clones further down.
        ' zoneMap is keyed by GUID rather than by object.
        Dim groupMap As New Dictionary(Of BaseGroup, BaseGroup)
        Dim zoneMap As New Dictionary(Of String, Zone)
        Dim zonegroupMap As New Dictionary(Of ZoneGroup, ZoneGroup)
        Dim condMap As New Dictionary(Of DesignCondition, DesignCondition)
        Dim renewablesMap As New Dictionary(Of Renewable, Renewable)

        result.HasSimulated = HasSimulated
        ' Reads go through the getters, so an empty name or description in the source becomes the
        ' resource label in both the source and the copy.
        result.Name = Name
        result.Description = Description
        result.TPDFilePath = TPDFilePath
        For Each bld As String In TBDFilePaths
            result.TBDFilePaths.Add(bld)
        Next

        For Each s As String In TSDs
            result.TSDs.Add(s)
        Next

        ' Zone groups are copied first because each zone copy looks up its group in zonegroupMap.
        For Each zg As ZoneGroup In ZoneGroups
            Dim newzg As ZoneGroup = zg.Clone(result)
            zonegroupMap.Add(zg, newzg)
            result.ZoneGroups.Add(newzg)
        Next

        ' Fuel sources must be mapped before the electric and fuel groups, which swap their
        ' FuelSource for the copy through srcs.
        For Each src As IFuelSource In Plantroom.FuelSources
            Dim newSrc As IFuelSource = src.Clone
            srcs.Add(src, newSrc)
            result.Plantroom.FuelSources.Add(newSrc)
        Next

        For Each cond As DesignCondition In Plantroom.DesignConditions
            Dim newCond As DesignCondition = cond.Clone
            condMap.Add(cond, newCond)
            result.Plantroom.DesignConditions.Add(newCond)
        Next

        For Each eg As ElecGroup In Plantroom.ElectricGroups
            Dim newEg As ElecGroup = eg.Clone(result.Plantroom)
            If eg.FuelSource IsNot Nothing Then
                ' This uses the indexer without a ContainsKey check, so an electric group whose
                ' source is not in the plantroom's FuelSources raises KeyNotFoundException.
                newEg.FuelSource = srcs(eg.FuelSource)
            End If
            groupMap.Add(eg, newEg)
            result.Plantroom.ElectricGroups.Add(newEg)
        Next

        ' Renewables are copied before circuits and surfaces, which both receive renewablesMap.
        For Each re As Renewable In Plantroom.Renewables
            Dim newr As Renewable = re.Clone(result.Plantroom, srcs)
            ' A panel's design condition is pointed at its copy, as components' are.
            If TypeOf re Is PVPanel AndAlso DirectCast(re, PVPanel).DesignCondition IsNot Nothing AndAlso condMap.ContainsKey(DirectCast(re, PVPanel).DesignCondition) Then
                DirectCast(newr, PVPanel).DesignCondition = condMap(DirectCast(re, PVPanel).DesignCondition)
            End If
            renewablesMap.Add(re, newr)
            result.Plantroom.Renewables.Add(newr)
        Next

        ' Each group copy is keyed by its original, so two plantroom lists holding the same group
        ' would make groupMap.Add throw.
        For Each dg As DHWGroup In Plantroom.DHWGroups
            Dim newdg As DHWGroup = dg.Clone(result.Plantroom)
            groupMap.Add(dg, newdg)
            result.Plantroom.DHWGroups.Add(newdg)
        Next

        For Each hg As HeatGroup In Plantroom.HeatGroups
            Dim newhg As HeatGroup = hg.Clone(result.Plantroom)
            groupMap.Add(hg, newhg)
            result.Plantroom.HeatGroups.Add(newhg)
        Next

        For Each cg As CoolGroup In Plantroom.CoolGroups
            Dim newcg As CoolGroup = cg.Clone(result.Plantroom)
            groupMap.Add(cg, newcg)
            result.Plantroom.CoolGroups.Add(newcg)
        Next

        For Each rg As RefGroup In Plantroom.RefrigerantGroups
            Dim newrg As BaseGroup = rg.Clone(result.Plantroom)
            groupMap.Add(rg, newrg)
            result.Plantroom.RefrigerantGroups.Add(newrg)
        Next

        For Each fg As FuelGroup In Plantroom.FuelGroups
            Dim newfg As FuelGroup = fg.Clone(result.Plantroom)
            ' A fuel group whose source was not copied keeps whatever FuelSource its own Clone
            ' gave it.
            If fg.FuelSource IsNot Nothing AndAlso srcs.ContainsKey(fg.FuelSource) Then newfg.FuelSource = srcs(fg.FuelSource)
            groupMap.Add(fg, newfg)
            result.Plantroom.FuelGroups.Add(newfg)
        Next

        ' Zones need groupMap and zonegroupMap to be complete. Two zones with the same GUID make
        ' zoneMap.Add throw.
        For Each z As Zone In Zones
            Dim newz As Zone = z.Clone(result, groupMap, zonegroupMap)
            zoneMap.Add(z.GUID, newz)
            result.Zones.Add(newz)
        Next

        ' Circuits come after every group and renewable map is filled, because their clones
        ' resolve references through those maps.
        For Each c As BaseCircuit In Plantroom.Circuits
            Dim newc As BaseCircuit = c.Clone(result.Plantroom, srcs, renewablesMap, groupMap)
            result.Plantroom.Circuits.Add(newc)
        Next

        ' Systems come after zones so that zoneMap is complete, and they also remap groups and
        ' design conditions.
        For Each s As HVACSystem In Systems
            Dim sys As HVACSystem = s.Clone(result, zoneMap, groupMap, condMap)
            result.Systems.Add(sys)
        Next

        ' Surfaces are copied last, resolving their zones and renewables through the maps filled
        ' above.
        For Each surf As Surface In Surfaces
            Dim newSurf As Surface = surf.Clone(result, zoneMap, renewablesMap)
            result.Surfaces.Add(newSurf)
        Next
        Return result
    End Function

    Public Sub PurgeBadData()
        ' The loop runs from the last index down, so removing circuit i never shifts a circuit
        ' that has not been visited yet.
        For i As Integer = Plantroom.Circuits.Count - 1 To 0 Step -1
            Dim c As BaseCircuit = Plantroom.Circuits(i)
            Dim h As hdcircBoiler2TankSHW
            Dim g As hdcircBoilerCHP
            Dim cht As hdcircBoilerCHPTank
            Dim b As hdcircBoilerTank
            Dim s As hdcircBoiler1TankSHW
            Dim trigen As trigenCHPAbs
            Select Case c.Type
                ' These three types, like every type not listed, fall through with no action and
                ' are always kept.
                Case Is = CircuitType.SHW_Port
                Case Is = CircuitType.H_BoilerCHPPort
                Case Is = CircuitType.D_BoilerExch
                Case Is = CircuitType.HD_Boiler2TankSHW
                    ' A circuit is removed when any linked circuit is Nothing, or when the DHW or
                    ' heating circuit's group is no longer in the plantroom lists. The SHW circuit
                    ' is only checked for Nothing; its group is not looked up.
                    h = CType(c, hdcircBoiler2TankSHW)
                    If h.DHWCircuit Is Nothing OrElse h.HeatingCircuit Is Nothing OrElse h.SHWCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(c)
                    Else
                        If Plantroom.DHWGroups.Contains(h.DHWCircuit.DHWGroup) AndAlso Plantroom.HeatGroups.Contains(h.HeatingCircuit.HeatGroup) Then
                        Else
                            Plantroom.Circuits.Remove(c)
                        End If
                    End If
                Case Is = CircuitType.HD_BoilerCHP
                    ' Without an SHW link, only the DHW and heating circuits and their groups
                    ' decide removal.
                    g = CType(c, hdcircBoilerCHP)
                    If g.DHWCircuit Is Nothing OrElse g.HeatingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(c)
                    Else
                        If Plantroom.DHWGroups.Contains(g.DHWCircuit.DHWGroup) AndAlso Plantroom.HeatGroups.Contains(g.HeatingCircuit.HeatGroup) Then
                        Else
                            Plantroom.Circuits.Remove(c)
                        End If
                    End If

                Case Is = CircuitType.HD_BoilerCHPTank
                    cht = CType(c, hdcircBoilerCHPTank)
                    If cht.DHWCircuit Is Nothing OrElse cht.HeatingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(c)
                    Else
                        If Plantroom.DHWGroups.Contains(cht.DHWCircuit.DHWGroup) AndAlso Plantroom.HeatGroups.Contains(cht.HeatingCircuit.HeatGroup) Then
                        Else
                            Plantroom.Circuits.Remove(c)
                        End If
                    End If

                Case Is = CircuitType.HD_BoilerTank
                    b = CType(c, hdcircBoilerTank)
                    If b.DHWCircuit Is Nothing OrElse b.HeatingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(c)
                    Else
                        If Plantroom.DHWGroups.Contains(b.DHWCircuit.DHWGroup) AndAlso Plantroom.HeatGroups.Contains(b.HeatingCircuit.HeatGroup) Then
                        Else
                            Plantroom.Circuits.Remove(c)
                        End If
                    End If

                Case Is = CircuitType.HD_BoilerTankSHW
                    s = CType(c, hdcircBoiler1TankSHW)
                    If s.DHWCircuit Is Nothing OrElse s.HeatingCircuit Is Nothing OrElse s.SHWCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(c)
                    Else
                        If Plantroom.DHWGroups.Contains(s.DHWCircuit.DHWGroup) AndAlso Plantroom.HeatGroups.Contains(s.HeatingCircuit.HeatGroup) Then
                        Else
                            Plantroom.Circuits.Remove(c)
                        End If
                    End If

                Case Is = CircuitType.HDC_CHP
                    ' The trigeneration circuit also needs its cooling circuit's CoolGroup to
                    ' still be in Plantroom.CoolGroups.
                    trigen = CType(c, trigenCHPAbs)
                    If trigen.DHWCircuit Is Nothing OrElse trigen.HeatingCircuit Is Nothing OrElse trigen.CoolingCircuit Is Nothing Then
                        Plantroom.Circuits.Remove(c)
                    Else
                        If Plantroom.DHWGroups.Contains(trigen.DHWCircuit.DHWGroup) AndAlso Plantroom.HeatGroups.Contains(trigen.HeatingCircuit.HeatGroup) AndAlso Plantroom.CoolGroups.Contains(trigen.CoolingCircuit.CoolGroup) Then
                        Else
                            Plantroom.Circuits.Remove(c)
                        End If
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Every TPDObject reference on system and circuit components, the cool, DHW, electric and heat
    ''' groups, fuel sources, renewables, zones and design conditions is set to Nothing. The shared
    ''' document fields are dropped as well, so nothing here keeps those objects reachable.
    ''' </summary>
    Public Sub ReleaseAll()
        For Each S As HVACSystem In Systems
            For Each c As compBase In S.Components
                c.TPDObject = Nothing
            Next
        Next

        For Each c As BaseCircuit In Plantroom.Circuits
            For Each cc As compBase In c.Components
                cc.TPDObject = Nothing
            Next
        Next

        For Each cg As CoolGroup In Plantroom.CoolGroups
            cg.TPDObject = Nothing
        Next

        For Each dhwg As DHWGroup In Plantroom.DHWGroups
            dhwg.TPDObject = Nothing
        Next

        For Each eg As ElecGroup In Plantroom.ElectricGroups
            eg.TPDObject = Nothing
        Next

        For Each hg As HeatGroup In Plantroom.HeatGroups
            hg.TPDObject = Nothing
        Next

        For Each f As IFuelSource In Plantroom.FuelSources
            f.TPDObject = Nothing
        Next

        For Each r As Renewable In Plantroom.Renewables
            r.TPDObject = Nothing
        Next

        For Each z As Zone In Zones
            z.TPDObject = Nothing
        Next

        For Each cond As DesignCondition In Plantroom.DesignConditions
            cond.TPDObject = Nothing
        Next

        For Each f As TPD.FuelSource In CustomFuelSources

        Next

        CustomFuelSources.Clear()

        activeDoc = Nothing
        ExistingPlantroom = Nothing

        ' The collection is forced right after the references are dropped, so the released objects
        ' can be reclaimed immediately.
        GC.Collect()
    End Sub
    ''' <summary>
    ''' Call this to override the client type - "TPD" or "Studio"
    ''' </summary>
    Public Shared Sub ForceClientType(type As LaunchClientType)
        ' SetLaunchClient is called from a Shared method, so the override takes effect without any
        ' Model instance.
        SetLaunchClient(type)
    End Sub
    Public Sub ExportTPDxModel(strPath As String, tpdxModel As Model)
        ' Only the tpdxModel argument and the path are passed on; the instance this is called on
        ' is not used.
        CopyProjectFromStudio(strPath, tpdxModel)
    End Sub
    ''' <summary>
    ''' Each collection gets {Me} as extra arguments, so items created under this node are bound to
    ''' this model. Systems go through SerialiseGeneric instead of Serialise.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("Description", DescriptionField)
        node.Serialise(Of ZoneGroup)("ZoneGroup", ZonegroupsField, {Me})
        node.Serialise(Of Zone)("Zone", ZonesField, {Me})
        node.Serialise(Of Surface)("Surface", SurfacesField, {Me})
        node.Serialise(Of Plantroom)("Plantroom", PlantroomField, {Me})
        node.SerialiseGeneric(Of HVACSystem)("System", SystemsField, {Me})
        'convert back from dummy renewables
        For Each r As Renewable In PlantroomField.Renewables.Reverse
            ' The exact-type test matches only PVPanel_v1 itself, not any class derived from it.
            If r.GetType Is GetType(PVPanel_v1) Then 'TPDX v1
                Dim newPV As New PVPanel(PlantroomField, CType(r, PVPanel_v1))
                Dim i As Integer = PlantroomField.Renewables.IndexOf(r)
                PlantroomField.Renewables(i) = newPV
            End If
        Next
        ' The same in-place swap is applied to systems: a sysExtractOnly_v1 is rebuilt as a
        ' sysExtractOnly built from the old object, in the same slot.
        For Each s As HVACSystem In SystemsField.Reverse
            If s.GetType Is GetType(sysExtractOnly_v1) Then
                Dim sys As New sysExtractOnly(Me, CType(s, sysExtractOnly_v1))
                Dim i As Integer = SystemsField.IndexOf(s)
                SystemsField.Item(i) = sys
            End If
        Next
        ' These scalar fields and path lists are handled after the conversion, in this fixed
        ' element order.
        node.Serialise("HasSimulated", HasSimulatedField)
        node.Serialise("TPDPath", TPDPathField)
        node.Serialise("TBD", TBDField)
        node.Serialise("TBDse", TBDsField)
        node.Serialise("TSDse", TSDsField)
        node.Serialise("ProjectDirectory", ProjectDirectory)
    End Sub

End Class
