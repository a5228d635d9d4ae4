' Models a heating group in a plant room, built the same way as the DHW group. It names itself
' uniquely among the room's heating groups and keeps a distribution heat loss entered either as a
' percentage efficiency or in watts. Export writes its capacity, delta T, pressure drop and
' heat-loss settings to a TPD heating group. GetResults depends on the TPD object stored by
' Export. Clone rebuilds both the heating type and the heat source of the regulations object so
' the copy does not share them with the original.
Imports System.Text
Imports System.Windows.Forms
Imports TasConv
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class HeatGroup

    Inherits BaseGroup

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Name = RM.GetString("LBL_NewHeatingGroup")
        TypeField = tpdxEnums.GroupType.Heating
        RegsObject = New BRUKL_HeatCirc
        Dim nc As Integer = 0
restart:
        ' After a rename the scan starts over, because the new suffixed name may match a group
        ' already checked; with "X" and "X 1" taken, the result is "X 2".
        For Each g As HeatGroup In pl.HeatGroups
            If g IsNot Me Then
                If g.Name = Name Then
                    nc += 1
                    Name = RM.GetString("LBL_NewHeatingGroup") & " " & nc
                    GoTo restart
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Skips the unique-name scan and, unlike the DHW circuit constructor, sets no design delta T
    ''' here.
    ''' </summary>
    Public Sub New(ByVal circ As BaseCircuit)
        MyBase.New(circ)
        Name = RM.GetString("LBL_NewHeatingGroup")
        TypeField = tpdxEnums.GroupType.Heating
        RegsObject = New BRUKL_HeatCirc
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
            ' Only the exact localized Watts label selects watts; every other string selects
            ' percentage. The grid is then refreshed so it shows the change.
            If value = RM.GetString("LBL_Watts") Then
                Me.UseDistributionHeatLossProfile = True
            Else
                Me.UseDistributionHeatLossProfile = False
            End If
            If ActiveGrid IsNot Nothing Then
                ActiveGrid.Refresh()
            End If

        End Set
    End Property

    <OurDisplayName("LBL_DistributionHeatLoss")>
    Public Property DistributionHeatLossConv() As String
        Get
            ' Uses converter code 51 for display, matching the parse in the setter, so a value
            ' survives a round trip through the grid.
            Return Converter.GetStringByValue(Me.DistributionHeatLoss, 51, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim d As Double = Converter.GetValueByString(value, 51, -1, 0)
            Me.DistributionHeatLoss = d
        End Set
    End Property

    Public Overrides Function Clone(pl As Plantroom) As BaseGroup
        Dim h As New HeatGroup(pl)
        BaseClone(h)
        Dim br1 As BRUKL_HeatCirc = RegsObject
        Dim br2 As BRUKL_HeatCirc = h.RegsObject
        ' New type and source objects are created from the source's type values, so editing the
        ' clone's regulations data leaves the original unchanged.
        br2.HeatingType = New BRUKLHeatingType(br1.HeatingType.Type)
        br2.HeatSource = New BRUKLHeatSource(br1.HeatSource.Type)

        h.UseDistributionHeatLossProfile = UseDistributionHeatLossProfile
        h.DistributionHeatLoss = DistributionHeatLoss
        Return h
    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
        If plnt Is Nothing Then Throw New ArgumentNullException("plnt")
        ' Returns the earlier TPD object if the owning circuit has already been exported, avoiding
        ' a duplicate heating group.
        If Circuit IsNot Nothing Then
            If Circuit.AlreadyExported Then
                Return TPDObject
            End If
        End If
        Dim g As TPD.HeatingGroup = plnt.AddHeatingGroup
        g.Capacity = Capacity
        g.DesignDeltaT = DesignDeltaT
        g.DesignPressureDrop = DesignPressureDrop
        g.DistributionEfficiency.Value = DistributionEfficiency
        If LCUKBR() Then
            g.MinimumReturnTemp = 0
        End If
        g.Name = Name
        ' -1 and 0 are the COM true and false values that the TPD flag expects.
        g.UseDistributionHeatLossProfile = IIf(UseDistributionHeatLossProfile, -1, 0)

        ' Unlike the DHW group, this writes the heat-loss value and clears the modifiers whatever
        ' the mode, and adds no modifier table.
        g.DistributionHeatLossProfile.Value = DistributionHeatLoss
        g.DistributionHeatLossProfile.ClearModifiers()

        ' Stores the TPD identity and object for GetResults and later calls.
        GUID = g.GUID
        TPDObject = g
        Return g
    End Function

    Public Overrides Function GetResults() As Object
        Dim samp As Array = CType(TPDObject, TPD.HeatingGroup).GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.HeatGroupDemand, Nothing, samp)
    End Function

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' These keys follow the base fields and are read back in the same order.
        node.Serialise("DistributionHeatLoss", Me.DistributionHeatLoss)
        node.Serialise("UseDistributionHeatLossProfile", Me.UseDistributionHeatLossProfile)
    End Sub


End Class
