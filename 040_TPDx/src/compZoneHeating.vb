' Represents a heating emitter in a zone, whose kind is one of four localised labels stored as an
' index. Setting Type reruns Init, which picks or clears the linked group to suit the kind. Direct
' electric gets a shared electrical group from the project plant room, and radiator or beam
' heating drops any electrical group. Export always creates or updates an engine Radiator and
' links the group as electrical, heating or fuel according to the kind. Clone and the heat-coil
' constructor both go through the Type setter, so Init runs again while copying.
Imports System.ComponentModel

Public Class compZoneHeating
    Inherits compZoneObj
    ''' <summary>
    ''' Index of the heating kind: 0 radiator, 1 direct electric, 2 beam heating, 3 furnace, as
    ''' mapped by Type. Only this integer is serialised, so saved files do not depend on the
    ''' interface language.
    ''' </summary>
    Dim TypeField As Integer = 0

    Sub New()
        MyBase.New()
        Init()
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor, but it also attaches the object to the given system.
    ''' </summary>
    Sub New(sys As HVACBase)
        MyBase.New()
        ParentObject = sys
        Init()
    End Sub

    ''' <summary>
    ''' Builds a radiator that takes over a heat coil's parent, heating group, design condition,
    ''' duty, group type and name. Type is set before Group, so the coil's group is assigned after
    ''' the Init triggered by the Type setter and stays in place.
    ''' </summary>
    Sub New(hc As compHeatCoil)
        MyBase.New()
        Init()

        Dim rm = My.Resources.Resources.ResourceManager
        Type = rm.GetString("LBL_Radiator")

        ParentObject = hc.ParentObject
        Group = hc.HeatingGroup
        DesignCondition = hc.DesignCondition

        Duty = hc.Duty

        GroupType = hc.GroupType

        Name = hc.Name
    End Sub

    ''' <summary>
    ''' Only direct electric and the radiator-like kinds are handled, and a furnace keeps its Group
    ''' as it is. The cases match localised strings, so they rely on Type returning the same
    ''' resource text.
    ''' </summary>
    Protected Overrides Sub Init()
        Dim rm = My.Resources.Resources.ResourceManager
        Select Case Type
            ' Looks for the plant-room electrical group with the direct-electric label and creates
            ' and registers one if none exists, so direct-electric emitters share one group. If
            ' several groups carry that name, the first in the list wins.
            Case rm.GetString("LBL_DirectElectric")
                Dim p As ElecGroup = Nothing
                For Each o As ElecGroup In TheProject.Plantroom.ElectricGroups
                    If o.Name = rm.GetString("LBL_ElectricalGroupDirectElectric") Then
                        p = o
                        Exit For
                    End If
                Next
                If p Is Nothing Then
                    p = New ElecGroup
                    p.Name = rm.GetString("LBL_ElectricalGroupDirectElectric")
                    TheProject.Plantroom.ElectricGroups.Add(p)
                End If
                Group = p
            ' An electrical group is dropped here because these kinds link to a heating group on
            ' export. A group of any other type is kept.
            Case rm.GetString("LBL_Radiator"), rm.GetString("LBL_BeamHeating")
                If Group IsNot Nothing AndAlso Group.Type = tpdxEnums.GroupType.Electrical Then
                    Group = Nothing
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Only the notional init type changes anything, and it sets Duty to -1. Other init types leave
    ''' the object as it was constructed.
    ''' </summary>
    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)
        Select Case type
            Case tpdxEnums.InitType.Notional

                Duty = -1

        End Select
    End Sub

    <OurDisplayName("LBL_Type"), Editor(GetType(ZoneHeatingTypeCombo), GetType(Drawing.Design.UITypeEditor))> Public Property Type As String
        Get
            Dim rm = My.Resources.Resources.ResourceManager
            Dim str As String = ""
            ' An index outside 0 to 3 gives an empty string.
            Select Case TypeField
                Case 0
                    str = rm.GetString("LBL_Radiator")
                Case 1
                    str = rm.GetString("LBL_DirectElectric")
                Case 2
                    str = rm.GetString("LBL_BeamHeating")
                Case 3
                    str = rm.GetString("LBL_Furnace")
            End Select
            Return str
        End Get
        Set(value As String)
            Dim rm = My.Resources.Resources.ResourceManager
            ' A label that matches no kind leaves TypeField unchanged, but Init still runs.
            Select Case value
                Case rm.GetString("LBL_Radiator")
                    TypeField = 0
                Case rm.GetString("LBL_DirectElectric")
                    TypeField = 1
                Case rm.GetString("LBL_BeamHeating")
                    TypeField = 2
                Case rm.GetString("LBL_Furnace")
                    TypeField = 3
            End Select
            Init()
        End Set
    End Property

    <Browsable(False)> Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Dim rm = My.Resources.Resources.ResourceManager
            Dim compType As tpdxEnums.ComponentType
            ' Index 1 reports DirectElectric, and indexes 0, 2 and 3 report Radiator. Any other
            ' index returns the enum's zero value.
            Select Case TypeField
                Case 1
                    compType = tpdxEnums.ComponentType.DirectElectric
                Case 0
                    compType = tpdxEnums.ComponentType.Radiator
                Case 2
                    compType = tpdxEnums.ComponentType.Radiator
                Case 3
                    compType = tpdxEnums.ComponentType.Radiator
            End Select
            Return compType
        End Get
    End Property

    ''' <summary>
    ''' Type is assigned through its setter, so Init runs again. A direct-electric copy looks up or
    ''' creates the shared electrical group before Group is remapped below.
    ''' </summary>
    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim o As New compZoneHeating

        o.GroupType = GroupType
        o.Duty = Duty
        o.GUID = GUID
        o.Name = Name
        o.ParentObject = sys
        o.Type = Type

        ' And evaluates both sides. When both references are present, the original design
        ' condition must be a key in dcs or the lookup throws. The group lookup below has the same
        ' requirement.
        If DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            o.DesignCondition = dcs(DesignCondition)
        End If

        If Group IsNot Nothing And grps IsNot Nothing Then
            o.Group = grps(Group)
        End If

        Return o
    End Function

    Public Overrides Property Group As BaseGroup
        Get
            Return MyBase.Group
        End Get
        Set(value As BaseGroup)
            MyBase.Group = value
        End Set
    End Property

    ''' <summary>
    ''' Every exported kind becomes an engine Radiator. The kinds differ only in which group is
    ''' linked: electrical for index 1, heating for index 0 and 2, fuel for index 3. When bAdd is true,
    ''' obj must be an ISystemZone to add to; otherwise obj is the existing radiator to update.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim zc As TPD.ZoneComponent = Nothing

        Dim rm = My.Resources.Resources.ResourceManager
        Select Case TypeField
            Case 1
                Dim radiator As TPD.Radiator
                If bAdd Then
                    radiator = CType(obj, TPD.ISystemZone).AddRadiator()
                Else
                    radiator = obj
                End If
                ' A Duty equal to the sized label makes the engine size the duty, against the
                ' design condition when there is one. Any other Duty is exported as the fixed
                ' DutyValue.
                If Duty = rm.GetString("LBL_Sized") Then
                    CType(radiator.Duty, TPD.ISizedVariable).Type = TPD.tpdSizedVariable.tpdSizedVariableSize

                    ' For the one launch client checked here, the size fraction is forced to 1 and
                    ' SizeFraction is ignored.
                    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                        CType(radiator.Duty, TPD.ISizedVariable).SizeFraction = SizeFraction
                    Else
                        CType(radiator.Duty, TPD.ISizedVariable).SizeFraction = 1
                    End If

                    If DesignCondition IsNot Nothing Then
                        CType(radiator.Duty, TPD.ISizedVariable).AddDesignCondition(DesignCondition.TPDObject)
                    End If
                Else
                    CType(radiator.Duty, TPD.ISizedVariable).Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                    radiator.Duty.Value = DutyValue
                End If
                If Group IsNot Nothing Then
                    radiator.SetElectricalGroup1(Group.TPDObject)
                End If
                ' The engine GUID overwrites the local one, and the radiator is kept as TPDObject.
                ' The other two cases do the same.
                GUID = radiator.GUID
                TPDObject = radiator
                zc = radiator
            Case 0, 2
                Dim radiator As TPD.Radiator
                If bAdd Then
                    radiator = CType(obj, TPD.ISystemZone).AddRadiator()
                Else
                    radiator = obj
                End If
                If Duty = rm.GetString("LBL_Sized") Then
                    CType(radiator.Duty, TPD.ISizedVariable).Type = TPD.tpdSizedVariable.tpdSizedVariableSize
                    If DesignCondition IsNot Nothing Then
                        CType(radiator.Duty, TPD.ISizedVariable).AddDesignCondition(DesignCondition.TPDObject)
                    End If

                    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                        CType(radiator.Duty, TPD.ISizedVariable).SizeFraction = SizeFraction
                    Else
                        CType(radiator.Duty, TPD.ISizedVariable).SizeFraction = 1
                    End If
                Else
                    CType(radiator.Duty, TPD.ISizedVariable).Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                    radiator.Duty.Value = DutyValue
                End If
                If Group IsNot Nothing Then
                    radiator.SetHeatingGroup(Group.TPDObject)
                End If
                GUID = radiator.GUID
                TPDObject = radiator
                zc = radiator
            Case 3
                Dim radiator As TPD.Radiator
                If bAdd Then
                    radiator = CType(obj, TPD.ISystemZone).AddRadiator()
                Else
                    radiator = obj
                End If
                If Duty = rm.GetString("LBL_Sized") Then
                    CType(radiator.Duty, TPD.ISizedVariable).Type = TPD.tpdSizedVariable.tpdSizedVariableSize
                    If DesignCondition IsNot Nothing Then
                        CType(radiator.Duty, TPD.ISizedVariable).AddDesignCondition(DesignCondition.TPDObject)
                    End If
                    If LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
                        CType(radiator.Duty, TPD.ISizedVariable).SizeFraction = SizeFraction
                    Else
                        CType(radiator.Duty, TPD.ISizedVariable).SizeFraction = 1
                    End If
                Else
                    CType(radiator.Duty, TPD.ISizedVariable).Type = TPD.tpdSizedVariable.tpdSizedVariableValue
                    radiator.Duty.Value = DutyValue
                End If
                If Group IsNot Nothing Then
                    radiator.SetFuelGroup(Group.TPDObject)
                End If
                GUID = radiator.GUID
                TPDObject = radiator
                zc = radiator
        End Select

        ' Returns Nothing when TypeField is outside 0 to 3, and in that case GUID and TPDObject
        ' are left untouched.
        Return zc
    End Function

    ''' <summary>
    ''' Base fields are written first, then the kind as its integer index.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Type", TypeField)
    End Sub
End Class
