''' <summary>
''' Represents a zone heater whose integer type (radiator or any other, electric resistance, beam
''' heating or furnace) decides its default group and how it is exported. Changing the type through
''' Type or TypeVal reruns Init. For electric types, Init attaches a shared direct-electric group,
''' creating it in the plant room if it is missing; for radiator-like types, it drops an electrical
''' group. For types 0 to 3, Export creates or reuses an engine radiator, sends a sized or fixed
''' duty, and links Group as an electrical, heating or fuel group according to the type. The engine
''' object it stores then feeds getHeatingDemandFromRad.
''' </summary>
Public Class compZoneHeating
    Inherits compZoneObj

    ''' <summary>
    ''' Raw type code: 0 radiator or any other, 1 electric resistance, 2 beam heating, 3 furnace, as
    ''' Type and ComponentType map it.
    ''' </summary>
    Private TypeField As Integer = 0

    Public Sub New(sys As HVACBase)
        MyBase.New(sys)
        Init()
    End Sub
    ''' <summary>
    ''' Converts a heating coil into a radiator zone heater. TypeVal is set first, so its Init runs
    ''' while Group is still empty and cannot clear the coil's heating group assigned afterwards.
    ''' </summary>
    Public Sub New(sys As HVACBase, hc As compHeatCoil)
        MyBase.New(sys)
        Init()
        TypeVal = tpdxEnums.ZoneHeatingType.Radiator
        Group = hc.HeatingGroup
        DesignCondition = hc.DesignCondition
        Duty = hc.Duty
        GroupType = hc.GroupType
        Name = hc.Name
    End Sub
    ''' <summary>
    ''' Applies the current type's group rules. It runs at construction and after every type change;
    ''' furnace has no case here, so its Group stays as it was.
    ''' </summary>
    Protected Overrides Sub Init()
        Select Case Type
            Case tpdxGlobals.RM.GetString("LBL_DirectElectric"), tpdxGlobals.RM.GetString("LBL_ElectricResistance")
                'default to the direct electric Electrical Group
                'the user can still change it
                Dim directGroup As ElecGroup = Nothing
                ' Finds the direct-electric group by its localized name, so repeated calls reuse
                ' one group per plant room instead of adding duplicates. A group whose name
                ' differs from that label is not matched, and a new one is added.
                For Each g As ElecGroup In ParentObject.Project.Plantroom.ElectricGroups
                    If g.Name = tpdxGlobals.RM.GetString("LBL_ElectricalGroupDirectElectric") Then
                        directGroup = g
                        Exit For
                    End If
                Next
                If directGroup Is Nothing Then
                    directGroup = New ElecGroup(ParentObject.Project.Plantroom)
                    directGroup.Name = tpdxGlobals.RM.GetString("LBL_ElectricalGroupDirectElectric")
                    directGroup.ElectricalGroupType = TPD.tpdElectricalGroupType.ElectricalGroupTypeDirectElectric
                    ParentObject.Project.Plantroom.ElectricGroups.Add(directGroup)
                End If
                Group = directGroup
            ' Radiator-like types drop an electrical group but keep a group of any other kind.
            Case tpdxGlobals.RM.GetString("LBL_Radiator"), tpdxGlobals.RM.GetString("LBL_BeamHeating"), tpdxGlobals.RM.GetString("LBL_RadiatorOrAnyOther")
                'remove EG if selected >> this is Heating group
                If Group IsNot Nothing Then
                    If Group.Type = tpdxEnums.GroupType.Electrical Then
                        Group = Nothing
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Only the Notional init changes anything, setting Duty to -1. Every other init type leaves
    ''' the heater as it is.
    ''' </summary>
    Public Overrides Sub InitSpecial(initType As tpdxEnums.InitType)
        Select Case initType
            Case tpdxEnums.InitType.Notional
                Duty = -1
        End Select
    End Sub
    <OurDisplayName("LBL_Type")>
    <System.ComponentModel.Editor(GetType(ZoneHeatingTypeCombo), GetType(System.Drawing.Design.UITypeEditor))>
    Public Property Type() As String
        Get
            Dim s As String = ""
            Select Case TypeField
                Case 0
                    s = tpdxGlobals.RM.GetString("LBL_RadiatorOrAnyOther")
                Case 1
                    s = tpdxGlobals.RM.GetString("LBL_ElectricResistance")
                Case 2
                    s = tpdxGlobals.RM.GetString("LBL_BeamHeating")
                Case 3
                    s = tpdxGlobals.RM.GetString("LBL_Furnace")
            End Select
            Return s
        End Get
        Set(ByVal Value As String)
            ' Once the type is beam heating, this setter ignores every value, so only TypeVal can
            ' change it from there.
            If TypeField = 2 Then Exit Property
            Select Case Value
                Case tpdxGlobals.RM.GetString("LBL_Radiator"), tpdxGlobals.RM.GetString("LBL_RadiatorOrAnyOther")
                    TypeField = 0
                Case tpdxGlobals.RM.GetString("LBL_DirectElectric"), tpdxGlobals.RM.GetString("LBL_ElectricResistance")
                    TypeField = 1
                Case tpdxGlobals.RM.GetString("LBL_BeamHeating")
                    TypeField = 2
                Case tpdxGlobals.RM.GetString("LBL_Furnace")
                    TypeField = 3
            End Select
            ' Init reruns even when Value matched no label, reapplying the current type's group
            ' rules.
            Init()
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Property TypeVal() As tpdxEnums.ZoneHeatingType
        Get
            Return CType(TypeField, tpdxEnums.ZoneHeatingType)
        End Get
        Set(ByVal Value As tpdxEnums.ZoneHeatingType)
            TypeField = Value
            Init()
        End Set
    End Property
    <System.ComponentModel.Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            ' Only type 1 reports DirectElectric. Beam heating and furnace report Radiator, as
            ' type 0 does.
            Select Case TypeField
                Case 1
                    Return tpdxEnums.ComponentType.DirectElectric
                Case 0
                    Return tpdxEnums.ComponentType.Radiator
                Case 2
                    Return tpdxEnums.ComponentType.Radiator
                Case 3
                    Return tpdxEnums.ComponentType.Radiator
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Copies the type through its string setter, which runs Init and may attach the shared
    ''' direct-electric group. When this heater has a Group, the mapped group from grps replaces it.
    ''' dcs and grps must hold the source objects as keys, or the lookup throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim c As New compZoneHeating(sys)
        c.GroupType = Me.GroupType
        c.Duty = Me.Duty
        c.GUID = Me.GUID
        c.Name = Me.Name
        c.Type = Me.Type
        If DesignCondition IsNot Nothing AndAlso dcs IsNot Nothing Then c.DesignCondition = dcs(DesignCondition)
        If Group IsNot Nothing AndAlso grps IsNot Nothing Then c.Group = grps(Group)
        Return c
    End Function
    Public Overrides Property Group() As BaseGroup
        Get
            Return MyBase.Group
        End Get
        Set(ByVal Value As BaseGroup)
            MyBase.Group = Value
        End Set
    End Property
    ''' <summary>
    ''' Radiator, electric resistance, beam heating and furnace all become an engine Radiator and differ only in
    ''' which group setter attaches Group. The local GUID is overwritten with the engine object's
    ''' GUID.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim c As TPD.ZoneComponent = Nothing

        Select Case TypeField
            Case 1
                'Electric Resistance
                Dim rd As TPD.Radiator
                If bAdd = True Then
                    'Add the appropriate TPD comp to the Zone
                    rd = CType(obj, TPD.ISystemZone).AddRadiator
                Else
                    'use the existing comp
                    rd = CType(obj, TPD.Radiator)
                End If
                ' Duty is compared with the localized Sized label, and any other text exports
                ' DutyValue as a fixed duty. When it is sized, SizeFraction is forced to 1
                ' whenever tpdxMisc.LCUKBR() returns True.
                If Duty = tpdxGlobals.RM.GetString("LBL_Sized") Then
                    CType(rd, TPD.IRadiator).Duty.Type = TPD.tpdSizedVariable.SizedVarValueSized
                    If Not tpdxMisc.LCUKBR() Then CType(rd, TPD.IRadiator).Duty.SizeFraction = SizeFraction Else CType(rd, TPD.IRadiator).Duty.SizeFraction = 1 '1.3.1
                    If DesignCondition IsNot Nothing Then CType(rd, TPD.IRadiator).Duty.AddDesignCondition(DesignCondition.TPDObject)
                Else
                    CType(rd, TPD.IRadiator).Duty.Type = TPD.tpdSizedVariable.SizedVarValueUnsized
                    CType(rd, TPD.IRadiator).Duty.Value = DutyValue
                End If
                If Group IsNot Nothing Then rd.SetElectricalGroup1(Group.TPDObject)
                GUID = rd.GUID
                TPDObject = rd
                c = CType(rd, TPD.ZoneComponent)

            ' Radiator and beam heating share this branch and export the same way.
            Case 0, 2
                'Radiator
                Dim rd As TPD.Radiator
                If bAdd = True Then
                    'Add the appropriate TPD comp to the Zone
                    rd = CType(obj, TPD.ISystemZone).AddRadiator
                Else
                    'use the existing comp
                    rd = CType(obj, TPD.Radiator)
                End If
                If Duty = tpdxGlobals.RM.GetString("LBL_Sized") Then
                    CType(rd, TPD.IRadiator).Duty.Type = TPD.tpdSizedVariable.SizedVarValueSized
                    If DesignCondition IsNot Nothing Then CType(rd, TPD.IRadiator).Duty.AddDesignCondition(DesignCondition.TPDObject)
                    If Not tpdxMisc.LCUKBR() Then CType(rd, TPD.IRadiator).Duty.SizeFraction = SizeFraction Else CType(rd, TPD.IRadiator).Duty.SizeFraction = 1 '1.3.1
                Else
                    CType(rd, TPD.IRadiator).Duty.Type = TPD.tpdSizedVariable.SizedVarValueUnsized
                    CType(rd, TPD.IRadiator).Duty.Value = DutyValue
                End If
                If Group IsNot Nothing Then rd.SetHeatingGroup(Group.TPDObject)
                GUID = rd.GUID
                TPDObject = rd
                c = CType(rd, TPD.ZoneComponent)

            Case 3
                'Furnace
                Dim rd As TPD.Radiator
                If bAdd = True Then
                    'Add the appropriate TPD comp to the Zone
                    rd = CType(obj, TPD.ISystemZone).AddRadiator
                Else
                    'use the existing comp
                    rd = CType(obj, TPD.Radiator)
                End If
                If Duty = tpdxGlobals.RM.GetString("LBL_Sized") Then
                    CType(rd, TPD.IRadiator).Duty.Type = TPD.tpdSizedVariable.SizedVarValueSized
                    If DesignCondition IsNot Nothing Then CType(rd, TPD.IRadiator).Duty.AddDesignCondition(DesignCondition.TPDObject)
                    If Not tpdxMisc.LCUKBR() Then CType(rd, TPD.IRadiator).Duty.SizeFraction = SizeFraction Else CType(rd, TPD.IRadiator).Duty.SizeFraction = 1 '1.3.1
                Else
                    CType(rd, TPD.IRadiator).Duty.Type = TPD.tpdSizedVariable.SizedVarValueUnsized
                    CType(rd, TPD.IRadiator).Duty.Value = DutyValue
                End If
                If Group IsNot Nothing Then rd.SetFuelGroup(Group.TPDObject)
                GUID = rd.GUID
                TPDObject = rd
                c = CType(rd, TPD.ZoneComponent)

        End Select
        ' A type code outside 0 to 3 matches no case, and Nothing is returned.
        Return c
    End Function
    ''' <summary>
    ''' Adds only the raw type code on top of what the base class writes.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Type", TypeField)
    End Sub

    ''' <summary>
    ''' Needs Export to have stored an engine radiator in TPDObject. If TPDObject is missing or is
    ''' not a radiator, TryCast gives Nothing and the call throws. Any failure is rethrown as a
    ''' message naming this heater, without the original exception attached.
    ''' </summary>
    Public Function getHeatingDemandFromRad() As System.Array
        Try
            Return CType(TryCast(Me.TPDObject, TPD.Radiator).getResultsData(CType(3, TPD.tpdResultsPeriod), TPD.tpdCombinerType.CombinerTypeNone, 1, 1, 12), System.Array)
        Catch ex As Exception
            Throw New Exception(String.Format("Results data could not be extracted for the radiator in {0}.", Me.Name))
        End Try
    End Function
End Class
