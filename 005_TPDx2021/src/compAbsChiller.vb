' Models an absorption chiller in a plant circuit: two ports, a setpoint, a duty that is either
' sized (stored as -1) or a fixed value, a size fraction, an optional design condition and a
' part-load efficiency profile of COPPoint pairs. Init seeds the defaults at construction. Clone
' copies this state into a new instance and remaps the design condition through a lookup. Export
' writes the same state onto a TPD absorption chiller, then keeps that object and adopts its GUID.
' Serialise persists the fields, storing the design condition by reference to the plant room's
' list.
Imports CYDAFEN

Public Class compAbsChiller
    Inherits compPlantExchanger
    Private SetptField As Double = 10!
    Private ProfileField As New List(Of COPPoint)
    ''' <summary>
    ''' -1 is the sentinel for an autosized duty; Duty displays it as the sized label, and Export
    ''' switches to autosizing when it sees it.
    ''' </summary>
    Private DutyField As Double = -1.0!
    Private DesignConditionField As DesignCondition = Nothing
    Private SizeFractionField As Double = 1.0!

    Sub New(ByVal parent As BaseCircuit)
        MyBase.New(parent)
        Me.Init()
    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Property DesignCondition() As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal Value As DesignCondition)
            DesignConditionField = Value
        End Set
    End Property

    Protected Overrides Sub Init()
        Me.Setpoint = 10.0!
        Me.LeftPort = New compPort(Me)
        Me.RightPort = New compPort(Me)
        Me.LeftPort.Efficiency = 1.0!
        Me.LeftPort.PressureDrop = 25.0!
        Me.RightPort.Efficiency = 1.0!
        Me.RightPort.PressureDrop = 25.0!
        Me.Name = RM.GetString("LBL_AbsorptionChiller")
        If Me.ProfileField Is Nothing Then Me.ProfileField = New List(Of COPPoint)
        ' The default profile is flat, COP 0.7 at both 0 and 100 part load, so efficiency does not
        ' vary with load until the profile is edited.
        With Me.ProfileField
            Dim P1 As New COPPoint
            Dim P2 As New COPPoint
            P1.X = 0.0# : P1.Y = 0.7
            P2.X = 100.0# : P2.Y = 0.7
            .Add(P1) : .Add(P2)
        End With
    End Sub

    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)
        'nothing

    End Sub

    <System.ComponentModel.Browsable(False)> _
    Public Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.AbsChiller
        End Get
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property Setpoint() As Double
        Get
            Return SetptField
        End Get
        Set(ByVal value As Double)
            SetptField = value
        End Set
    End Property

    <OurDisplayName("LBL_SizeFraction")> _
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(ByVal value As Double)
            SizeFractionField = value
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(SizedCombo), GetType(System.Drawing.Design.UITypeEditor)), _
    System.ComponentModel.DefaultValue(GetType(String), "-1.0"), OurDisplayName("LBL_Duty")> _
    Public Property Duty() As String
        Get
            Dim sRet As String = ""
            ' The sentinel -1 is shown as the localized sized label rather than as a number.
            If DutyField = -1 Then
                sRet = RM.GetString("LBL_Sized")
            Else
                sRet = Converter.GetStringByValue(DutyField, 51, 0, -1)
            End If
            Return sRet
        End Get
        Set(ByVal value As String)
            ' Parsing depends on the launching client. For Systems and NPOStudio, the sized label
            ' gives -1, the values label switches to a fixed 5000, and any other text is converted
            ' back to a number. Under UKBRStudio every assignment forces autosizing. For any other
            ' client the value is ignored.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.Systems, tpdxEnums.LaunchClientType.NPOStudio
                    If value = RM.GetString("LBL_Sized") Then
                        DutyField = -1.0!
                    Else
                        If value = RM.GetString("LBL_Values") Then
                            DutyField = 5000
                        Else
                            DutyField = Converter.GetValueByString(value, 51, -1, 0)
                        End If
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    DutyField = -1
            End Select
        End Set

    End Property

    <System.ComponentModel.Browsable(False), OurDisplayName("LBL_EfficiencyProfile"), _
    System.ComponentModel.Editor(GetType(ChillerEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property EfficiencyProfile() As List(Of COPPoint)
        Get
            Return Me.ProfileField
        End Get
    End Property

    Public Overrides Function Clone(ByVal parent As BaseCircuit, _
            ByVal srcs As Dictionary(Of IFuelSource, IFuelSource), _
            ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        Dim c2 As New compAbsChiller(parent)
        c2.LeftPort = Me.LeftPort.Clone
        c2.GroupType = Me.GroupType
        c2.GUID = Me.GUID
        c2.Name = Me.Name
        c2.RightPort = Me.RightPort.Clone
        c2.Setpoint = Me.Setpoint
        ' Duty is copied through its display string, so the clone re-parses that text under the
        ' current client; under UKBRStudio this always yields -1.
        c2.Duty = Me.Duty
        c2.SizeFraction = Me.SizeFraction
        ' The new instance's Init has already added the two default points, so they are cleared
        ' first; each point is rebuilt so the two profiles hold separate COPPoint objects.
        c2.EfficiencyProfile.Clear()
        For Each cp As COPPoint In Me.EfficiencyProfile
            c2.EfficiencyProfile.Add(New COPPoint(cp.X, cp.Y))
        Next
        ' The ports are re-parented so they refer to the clone rather than to this component.
        c2.LeftPort.Parent = c2
        c2.RightPort.Parent = c2
        ' The condition is looked up in the map of original to copied conditions; with no map the
        ' clone keeps none. A condition absent from dcs makes the Dictionary indexer throw
        ' KeyNotFoundException.
        If Not Me.DesignCondition Is Nothing AndAlso Not dcs Is Nothing Then
            c2.DesignCondition = dcs(Me.DesignCondition)
        End If
        Return c2
    End Function

    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Dim chiller As TPD.AbsorptionChiller


        ' When bAdd is true, obj is the plant room and a new chiller is created in it; otherwise
        ' obj is the existing chiller to update.
        If bAdd Then
            chiller = CType(obj, TPD.PlantRoom).AddAbsorptionChiller
        Else
            chiller = CType(obj, TPD.AbsorptionChiller)
            Dim p As TPD.PlantRoom = chiller.GetPlantRoom
        End If
        chiller.Name = Name

        chiller.DesignPressureDrop1 = LeftPort.PressureDrop
        chiller.DesignPressureDrop2 = RightPort.PressureDrop
        chiller.Setpoint.Value = Setpoint

        ' A fixed duty is exported as a value. The -1 sentinel instead marks the duty autosized
        ' with the size fraction and, when one is set, the design condition's TPD object.
        If Not DutyField = -1 Then
            chiller.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariable_sizedVariableTypeValues
            chiller.Duty.Value = DutyField
        Else
            chiller.Duty.Type = TPD.tpdSizedVariable.tpdSizedVariable_sizedVariableTypeAutoSized
            chiller.Duty.SizeFraction = Me.SizeFraction
            If Not Me.DesignCondition Is Nothing Then
                chiller.Duty.AddDesignCondition(Me.DesignCondition.TPDObject)
            End If
        End If

        ' The base efficiency is 1 and the table multiplies by absolute values keyed on part-load
        ' ratio, so the profile points give the COP directly. Clearing modifiers first keeps
        ' re-exports from stacking tables.
        chiller.Efficiency.Value = 1
        chiller.Efficiency.ClearModifiers()
        Dim pt As TPD.ProfileDataModifierTable = chiller.Efficiency.AddModifierTable
        pt.Multiplier = TPD.tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplier_tpdPDMM_AbsoluteValue
        pt.SetVariable(1, TPD.tpdProfileDataVariableType.tpdProfileDataVariable_tpdPDVT_PartLoadRatio)
        pt.Clear()
        For Each cp As COPPoint In EfficiencyProfile
            pt.AddPoint(cp.X, cp.Y)
        Next
        ' The component takes the exported object's GUID and keeps a reference to that object.
        GUID = chiller.GUID
        Me.TPDObject = chiller

        Return chiller


    End Function

    <OurDisplayName("LBL_EfficiencyProfile"), System.ComponentModel.Editor(GetType(ChillerEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property Profiles() As AbsChillerProfilesObject
        Get
            ' Each call builds a new wrapper that shares the live profile list, so edits made
            ' through it change this chiller's profile.
            Return New AbsChillerProfilesObject(Me.ParentCircuit.PlantRoom.Project, Me.EfficiencyProfile)
        End Get
    End Property

    Public Sub SetDesignCondition(ByVal y As DesignCondition)
        Me.DesignConditionField = y
    End Sub
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Setpt", Me.SetptField)
        node.Serialise("Profile", Me.ProfileField)
        node.Serialise("Duty", Me.DutyField)
        ' The design condition is stored against the plant room's DesignConditions list, with
        ' SetDesignCondition passed as the callback that assigns the resolved condition back.
        node.SerialiseIndex("DesignCondition", Me.ParentCircuit.PlantRoom.DesignConditions, Me.DesignConditionField, AddressOf Me.SetDesignCondition)
        node.Serialise("SizeFraction", Me.SizeFractionField)
    End Sub

    ''' <summary>
    ''' Carries the project and profile list to the property-grid editor; ToString shows the
    ''' click-to-edit label instead of the list contents.
    ''' </summary>
    Public Class AbsChillerProfilesObject
        Public Project As Model
        Public profiles As List(Of COPPoint)
        Public Sub New(ByVal proj As Model, ByVal prof As List(Of COPPoint))
            Me.Project = proj
            Me.profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return RM.GetString("LBL_ClickToEdit")
        End Function
    End Class
End Class
