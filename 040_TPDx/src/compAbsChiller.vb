' Models an absorption chiller plant component with a setpoint, a duty that is either a fixed
' value or sized, a size fraction, a design condition and an efficiency profile of COPPoint pairs.
' The constructor runs Init, which builds two ports and a flat default profile. Clone deep-copies
' the component and remaps its design condition through a dictionary. Export writes the values
' onto a TPD absorption chiller, either newly added to a plant room or already existing, and
' Serialise persists the fields to XML. A DutyField value of -1 is the shared marker for a sized
' duty, read by Duty and Export.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing.Design
Public Class compAbsChiller
    Inherits TPDx.compPlantExchanger


#Region "Properties"
    Private SetptField# = 10.0
    Private ProfileField As New List(Of COPPoint)
    ''' <summary>
    ''' -1 means sized; any other value is a fixed duty that Export sends as a value.
    ''' </summary>
    Private DutyField# = -1.0
    Private DesignConditionField As DesignCondition = Nothing
    Private SizeFractionField# = 1


    ''' <summary>
    ''' Used by the Duty property to compare against and return localised labels.
    ''' </summary>
    Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager

    <Browsable(False)>
    Public Property DesignCondition As DesignCondition
        Get
            Return DesignConditionField
        End Get
        Set(ByVal value As DesignCondition)
            DesignConditionField = value
        End Set
    End Property

#End Region


    Public Sub New()
        MyBase.New
        Init
    End Sub


    ''' <summary>
    ''' Both ports get efficiency 1.0 and pressure drop 25. The profile list from the field
    ''' initializer starts empty, so one call leaves exactly the points (0, 0.7) and (100, 0.7), a
    ''' constant 0.7 across the range. Each further call appends two more points rather than
    ''' replacing them.
    ''' </summary>
    Protected Overrides Sub Init()
        Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
        Me.Setpoint = 10
        Me.LeftPort = New compPort(Me)
        Me.RightPort = New compPort(Me)
        Me.LeftPort.Efficiency = 1.0
        Me.LeftPort.PressureDrop = 25
        Me.RightPort.Efficiency = 1.0
        Me.RightPort.PressureDrop = 25
        Me.Name = rm.GetString("LBL_AbsorptionChiller")
        'Create a default profile
        If Me.ProfileField Is Nothing Then Me.ProfileField = New List(Of COPPoint)
        Dim pnt As New COPPoint
        Dim pnt2 As New COPPoint
        pnt.X = 0
        pnt.Y = 0.7
        pnt2.X = 100
        pnt2.Y = 0.7
        Me.ProfileField.Add(pnt)
        Me.ProfileField.Add(pnt2)


    End Sub

    Public Overrides Sub InitSpecial(type As tpdxEnums.InitType)

    End Sub


    <Browsable(False)>
    Public Overrides ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.AbsChiller
        End Get

    End Property


    <Browsable(False)>
    Public Property Setpoint As Double
        Get
            Return SetptField
        End Get
        Set(ByVal value As Double)
            SetptField = value
        End Set
    End Property


    <OurDisplayName("LBL_SizeFraction")>
    Public Property SizeFraction() As Double
        Get
            Return SizeFractionField
        End Get
        Set(ByVal value As Double)
            SizeFractionField = value
        End Set
    End Property

    <OurDisplayName("LBL_Duty")>
    <Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    <DefaultValue(GetType(String), "-1.0")>
    Public Property Duty As String
        Get
            Dim strOut As String = ""
            ' Exact comparison with the marker, so only a value of exactly -1 reads as sized.
            If Me.DutyField = -1 Then
                strOut = rm.GetString("LBL_Sized")
            Else
                ' Uses the same conversion code, 51, as the setter, so the formatted text can be
                ' parsed back by Duty's setter.
                strOut = Converter.GetStringByValue(Me.DutyField, 51, 0, -1)
            End If
            Return strOut
        End Get
        Set(ByVal value As String)
            ' NPOStudio and Systems clients parse the text. The "Values" label switches a sized
            ' duty to a fixed 5000. UKBRStudio always forces sized, and any other client leaves
            ' the duty unchanged.
            Select Case LaunchClient
                Case tpdxEnums.LaunchClientType.NPOStudio, tpdxEnums.LaunchClientType.Systems
                    If value = rm.GetString("LBL_Sized") Then
                        Me.DutyField = -1.0
                    ElseIf value = rm.GetString("LBL_Values") Then
                        Me.DutyField = 5000
                    Else
                        Me.DutyField = Converter.GetValueByString(value, 51, -1, 0)
                    End If
                Case tpdxEnums.LaunchClientType.UKBRStudio
                    Me.DutyField = -1
            End Select

        End Set
    End Property

    <Browsable(False)>
    <OurDisplayName("LBL_EfficiencyProfile")>
    <Editor(GetType(ChillerEditor), GetType(UITypeEditor))>
    Public Property EfficiencyProfile() As List(Of TPDx.COPPoint)
        Get
            Return Me.ProfileField
        End Get
        Set(ByVal value As List(Of TPDx.COPPoint))
            Me.ProfileField = value
        End Set
    End Property

    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Dim model As compAbsChiller = New compAbsChiller
        model.LeftPort = Me.LeftPort.Clone()
        model.GroupType = Me.GroupType
        model.GUID = Me.GUID
        model.Name = Me.Name
        model.RightPort = Me.RightPort.Clone()
        model.Setpoint = Me.Setpoint
        ' Copied through the string property, so the value makes a format and parse round trip and
        ' follows the LaunchClient rules above.
        model.Duty = Me.Duty
        model.SizeFraction = Me.SizeFraction
        ' The new model's constructor already added the two default points, so they are cleared
        ' before fresh COPPoint copies are added, leaving the clone with its own list.
        model.EfficiencyProfile.Clear()
        For Each c As COPPoint In EfficiencyProfile
            model.EfficiencyProfile.Add(New COPPoint(c.X, c.Y))
        Next

        ' The cloned ports still point at this component until their parents are reset to the new
        ' model.
        model.LeftPort.Parent = model
        model.RightPort.Parent = model
        ' dcs must contain this design condition as a key, or the lookup throws; a null dcs leaves
        ' the clone without a design condition.
        If Me.DesignCondition IsNot Nothing And dcs IsNot Nothing Then
            model.DesignCondition = dcs(Me.DesignCondition)
        End If

        Return model
    End Function

    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim tchiller As TPD.AbsorptionChiller
        If bAdd Then
            'Create a new abs chiller
            tchiller = CType(obj, TPD.PlantRoom).AddAbsorptionChiller()
        Else
            'Modify an existing one
            tchiller = CType(obj, TPD.AbsorptionChiller)
            Dim tplantroom As TPD.PlantRoom = tchiller.GetPlantRoom
        End If
        tchiller.Name = Me.Name
        tchiller.DesignPressureDrop1 = Me.LeftPort.PressureDrop
        tchiller.DesignPressureDrop2 = Me.RightPort.PressureDrop
        tchiller.Setpoint.Value = Me.Setpoint
        ' A fixed duty sends the value. A sized duty sends the size fraction and, if one is set,
        ' the design condition's TPD object.
        If Me.DutyField <> -1 Then
            tchiller.Duty.Type = CType(1, TPD.tpdSizedVariable)
            tchiller.Duty.Value = Me.DutyField
        Else
            tchiller.Duty.Type = CType(2, TPD.tpdSizedVariable)
            tchiller.Duty.SizeFraction = Me.SizeFraction
            If Me.DesignCondition IsNot Nothing Then tchiller.Duty.AddDesignCondition(Me.DesignCondition.TPDObject)
        End If
        ' The base efficiency is 1.0, and the profile is applied through a single modifier table
        ' rebuilt from the profile points.
        tchiller.Efficiency.Value = 1.0
        tchiller.Efficiency.ClearModifiers()
        Dim tbTable As TPD.ProfileDataModifierTable = tchiller.Efficiency.AddModifierTable
        tbTable.Multiplier = CType(2, TPD.tpdProfileDataModifierMultiplier)
        tbTable.SetVariable(1, CType(24, TPD.tpdProfileDataVariableType))
        tbTable.Clear()

        For Each pnt As COPPoint In EfficiencyProfile
            tbTable.AddPoint(pnt.X, pnt.Y)
        Next
        ' After export this component takes on the TPD object's GUID and keeps a reference to it.
        Me.GUID = tchiller.GUID
        Me.TPDObject = tchiller
        Return tchiller
    End Function

#Region "Profiles"

    <OurDisplayName("LBL_EfficiencyProfile")>
    <Editor(GetType(ChillerEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As TPDx.compAbsChiller.AbsChillerProfilesObject
        Get
            ' Each call returns a new wrapper around the same list, so edits through it change
            ' this component's profile directly.
            Return New AbsChillerProfilesObject(Me.EfficiencyProfile)
        End Get

    End Property

#End Region

    ''' <summary>
    ''' Passed as the callback to SerialiseIndex so the design condition can be assigned from the
    ''' stored index.
    ''' </summary>
    Public Sub SetDesignCondition(y As DesignCondition)
        DesignConditionField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("Setpt", SetptField)
        node.Serialise("Profile", ProfileField)
        node.Serialise("Duty", DutyField)

        ' The design condition is stored by its position in the project plant room's design
        ' condition list.
        node.SerialiseIndex("DesignCondition", tpdxGlobals.TheProject.Plantroom.DesignConditions, DesignConditionField, AddressOf SetDesignCondition)

        node.Serialise("SizeFraction", SizeFractionField)
    End Sub

    ''' <summary>
    ''' Wraps the profile list for the property grid; ToString shows a localised click-to-edit label
    ''' instead of the list contents.
    ''' </summary>
    Public Class AbsChillerProfilesObject
        Public profiles As List(Of COPPoint)
        Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager
        Public Sub New(ByVal prof As List(Of TPDx.COPPoint))
            Me.profiles = prof

        End Sub
        Public Overrides Function ToString() As String
            Return rm.GetString("LBL_ClickToEdit")
        End Function
    End Class

End Class
