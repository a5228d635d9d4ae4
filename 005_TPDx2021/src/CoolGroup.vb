' Models a cooling group in the plant room: it names itself uniquely on creation, carries
' distribution heat gain settings, and exports itself to the TPD document as a CoolingGroup.
' Export stores the created TPD object and its GUID. GetResults later reads hourly demand from
' that stored object, so Export must run first. Its regulation object is always a BRUKL_CoolCirc.
Option Explicit On

Imports System.ComponentModel
Imports Microsoft.VisualBasic.Strings

Imports TasConv

Public Class CoolGroup
    Inherits BaseGroup

#Region "Construction"

    ''' <summary>
    ''' Picks a name not yet used by another cooling group in the plantroom; the circuit constructor
    ''' below skips this check.
    ''' </summary>
    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Name = RM.GetString("LBL_NewCoolingGroup")
        MyBase.TypeField = tpdxEnums.GroupType.Cooling
        RegsObject = New BRUKL_CoolCirc()
        Dim cnt As Integer = 0
        ' Any clash increments cnt and restarts the whole scan with the new name. For example, if
        ' groups named N and N 1 already exist, the name goes N, then N 1, then N 2, and the scan
        ' stops at the first name with no clash.
        Do
            For Each g As CoolGroup In pl.CoolGroups
                ' Skipping Me keeps the group from clashing with itself when it is already in the
                ' list.
                If g IsNot Me AndAlso g.Name = Name Then
                    cnt += 1
                    Name = RM.GetString("LBL_NewCoolingGroup") & " " & CStr(cnt)
                    Continue Do
                End If
            Next
            Exit Do
        Loop
    End Sub

    Public Sub New(ByVal circ As BaseCircuit)
        MyBase.New(circ)
        Name = RM.GetString("LBL_NewCoolingGroup")
        MyBase.TypeField = tpdxEnums.GroupType.Cooling
        RegsObject = New BRUKL_CoolCirc()
    End Sub

#End Region

#Region "Properties"

    Private _UseDistributionHeatGainProfile As Boolean = False

    <Browsable(False)> Public Property UseDistributionHeatGainProfile() As Boolean
        Get
            Return Me._UseDistributionHeatGainProfile
        End Get
        Set(ByVal value As Boolean)
            Me._UseDistributionHeatGainProfile = value
        End Set
    End Property

    Private _DistributionHeatGain As Double = 0.0#

    <Browsable(False)> Public Property DistributionHeatGain() As Double
        Get
            Return Me._DistributionHeatGain
        End Get
        Set(ByVal value As Double)
            Me._DistributionHeatGain = value
        End Set
    End Property

    ''' <summary>
    ''' Two-way text mapping for the flag: the localized Watts label sets it True, and any other
    ''' string sets it False.
    ''' </summary>
    <OurDisplayName("LBL_DistributionEfficiencyMethod")> _
    <Editor(GetType(DistributionEfficiencyMethodCombo), GetType(Drawing.Design.UITypeEditor))> _
    Public Property UseDistributionHeatGainProfileDisplay() As String
        Get
            If Me.UseDistributionHeatGainProfile Then
                Return RM.GetString("LBL_Watts")
            Else
                Return RM.GetString("LBL_Percentage")
            End If
        End Get
        Set(ByVal value As String)
            If value = RM.GetString("LBL_Watts") Then
                Me.UseDistributionHeatGainProfile = True
            Else
                Me.UseDistributionHeatGainProfile = False
            End If

            ' The grid is refreshed so that rows depending on the chosen method redraw at once.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If
        End Set
    End Property

    <OurDisplayName("LBL_DistributionHeatGain")> _
    Public Property DistributionHeatGainConv() As String
        Get
            Return Converter.GetStringByValue(Me.DistributionHeatGain, 51, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 51, -1, 0)
            Me.DistributionHeatGain = d
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Constructing through the plantroom constructor gives the clone a unique name before
    ''' BaseClone runs.
    ''' </summary>
    Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup
        Dim g As CoolGroup = New CoolGroup(pl)
        BaseClone(g)

        Dim we As BRUKL_CoolCirc = DirectCast(RegsObject, BRUKL_CoolCirc)
        ' The clone gets a new BRUKLCoolingType built from the source's type value, so changing
        ' the clone's cooling type does not touch the source.
        DirectCast(g.RegsObject, BRUKL_CoolCirc).CoolingType = New BRUKLCoolingType(we.CoolingType.Type)

        g.UseDistributionHeatGainProfile = UseDistributionHeatGainProfile
        g.DistributionHeatGain = DistributionHeatGain

        Return g
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object

        If plnt Is Nothing Then Throw New ArgumentNullException("plnt")

        ' When the owning circuit is already exported, the group returns its stored TPD object and
        ' does not add a second CoolingGroup.
        If (Circuit IsNot Nothing) AndAlso Circuit.AlreadyExported Then
            Return TPDObject
        End If

        Dim g As TPD.CoolingGroup = CType(plnt.AddCoolingGroup, TPD.CoolingGroup)

        g.Capacity = Capacity
        g.DesignDeltaT = DesignDeltaT
        g.DesignPressureDrop = DesignPressureDrop
        g.DistributionEfficiency.Value = DistributionEfficiency
        If LCUKBR() Then
            g.MaximumReturnTemp = 100#
        End If
        g.Name = Name

        ' The COM property takes an integer flag, so True is passed as -1 and False as 0.
        g.UseDistributionHeatGainProfile = CInt(IIf(Me.UseDistributionHeatGainProfile, -1, 0))
        g.DistributionHeatGainProfile.Value = Me.DistributionHeatGain
        ' The heat gain is applied as a plain constant value, with no modifiers left on the
        ' profile.
        g.DistributionHeatGainProfile.ClearModifiers()

        ' Keeps the GUID and the COM object so that GetResults and later exports use this same
        ' group.
        GUID = CStr(g.GUID)
        TPDObject = g
        Return g
    End Function

    Public Overrides Function GetResults() As Object
        Dim data As Array
        ' Needs a prior Export; without one, TPDObject casts to Nothing and the call fails. The
        ' data is hourly and combined by addition.
        data = DirectCast(DirectCast(TPDObject, TPD.CoolingGroup).GetResultsData(TPD.tpdResultsPeriod.tpdResultsHour, TPD.tpdCombinerType.tpdAdd, 4, 1, 8760), Array)
        Dim results As New ResultContainer(Me, ResultCategoryType.CoolGroupDemand, Nothing, data)
        Return results
    End Function

    ''' <summary>
    ''' Writes the base group data first, then the two distribution fields.
    ''' </summary>
    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("DistributionHeatGain", Me._DistributionHeatGain)
        node.Serialise("UseDistributionHeatGainProfile", Me._UseDistributionHeatGainProfile)
    End Sub
End Class
