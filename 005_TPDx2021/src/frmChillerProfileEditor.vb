' Lets the user edit a list of chiller profiles that share one parent compChiller, and plots their
' combined COP and relative carbon emissions across building loads of 1 to 100 percent. The
' profiles appear as ChillerNode rows in tvwBoilers. Selecting one calls SelectChiller, which
' lists that profile's efficiency points in tvwEff and charts them in rptSelected. Every edit,
' whether from the buttons, the radio buttons or the node property setters, changes the shared
' profile collection in place and then calls InitTree or InitCombination to recompute both summary
' reports. FormClosing checks the data before the form is allowed to close, and it may rescale
' capacities and pad each profile out to 0 and 100.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Threading
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Tree.NodeControls
Imports Microsoft.Reporting.WinForms

Public Class frmChillerProfileEditor

    ''' <summary>
    ''' chlrs must hold at least one profile, because the parent is read from its first element. The
    ''' form keeps this same Collection object, so adding, removing and reordering profiles here
    ''' changes the caller's collection directly.
    ''' </summary>
    Public Sub New(proj As Model, chlrs As Collection(Of compChillerProfile))
        TheProject = proj

        'Change localisation
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage)

        InitializeComponent()


        Me.tcFuel.Header = RM.GetString("LBL_FuelSource")
        Me.tcCap.Header = RM.GetString("LBL_PCOfTotalCap")

        ' This is the default fuel list. When LCUKBR() is false it is replaced further down by the
        ' project's custom fuel sources.
        Me.nodFuel.DropDownItems.Clear()
        Me.nodFuel.DropDownItems.Add(RM.GetString("LBL_Unassigned"))
        Me.nodFuel.DropDownItems.Add(RM.GetString("LBL_Biogas"))
        Me.nodFuel.DropDownItems.Add(RM.GetString("LBL_NaturalGas"))
        Me.nodFuel.DropDownItems.Add(RM.GetString("LBL_LPG"))
        Me.nodFuel.DropDownItems.Add(RM.GetString("LBL_GridSuppliedElectricity"))


        Me.lblStrategy.Text = RM.GetString("LBL_ControlStrategy")
        Me.radSerial.Text = RM.GetString("LBL_SerialStandard")
        Me.radParrallel.Text = RM.GetString("LBL_ParallelStandard")
        Me.radSerialPlus.Text = RM.GetString("LBL_SerialFirstUnitOperatesAtPartLoadOtherUnitsAtFullLoadOnly")

        Me.tpEff.Text = RM.GetString("LBL_Efficiency")
        Me.tpCO2.Text = RM.GetString("LBL_Carbon")


        Me.tcPL.Header = RM.GetString("LBL_PartLoadPC")
        Me.tcEff.Header = RM.GetString("LBL_COP")

        Me.btnOK.Text = RM.GetString("LBL_OK")

        If LCUKBR() Then
            Me.Text = RM.GetString("LBL_CSEditor")
            Me.grpIndividual.Text = RM.GetString("LBL_CSSetup")
            Me.tcName.Header = RM.GetString("LBL_CSName")
            Me.grpSelected.Text = RM.GetString("LBL_SelectedCSNone")
            Me.lblInfo.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedEfficiencyCS")
            Me.lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsCS")

        Else
            Me.Text = RM.GetString("LBL_ChillerEditor")
            Me.grpIndividual.Text = RM.GetString("LBL_ChillerSetup")
            Me.tcName.Header = RM.GetString("LBL_ChillerName")
            Me.grpSelected.Text = RM.GetString("LBL_SelectedChillerNone")
            Me.lblInfo.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedEfficiencyChillers")
            Me.lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsChillers")

        End If


        ' While isInit is True, setting a radio button's Checked state below does not reach
        ' radSerial_CheckedChanged, which would write Sequence back and recompute the graphs
        ' early.
        isInit = True


        ' Every profile created later by Add, Remove or Clear is given this same parent.
        ParentField = chlrs(0).Parent
        ChillersField = chlrs

        ' A Sequence value outside these three cases leaves no radio button checked.
        Select Case ParentField.Sequence
            Case BoilerControlStrategy.Serial
                Me.radSerial.Checked = True
            Case BoilerControlStrategy.Parallel
                Me.radParrallel.Checked = True
            Case BoilerControlStrategy.SerialPlus
                Me.radSerialPlus.Checked = True
        End Select

        If Not LCUKBR() Then
            Me.nodFuel.DropDownItems.Clear()
            Me.nodFuel.DropDownItems.Add(RM.GetString("LBL_UnassignedNoGaps"))

            ' The first entry is a plain String and the rest are ListItem objects. The FuelSource
            ' setter tells them apart by type: a String means unassigned, and a ListItem carries
            ' the TPD.FuelSource.
            For Each FS As TPD.FuelSource In CustomFuelSources
                Me.nodFuel.DropDownItems.Add(New ListItem(FS.Name, FS))
            Next
        End If

        ' InitTree also runs InitCombination, so both graphs are drawn while isInit is still True.
        InitTree()
        isInit = False
    End Sub
    ''' <summary>
    ''' Pairs display text with an object. ToString returns the text, so the dropdown shows the name
    ''' while the FuelSource setter receives the whole item and reads tag.
    ''' </summary>
    Private Class ListItem
        Public txt As String
        Public tag As Object
        Public Sub New(_txt As String, _tag As Object)
            txt = _txt
            tag = _tag
        End Sub

        Public Overrides Function ToString() As String
            Return txt
        End Function
    End Class

    Private TheProject As Model
    Private ParentField As compChiller
    Private ChillersField As Collection(Of compChillerProfile)
    Private ReadOnly Property Chillers As Collection(Of compChillerProfile)
        Get
            Return ChillersField
        End Get
    End Property

    ''' <summary>
    ''' Holds one ChillerNode per profile, in collection order. InitTree rebuilds it completely.
    ''' </summary>
    Private ModelField As TreeModel = New TreeModel
    Private isInit As Boolean

    'Init
    Private Sub InitTree()
        Me.ModelField.Nodes.Clear()

        For Each chlr As compChillerProfile In Chillers
            Dim cn As New ChillerNode(chlr, Me.imgs.Images("chlr"), Me)
            Me.ModelField.Nodes.Add(cn)
        Next

        Me.tvwBoilers.Model = Me.ModelField
        Me.tvwBoilers.Refresh()

        Me.InitCombination()
    End Sub

    ''' <summary>
    ''' Builds two curves from 1 to 100 percent building load using the parent's Sequence. The first
    ''' is combined COP, which feeds rptGraph. The second is carbon, which is scaled so its peak
    ''' equals 1 and feeds rptCO2. The per-chiller steps rely on First and Last being the lowest and
    ''' highest part-load points, which is why every profile is sorted first.
    ''' </summary>
    Private Sub InitCombination()
        'Ensure profiles are ordered
        Dim goodCO2 As Boolean = True
        For Each chlr In ChillersField
            chlr.SortProfile()

            If chlr.FuelSource Is Nothing Then
                goodCO2 = False
            End If
        Next

        ' If any profile lacks a fuel source, the carbon chart is hidden and its label explains
        ' why. The carbon curve is still computed, using a factor of 0 for that chiller.
        If Not goodCO2 Then
            Me.rptCO2.Visible = False
            If LCUKBR() Then
                Me.lblCarbon.Text = RM.GetString("STR_CarbonEmissionsCannotBeCalculatedCSNoFuelSource")
            Else
                Me.lblCarbon.Text = RM.GetString("STR_CarbonEmissionsCannotBeCalculatedChillersNoFuelSource")
            End If
        Else
            Me.rptCO2.Visible = True
            If LCUKBR() Then
                Me.lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsCS")
            Else
                Me.lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsChillers")
            End If

        End If

        Me.rptGraph.LocalReport.DataSources.Clear()

        ' Both data sources use the dataset name "ProfilePoint", and each is added to its own
        ' report.
        Dim RDS As New ReportDataSource("ProfilePoint")
        Dim RDSCO2 As New ReportDataSource("ProfilePoint")

        Dim pts As New Collection
        Dim ptsCO2 As New Collection

        Me.rptGraph.LocalReport.DataSources.Clear()
        Me.rptCO2.LocalReport.DataSources.Clear()

        Select Case Me.ParentField.Sequence
            ' In Serial mode the chillers take load in collection order. Each one covers the band
            ' from ChillerLow to ChillerLow + Capacity of the building's capacity, and the next
            ' chiller starts only above the previous band.
            Case BoilerControlStrategy.Serial
                For BuildingCap As Double = 1 To 100
                    Dim BuildingEff As Double = 0
                    Dim ChillerLow As Double = 0

                    ' Collects, for this load step only, the COP, load share and CO2 factor of
                    ' each chiller that is running.
                    Dim TempPts As New Collection(Of ChlrTemp)
                    For Each chlr In Me.ChillersField
                        'Efficiency Part


                        Dim CT As New ChlrTemp
                        CT.co2 = 0


                        Dim ChillerHigh As Double = ChillerLow + chlr.Capacity
                        ' This is the chiller's own part-load percent. For example, with
                        ' capacities 40 and 60 and a building load of 70, the first chiller gets
                        ' 70/40*100 = 175 and the second gets (70-40)/60*100 = 50.
                        Dim ChillerAt As Double = (BuildingCap - ChillerLow) / (ChillerHigh - ChillerLow) * 100
                        ' These defaults stand for flat extensions of the profile to 0 and 100
                        ' percent, so a profile that does not reach either end still gives a
                        ' bracket.
                        Dim PointLow As New COPPoint(0, chlr.EfficiencyProfile.First.Y)
                        Dim PointHigh As New COPPoint(100, chlr.EfficiencyProfile.Last.Y)

                        ' Because the profile is sorted, PointLow ends as the highest point at or
                        ' below ChillerAt and PointHigh as the lowest point at or above it. When
                        ' ChillerAt is above 100, no point qualifies as PointHigh and the default
                        ' at 100 stays.
                        For Each pt As COPPoint In chlr.EfficiencyProfile
                            If pt.X <= ChillerAt AndAlso pt.X >= PointLow.X Then
                                PointLow = pt
                            End If

                            If pt.X >= ChillerAt AndAlso pt.X <= PointHigh.X Then
                                PointHigh = pt
                            End If
                        Next


                        ' The clamp comes after the bracket search. A value like 175 therefore
                        ' interpolates between the last point and 100, giving the COP at full
                        ' load.
                        If ChillerAt > 100 Then
                            ChillerAt = 100
                        End If
                        ' eff is the COP divided by 100. The /100 on the load share in the next
                        ' sum cancels it, so each term equals the load divided by the COP. For
                        ' example, 40 percent at COP 4 adds 10.
                        Dim eff As Double = LinearInterpolation(PointLow.X, PointHigh.X, PointLow.Y, PointHigh.Y, ChillerAt) / 100
                        ' This is the part of the building load this chiller actually carries: its
                        ' full band, or only up to BuildingCap for the last chiller running.
                        Dim UpperMargin As Double = ChillerHigh
                        If UpperMargin > BuildingCap Then UpperMargin = BuildingCap

                        BuildingEff += (UpperMargin - ChillerLow) / 100 / eff
                        CT.eff = eff

                        If chlr.FuelSource IsNot Nothing Then
                            CT.co2 = chlr.FuelSource.CO2Factor
                        End If

                        ' cap is this chiller's fraction of the building load. With capacities 40
                        ' and 60 at a load of 70, the first chiller gets 40/70 and the second gets
                        ' 50/100*60/70 = 30/70.
                        If BuildingCap > ChillerHigh Then
                            CT.cap = chlr.Capacity / BuildingCap
                        Else
                            CT.cap = ChillerAt / 100 * chlr.Capacity / BuildingCap
                        End If


                        TempPts.Add(CT)


                        ' Once the building load falls inside this chiller's band, the chillers
                        ' after it carry nothing and are skipped.
                        ChillerLow = ChillerHigh
                        If BuildingCap < ChillerLow Then Exit For
                    Next

                    ' Combined COP is the load divided by the summed load/COP terms. For example,
                    ' 40 at COP 4 plus 30 at COP 3 gives 70/(10+10) = 3.5.
                    Dim eff2 As Double = BuildingCap / BuildingEff
                    ' Only on the first step, an extra point at 0 percent load is added with the
                    ' same COP and zero carbon, so both curves start at the origin.
                    If BuildingCap = 1 Then
                        pts.Add(New ProfilePoint(0, eff2))
                        ptsCO2.Add(New ProfilePoint(0, 0))
                    End If

                    pts.Add(New ProfilePoint(BuildingCap, eff2))
                    Dim CO2 As Double = 0
                    ' Adds each chiller's load fraction times its CO2 factor divided by eff.
                    ' Multiplying by BuildingCap afterwards makes the value proportional to the
                    ' total emissions, which is all that matters once the curve is normalised
                    ' below.
                    For Each CT As ChlrTemp In TempPts
                        CO2 += CT.cap * CT.co2 / CT.eff
                    Next
                    ptsCO2.Add(New ProfilePoint(BuildingCap, BuildingCap * CO2))

                Next
            Case BoilerControlStrategy.Parallel
                ' In Parallel mode every chiller runs at the same part-load percent, equal to
                ' BuildingCap, so each profile is interpolated directly at the building load.
                For BuildingCap As Double = 1 To 100
                    Dim AllCaps As New Collection(Of ChlrTemp)
                    For Each chlr In Me.ChillersField
                        'Efficiency Part


                        Dim CT As New ChlrTemp
                        CT.co2 = 0
                        CT.cap = chlr.Capacity
                        'If co2 data is available...
                        If chlr.FuelSource IsNot Nothing Then
                            CT.co2 = chlr.FuelSource.CO2Factor
                        End If

                        Dim PointLow As New COPPoint(0, chlr.EfficiencyProfile.First.Y)
                        Dim PointHigh As New COPPoint(100, chlr.EfficiencyProfile.Last.Y)

                        For Each pt As COPPoint In chlr.EfficiencyProfile
                            If pt.X <= BuildingCap AndAlso pt.X >= PointLow.X Then
                                PointLow = pt
                            End If

                            If pt.X >= BuildingCap AndAlso pt.X <= PointHigh.X Then
                                PointHigh = pt
                            End If
                        Next


                        ' No clamp is needed here because BuildingCap never exceeds 100.
                        CT.eff = LinearInterpolation(PointLow.X, PointHigh.X, PointLow.Y, PointHigh.Y, BuildingCap) / 100

                        AllCaps.Add(CT)
                    Next

                    Dim BuildingEff As Double = 0
                    Dim CO2 As Double = 0
                    For Each CT In AllCaps
                        ' Adds Capacity/COP for each chiller. Its reciprocal times 100 is the
                        ' combined COP when the capacities sum to 100. For example, two chillers
                        ' of 50 at COP 4 and COP 2 give 100/(12.5+25) ≈ 2.67.
                        BuildingEff += CT.cap / 100 / CT.eff
                        ' Capacity/100 times the building load is each chiller's share of the
                        ' load, so multiplying by BuildingCap below gives a value proportional to
                        ' the total emissions.
                        CO2 += CT.cap / 100 * CT.co2 / CT.eff
                    Next

                    BuildingEff = 1 / BuildingEff * 100
                    If BuildingCap = 1 Then
                        pts.Add(New ProfilePoint(0, BuildingEff))
                        ptsCO2.Add(New ProfilePoint(0, 0))
                    End If

                    pts.Add(New ProfilePoint(BuildingCap, BuildingEff))
                    ptsCO2.Add(New ProfilePoint(BuildingCap, BuildingCap * CO2))
                Next
            ' In SerialPlus mode the first chiller in the collection is the only one that runs at
            ' part load. Each of the others either runs at full load or does not run at all.
            Case BoilerControlStrategy.SerialPlus


                Dim MaxSize As Double = 0


                ' Any later chiller larger than the first is reduced to the first chiller's
                ' capacity, and this change is written into the profile itself. Because of this,
                ' the remaining load that falls through to the first chiller never exceeds its
                ' capacity.
                For Each chlr In Me.ChillersField
                    If chlr Is ChillersField.First Then
                        MaxSize = chlr.Capacity
                    Else
                        If chlr.Capacity > MaxSize Then
                            chlr.Capacity = MaxSize
                        End If
                    End If
                Next

                For BuildingCap As Double = 1 To 100
                    Dim Used As Double = 0
                    Dim TempPts As New Collection(Of ChlrTemp)
                    Dim RemainingCap As Double = BuildingCap
                    ' The other chillers switch on in collection order while the remaining load
                    ' still covers their full capacity, and each uses the COP of its last profile
                    ' point. With capacities 40, 30 and 30 at a load of 70, both 30s run and 10 is
                    ' left over.
                    For Each chlr In Me.ChillersField
                        If chlr IsNot ChillersField.First Then
                            If RemainingCap >= chlr.Capacity Then
                                Dim CT As New ChlrTemp
                                CT.cap = chlr.Capacity

                                CT.eff = chlr.EfficiencyProfile.Last.Y / 100

                                If chlr.FuelSource IsNot Nothing Then
                                    CT.co2 = chlr.FuelSource.CO2Factor
                                End If

                                RemainingCap -= chlr.Capacity
                                Used += chlr.Capacity / 100 / CT.eff

                                TempPts.Add(CT)
                            Else
                                Exit For
                            End If
                        End If
                    Next

                    ' The first chiller takes whatever load is left. In the example above it
                    ' carries 10 of its 40, which is 25 percent part load.
                    Dim FirstCHlrCap As Double = RemainingCap

                    Dim FirstChlr As compChillerProfile = ChillersField.First

                    Dim FirstCT As New ChlrTemp
                    FirstCT.cap = FirstChlrCap
                    If FirstChlr.FuelSource IsNot Nothing Then
                        FirstCT.co2 = FirstChlr.FuelSource.CO2Factor
                    End If

                    ' The bracket search and clamp below work the same way as in the Serial case,
                    ' applied to the first chiller's part load.
                    Dim FirstChlrCapPC As Double = FirstChlrCap / FirstChlr.Capacity * 100


                    '******** REMAINING CHILLER *******
                    Dim PointLow As New COPPoint(0, FirstChlr.EfficiencyProfile.First.Y)
                    Dim PointHigh As New COPPoint(100, FirstChlr.EfficiencyProfile.Last.Y)

                    For Each pt As COPPoint In FirstChlr.EfficiencyProfile
                        If pt.X <= FirstChlrCapPC AndAlso pt.X >= PointLow.X Then
                            PointLow = pt
                        End If

                        If pt.X >= FirstChlrCapPC AndAlso pt.X <= PointHigh.X Then
                            PointHigh = pt
                        End If
                    Next

                    If FirstChlrCapPC > 100 Then
                        FirstChlrCapPC = 100
                    End If

                    Dim FirstChlrEff As Double = LinearInterpolation(PointLow.X, PointHigh.X, PointLow.Y, PointHigh.Y, FirstChlrCapPC) / 100
                    FirstCT.eff = FirstChlrEff
                    TempPts.Add(FirstCT)

                    ' Used collects load/COP for all running chillers, so BuildingCap / Used is
                    ' the combined COP, as in Serial.
                    Used += FirstChlrCap / 100 / FirstChlrEff

                    Dim BuildingEff As Double = BuildingCap / Used

                    If BuildingCap = 1 Then
                        pts.Add(New ProfilePoint(0, BuildingEff))
                        ptsCO2.Add(New ProfilePoint(0, 0))
                    End If
                    pts.Add(New ProfilePoint(BuildingCap, BuildingEff))

                    Dim CO2 As Double = 0

                    For Each CT In TempPts
                        ' Here cap holds absolute load rather than a fraction of the building
                        ' load. The sum is therefore already proportional to the emissions, and it
                        ' is not multiplied by BuildingCap as in the other modes.
                        CO2 += CT.cap * CT.co2 / CT.eff
                    Next

                    ptsCO2.Add(New ProfilePoint(BuildingCap, CO2))

                Next
        End Select


        ' Each carbon value is divided by the highest one, so the chart shows emissions relative
        ' to their peak, which becomes 1.
        Dim HighestCO2 As Double = 0

        For Each pt As ProfilePoint In ptsCO2
            If pt.Y > HighestCO2 Then
                HighestCO2 = pt.Y
            End If
        Next

        For Each pt As ProfilePoint In ptsCO2
            pt.Y /= HighestCO2
        Next


        RDS.Value = pts
        RDSCO2.Value = ptsCO2

        ' Only the carbon report is given the isEfficiency parameter, set to False. The efficiency
        ' report's parameter list is left empty.
        Dim rp As New ReportParameter("isEfficiency", False)
        Dim rpc As New List(Of ReportParameter)
        Dim rpc2 As New List(Of ReportParameter)
        rpc2.Add(rp)
        Me.rptGraph.LocalReport.SetParameters(rpc)
        Me.rptCO2.LocalReport.SetParameters(rpc2)

        Me.rptGraph.LocalReport.DataSources.Add(RDS)
        Me.rptGraph.RefreshReport()

        Me.rptCO2.LocalReport.DataSources.Add(RDSCO2)
        Me.rptCO2.RefreshReport()
    End Sub

    ''' <summary>
    ''' Returns the value on the straight line through (x0,y0) and (x1,y1) at x. Exact matches
    ''' return the endpoint, which covers the case where both bracket points are the same point. For
    ''' example, (20,4) and (60,2) at x=50 give (30*2+10*4)/40 = 2.5.
    ''' </summary>
    Public Function LinearInterpolation(x0 As Double, x1 As Double, y0 As Double, y1 As Double, x As Double) As Double
        If x = x0 Then
            Return y0
        ElseIf x = x1 Then
            Return y1
        Else
            Return ((x - x0) * y1 + (x1 - x) * y0) / (x1 - x0)
        End If
    End Function

    'Manipulation
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The new profile is created with the shared parent, and InitTree redraws the tree and
        ' both graphs.
        Me.Chillers.Add(New compChillerProfile(Me.ParentField))
        Me.InitTree()
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        ' Each tree node's Tag is a ChillerNode, and that node's Tag is the profile.
        For Each tn In tvwBoilers.SelectedNodes
            Dim chlr As compChillerProfile = tn.Tag.Tag
            Me.Chillers.Remove(chlr)
        Next

        ' At least one profile is always kept. The parent is taken from the collection and the
        ' SerialPlus calculation reads First, so an empty collection would not work.
        If Me.Chillers.Count = 0 Then
            Me.Chillers.Add(New compChillerProfile(Me.ParentField))
        End If

        Me.InitTree()
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        For Each tn In tvwBoilers.SelectedNodes
            Dim chlr As compChillerProfile = tn.Tag.Tag
            ' Each copy is appended at the end of the collection. In Serial and SerialPlus mode
            ' its position affects the results.
            Dim n As compChillerProfile = chlr.CloneProfile(Me.ParentField, Nothing)
            Me.Chillers.Add(n)
        Next

        Me.InitTree()
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        ' The collection is reset to a single new profile, never left empty.
        Me.Chillers.Clear()
        Me.Chillers.Add(New compChillerProfile(Me.ParentField))

        Me.InitTree()
    End Sub

    ''' <summary>
    ''' Moves the selected profile one place earlier. Order matters because Serial fills bands in
    ''' collection order and SerialPlus treats the first profile as the part-load unit.
    ''' </summary>
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        If Me.Chillers.Count = 1 Then Exit Sub
        If Me.tvwBoilers.SelectedNode Is Nothing Then Exit Sub

        Dim chlr As compChillerProfile = Me.tvwBoilers.SelectedNode.Tag.Tag
        Dim Idx As Integer = Me.Chillers.IndexOf(chlr)

        ' If the profile is already first, nothing changes.
        If Idx - 1 >= 0 Then
            Me.Chillers.Remove(chlr)
            Me.Chillers.Insert(Idx - 1, chlr)

            Me.InitTree()
            Me.SelectChiller(chlr)
        End If
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        If Me.Chillers.Count = 1 Then Exit Sub
        If Me.tvwBoilers.SelectedNode Is Nothing Then Exit Sub

        Dim chlr As compChillerProfile = Me.tvwBoilers.SelectedNode.Tag.Tag
        Dim Idx As Integer = Me.Chillers.IndexOf(chlr)

        ' If the profile is already last, nothing changes.
        If Idx + 1 < Me.Chillers.Count Then
            Me.Chillers.Remove(chlr)
            Me.Chillers.Insert(Idx + 1, chlr)

            Me.InitTree()
            Me.SelectChiller(chlr)
        End If
    End Sub


    ''' <summary>
    ''' Makes chlr the current profile. It updates the group caption and the tree selection, then
    ''' rebuilds the point grid model and the rptSelected chart from the sorted profile.
    ''' </summary>
    Private Sub SelectChiller(chlr As compChillerProfile)
        Me.SelectedChiller = chlr

        If LCUKBR() Then
            Me.grpSelected.Text = FmtStr("FMT_SelectedCS", chlr.Name)
        Else
            Me.grpSelected.Text = FmtStr("FMT_SelectedChiller", chlr.Name)
        End If


        ' Each root child's Tag is a ChillerNode, and that node's Tag is the profile. The search
        ' matches by reference.
        For Each TN As TreeNodeAdv In Me.tvwBoilers.Root.Children

            If TN.Tag.tag Is chlr Then
                Me.tvwBoilers.SelectedNode = TN
                Exit For
            End If
        Next

        Me.EffModel.Nodes.Clear()
        Me.rptSelected.LocalReport.DataSources.Clear()
        Dim RDS As New ReportDataSource("ProfilePoint")
        Dim pts As New Collection


        If chlr IsNot Nothing Then
            ' Sorting here means the point rows and the chart follow part-load order. A row can
            ' therefore move after its X value is edited.
            chlr.SortProfile()

            For Each ptn In chlr.EfficiencyProfile
                Me.EffModel.Nodes.Add(New ChlrEfficiencyNode(ptn, Me))
                pts.Add(ptn)
            Next
        End If

        Me.tvwEff.Model = Me.EffModel

        RDS.Value = pts
        Me.rptSelected.LocalReport.DataSources.Add(RDS)
        Me.rptSelected.RefreshReport()

    End Sub

    ''' <summary>
    ''' Gives every profile the same capacity. For example, three profiles each get 100/3 ≈ 33.333.
    ''' </summary>
    Private Sub btnEqualCap_Click(sender As Object, e As EventArgs) Handles btnEqualCap.Click
        For Each cn As ChillerNode In Me.ModelField.Nodes
            DirectCast(cn.Tag, compChillerProfile).Capacity = 100 / Me.ModelField.Nodes.Count
        Next

        Me.InitTree()
    End Sub

    ''' <summary>
    ''' One handler serves all three radio buttons. It fires for the button being unchecked as well
    ''' as the one being checked, and the rad.Checked test makes the update run once.
    ''' </summary>
    Private Sub radSerial_CheckedChanged(sender As Object, e As EventArgs) Handles radSerial.CheckedChanged, radParrallel.CheckedChanged, radSerialPlus.CheckedChanged
        If Me.isInit Then Exit Sub
        Dim rad As RadioButton = DirectCast(sender, RadioButton)

        If rad.Checked Then
            Select Case True
                Case Me.radSerial.Checked
                    Me.ParentField.Sequence = BoilerControlStrategy.Serial
                Case Me.radParrallel.Checked
                    Me.ParentField.Sequence = BoilerControlStrategy.Parallel
                Case Me.radSerialPlus.Checked
                    Me.ParentField.Sequence = BoilerControlStrategy.SerialPlus
            End Select

            Me.InitCombination()
        End If
    End Sub

    ''' <summary>
    ''' Scales capacities proportionally so that they total 100. For example, 30 and 30 become 50
    ''' and 50.
    ''' </summary>
    Private Sub btnNormaliseCap_Click(sender As Object, e As EventArgs) Handles btnNormaliseCap.Click
        Dim TotalCap As Double = 0

        For Each bn As ChillerNode In Me.ModelField.Nodes
            Dim Chillers As compChillerProfile = bn.Tag
            TotalCap += Chillers.Capacity
        Next


        For Each bn As ChillerNode In Me.ModelField.Nodes
            Dim Chiller As compChillerProfile = bn.Tag
            Chiller.Capacity = Chiller.Capacity / TotalCap * 100
        Next

        Me.InitTree()
    End Sub

    ''' <summary>
    ''' Validates the profiles in order: capacity above 0, then COP above 0, then part load from 0
    ''' to 100, then no repeated part-load values. The first failure shows a message and cancels the
    ''' close.
    ''' </summary>
    Private Sub frmBoilerEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        For Each bn As ChillerNode In Me.ModelField.Nodes
            Dim Chiller As compChillerProfile = bn.Tag

            If Chiller.Capacity <= 0 Then
                MsgBox(RM.GetString("LBL_ChillerCapacityMustBeGreaterThan0"), , RM.GetString("LBL_Error"))
                e.Cancel = True
                Exit Sub
            End If

            For Each pt In Chiller.EfficiencyProfile
                If pt.Y <= 0 Then
                    MsgBox(RM.GetString("LBL_COPMustBeGreaterThan0"), , RM.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If

                If pt.X < 0 Then
                    MsgBox(RM.GetString("LBL_PartLoadMustBeNoLessThan0"), , RM.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If

                If pt.X > 100 Then
                    MsgBox(RM.GetString("LBL_PartLoadMustBeNoGreaterThan100"), , RM.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
            Next
            ' The duplicate check compares neighbouring points, so it relies on each profile being
            ' sorted by InitCombination. Starting at -1 means the first point never matches,
            ' because X below 0 has already been rejected.
            Dim lastPLPC As Double = -1
            For Each pt In Chiller.EfficiencyProfile
                If pt.X = lastPLPC Then
                    MsgBox(RM.GetString("LBL_CannotHaveTwoPointsAtTheSamePartLoad"), , RM.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If

                lastPLPC = pt.X
            Next
        Next

        Dim TotalCapPC As Double = 0

        For Each bn As ChillerNode In Me.ModelField.Nodes
            Dim Chiller As compChillerProfile = bn.Tag
            TotalCapPC += Chiller.Capacity
        Next

        ' Rounding to 3 decimals lets sums like 3 × 33.3333… pass as 100 despite floating-point
        ' error.
        Dim td As New Decimal(TotalCapPC)
        td = Decimal.Round(td, 3)

        If Convert.ToDouble(td) <> 100 Then
            ' Answering Yes normalises the capacities in place and lets the form close. Answering
            ' No cancels the close.
            If MsgBox(RM.GetString("STR_TotalCapacityIsNot100PCAutoNormaliseCapacities"), MsgBoxStyle.YesNo, RM.GetString("LBL_Error")) = vbYes Then
                For Each bn As ChillerNode In Me.ModelField.Nodes
                    Dim Chiller As compChillerProfile = bn.Tag
                    Chiller.Capacity = Chiller.Capacity / TotalCapPC * 100
                Next
            Else
                e.Cancel = True
            End If
        End If

        ' Runs even if the close was cancelled above. It pads each profile with flat points at 0
        ' and 100, copying the end COP values, which matches the way InitCombination extends
        ' profiles. It needs a non-empty profile, and btnPtDel guarantees one.
        For Each chlr In Me.Chillers
            If chlr.EfficiencyProfile.First.X > 0 Then
                Dim gey As Double = chlr.EfficiencyProfile.First.Y
                chlr.EfficiencyProfile.Insert(0, New COPPoint(0, gey))
            End If

            If chlr.EfficiencyProfile.Last.X < 100 Then
                Dim gey As Double = chlr.EfficiencyProfile.Last.Y
                chlr.EfficiencyProfile.Add(New COPPoint(100, gey))
            End If

        Next

    End Sub

    ''' <summary>
    ''' Shows a tooltip for whichever of these buttons the mouse is over. The Add text depends on
    ''' LCUKBR().
    ''' </summary>
    Private Sub btnAdd_MouseHover(sender As Object, e As EventArgs) Handles btnPtClear.MouseHover, btnPtDel.MouseHover, btnPtAdd.MouseHover, btnNormaliseCap.MouseHover, btnMoveUp.MouseHover, btnMoveDown.MouseHover, btnEqualCap.MouseHover, btnCopy.MouseHover, btnClear.MouseHover, btnAdd.MouseHover, btnRemove.MouseHover
        Dim tip As String = ""
        Select Case True
            Case sender Is btnAdd
                If LCUKBR() Then
                    tip = RM.GetString("LBL_AddACSProfile")
                Else
                    tip = RM.GetString("LBL_AddAChillerProfile")
                End If
            Case sender Is btnClear : tip = RM.GetString("LBL_ClearProfiles")
            Case sender Is btnCopy : tip = RM.GetString("LBL_DuplicateProfile")
            Case sender Is btnEqualCap : tip = RM.GetString("LBL_EqualiseCapacities")
            Case sender Is btnMoveDown : tip = RM.GetString("LBL_MoveProfileDown")
            Case sender Is btnMoveUp : tip = RM.GetString("LBL_MoveProfileUp")
            Case sender Is btnNormaliseCap : tip = RM.GetString("LBL_NormaliseCapacities")
            Case sender Is btnRemove : tip = RM.GetString("LBL_RemoveProfile")
            Case sender Is btnPtAdd : tip = RM.GetString("LBL_AddEfficiencyPoint")
            Case sender Is btnPtDel : tip = RM.GetString("LBL_DeleteEfficiencyPoint")
            Case sender Is btnPtClear : tip = RM.GetString("LBL_ClearEfficiencyPoints")

        End Select

        ttBoilerEditor.Show(tip, sender)
    End Sub


    ''Fields
    Private EffModel As New TreeModel

    ''' <summary>
    ''' The profile whose points are shown in tvwEff. The point buttons and ChlrEfficiencyNode
    ''' setters work on this profile.
    ''' </summary>
    Private SelectedChiller As compChillerProfile

    Private Sub tvwBoilers_SelectionChanged(sender As Object, e As EventArgs) Handles tvwBoilers.SelectionChanged
        If Me.tvwBoilers.SelectedNode IsNot Nothing Then
            ' The selected node's Tag is the ChillerNode.
            Dim Chlr As ChillerNode = Me.tvwBoilers.SelectedNode.Tag
            SelectChiller(Chlr.Chiller)
        Else
            Me.SelectedChiller = Nothing
        End If


        ' SelectedChiller is cleared when the selection empties, so the group is then disabled.
        Me.grpSelected.Enabled = True

        If Me.SelectedChiller Is Nothing Then
            Me.grpSelected.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The new point is placed at 100 percent with COP 2. If the profile already has a point at
    ''' 100, the close check will reject the duplicate until one of them is edited.
    ''' </summary>
    Private Sub btnPtAdd_Click(sender As Object, e As EventArgs) Handles btnPtAdd.Click
        If Me.SelectedChiller Is Nothing Then Exit Sub
        Me.SelectedChiller.EfficiencyProfile.Add(New COPPoint(100, 2))
        Me.SelectedChiller.SortProfile()
        SelectChiller(Me.SelectedChiller)
        Me.InitCombination()
    End Sub

    Private Sub btnPtDel_Click(sender As Object, e As EventArgs) Handles btnPtDel.Click
        If Me.SelectedChiller Is Nothing Then Exit Sub
        If Me.tvwEff.SelectedNode Is Nothing Then Exit Sub


        ' The last point cannot be deleted, because the calculations read First and Last of every
        ' profile.
        If Me.tvwEff.ItemCount = 1 Then
            MsgBox(RM.GetString("LBL_YouMayNotDeleteTheLastEfficiencyItem"), , RM.GetString("LBL_Error"))
            Me.InitCombination()
            Exit Sub
        End If

        ' Each row's Tag is the EfficiencyNode, and ThePoint is the object removed from the
        ' profile.
        Dim efn As EfficiencyNode = Me.tvwEff.SelectedNode.Tag
        Dim ept As COPPoint = efn.ThePoint

        Me.SelectedChiller.EfficiencyProfile.Remove(ept)

        SelectChiller(Me.SelectedChiller)
        Me.InitCombination()
    End Sub

    Private Sub btnPtClear_Click(sender As Object, e As EventArgs) Handles btnPtClear.Click
        If Me.SelectedChiller Is Nothing Then Exit Sub
        ' Resets the profile to a flat COP of 2 from 0 to 100 percent load.
        Me.SelectedChiller.EfficiencyProfile.Clear()
        Me.SelectedChiller.EfficiencyProfile.Add(New COPPoint(0, 2))
        Me.SelectedChiller.EfficiencyProfile.Add(New COPPoint(100, 2))
        Me.SelectedChiller.SortProfile()
        SelectChiller(Me.SelectedChiller)
        Me.InitCombination()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
    End Sub
    ''' <summary>
    ''' Working values for one chiller at one load step. eff is COP/100, co2 is the fuel's factor or
    ''' 0, and cap is a load fraction in Serial mode but an absolute capacity share in the other
    ''' modes.
    ''' </summary>
    Private Class ChlrTemp
        Public eff As Double
        Public cap As Double
        Public co2 As Double
    End Class

    ''' <summary>
    ''' A tree row wrapping one profile held in Tag. Its setters write to the profile and then call
    ''' back into the owning form so the views and graphs are refreshed.
    ''' </summary>
    Private Class ChillerNode
        Inherits Node

        Private frm As frmChillerProfileEditor
        Public Sub New(chlr As compChillerProfile, img As Image, par As frmChillerProfileEditor)
            Me.Tag = chlr
            Me.Text = chlr.Name
            Me.Image = img
            Me.frm = par
        End Sub

        Public ReadOnly Property Chiller As compChillerProfile
            Get
                Return CType(Me.Tag, compChillerProfile)
            End Get
        End Property

        Public Property Name As String
            Get
                Dim str As String = ""
                If Me.Chiller IsNot Nothing Then
                    str = Me.Chiller.Name
                End If
                Return str
            End Get
            Set(ByVal value As String)
                If Me.Chiller IsNot Nothing Then
                    Me.Chiller.Name = value
                End If
            End Set
        End Property

        Public Property FuelSource As Object
            Get
                ' Returns display text rather than the fuel object. When LCUKBR() is true, a known
                ' FuelType maps to its localised label and any other type shows as custom.
                ' Otherwise the fuel's own Name is shown.
                Dim str As String = ""
                If Me.Chiller.FuelSource Is Nothing Then
                    str = RM.GetString("LBL_Unassigned")
                Else
                    If LCUKBR() Then
                        Select Case Me.Chiller.FuelSource.Type
                            Case FuelType.Biomass : str = RM.GetString("LBL_Biomass")
                            Case FuelType.Biogas : str = RM.GetString("LBL_Biogas")
                            Case FuelType.WasteHeat : str = RM.GetString("LBL_WasteHeat")
                            Case FuelType.NaturalGas : str = RM.GetString("LBL_NaturalGas")
                            Case FuelType.LPG : str = RM.GetString("LBL_LPG")
                            Case FuelType.FuelOil : str = RM.GetString("LBL_FuelOil")
                            Case FuelType.Anthracite : str = RM.GetString("LBL_Anthracite")
                            Case FuelType.DualFuel : str = RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
                            Case FuelType.ManufacturedSmokelessFuel : str = RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                            Case FuelType.Coal : str = RM.GetString("LBL_Coal")
                            Case FuelType.GridSuppliedElectricity : str = RM.GetString("LBL_GridSuppliedElectricity")
                            Case FuelType.GridDisplacedElectricity : str = RM.GetString("LBL_GridDisplacedElectricity")
                            Case FuelType.DistrictHeating : str = RM.GetString("LBL_DistrictHeating")
                            Case Else : str = RM.GetString("LBL_Custom")
                        End Select
                    Else
                        str = Me.Chiller.FuelSource.Name
                    End If
                End If

                Return str
            End Get
            Set(ByVal value As Object)
                ' The typed text is lowercased and matched as a prefix of each localised fuel
                ' name, in the order listed. The first match wins, so text that prefixes two names
                ' picks the earlier one. If nothing matches, the result is Unassigned.
                If LCUKBR() Then
                    value = value.ToLower

                    Dim newType As FuelType = FuelType.Unassigned
                    Select Case True
                        Case RM.GetString("LBL_Biomass").ToLower.StartsWith(value) : newType = FuelType.Biomass
                        Case RM.GetString("LBL_Biogas").ToLower.StartsWith(value) : newType = FuelType.Biogas
                        Case RM.GetString("LBL_WasteHeat").ToLower.StartsWith(value) : newType = FuelType.WasteHeat
                        Case RM.GetString("LBL_NaturalGas").ToLower.StartsWith(value) : newType = FuelType.NaturalGas
                        Case RM.GetString("LBL_LPG").ToLower.StartsWith(value) : newType = FuelType.LPG
                        Case RM.GetString("LBL_FuelOil").ToLower.StartsWith(value) : newType = FuelType.FuelOil
                        Case RM.GetString("LBL_Anthracite").ToLower.StartsWith(value) : newType = FuelType.Anthracite
                        Case RM.GetString("LBL_DualFuelAppliancesMineralAndWood").ToLower.StartsWith(value) : newType = FuelType.DualFuel
                        Case RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke").ToLower.StartsWith(value) : newType = FuelType.ManufacturedSmokelessFuel
                        Case RM.GetString("LBL_Coal").ToLower.StartsWith(value) : newType = FuelType.Coal
                        Case RM.GetString("LBL_GridSuppliedElectricity").ToLower.StartsWith(value) : newType = FuelType.GridSuppliedElectricity
                        Case RM.GetString("LBL_GridDisplacedElectricity").ToLower.StartsWith(value) : newType = FuelType.GridDisplacedElectricity
                        Case RM.GetString("LBL_DistrictHeating").ToLower.StartsWith(value) : newType = FuelType.DistrictHeating
                    End Select

                    SetFuelType(newType)

                Else
                    If value Is Nothing Then Exit Property
                    ' Any String value is treated as unassigned, since the only String in this
                    ' dropdown is the unassigned entry.
                    If value.GetType Is GetType(String) Then
                        Me.Chiller.FuelSource = Nothing
                    Else
                        Dim Custom As ListItem = value
                        Dim FS As IFuelSource = Nothing
                        ' Looks for a project fuel source with the same GUID, so picking the same
                        ' custom fuel again reuses one shared object.
                        For Each fs2 As IFuelSource In Me.frm.TheProject.Plantroom.FuelSources
                            If fs2.GUID = Custom.tag.GUID Then
                                FS = fs2
                                Exit For
                            End If
                        Next

                        ' When no match is found, the TPD fuel source is wrapped and added to the
                        ' plantroom's list, so later picks find it there.
                        If FS Is Nothing Then
                            FS = New FuelSourceTPDImport(CType(Custom.tag, TPD.FuelSource), False)
                            Me.frm.TheProject.Plantroom.FuelSources.Add(FS)
                        End If

                        Me.Chiller.FuelSource = FS
                    End If
                    Me.frm.SelectChiller(Me.frm.SelectedChiller)
                    Me.frm.InitCombination()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Shows the fuel's CO2 factor in brackets, or "-" when there is no fuel source.
        ''' </summary>
        Public ReadOnly Property Carbon As String
            Get
                Dim str As String

                If Me.Chiller.FuelSource Is Nothing Then
                    str = "-"
                Else
                    str = "(" & Me.Chiller.FuelSource.CO2Factor.ToString & ")"
                End If

                Return str
            End Get
        End Property

        ''' <summary>
        ''' Reuses the first plantroom fuel source of the requested type, or creates one with
        ''' default values and registers it there. Unassigned clears the chiller's fuel. Both graphs
        ''' are then recomputed.
        ''' </summary>
        Private Sub SetFuelType(type As FuelType)
            Dim chillerfuel As IFuelSource = Nothing
            If type <> FuelType.Unassigned Then
                For Each result As IFuelSource In Me.frm.TheProject.Plantroom.FuelSources
                    If result.Type = type Then
                        chillerfuel = result
                        Exit For
                    End If
                Next

                If chillerfuel Is Nothing Then
                    chillerfuel = New FuelSourceDefaults(type)
                    Me.frm.TheProject.Plantroom.FuelSources.Add(chillerfuel)
                End If
            End If

            Me.Chiller.FuelSource = chillerfuel
            Me.frm.SelectChiller(Me.frm.SelectedChiller)
            Me.frm.InitCombination()

        End Sub

        Public Property Capacity As String
            Get
                Dim ret As Double = 0
                If Me.Chiller IsNot Nothing Then ret = Me.Chiller.Capacity


                Return ret.ToString
            End Get
            Set(ByVal value As String)
                ' If the text does not parse, tmp stays 0. For example, "abc" sets the capacity to
                ' 0, which the close check later rejects.
                Dim tmp As Double
                Double.TryParse(value, tmp)

                Me.Chiller.Capacity = tmp
                Me.frm.InitCombination()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A grid row for one profile point. The point and the cached text fields are updated only when
    ''' the new text parses as a number. The row then refreshes the form, which re-sorts the profile
    ''' and rebuilds the rows.
    ''' </summary>
    Public Class ChlrEfficiencyNode
        Inherits EfficiencyNode

        Private frm As frmChillerProfileEditor
        Public Sub New(pt As ProfilePoint, par As frmChillerProfileEditor)
            MyBase.New(pt)

            Me.frm = par
        End Sub

        Public Overrides Property X As String
            Get
                Return Me.xField.ToString
            End Get
            Set(ByVal value As String)
                Dim tmp As Double
                If Double.TryParse(value, tmp) Then
                    ' The String is converted to Double when assigned. After a successful
                    ' TryParse, the value written matches tmp.
                    Me.effPointField.X = value
                    Me.xField = value
                End If
                Me.frm.SelectChiller(Me.frm.SelectedChiller)
                Me.frm.InitCombination()
            End Set
        End Property

        Public Overrides Property Y As String
            Get
                Return Me.yField.ToString
            End Get
            Set(ByVal value As String)
                Dim tmp As Double
                If Double.TryParse(value, tmp) Then
                    Me.effPointField.Y = value
                    Me.yField = value
                End If
                Me.frm.SelectChiller(Me.frm.SelectedChiller)
                Me.frm.InitCombination()
            End Set
        End Property
    End Class
End Class
