' Models a domestic hot water group inside a plant room. The group names itself uniquely among the
' room's DHW groups and holds a distribution heat loss that can be given either as a percentage
' efficiency or as a watts value. Export writes the group into a TPD plant room and stores the
' created object. GetResults reads from that stored object, so Export must run first. Serialise
' adds the two heat-loss fields after the base group's fields, and Clone copies them along with a
' fresh DHW type object.
Imports System.Text
Imports System.Windows.Forms
Imports TasConv
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class DHWGroup
    Inherits BaseGroup

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Name = RM.GetString("LBL_NewDHWGroup")
        TypeField = tpdxEnums.GroupType.DHW
        RegsObject = New BRUKL_DHWCirc
        DesignDeltaT = 50

        Dim nc As Integer = 0
' The scan starts over after each rename, because the new suffixed name may match a group already
' passed. Example: with "X" and "X 1" present, nc becomes 1, "X 1" collides, the loop restarts, nc
' becomes 2 and "X 2" is kept.
restart:
        For Each g As DHWGroup In pl.DHWGroups
            If g IsNot Me Then
                If g.Name = Name Then
                    nc += 1
                    Name = RM.GetString("LBL_NewDHWGroup") & " " & nc
                    GoTo restart
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike the plant-room constructor, this one does not check the name against other groups.
    ''' </summary>
    Public Sub New(ByVal circ As BaseCircuit)
        MyBase.New(circ)
        Name = RM.GetString("LBL_NewDHWGroup")
        TypeField = tpdxEnums.GroupType.DHW
        RegsObject = New BRUKL_DHWCirc
        DesignDeltaT = 50

    End Sub

    Private _UseDistributionHeatLossProfile As Boolean = False

    <Browsable(False)>
    Public Property UseDistributionHeatLossProfile() As Boolean
        Get
            Return _UseDistributionHeatLossProfile
        End Get
        Set(ByVal value As Boolean)
            _UseDistributionHeatLossProfile = value
        End Set
    End Property

    Private _DistributionHeatLoss As Double = 0

    <Browsable(False)>
    Public Property DistributionHeatLoss() As Double
        Get
            Return _DistributionHeatLoss
        End Get
        Set(ByVal value As Double)
            _DistributionHeatLoss = value
        End Set
    End Property

    <OurDisplayName("LBL_DistributionEfficiencyMethod"), Editor(GetType(DistributionEfficiencyMethodCombo), GetType(UITypeEditor))>
    Public Property UseDistributionHeatLossProfileDisplay() As String
        Get
            If Me.UseDistributionHeatLossProfile Then
                Return RM.GetString("LBL_Watts")
            Else
                Return RM.GetString("LBL_Percentage")
            End If
        End Get
        Set(ByVal value As String)
            ' Only the exact localized Watts label selects watts mode; any other text, including
            ' the Percentage label, turns the profile off.
            If value = RM.GetString("LBL_Watts") Then
                Me.UseDistributionHeatLossProfile = True
            Else
                Me.UseDistributionHeatLossProfile = False
            End If
            ' Redraws the property grid so it shows the newly chosen mode.
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If

        End Set
    End Property

    <OurDisplayName("LBL_DistributionHeatLoss")>
    Public Property DistributionHeatLossConv() As String
        Get
            ' Reading and writing both go through the unit converter with code 51, so the stored
            ' number and the displayed text stay in step.
            Return Converter.GetStringByValue(Me.DistributionHeatLoss, 51, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 51, -1, 0)
            Me.DistributionHeatLoss = d
        End Set
    End Property

    Public Overrides Function Clone(pl As Plantroom) As BaseGroup
        Dim h As New DHWGroup(pl)
        BaseClone(h)
        Dim br1 As BRUKL_DHWCirc = RegsObject
        Dim br2 As BRUKL_DHWCirc = h.RegsObject
        ' A new type object is built from the source's type value so the clone and the original do
        ' not share one instance.
        br2.DHWType = New BRUKLDHWType(br1.DHWType.Type)
        h.UseDistributionHeatLossProfile = UseDistributionHeatLossProfile
        h.DistributionHeatLoss = DistributionHeatLoss
        Return h
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
        If plnt Is Nothing Then Throw New ArgumentNullException("plnt")
        ' If the owning circuit has already been exported, the TPD object from the earlier Export
        ' is returned instead of adding a second group.
        If Circuit IsNot Nothing Then
            If Circuit.AlreadyExported Then
                Return TPDObject
            End If
        End If
        Dim g As TPD.DHWGroup = plnt.AddDHWGroup
        g.Capacity = Capacity
        g.DesignDeltaT = DesignDeltaT
        g.DesignPressureDrop = DesignPressureDrop
        g.DistributionEfficiency.Value = DistributionEfficiency
        g.LoadDistribution = 2
        If LCUKBR() Then
            g.MinimumReturnTemp = 0
        End If
        g.Name = Name
        ' The TPD flag takes -1 for true and 0 for false, following the COM Boolean convention.
        g.UseDistributionHeatLossProfile = IIf(UseDistributionHeatLossProfile, -1, 0)

        ' The watts value and the modifier table are applied only in profile mode. ClearModifiers
        ' runs first so that repeated exports do not stack new tables on top of old ones.
        If g.UseDistributionHeatLossProfile Then
            g.DistributionHeatLossProfile.Value = DistributionHeatLoss
            g.DistributionHeatLossProfile.ClearModifiers()

            With g.DistributionHeatLossProfile.AddModifierTable()
                .Multiplier = 0
                .SetVariable(1, 20)
                .Clear()

                .AddPoint(10, 0)
                .AddPoint(60, 1)
            End With

        End If

        ' Keeps the TPD GUID and object so that GetResults can reach the exported group.
        GUID = g.GUID
        TPDObject = g
        Return g
    End Function

    Public Overrides Function GetResults() As Object
        Dim samp As Array = CType(TPDObject, TPD.DHWGroup).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.DHWGroupDemand, Nothing, samp)
    End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' These keys are read back in the same order after the base fields, so both directions
        ' must stay aligned.
        node.Serialise("DistributionHeatLoss", Me.DistributionHeatLoss)
        node.Serialise("UseDistributionHeatLossProfile", Me.UseDistributionHeatLossProfile)
    End Sub

End Class
