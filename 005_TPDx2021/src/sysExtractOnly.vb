' Models a system where each zone has its own extract fan and zone heating, held as one
' sysExtractOnlyMember per zone, and writes it into a TPD plant room. The Zones setter, AddZone
' and Clone keep Members in step with Zones, and new members copy their components from the first
' existing member. Export picks a per-zone duct layout or one grouped template by LCUKBR(), and
' takes the TPD system's GUID, which RetreieveResults later checks before giving each member its
' radiator. PropertyTransferStore moves the first member's fan SFP and heat gain factor to and
' from all members.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Public Class sysExtractOnly
    Inherits HVACSystem


    Public Sub New(ByVal model As Model)
        MyBase.New(model)
    End Sub

    ''' <summary>
    ''' Converts a sysExtractOnly_v1. Each old member is reused as the same object after the cast.
    ''' Its RemoteExtractFan is set to the label key LBL_Yes or LBL_No from the old system's flag,
    ''' and extra option 4 is switched on. Zones go straight into ZonesField, so the Zones setter's
    ''' member synchronisation does not run.
    ''' </summary>
    Public Sub New(ByVal model As Model, ByVal old As sysExtractOnly_v1)
        MyBase.New(model)
        Name = old.Name
        Description = old.Description
        Multiplicity = old.Multiplicity
        RegsObject = old.RegsObject
        For Each mem In old.Members
            Dim fm = DirectCast(mem, sysExtractOnlyMember)
            fm.ExtractFan.RemoteExtractFan = CStr(IIf(old.RemoteExtractFan, "LBL_Yes", "LBL_No"))
            fm.ExtractFan.SetExtraOption(4, True)
            Members.Add(fm)
        Next
        ZonesField = old.Zones
        GUID = old.GUID
        If old.MonthlyNumOperableHoursFieldSize > 0 Then
            For i = 0 To MonthlyNumOperableHoursFieldSize - 1
                Me(i) = old(i)
            Next
        End If
    End Sub

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides ReadOnly Property Type() As tpdxEnums.SystemType
        Get
            Return tpdxEnums.SystemType.sysExtractOnly
        End Get
    End Property

    <Browsable(False)>
    Public Overrides ReadOnly Property TypeStr() As String
        Get
            Return RM.GetString("LBL_ExtractOnly")
        End Get
    End Property

    <OurCategory("LBL_System")>
    <Browsable(False)>
    Public Overrides Property Zones() As Collection(Of Zone)
        Get
            Return ZonesField
        End Get
        Set(value As Collection(Of Zone))
            MyBase.Zones = value

            ' Members are pruned from the end, so a removal does not shift the indices still to
            ' visit. Zones are then walked from last to first, so new members are appended in
            ' reverse zone order: zones A, B, C on an empty system give members for C, B, A.
            For i = Members.Count - 1 To 0 Step -1
                Dim u = DirectCast(Members(i), sysExtractOnlyMember)
                If Not Zones.Contains(u.Zone) Then Members.Remove(u)
            Next
            For k = Zones.Count - 1 To 0 Step -1
                Dim z = Zones(k)
                z.System = Me
                Dim found = False
                For j = 0 To Members.Count - 1
                    If Members(j).Zone Is z Then found = True : Exit For
                Next
                If Not found Then
                    Dim m As New sysExtractOnlyMember(Me)
                    m.Zone = z
                    ' A new member clones the heating and fan of the first member and shares its
                    ' groups. With no members yet, it keeps its constructor defaults. So for three
                    ' zones on an empty system, the first member is default and the other two are
                    ' clones of it.
                    If Members.Count > 0 Then
                        Dim fm = DirectCast(Members.First, sysExtractOnlyMember)
                        m.ZoneHeating = DirectCast(fm.ZoneHeating.Clone(m, Nothing, Nothing), compZoneHeating)
                        m.ExtractFan = DirectCast(fm.ExtractFan.Clone(m, Nothing, Nothing), compFan)
                        If fm.ZoneHeating.Group IsNot Nothing Then m.ZoneHeating.Group = fm.ZoneHeating.Group
                        If fm.ExtractFan.ElecGroup IsNot Nothing Then m.ExtractFan.ElecGroup = fm.ExtractFan.ElecGroup
                        ' The component setters leave Components alone, so the list is rebuilt
                        ' here around the clones.
                        m.InitComponents()
                        m.Zone.System = Me
                    End If
                    Members.Add(m)
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Does nothing for a zone already present. The zone is added to Zones before the member is
    ''' built, so the member constructor sees the new zone count.
    ''' </summary>
    Public Overrides Sub AddZone(_zone As Zone)
        If Not Zones.Contains(_zone) Then
            Zones.Add(_zone)
            _zone.System = Me
            Dim found = False
            For j = 0 To Members.Count - 1
                If Members(j).Zone Is _zone Then found = True : Exit For
            Next
            If Not found Then
                Dim m As New sysExtractOnlyMember(Me)
                m.Zone = _zone
                If Members.Count > 0 Then
                    Dim fm = DirectCast(Members.First, sysExtractOnlyMember)
                    m.Description = m.Description
                    m.ExtractFan = DirectCast(fm.ExtractFan.Clone(m, Nothing, Nothing), compFan)
                    m.ZoneHeating = DirectCast(fm.ZoneHeating.Clone(m, Nothing, Nothing), compZoneHeating)
                    If fm.ExtractFan.ElecGroup IsNot Nothing Then m.ExtractFan.ElecGroup = fm.ExtractFan.ElecGroup
                    If fm.ZoneHeating.Group IsNot Nothing Then m.ZoneHeating.Group = fm.ZoneHeating.Group
                    m.InitComponents()

                End If
                Members.Add(m)
            End If
        End If


    End Sub

    Public Overrides Sub Export(ByVal plant As TPD.PlantRoom)
        If LCUKBR() Then
            ExportUKBR(plant)
        Else
            ExportOther(plant)
        End If

    End Sub

    Public Sub ExportUKBR(ByVal plant As TPD.PlantRoom)
        Dim s = plant.AddSystem()
        ' RetreieveResults rejects any TPD system whose GUID differs from the one taken here.
        GUID = s.GUID
        s.Name = Me.TypeStr & " - " & Me.Name
        s.Multiplicity = Me.Multiplicity
        Dim X = 0
        Dim Y = 50

        For Each mem In Members
            Dim fm = CType(mem, sysExtractOnlyMember)
            fm.ExtractFan.Name = FmtStr("FMT_NameExtractFan", fm.Zone.Name)
            Dim j = s.AddJunction()

            Dim efan = CType(fm.ExtractFan.Export(s, True), TPD.Fan)
            Dim sz = fm.Zone.Export(s, True, Nothing, Nothing)

            ' Clears only the flag bit with value 4 and keeps the other bits.
            sz.Flags = sz.Flags And (Not 4)
            sz.SetPosition(X + 220, Y)
            efan.SetPosition(X + 300, Y + 10)
            j.SetPosition(X + 380, Y + 10)

            s.AddDuct(sz, 1, efan, 1)
            s.AddDuct(efan, 1, j, 1)


            fm.ZoneHeating.Export(sz, True)
            CType(fm.ZoneHeating.TPDObject, TPD.Radiator).Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)
            ' Rows are 100 apart and wrap into a new column 300 to the right. Member 24 sits at Y
            ' 2350; Y then reaches 2450, exceeds 2400 and resets to 50, so member 25 starts at X
            ' 300.
            Y += 100
            If (Y > 2400) Then
                Y = 50
                X = X + 300
            End If

        Next
        ' The schedule is generated only after every zone has been exported, and that one schedule
        ' is then set on each member's fan.
        Dim sch = s.GenerateSchedule(-1)
        For Each mem In Members
            DirectCast(mem, sysExtractOnlyMember).ExtractFan.TPDObject.SetSchedule(sch)
        Next

    End Sub


    Public Sub ExportOther(ByVal plant As TPD.PlantRoom)

        Dim s = plant.AddSystem()
        GUID = s.GUID
        s.Name = Me.TypeStr & " - " & Me.Name
        s.Multiplicity = Me.Multiplicity
        s.Description = Me.Description

        ' One zone-fan-junction chain becomes a component group whose multiplicity is the member
        ' count, so a single template stands for every zone.
        Dim j = s.AddJunction()
        Dim infan = s.AddFan()
        Dim sz = s.AddSystemZone()
        sz.SetPosition(220, 50)
        infan.SetPosition(300, 60)
        j.SetPosition(380, 60)

        s.AddDuct(sz, 1, infan, 1)
        s.AddDuct(infan, 1, j, 1)

        Dim e As TPD.PlantSchedule = plant.GetEnergyCentre().AddSchedule(CType(3, TPD.tpdScheduleType))
        e.Name = RM.GetString("LBL_ExtractOnlyOccupancy")
        e.FunctionType = CType(1, TPD.tpdScheduleFunctionType)
        e.FunctionLoads = 1024

        Dim grp = New TPD.SystemComponent(2) {j, infan, sz}
        Dim tGrp As TPD.ComponentGroup = s.AddGroup(grp, Nothing)
        tGrp.SetMultiplicity(Members.Count)

        For Each x In Members
            Dim fm = CType(x, sysExtractOnlyMember)
            fm.ExtractFan.Name = FmtStr("FMT_NameExtractFan", fm.Zone.Name)
            ' Components are found by member position with stride 3, following the junction, fan,
            ' zone order of the group array: member 0 uses components 2 and 3, member 1 uses 5 and
            ' 6.
            Dim eFan = CType(fm.ExtractFan.Export(tGrp.GetComponent(Members.IndexOf(x) * 3 + 2), False), TPD.Fan)
            Dim szz = fm.Zone.Export(tGrp.GetComponent(Members.IndexOf(x) * 3 + 3), False, fm.ExtractFan, Nothing)
            Dim heater = CType(fm.ZoneHeating.Export(szz, True), TPD.Radiator)


            heater.Duty.RemoveDesignCondition(plant.GetEnergyCentre.GetNullDesignCondition)

            szz.Flags = szz.Flags And (Not 4)

            eFan.SetSchedule(e)

            eFan.DesignFlowType = CType(5, TPD.tpdFlowRateType)
        Next

    End Sub

    ''' <summary>
    ''' The passed schedule is not applied here; both export paths set fan schedules themselves.
    ''' </summary>
    Public Overrides Sub ApplyOccupancySchedule(ByVal sched As TPD.PlantSchedule)


    End Sub


    Public Overrides Function Clone(ByVal model As Model, ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
        Dim eo As New sysExtractOnly(model)
        eo.Description = Me.Description
        eo.Multiplicity = Me.Multiplicity
        eo.Name = Me.Name
        eo.GUID = Me.GUID
        eo.ExcludeFromExport = Me.ExcludeFromExport
        ' Zones map to their copies by GUID, and a GUID missing from the dictionary makes its
        ' indexer throw KeyNotFoundException. Assigning eo.Zones runs the setter, which creates
        ' one member per zone.
        Dim TempZones As New Collection(Of Zone)
        For Each z In Me.Zones
            TempZones.Add(zones(z.GUID))
        Next
        eo.Zones = TempZones

        ' The setter's components are replaced by clones of this system's member for the same zone
        ' GUID, with dcs and grps passed to each Clone. InitComponents must follow so the list
        ' holds the new clones.
        For Each j In eo.Members
            Dim i = DirectCast(j, sysExtractOnlyMember)
            Dim oldm = DirectCast(FindMemberByGUID(i.Zone.GUID), sysExtractOnlyMember)

            i.ZoneHeating = DirectCast(oldm.ZoneHeating.Clone(i, dcs, grps), compZoneHeating)
            i.ExtractFan = DirectCast(oldm.ExtractFan.Clone(i, dcs, grps), compFan)

            i.InitComponents()

            oldm.CopyAdditionalExtractOptionsToArgObject(i, grps, dcs)
            i.Zone.System = eo
        Next

        If Me.RegsObject IsNot Nothing Then eo.RegsObject = Me.RegsObject.Clone(model)

        Return eo
    End Function

    Public Overrides Sub UpdatePropertyTransferStore()
        If PropertyTransferStore Is Nothing Then PropertyTransferStore = New PropertyTransferStore()
        Try
            ' Only the first member's fan is read. If there is no member or any step throws, the
            ' base implementation fills the store instead.
            Dim m As sysExtractOnlyMember = DirectCast(Members(0), sysExtractOnlyMember)
            PropertyTransferStore.ExtractFanSet = True
            PropertyTransferStore.ExtractFanSFP = m.ExtractFan.SFP
            PropertyTransferStore.ExtractFanHeatGain = m.ExtractFan.HeatGainFactor
            If LCUKBR() Then PropertyTransferStore.AmendForUKBR()
        Catch
            DBGMSG("Something went wrong")
            MyBase.UpdatePropertyTransferStore()
        End Try
    End Sub


    Public Overrides Sub ApplyPropertyTransferStore()
        Dim sts As PropertyTransferStore
        Try
            ' A store of Nothing throws on the ExtractFanSet read, which lands in the Catch and
            ' defers to the base. Otherwise the one SFP and heat gain pair goes to every member's
            ' fan.
            sts = PropertyTransferStore
            If sts.ExtractFanSet Then
                For Each j In Members
                    Dim m As sysExtractOnlyMember = DirectCast(j, sysExtractOnlyMember)
                    m.ExtractFan.SFP = sts.ExtractFanSFP
                    m.ExtractFan.HeatGainFactor = sts.ExtractFanHeatGain
                Next
            End If
        Catch ex As Exception
            DBGMSG("Something went wrong")
            MyBase.ApplyPropertyTransferStore()
        End Try

    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        If node.Type = XmlWrapper.WRType.Read Then
            InitComponents()
        End If

    End Sub

    Public Overrides Sub RetreieveResults(ByVal tpdSystem As TPD.System)
        If tpdSystem.GUID <> Me.GUID Then Throw New System.Exception("Retreiving Results for the incorrect air side system!")

        For Each member In Me.Members
            Dim juncMem = DirectCast(member, sysExtractOnlyMember)
            ' Each member gets the TPD component whose GUID matches its zone heating, and ignores
            ' it unless it is a radiator.
            juncMem.RetreieveHeatingDemandResults(tpdSystem.GetComponentByGUID(juncMem.ZoneHeating.GUID))

        Next

    End Sub

End Class
