' Holds the fresh-air, setpoint, capacity and high-limit shutoff settings of an optimiser
' component owned by an HVAC object, and shows them in a property grid as localised text. The
' hidden numeric properties hold the stored values. The Conv, Ex and ShutoffTypeSelect string
' properties convert to and from display text using FlowType, SpecialOptions and the floor area or
' volume of the parent's zones. The constructor runs Init to set defaults, and Clone copies the
' settings to a new instance under another HVAC object. Export writes part of the settings to a
' TPD optimiser and records its GUID and object, and Serialise writes every field after the base
' fields. OptimiserTypeCombo supplies the two behaviour strings that BehaviourEx accepts.
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class compOptimiser
    Inherits sysCompBase

#Region "Private Variables"
    Private MinFreshAirField As Double = 0
    Private MaxFreshAirField As Double = 0
    Private SetpointField As Double = 0
    Private CapacityField As Double = 0
    ''' <summary>
    ''' Stored as Integer and exposed as MixingBoxType through Behaviour; a new instance starts as
    ''' Optimiser.
    ''' </summary>
    Private BehaviourField As Integer = tpdxEnums.MixingBoxType.Optimiser
    ''' <summary>
    ''' Because the default is AirChangesPerHour, MinFreshAirConv shows a new optimiser's minimum
    ''' fresh air in its per-volume form until FlowType is changed.
    ''' </summary>
    Private FlowTypeField As Integer = tpdxEnums.FanType.AirChangesPerHour
    ''' <summary>
    ''' Starts at -1000, and Init leaves it there, so it stays -1000 until set through
    ''' HighLimitShutoff, HighLimitShutoffConv or Clone.
    ''' </summary>
    Private HighLimitShutoffField As Double = -1000
#End Region

    ''' <summary>
    ''' The base constructor stores sys as ParentObject before Init runs, and Init then overwrites
    ''' the field defaults.
    ''' </summary>
    Sub New(ByVal sys As HVACBase)
        MyBase.New(sys)
        Init()
    End Sub

#Region "Overrides"
    ''' <summary>
    ''' Both fresh-air rates start at 0, while Setpoint becomes 150 and Capacity 1000; the Name text
    ''' comes from the resource manager.
    ''' </summary>
    Protected Overrides Sub Init()
        Name = RM.GetString("LBL_MixingBox")
        MinFreshAir = 0
        MaxFreshAir = 0
        Setpoint = 150
        Capacity = 1000
    End Sub
    ''' <summary>
    '''  can be called after object created and init has taken place to 
    '''  allow special case initialisation based on location in the model
    ''' </summary>
    Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub
#End Region

#Region "Properties"
    <Browsable(False)>
    Overrides ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            Return tpdxEnums.ComponentType.Optimiser
        End Get
    End Property
    <Browsable(False)>
    Public Property MinFreshAir() As Double
        Get
            Return MinFreshAirField
        End Get
        Set(value As Double)
            MinFreshAirField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property Behaviour() As tpdxEnums.MixingBoxType
        Get
            Return BehaviourField
        End Get
        Set(value As tpdxEnums.MixingBoxType)
            BehaviourField = value
        End Set
    End Property
    ''' <summary>
    ''' Maps the stored enum to localised text for the grid and back; any Behaviour other than the
    ''' two known types reads as an empty string.
    ''' </summary>
    <OurDisplayName("LBL_Behaviour"), Editor(GetType(OptimiserTypeCombo), GetType(UITypeEditor)), OptimiserDescription("thisstringisnotused")>
    Public Property BehaviourEx() As String
        Get
            Dim desc As String = ""
            Select Case BehaviourField
                Case tpdxEnums.MixingBoxType.MixingBox
                    desc = RM.GetString("LBL_FreshAirOnly")
                Case tpdxEnums.MixingBoxType.Optimiser
                    desc = RM.GetString("LBL_Optimiser")
            End Select
            Return desc
        End Get
        Set(value As String)
            ' Text that matches neither localised label leaves BehaviourField unchanged, but the
            ' refresh check below still runs.
            Dim bTp As String = value
            If bTp = RM.GetString("LBL_FreshAirOnly") Then
                BehaviourField = tpdxEnums.MixingBoxType.MixingBox
            ElseIf bTp = RM.GetString("LBL_Optimiser") Then
                BehaviourField = tpdxEnums.MixingBoxType.Optimiser
            End If

            ' ParentObject is non-Nothing here by the sysCompBase constructor's check, and the
            ' grid is refreshed only for an ASHRAE parent with an active grid.
            If (Me.ParentObject.IsAshrae) AndAlso (ActiveGrid IsNot Nothing) Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The stored MinFreshAir never changes form; this property only presents it in the unit
    ''' FlowType selects. Per-area and per-volume forms divide it by the summed zone area or volume.
    ''' The getter has no LitrePerSecForced branch, so in that mode it returns an empty string.
    ''' </summary>
    <OurDisplayName("LBL_MinimumFreshAir"), Editor(GetType(SizedCombo), GetType(UITypeEditor))>
    Public Property MinFreshAirConv() As String
        Get
            Dim desc = ""
            Select Case FlowType
                Case tpdxEnums.FanType.Sized
                    desc = RM.GetString("LBL_Sized")
                Case tpdxEnums.FanType.LitrePerSec
                    desc = Converter.GetStringByValue(MinFreshAir, 153, 0, -1)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    Dim totalfloorarea As Double = 0
                    ' A parent with its own Zone uses that zone's area; otherwise the parent is
                    ' cast to HVACSystem and every member's zone area is summed. A zero total
                    ' makes the Double division give Infinity or NaN rather than an exception.
                    If Me.ParentObject.Zone IsNot Nothing Then
                        totalfloorarea = Me.ParentObject.Zone.Area
                    Else
                        Dim sys As HVACSystem = Me.ParentObject
                        For Each memb As HVACSystemMember In sys.Members
                            totalfloorarea += memb.Zone.Area
                        Next
                    End If

                    desc = Converter.GetStringByValue(MinFreshAir / totalfloorarea, 104, 0, -1)
                Case tpdxEnums.FanType.AirChangesPerHour
                    Dim totalVolume As Double = 0
                    If Me.ParentObject.Zone IsNot Nothing Then
                        totalVolume = Me.ParentObject.Zone.Volume
                    Else
                        Dim sys As HVACSystem = Me.ParentObject
                        For Each memb As HVACSystemMember In sys.Members
                            totalVolume += memb.Zone.Volume
                        Next
                    End If
                    ' Example: MinFreshAir 100 with a total volume of 360 gives 100 / 1000 / 360 *
                    ' 3600 = 1.
                    desc = Converter.GetStringByValue(MinFreshAir / 1000 / totalVolume * 3600, 212, 0, -1)
            End Select
            Return desc
        End Get
        Set(value As String)
            Dim val As Double = 0
            ' The localised Sized label only switches FlowType to Sized, and MinFreshAirField
            ' keeps its old value. The grid is refreshed only if the type actually changed.
            If value = RM.GetString("LBL_Sized") Then
                If FlowType <> tpdxEnums.FanType.Sized Then
                    FlowType = tpdxEnums.FanType.Sized
                    If ActiveGrid IsNot Nothing Then
                        ActiveGrid.Refresh()
                    End If
                End If
                Exit Property
            End If
            Select Case FlowType
                ' While in Sized mode, any other text switches FlowType to LitrePerSec and leaves
                ' without parsing it, so the number typed is not stored. The inner test is always
                ' true in this branch.
                Case tpdxEnums.FanType.Sized
                    If FlowType <> tpdxEnums.FanType.LitrePerSec Then
                        FlowType = tpdxEnums.FanType.LitrePerSec
                        If ActiveGrid IsNot Nothing Then
                            ActiveGrid.Refresh()
                        End If
                    End If
                    Exit Property
                ' The forced variant parses the same way as plain LitrePerSec.
                Case tpdxEnums.FanType.LitrePerSecForced, tpdxEnums.FanType.LitrePerSec
                    val = Converter.GetValueByString(value, 153, -1, 0)
                Case tpdxEnums.FanType.LitrePerSecPerMetreSq
                    Dim totalfloorarea As Double = 0
                    If Me.ParentObject.Zone IsNot Nothing Then
                        totalfloorarea = Me.ParentObject.Zone.Area
                    Else
                        Dim sys As HVACSystem = Me.ParentObject
                        For Each memb As HVACSystemMember In sys.Members
                            totalfloorarea += memb.Zone.Area
                        Next
                    End If

                    ' Inverse of the getter: 0.5 entered with a total area of 100 stores 50.
                    val = Converter.GetValueByString(value, 104, -1, 0) * totalfloorarea
                Case tpdxEnums.FanType.AirChangesPerHour
                    Dim totalVolume As Double = 0
                    If Me.ParentObject.Zone IsNot Nothing Then
                        totalVolume = Me.ParentObject.Zone.Volume
                    Else
                        Dim sys As HVACSystem = Me.ParentObject
                        For Each memb As HVACSystemMember In sys.Members
                            totalVolume += memb.Zone.Volume
                        Next
                    End If

                    ' Inverse of the getter: 1 entered with a total volume of 360 stores 1 * 360 *
                    ' 1000 / 3600 = 100, matching the getter example.
                    val = Converter.GetValueByString(value, 212, -1, 0) * totalVolume * 1000 / 3600
            End Select
            ' For a FlowType missing from the Select, val is still 0, so MinFreshAir is reset to
            ' 0.
            MinFreshAirField = val
        End Set
    End Property


    ''' <summary>
    ''' Numeric per-area form used outside the grid. Unlike MinFreshAirConv, it sums sys.Zones when
    ''' the parent is an HVACSystem and otherwise uses the parent's own Zone. The result is rounded
    ''' to 6 decimals.
    ''' </summary>
    <Browsable(False)>
    Public Property MinFreshAirPerMetreSq() As Double
        Get
            Dim totalDesignAirFlowRate = MinFreshAirField
            Dim totalfloorarea As Double = 0
            If TypeOf (Me.ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = Me.ParentObject

                For Each z As Zone In sys.Zones
                    totalfloorarea += z.Area
                Next
            Else
                totalfloorarea = Me.ParentObject.Zone.Area
            End If
            Dim designAirFlowRate = totalDesignAirFlowRate / totalfloorarea
            Return Math.Round(designAirFlowRate, 6)
        End Get
        Set(value As Double)
            ' Negative values are ignored, and MinFreshAir keeps its previous value.
            If value >= 0 Then
                Dim totalfloorarea As Double = 0
                If TypeOf (Me.ParentObject) Is HVACSystem Then
                    Dim sys As HVACSystem = Me.ParentObject

                    For Each z As Zone In sys.Zones
                        totalfloorarea += z.Area
                    Next
                Else
                    totalfloorarea = Me.ParentObject.Zone.Area
                End If
                MinFreshAirField = value * totalfloorarea
            End If

        End Set
    End Property

    ''' <summary>
    ''' Per-volume counterpart of MinFreshAirPerMetreSq, using the same arithmetic as
    ''' MinFreshAirConv: 100 over a volume of 360 reads as 1.
    ''' </summary>
    <Browsable(False)>
    Public Property MinFreshAirACH() As Double
        Get
            Dim totalDesignAirFlowRate = MinFreshAirField
            Dim totalvolume As Double = 0
            If TypeOf (Me.ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = Me.ParentObject

                For Each z As Zone In sys.Zones
                    totalvolume += z.Volume
                Next
            Else
                totalvolume = Me.ParentObject.Zone.Volume
            End If
            Dim designAirFlowRate = totalDesignAirFlowRate / 1000 / totalvolume * 3600
            Return Math.Round(designAirFlowRate, 6)
        End Get
        Set(value As Double)
            ' There is no sign check here, unlike the per-area setter, so a negative rate is
            ' stored as a negative MinFreshAir.
            Dim totalvolume As Double = 0
            If TypeOf (Me.ParentObject) Is HVACSystem Then
                Dim sys As HVACSystem = Me.ParentObject

                For Each z As Zone In sys.Zones
                    totalvolume += z.Volume
                Next
            Else
                totalvolume = Me.ParentObject.Zone.Volume
            End If
            MinFreshAirField = totalvolume * value * 1000 / 3600
        End Set
    End Property


    <Browsable(False)>
    Public Property MaxFreshAir() As Double
        Get
            Return MaxFreshAirField
        End Get
        Set(value As Double)
            MaxFreshAirField = value
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid; it always converts with code 153, whatever FlowType is.
    ''' </summary>
    <Browsable(False), OurDisplayName("LBL_MaxFreshAir")>
    Public Property MaxFreshAirConv() As String
        Get
            Return Converter.GetStringByValue(MaxFreshAirField, 153, 0, -1)
        End Get
        Set(value As String)
            Dim val As Double = Converter.GetValueByString(value, 153, -1, 0)
            MaxFreshAirField = val
        End Set
    End Property
    <Browsable(False)>
    Public Property FlowType() As tpdxEnums.FanType
        Get
            Return FlowTypeField
        End Get
        Set(value As tpdxEnums.FanType)
            FlowTypeField = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the FanTypeItem's text. The setter needs a FanTypeItem, and other types
    ''' fail the cast. RefreshGrid is called only when the type actually changes.
    ''' </summary>
    <OurDisplayName("LBL_FlowRateUnits"), Editor(GetType(FanTypeCombo), GetType(UITypeEditor))>
    Public Property FlowTypeEx() As Object
        Get
            Return New FanTypeItem(FlowTypeField, Nothing).ToString
        End Get
        Set(value As Object)
            Dim p As FanTypeItem = value
            If FlowTypeField <> p.Type Then
                FlowTypeField = p.Type
                p.RefreshGrid()
            End If
        End Set
    End Property
    <Browsable(False), OurDisplayName("LBL_SetpointDegC")>
    Public Property Setpoint() As Double
        Get
            Return SetpointField
        End Get
        Set(value As Double)
            SetpointField = value
        End Set
    End Property
    <Browsable(False), OurDisplayName("LBL_Capacity")>
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(value As Double)
            CapacityField = value
        End Set
    End Property
    ''' <summary>
    ''' Raw stored value; HighLimitShutoffConv gives the grid text for it.
    ''' </summary>
    Public Property HighLimitShutoff() As Double
        Get
            Return HighLimitShutoffField
        End Get
        Set(value As Double)
            HighLimitShutoffField = value
        End Set
    End Property
    <OurDisplayName("LBL_HighLimitShutoff")>
    Public Property HighLimitShutoffConv() As String
        Get
            Dim val As String = ""
            ' SpecialOptions is compared as a whole with =, not bit-tested with UsesExtraOption.
            ' So only exactly one shutoff flag selects a conversion, and 0 or a combination of
            ' flags gives empty text.
            If SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffDryBulb Then
                val = Converter.GetStringByValue(HighLimitShutoffField, 21, 0, -1)
            ElseIf SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffEnthalpy Then
                val = Converter.GetStringByValue(HighLimitShutoffField, 161, 0, -1)
            End If
            Return val
        End Get
        Set(value As String)
            ' If SpecialOptions equals neither shutoff flag, val stays 0, and any text sets
            ' HighLimitShutoff to 0.
            Dim val As Double = 0
            If SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffDryBulb Then
                val = Converter.GetValueByString(value, 21, -1, 0)
            ElseIf SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffEnthalpy Then
                val = Converter.GetValueByString(value, 161, -1, 0)
            End If
            HighLimitShutoffField = val
        End Set
    End Property
    <OurDisplayName("LBL_HighLimitShutoffType"), Editor(GetType(MixingBoxShutoffCombo), GetType(UITypeEditor))>
    Public Property ShutoffTypeSelect() As String
        Get
            Dim desc As String = ""
            If SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffDryBulb Then
                desc = RM.GetString("LBL_Drybulb")
            ElseIf SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffEnthalpy Then
                desc = RM.GetString("LBL_Enthalpy")
            End If
            Return desc
        End Get
        Set(value As String)
            ' Assigns SpecialOptions outright rather than through SetExtraOption, so choosing one
            ' shutoff type clears every other bit, which keeps the equality tests above matching.
            ' Unknown text leaves SpecialOptions as it was.
            If value = RM.GetString("LBL_Drybulb") Then
                SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffDryBulb
            ElseIf value = RM.GetString("LBL_Enthalpy") Then
                SpecialOptions = tpdxEnums.ExtraMixingBoxOption.ShutoffEnthalpy
            End If
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' The object initialiser runs after the constructor, so the listed values replace Init's
    ''' defaults. Name and SpecialOptions are not copied, so the clone has the LBL_MixingBox name
    ''' and SpecialOptions 0.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal dcs As Dictionary(Of DesignCondition, DesignCondition), ByVal grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        Return New compOptimiser(sys) With {.GroupType = GroupType, .GUID = GUID, .MinFreshAir = MinFreshAir, .MaxFreshAir = MaxFreshAir, .Setpoint = Setpoint, .Capacity = Capacity, .FlowType = FlowType, .Behaviour = Behaviour, .HighLimitShutoff = HighLimitShutoff}
    End Function
    ''' <summary>
    ''' With bAdd, obj must be a TPD.System and a new optimiser is added to it; otherwise obj is
    ''' taken as an existing TPD.Optimiser. Only the two fresh-air rates, Setpoint and Capacity are
    ''' written. The TPD object's GUID and reference are then kept, tying this component to it.
    ''' </summary>
    Public Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Dim op As TPD.Optimiser
        If bAdd Then
            op = CType(obj, TPD.System).AddOptimiser
        Else

            op = obj
        End If
        op.MinFreshAirRate.Value = MinFreshAir
        op.DesignFlowRate.Value = MaxFreshAir
        op.Setpoint.Value = SetpointField

        op.Capacity = CapacityField

        GUID = op.guid
        TPDObject = op
        Return op
    End Function

    ''' <summary>
    ''' serialisation of write needs to be overriden by derived classes to allow
    ''' them to write their own properties. This is because Write is called externally
    ''' with a generic component reference and it ends up calling the base method.
    ''' If a derived class just calls the base implementation, but doesn't override then it
    ''' will just reproduce the base class implementation.
    ''' </summary>
    ''' <param name="node">XML output stream wrapper</param>
    ''' <remarks>call base implementation before serialising this classes member variables</remarks>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        ' The base writes Name, GUID, GroupType and SpecialOptions first. Behaviour and FlowType
        ' are written from their Integer fields.
        MyBase.Serialise(node)
        node.Serialise("MinFreshAir", MinFreshAirField)
        node.Serialise("MaxFreshAir", MaxFreshAirField)
        node.Serialise("Setpoint", SetpointField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("Behaviour", BehaviourField)
        node.Serialise("FlowType", FlowTypeField)
        node.Serialise("HighLimitShutoff", HighLimitShutoffField)
    End Sub
#End Region


End Class
''' <summary>
''' Drop-down for BehaviourEx: it lists the same two localised labels the BehaviourEx setter
''' compares against, and returns the selected string.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class OptimiserTypeCombo
    Inherits GridComboBox

#Region "Overrides"
    Protected Overrides Function GetDataObjectSelected(context As ComponentModel.ITypeDescriptorContext) As Object
        Return ListBox.SelectedItem
    End Function
    Protected Overrides Sub RetrieveDataList(context As ComponentModel.ITypeDescriptorContext)
        Dim vlist As New List(Of String)
        vlist.Add(RM.GetString("LBL_FreshAirOnly"))
        vlist.Add(RM.GetString("LBL_Optimiser"))
        DataList = vlist
    End Sub
#End Region
End Class
