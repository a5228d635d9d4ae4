' Edits the set of boiler profiles that share one parent boiler: each profile's name, fuel,
' heat-pump flag, capacity share and part-load efficiency curve, plus the parent's control
' strategy. Tree-cell edits and buttons write straight into the profile objects, then call
' SelectBoiler, which rebuilds the selected unit's point list and graph, and InitCombination,
' which computes the combined efficiency and carbon curves at each load from 1 to 100% for the
' chosen strategy and feeds both reports. The node classes keep a reference to the form so that
' they can start those refreshes. List order matters because the serial strategies load units in
' list order, and under SerialPlus the first unit is the one that runs at part load. On closing,
' the form checks capacities and points, offers to scale the total capacity to 100 and extends
' each curve to span 0 to 100.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports EDSL.Controls.Tree
Imports Microsoft.Reporting.WinForms

Public Class frmBoilerEditor

    Inherits Form

    ''' <summary>
    ''' Needs at least one profile in blrs, because the parent is read from blrs(0). The collection
    ''' object itself is kept, so adding, removing and reordering profiles here changes the caller's
    ''' collection.
    ''' </summary>
    Sub New(ByVal proj As Model, ByVal blrs As Collection(Of compBoilerProfile))
        'This call is required by the Windows Form Designer
        MyBase.New()

        TheProject = proj

        ' The UI culture is set before InitializeComponent so that designer resources load in the
        ' culture returned by OurLanguage().
        Dim ui As CultureInfo = CultureInfo.GetCultureInfo(OurLanguage())
        Threading.Thread.CurrentThread.CurrentUICulture = ui


        InitializeComponent()

        'column translation
        tcHeatPump.Header = RM.GetString("LBL_HeatPump")
        tcFuel.Header = RM.GetString("LBL_FuelSource")
        tcCap.Header = RM.GetString("LBL_PCOfTotalCap")

        'node translation
        nodFuel.DropDownItems.Clear()
        ' The LCUKBR branch of BoilerNode.FuelSource maps the chosen text back to a FuelType by
        ' comparing it with these same labels.
        nodFuel.DropDownItems.Add(RM.GetString("LBL_Unassigned"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_Biomass"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_Biogas"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_WasteHeat"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_NaturalGas"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_LPG"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_FuelOil"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_Anthracite"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_DualFuelAppliancesMineralAndWood"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_Coal"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_GridSuppliedElectricity"))
        nodFuel.DropDownItems.Add(RM.GetString("LBL_DistrictHeating"))

        'radio buttons translations
        lblStrategy.Text = RM.GetString("LBL_ControlStrategy")
        radSerial.Text = RM.GetString("LBL_SerialStandard")
        radParrallel.Text = RM.GetString("LBL_ParallelStandard")
        radSerialPlus.Text = RM.GetString("LBL_StagedOnlyFirstUnitRunsAtPartLoad")

        'tab control translations
        tpEff.Text = RM.GetString("LBL_Efficiency")
        tpCO2.Text = RM.GetString("LBL_Carbon")

        'tree and flow translations
        tcPL.Header = RM.GetString("LBL_PartLoadPC")
        tcEff.Header = RM.GetString("LBL_EfficiencyPC")

        'button translations
        btnOK.Text = RM.GetString("LBL_OK")

        ' LCUKBR() chooses between two sets of wording for the title, group captions and graph
        ' notes; InitCombination, SelectBoiler and the tooltips make the same choice.
        If LCUKBR() Then
            Text = RM.GetString("LBL_HSEditor")
            grpIndividual.Text = RM.GetString("LBL_HSSetup")
            tcName.Header = RM.GetString("LBL_HSName")
            grpSelected.Text = RM.GetString("LBL_SelectedHSNone")
            lblInfo.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedEfficiencyHS")
            lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsHS")
        Else
            Text = RM.GetString("LBL_BoilerEditor")
            grpIndividual.Text = RM.GetString("LBL_BoilerSetup")
            tcName.Header = RM.GetString("LBL_BoilerName")
            grpSelected.Text = RM.GetString("LBL_SelectedBoilerNone")
            lblInfo.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedEfficiencyBoilers")
            lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsBoilers")
        End If

        Refresh()

        ' While isInit is True, radSerial_CheckedChanged ignores changes, so checking the button
        ' below does not write back to the parent or redraw before the tree exists.
        isInit = True

        'retrieve the parent from the collection
        ParentField = blrs(0).Parent
        BoilersField = blrs

        'checks the appropriate control strategy radio button
        Select Case ParentField.ControlStrategy
            Case BoilerControlStrategy.Serial
                radSerial.Checked = True
            Case BoilerControlStrategy.Parallel
                radParrallel.Checked = True
            Case BoilerControlStrategy.SerialPlus
                radSerialPlus.Checked = True
        End Select

        ' InitTree ends by calling InitCombination, so both combined graphs are drawn before the
        ' form opens.
        InitTree()

        'Custom fuels
        If Not LCUKBR() Then
            'an extra wrinkle
            nodFuel.DropDownItems.Clear()
            ' The first entry is a plain string, which the FuelSource setter treats as clearing
            ' the fuel source; every other entry is a ListItem carrying a custom fuel source.
            nodFuel.DropDownItems.Add(RM.GetString("LBL_UnassignedNoGaps"))
            For Each fs As TPD.FuelSource In CustomFuelSources
                nodFuel.DropDownItems.Add(New ListItem(fs.Name, fs))
            Next
        End If

        isInit = False
    End Sub

    ''' <summary>
    ''' Used by BoilerNode to reach the project's plantroom fuel-source list when a fuel is
    ''' assigned.
    ''' </summary>
    Private TheProject As Model

    ''' <summary>
    ''' Shared parent of every profile; it holds the control strategy and is passed to each new
    ''' compBoilerProfile.
    ''' </summary>
    Private ParentField As compBoiler
    Private BoilersField As Collection(Of compBoilerProfile)
    Private ReadOnly Property Boilers As Collection(Of compBoilerProfile)
        Get
            Return BoilersField
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds every boiler node from the current list, so each add, remove, copy, reorder or
    ''' capacity change calls it instead of patching nodes; the tree's selection is not kept, which
    ''' is why the move buttons call SelectBoiler again afterwards.
    ''' </summary>
    Private Sub InitTree()

        'Inits the set-up boiler tree
        ModelField.Nodes.Clear()

        For Each b As compBoilerProfile In Boilers
            Dim n As New BoilerNode(b, imgs.Images("blr"), Me)
            ModelField.Nodes.Add(n)
        Next

        tvwBoilers.Model = ModelField
        tvwBoilers.Refresh()

        'inits the 100pc combination profile
        InitCombination()
    End Sub

    ''' <summary>
    ''' Computes the combined plant curves for the parent's strategy. For each load i from 1 to 100
    ''' (percent of total capacity) it builds one BlrTemp per running unit, turns the units'
    ''' efficiencies into an overall efficiency point and a carbon point, then binds the efficiency
    ''' points to rptGraph and the scaled carbon points to rptCO2.
    ''' </summary>
    Private Sub InitCombination()
        Dim hasFuelSource As Boolean = True
        ' Each profile is sorted here, and a single profile without a fuel source hides the carbon
        ' graph, since its CO2 factor would be missing.
        For Each blr As compBoilerProfile In Boilers
            blr.SortProfile()
            If blr.FuelSource Is Nothing Then
                hasFuelSource = False
            End If
        Next
        If Not hasFuelSource Then
            rptCO2.Visible = False
            If LCUKBR() Then
                lblCarbon.Text = RM.GetString("STR_CarbonEmissionsCannotBeCalculatedHSNoFuelSource")
            Else
                lblCarbon.Text = RM.GetString("STR_CarbonEmissionsCannotBeCalculatedBoilersNoFuelSource")
            End If
        Else
            rptCO2.Visible = True
            If LCUKBR() Then
                lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsHS")
            Else
                lblCarbon.Text = RM.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsBoilers")
            End If
        End If

        rptGraph.LocalReport.DataSources.Clear()
        ' Both sources use the dataset name "ProfilePoint"; each goes to a different report.
        Dim source As New ReportDataSource("ProfilePoint")
        Dim sourcePh As New ReportDataSource("ProfilePoint")            'for the carbon profile

        Dim ProfilePointCollection As New Microsoft.VisualBasic.Collection
        Dim ProfilePointCollectionPh As New Microsoft.VisualBasic.Collection                  'for the carbon profile
        rptGraph.LocalReport.DataSources.Clear()
        rptCO2.LocalReport.DataSources.Clear()
        Dim maxCO2 As Double
        Select Case ParentField.ControlStrategy             'draws a graph according to the control strategy
            Case BoilerControlStrategy.Serial
                ' Serial: units fill the load one after another in list order. With capacities 60
                ' and 40 and i = 80, the first unit covers 0 to 60 at 133% (clamped to 100), the
                ' second covers 60 to 80 at 50%.
                For i As Double = 1 To 100          'each iteration deals with a percent part load condition
                    Dim totalTime As Double = 0     'total units year of plantroom operation for 100% capacity
                    Dim totalFraction As Double = 0     'keeps track of how many % of capacity has been allocated
                    'builds up a list of boilers needed
                    Dim blrs As New Collection(Of BlrTemp)
                    For Each blr As compBoilerProfile In BoilersField
                        Dim blt As New BlrTemp
                        blt.co2 = 0

                        ' This unit's band of total capacity starts where the previous units
                        ' stopped, e.g. 60 to 100 for the second unit above.
                        Dim minf As Double = totalFraction
                        Dim maxf As Double = totalFraction + blr.Capacity

                        ' The unit's own part load: (80 - 60) / (100 - 60) * 100 = 50 for the
                        ' second unit. It goes above 100 when the demand is past the end of the
                        ' band.
                        Dim p As Double = (i - minf) / (maxf - minf) * 100          'this the part of the % capacity that this boiler must hold
                        ' p1 and p2 start as flat end points at 0 and 100, which carry the first
                        ' and last Y values. The loop then moves p1 to the highest point at or
                        ' below p and p2 to the lowest point at or above p, so p always falls
                        ' between them.
                        Dim p1 As New EfficiencyPoint(0, blr.EfficiencyProfile.First.Y)
                        Dim p2 As New EfficiencyPoint(100, blr.EfficiencyProfile.Last.Y)        'we now need to find out where this part load point lies on the efficiency curve
                        For Each pt As EfficiencyPoint In blr.EfficiencyProfile                         'that was the easy bit...
                            If pt.X <= p AndAlso pt.X >= p1.X Then p1 = pt
                            If pt.X >= p AndAlso pt.X <= p2.X Then p2 = pt
                        Next
                        ' The clamp comes after the search. For p > 100, p1 ends at the last point
                        ' at or below 100, and interpolating at 100 then gives that unit's
                        ' full-load efficiency.
                        If p > 100 Then p = 100
                        Dim pc As Double = LinearInterpolation(p1.X, p2.X, p1.Y, p2.Y, p) / 100     'This here gets the current efficiency

                        ' Only the load this unit actually carries (up to i) counts toward time.
                        ' For the 60/40 case at 100% efficiency: 60/100/1 + 20/100/1 = 0.8.
                        Dim halt As Double = maxf
                        If halt > i Then halt = i
                        totalTime += (halt - totalFraction) / 100 / pc

                        blt.eff = pc
                        If blr.FuelSource IsNot Nothing Then
                            blt.co2 = blr.FuelSource.CO2Factor
                        End If
                        ' cap is this unit's share of the demand i: 60/80 and 20/80 above. The
                        ' shares of all running units add up to 1.
                        If i > maxf Then
                            blt.cap = blr.Capacity / i
                        Else
                            blt.cap = p / 100 * blr.Capacity / i
                        End If
                        blrs.Add(blt)

                        totalFraction = maxf
                        ' The demand is covered once it falls inside this band, so later units are
                        ' not added at this load.
                        If i < totalFraction Then Exit For
                    Next

                    ' Delivered load over fuel time, e.g. 80 / 0.8 = 100 when every running unit
                    ' is at 100% efficiency.
                    Dim ec As Double = i / totalTime

                    If i = 1 Then
                        ' At i = 1 a point at zero load with the same efficiency is also added, so
                        ' the efficiency line starts at the axis; the carbon line starts at 0.
                        ProfilePointCollection.Add(New ProfilePoint(0, ec), , , )
                        ProfilePointCollectionPh.Add(New ProfilePoint(0, 0), , , )
                    End If

                    ProfilePointCollection.Add(New ProfilePoint(i, ec), , , )

                    'carbon profile
                    Dim totalCO2 As Double = 0
                    ' Because the shares add up to 1, this is a share-weighted carbon per unit of
                    ' output; multiplying by i scales it to the load.
                    For Each Blt As BlrTemp In blrs
                        'create a linear equivalent boiler
                        totalCO2 += Blt.cap * Blt.co2 / Blt.eff
                    Next
                    ProfilePointCollectionPh.Add(New ProfilePoint(i, i * totalCO2), , , )
                Next
            Case BoilerControlStrategy.Parallel
                ' Parallel: every unit runs at the same part load i, so each efficiency is read at
                ' i directly and no clamp is needed.
                For i As Double = 1 To 100              'here each iteration creates a percent part load condition
                    Dim blrs As New Collection(Of BlrTemp)          'list of boilerTemps
                    For Each blr As compBoilerProfile In BoilersField       'for all the boilers
                        Dim blt As New BlrTemp      'new boilerTemp
                        blt.co2 = 0
                        blt.cap = blr.Capacity 'the ultimate equivalent linear boiler capacity is the capacity of all boilers
                        If blr.FuelSource IsNot Nothing Then                        'just in case
                            blt.co2 = blr.FuelSource.CO2Factor
                        End If
                        Dim p1 As New EfficiencyPoint(0, blr.EfficiencyProfile.First.Y) 'same as before
                        Dim p2 As New EfficiencyPoint(100, blr.EfficiencyProfile.Last.Y)        'these points set the limits of the eff profile
                        For Each pt As EfficiencyPoint In blr.EfficiencyProfile                         'they create a line at either end if the eff profile is not big enough
                            If pt.X <= i AndAlso pt.X >= p1.X Then p1 = pt          'and then pt1 is the smaller and pt2 is the larger of the two points
                            If pt.X >= i AndAlso pt.X <= p2.X Then p2 = pt
                        Next

                        ' Example: points (20, 80) and (60, 90) give 87.5 at i = 50, which is
                        ' stored as 0.875.
                        blt.eff = LinearInterpolation(p1.X, p2.X, p1.Y, p2.Y, i) / 100  'this linear interpolation gives the efficiency
                        blrs.Add(blt)           'add the boiler to the list

                    Next

                    Dim totalGas As Double = 0
                    Dim totalCO2 As Double = 0

                    For Each blo As BlrTemp In blrs
                        ' Capacity-weighted harmonic mean. Shares 50/50 at 0.8 and 1.0 give 0.625
                        ' + 0.5 = 1.125, so totalGas = 100 / 1.125 = 88.9.
                        totalGas += blo.cap / 100 / blo.eff
                        totalCO2 += blo.cap / 100 * blo.co2 / blo.eff
                    Next
                    totalGas = 1 / totalGas * 100
                    If i = 1 Then ProfilePointCollection.Add(New ProfilePoint(0, totalGas), , , )
                    If i = 1 Then ProfilePointCollectionPh.Add(New ProfilePoint(0, 0), , , )
                    ProfilePointCollection.Add(New ProfilePoint(i, totalGas), , , )
                    ' Carbon here uses shares of total capacity (cap / 100), so it is scaled by i
                    ' like the serial case.
                    ProfilePointCollectionPh.Add(New ProfilePoint(i, i * totalCO2), , , )
                Next
            Case BoilerControlStrategy.SerialPlus           'serial with only base unit running part load
                ' Every unit after the first has its Capacity lowered to the first unit's
                ' capacity. This changes the profile itself, not just this calculation, so the
                ' reduced value remains in the tree and on close.
                Dim maxCap As Double = 0
                For Each blo As compBoilerProfile In BoilersField
                    If blo Is BoilersField.First Then
                        maxCap = blo.Capacity
                    ElseIf blo.Capacity > maxCap Then
                        blo.Capacity = maxCap     'so that we cannot exceed the base capacity
                    End If
                Next
                For i As Double = 1 To 100              'iterate through 100% part load
                    Dim fracTime As Double = 0              'counts up used boiler capay
                    Dim blrs As New Collection(Of BlrTemp)      'list of boiler temps
                    ' Units after the first run only at full load, in list order. Each one whose
                    ' capacity fits the remaining demand takes that much. The loop stops at the
                    ' first unit that does not fit, and no unit after it is tried.
                    Dim cap As Double = i               'remaining part load
                    For Each Blo As compBoilerProfile In BoilersField           'keep going along the serial line
                        If Blo IsNot BoilersField.First Then            'everything beyond the first
                            If cap < Blo.Capacity Then Exit For    'once this has run out of demand stop
                            Dim blt As New BlrTemp          'boiler temp for second boiler onwards
                            blt.cap = Blo.Capacity
                            ' The last profile point is used as full-load efficiency; the closing
                            ' padding makes sure that point sits at X = 100.
                            blt.eff = Blo.EfficiencyProfile.Last.Y / 100        'FULL LOAD efficiency only
                            If Blo.FuelSource IsNot Nothing Then
                                blt.co2 = Blo.FuelSource.CO2Factor
                            End If
                            cap -= Blo.Capacity
                            fracTime += (Blo.Capacity / 100) / (Blo.EfficiencyProfile.Last.Y / 100) 'add up used boiler capacity
                            blrs.Add(blt)               'add boiler temp to list of used blrs
                        End If
                    Next

                    ' The first unit carries whatever demand is left. With capacities 50, 30, 20
                    ' and i = 70: the second and third units take 30 and 20, and the first carries
                    ' 20, which is 20 / 50 * 100 = 40% of its own capacity.
                    Dim Blo0 As compBoilerProfile = BoilersField.First              'get the first boiler
                    Dim blt0 As New BlrTemp
                    blt0.cap = cap
                    If Blo0.FuelSource IsNot Nothing Then
                        blt0.co2 = Blo0.FuelSource.CO2Factor
                    End If
                    Dim pc As Double = cap / Blo0.Capacity * 100                'i.e. fractional output capacity of Blo0
                    Dim p1 As New EfficiencyPoint(0, Blo0.EfficiencyProfile.First.Y)            'get the efficiency of boiler
                    Dim p2 As New EfficiencyPoint(100, Blo0.EfficiencyProfile.Last.Y)
                    For Each pt As EfficiencyPoint In Blo0.EfficiencyProfile
                        If pt.X <= pc AndAlso pt.X >= p1.X Then p1 = pt
                        If pt.X >= pc AndAlso pt.X <= p2.X Then p2 = pt
                    Next
                    ' When the remainder is larger than the first unit's capacity, pc goes above
                    ' 100 and is clamped the same way as in the serial case.
                    If pc > 100 Then pc = 100
                    Dim pe As Double = LinearInterpolation(p1.X, p2.X, p1.Y, p2.Y, pc) / 100
                    blt0.eff = pe
                    blrs.Add(blt0)
                    fracTime += cap / 100 / pe

                    'this efficiency should be duly added to the plot
                    Dim que As Double = i / fracTime     'efficiency equals part load over time
                    If i = 1 Then ProfilePointCollection.Add(New ProfilePoint(0, que), , , )
                    If i = 1 Then ProfilePointCollectionPh.Add(New ProfilePoint(0, 0), , , )
                    ProfilePointCollection.Add(New ProfilePoint(i, que), , , )

                    'carbon profile
                    Dim co2 As Double = 0
                    ' These cap values are absolute percents of total capacity rather than shares
                    ' of i, so the sum is plotted without multiplying by i.
                    For Each Blt As BlrTemp In blrs
                        'create a linear equivalent boiler
                        co2 += Blt.cap * Blt.co2 / Blt.eff
                    Next
                    ProfilePointCollectionPh.Add(New ProfilePoint(i, co2), , , )

                Next
        End Select

        ' The carbon curve is scaled so its peak is 1; only its shape is shown. If every point
        ' is 0, the points stay 0.
        maxCO2 = 0
        For Each pt As ProfilePoint In ProfilePointCollectionPh
            If pt.Y > maxCO2 Then maxCO2 = pt.Y
        Next
        For Each pt As ProfilePoint In ProfilePointCollectionPh
            If maxCO2 > 0 Then pt.Y /= maxCO2
        Next
        source.Value = ProfilePointCollection
        sourcePh.Value = ProfilePointCollectionPh
        ' rptGraph receives isEfficiency = True and rptCO2 receives False; that flag is the only
        ' difference in how the two reports are set up here.
        Dim CO2Flag As New ReportParameter("isEfficiency", True)
        Dim EffFlag As New ReportParameter("isEfficiency", False)
        Dim CO2Params As New List(Of ReportParameter)
        Dim EffParams As New List(Of ReportParameter)
        CO2Params.Add(CO2Flag)
        EffParams.Add(EffFlag)
        rptGraph.LocalReport.SetParameters(CO2Params)
        rptCO2.LocalReport.SetParameters(EffParams)
        rptGraph.LocalReport.DataSources.Add(source)
        rptGraph.RefreshReport()

        rptCO2.LocalReport.DataSources.Add(sourcePh)
        rptCO2.RefreshReport()
    End Sub

    ''' <summary>
    ''' Straight line through (x0, y0) and (x1, y1) evaluated at x. The early returns handle x on an
    ''' end point, including x0 = x1, where the formula would divide by zero. Example: (20, 80),
    ''' (60, 90), x = 50 gives (30*90 + 10*80) / 40 = 87.5.
    ''' </summary>
    Public Function LinearInterpolation(ByVal x0 As Double, ByVal x1 As Double, ByVal y0 As Double, ByVal y1 As Double, ByVal x As Double) As Double
        If x = x0 Then Return (y0)
        If x = x1 Then Return (y1)
        Return (((x - x0) * y1 + (x1 - x) * y0) / (x1 - x0))
    End Function


    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        Boilers.Add(New compBoilerProfile(ParentField))
        InitTree()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        ' Each tree node's Tag is a BoilerNode, whose own Tag is the profile.
        For Each n As EDSL.Controls.Tree.TreeNodeAdv In tvwBoilers.SelectedNodes
            Dim blr As compBoilerProfile = n.Tag.Tag
            Boilers.Remove(blr)
        Next
        ' The list is never left empty, because the constructor, InitCombination and SerialPlus
        ' all read the first profile.
        If Boilers.Count = 0 Then
            Boilers.Add(New compBoilerProfile(ParentField))
        End If
        InitTree()
    End Sub

    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopy.Click
        For Each n As EDSL.Controls.Tree.TreeNodeAdv In tvwBoilers.SelectedNodes
            Dim blr As compBoilerProfile = n.Tag.Tag
            ' Copies are added to the end of the list, after the selected profiles.
            Boilers.Add(blr.Copy)
        Next
        InitTree()
    End Sub

    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClear.Click
        Boilers.Clear()
        Boilers.Add(New compBoilerProfile(ParentField))
        InitTree()
    End Sub

    ''' <summary>
    ''' Order sets which unit runs first in the serial strategies. Moving rebuilds the tree, so the
    ''' moved profile is selected again.
    ''' </summary>
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveUp.Click
        If Boilers.Count = 1 Then Exit Sub
        If tvwBoilers.SelectedNode Is Nothing Then Exit Sub
        Dim blr As compBoilerProfile = tvwBoilers.SelectedNode.Tag.Tag
        Dim idx As Integer = Boilers.IndexOf(blr)
        If idx - 1 >= 0 Then
            Boilers.Remove(blr)
            Boilers.Insert(idx - 1, blr)
            InitTree()
            SelectBoiler(blr)
        End If
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMoveDown.Click
        If Boilers.Count = 1 Then Exit Sub
        If tvwBoilers.SelectedNode Is Nothing Then Exit Sub
        Dim blr As compBoilerProfile = tvwBoilers.SelectedNode.Tag.Tag
        Dim idx As Integer = Boilers.IndexOf(blr)
        ' The bound check keeps the last profile from moving past the end.
        If idx + 1 < Boilers.Count Then
            Boilers.Remove(blr)
            Boilers.Insert(idx + 1, blr)
            InitTree()
            SelectBoiler(blr)
        End If
    End Sub

    ''' <summary>
    ''' Makes blr the selected profile: it updates the group caption, selects its tree node, and
    ''' rebuilds the efficiency point nodes and the selected-unit graph from the sorted profile. The
    ''' point nodes wrap the profile's own points, so edits in them change the profile directly.
    ''' </summary>
    Private Sub SelectBoiler(ByVal blr As compBoilerProfile)
        If blr Is Nothing Then
            Exit Sub
        End If
        SelectedBoiler = blr

        If LCUKBR() Then
            grpSelected.Text = FmtStr("FMT_SelectedHSName", blr.Name)
        Else
            grpSelected.Text = FmtStr("FMT_SelectedBoilerName", blr.Name)
        End If

        ' Only the top-level nodes are searched; the loop stops at the first node whose profile is
        ' blr.
        For Each nd As TreeNodeAdv In tvwBoilers.Root.Children
            If nd.Tag.tag Is blr Then
                tvwBoilers.SelectedNode = nd
                Exit For
            End If
        Next

        EffModel.Nodes.Clear()
        rptSelected.LocalReport.DataSources.Clear()
        Dim source As New ReportDataSource("ProfilePoint")
        Dim ProfilePointCollection As New Microsoft.VisualBasic.Collection
        If blr IsNot Nothing Then
            blr.SortProfile()
            For Each b As EfficiencyPoint In blr.EfficiencyProfile
                EffModel.Nodes.Add(New BlrEfficiencyNode(b, Me))
                ProfilePointCollection.Add(b, , , )
            Next
        End If
        tvwEff.Model = EffModel
        source.Value = ProfilePointCollection
        rptSelected.LocalReport.DataSources.Add(source)
        rptSelected.RefreshReport()
    End Sub

    ''' <summary>
    ''' Example: three profiles each get 100 / 3 = 33.33.
    ''' </summary>
    Private Sub btnEqualCap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEqualCap.Click
        For Each n As BoilerNode In ModelField.Nodes
            CType(n.Tag, compBoilerProfile).Capacity = 100 / ModelField.Nodes.Count
        Next
        InitTree()
    End Sub

    ''' <summary>
    ''' True only while the constructor sets the initial strategy button.
    ''' </summary>
    Private isInit As Boolean
    ''' <summary>
    ''' Holds the boiler nodes; InitTree clears and refills it.
    ''' </summary>
    Private ModelField As New TreeModel
    ''' <summary>
    ''' Holds the efficiency point nodes of the selected profile; SelectBoiler clears and refills
    ''' it.
    ''' </summary>
    Private EffModel As New TreeModel
    ''' <summary>
    ''' Remains Nothing until a profile is selected; the point buttons and the node setters do
    ''' nothing useful until it is set.
    ''' </summary>
    Private SelectedBoiler As compBoilerProfile

    ''' <summary>
    ''' One handler serves all three buttons. It runs once for the button that unchecks and once for
    ''' the one that checks, and acts only on the checked one, so the strategy is written and the
    ''' graphs redrawn once.
    ''' </summary>
    Private Sub radSerial_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles radSerial.CheckedChanged, radParrallel.CheckedChanged, radSerialPlus.CheckedChanged
        If Not isInit Then
            Dim rb As RadioButton = sender
            If rb.Checked Then
                Select Case True
                    Case radSerial.Checked
                        ParentField.ControlStrategy = BoilerControlStrategy.Serial
                    Case radParrallel.Checked
                        ParentField.ControlStrategy = BoilerControlStrategy.Parallel
                    Case radSerialPlus.Checked
                        ParentField.ControlStrategy = BoilerControlStrategy.SerialPlus
                End Select
                SelectBoiler(SelectedBoiler)
                InitCombination()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales capacities so they add up to 100, e.g. 30 and 50 become 37.5 and 62.5.
    ''' </summary>
    Private Sub btnNormaliseCap_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNormaliseCap.Click
        Dim tot As Double = 0
        Dim boiler As compBoilerProfile
        For Each n As BoilerNode In ModelField.Nodes
            boiler = n.Tag
            tot += boiler.Capacity
        Next
        For Each n As BoilerNode In ModelField.Nodes
            boiler = n.Tag
            boiler.Capacity = boiler.Capacity / tot * 100
        Next
        InitTree()
    End Sub

    ''' <summary>
    ''' Any failed check cancels the close and stops at the first error found; the checks do not
    ''' change any values.
    ''' </summary>
    Private Sub frmBoilerEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim tot As Double
        Dim boiler As compBoilerProfile
        For Each n As BoilerNode In ModelField.Nodes
            boiler = n.Tag
            If boiler.Capacity <= 0 Then
                MsgBox(RM.GetString("LBL_BoilerCapacityMustBeGreaterThan0"), , RM.GetString("LBL_Error"))
                e.Cancel = True
                Exit Sub
            End If
            For Each pt As EfficiencyPoint In boiler.EfficiencyProfile
                If pt.Y <= 0 Then
                    MsgBox(RM.GetString("LBL_EfficiencyMustBeGreaterThan0"), , RM.GetString("LBL_Error"))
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
            ' Each X is compared only with the previous point's X. Profiles are sorted whenever
            ' SelectBoiler or InitCombination runs, so equal X values sit next to each other.
            Dim pcl As Double = -1
            For Each pt As EfficiencyPoint In boiler.EfficiencyProfile
                If pt.X = pcl Then
                    MsgBox(RM.GetString("LBL_CannotHaveTwoPointsAtTheSamePartLoad"), , RM.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                Else
                    pcl = pt.X
                End If
            Next
        Next
        tot = 0
        For Each n As BoilerNode In ModelField.Nodes
            boiler = n.Tag
            tot += boiler.Capacity
        Next
        ' Rounding to three decimals counts small floating-point drift as 100, e.g. 99.9996 rounds
        ' to 100.000.
        Dim tot1 As New Decimal(tot)
        tot1 = Decimal.Round(tot1, 3)
        If Not Convert.ToDouble(tot1) = 100 Then
            If MsgBox(RM.GetString("STR_TotalCapacityIsNot100PCAutoNormaliseCapacities"), MsgBoxStyle.YesNo, RM.GetString("STR_Normalise")) = MsgBoxResult.Yes Then
                For Each n As BoilerNode In ModelField.Nodes
                    boiler = n.Tag
                    boiler.Capacity = boiler.Capacity / tot * 100
                Next
            Else
                ' Declining cancels the close, but the padding below still runs.
                e.Cancel = True
            End If
        End If
        ' A curve that starts above 0 gets a point at 0 carrying its first Y, and one that ends
        ' below 100 gets a point at 100 carrying its last Y. The bracket search and SerialPlus's
        ' full-load reading then always have points at both ends.
        For Each b As compBoilerProfile In Boilers          'Fill in blank points at 0 and 100% to avoid errors in graphs
            If b.EfficiencyProfile.First.X > 0 Then
                Dim tmp As Double = b.EfficiencyProfile.First.Y
                b.EfficiencyProfile.Insert(0, New EfficiencyPoint(0, tmp))
            End If
            If b.EfficiencyProfile.Last.X < 100 Then
                Dim tmp As Double = b.EfficiencyProfile.Last.Y
                b.EfficiencyProfile.Add(New EfficiencyPoint(100, tmp))
            End If
        Next
    End Sub

    ''' <summary>
    ''' One handler sets the tooltip text for all the listed buttons, matching the button by
    ''' reference.
    ''' </summary>
    Private Sub btnAdd_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.MouseHover, btnMoveUp.MouseHover, btnMoveDown.MouseHover, btnRemove.MouseHover, btnEqualCap.MouseHover, btnNormaliseCap.MouseHover, btnCopy.MouseHover, btnClear.MouseHover, btnPtAdd.MouseHover, btnPtClear.MouseHover, btnPtDel.MouseHover
        Dim tip As String = ""
        Select Case True
            Case sender Is btnAdd
                If LCUKBR() Then
                    tip = RM.GetString("LBL_AddAHSProfile")
                Else
                    tip = RM.GetString("LBL_AddABoilerProfile")
                End If
            Case sender Is btnClear
                tip = RM.GetString("LBL_ClearProfiles")
            Case sender Is btnCopy
                tip = RM.GetString("LBL_DuplicateProfile")
            Case sender Is btnEqualCap
                tip = RM.GetString("LBL_EqualiseCapacities")
            Case sender Is btnMoveDown
                tip = RM.GetString("LBL_MoveProfileDown")
            Case sender Is btnMoveUp
                tip = RM.GetString("LBL_MoveProfileUp")
            Case sender Is btnNormaliseCap
                tip = RM.GetString("LBL_NormaliseCapacities")
            Case sender Is btnRemove
                tip = RM.GetString("LBL_RemoveProfile")
            Case sender Is btnPtAdd
                tip = RM.GetString("LBL_AddEfficiencyPoint")
            Case sender Is btnPtDel
                tip = RM.GetString("LBL_DeleteEfficiencyPoint")
            Case sender Is btnPtClear
                tip = RM.GetString("LBL_ClearEfficiencyPoints")
        End Select
        ttBoilerEditor.Show(tip, sender)
    End Sub

    Private Sub tvwBoilers_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tvwBoilers.SelectionChanged
        If tvwBoilers.SelectedNode IsNot Nothing Then
            'selecting the node selects the blr...
            Dim nd As BoilerNode = tvwBoilers.SelectedNode.Tag
            SelectBoiler(nd.Boiler)
        End If

        ' The selected-profile group stays disabled until a profile has been chosen.
        If SelectedBoiler Is Nothing Then
            grpSelected.Enabled = False
        Else
            grpSelected.Enabled = True
        End If
    End Sub

    Private Sub btnPtAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPtAdd.Click
        If SelectedBoiler IsNot Nothing Then
            ' The new point is placed at (100, 100), and sorting moves it into order before the
            ' list is rebuilt.
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(100, 100))
            SelectedBoiler.SortProfile()
            SelectBoiler(SelectedBoiler)
            InitCombination()
        End If
    End Sub

    Private Sub btnPtDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPtDel.Click
        If SelectedBoiler IsNot Nothing Then
            If tvwEff.SelectedNode IsNot Nothing Then
                ' At least one point must remain, because First and Last are read from every
                ' profile.
                If tvwEff.ItemCount = 1 Then
                    MsgBox(RM.GetString("LBL_YouMayNotDeleteTheLastEfficiencyItem"), , RM.GetString("LBL_Error"))
                    InitCombination()
                    Exit Sub
                End If
                Dim ef As EfficiencyNode = tvwEff.SelectedNode.Tag
                SelectedBoiler.EfficiencyProfile.Remove(ef.ThePoint)
                SelectBoiler(SelectedBoiler)
                InitCombination()
            End If
        End If
    End Sub

    Private Sub btnPtClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPtClear.Click
        If SelectedBoiler IsNot Nothing Then
            ' Resets the curve to five flat points at 100% efficiency, spaced every 25% of load.
            SelectedBoiler.EfficiencyProfile.Clear()
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(0, 100))
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(25, 100))
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(50, 100))
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(75, 100))
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(100, 100))
            SelectedBoiler.SortProfile()
            SelectBoiler(SelectedBoiler)
            InitCombination()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Dropdown entry for a custom fuel source: ToString supplies the text shown, and tag holds the
    ''' fuel source object that the FuelSource setter reads.
    ''' </summary>
    Private Class ListItem
        Public txt As String
        Public tag As Object
        Public Overrides Function ToString() As String
            Return txt
        End Function
        Sub New(ByVal _txt As String, ByVal _tag As Object)
            txt = _txt
            tag = _tag
        End Sub
    End Class

    ''' <summary>
    ''' Working values for one running unit at one load step: eff as a fraction, cap as its share of
    ''' load, co2 as its fuel factor (0 when there is no fuel source).
    ''' </summary>
    Private Class BlrTemp
        Public eff As Double
        Public cap As Double
        Public co2 As Double
    End Class

    'box group Functions
    Private Class BoilerNode
        Inherits Node

        ''' <summary>
        ''' The node's Tag holds the profile, so both Boiler and the form's n.Tag.Tag lookups return
        ''' it.
        ''' </summary>
        Sub New(ByVal blr As compBoilerProfile, ByVal img As Image, ByVal par As frmBoilerEditor)
            MyBase.New()
            Tag = blr
            Text = blr.Name
            Image = img
            frm = par
        End Sub

        Private frm As frmBoilerEditor

        Public ReadOnly Property Boiler As compBoilerProfile
            Get
                Return Tag
            End Get
        End Property

        Public Property Name As String
            Get
                Dim S As String = ""
                If Boiler IsNot Nothing Then S = Boiler.Name
                Return S
            End Get
            Set(ByVal value As String)
                If Boiler IsNot Nothing Then Boiler.Name = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns display text. With LCUKBR() it gives the label for the fuel type, or
        ''' LBL_Custom for any other type; otherwise it gives the fuel source's own name.
        ''' </summary>
        Public Property FuelSource As Object
            Get
                Dim ftstr As String = ""
                If Boiler.FuelSource Is Nothing Then
                    ftstr = RM.GetString("LBL_Unassigned")
                Else
                    If LCUKBR() Then
                        Select Case Boiler.FuelSource.Type
                            Case FuelType.Biomass
                                ftstr = RM.GetString("LBL_Biomass")
                            Case FuelType.Biogas
                                ftstr = RM.GetString("LBL_Biogas")
                            Case FuelType.WasteHeat
                                ftstr = RM.GetString("LBL_WasteHeat")
                            Case FuelType.NaturalGas
                                ftstr = RM.GetString("LBL_NaturalGas")
                            Case FuelType.LPG
                                ftstr = RM.GetString("LBL_LPG")
                            Case FuelType.FuelOil
                                ftstr = RM.GetString("LBL_FuelOil")
                            Case FuelType.Anthracite
                                ftstr = RM.GetString("LBL_Anthracite")
                            Case FuelType.DualFuel
                                ftstr = RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
                            Case FuelType.ManufacturedSmokelessFuel
                                ftstr = RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                            Case FuelType.Coal
                                ftstr = RM.GetString("LBL_Coal")
                            Case FuelType.GridSuppliedElectricity
                                ftstr = RM.GetString("LBL_GridSuppliedElectricity")
                            Case FuelType.GridDisplacedElectricity
                                ftstr = RM.GetString("LBL_GridDisplacedElectricity")
                            Case FuelType.DistrictHeating
                                ftstr = RM.GetString("LBL_DistrictHeating")
                            Case Else
                                ftstr = RM.GetString("LBL_Custom")
                        End Select
                    Else
                        ftstr = Boiler.FuelSource.Name
                    End If
                End If
                Return ftstr
            End Get
            Set(ByVal value As Object)
                If LCUKBR() Then
                    ' The chosen text is lowercased and compared by prefix against each lowercased
                    ' label. Select Case True takes the first label in this order that starts with
                    ' the value; text that matches no label leaves the type Unassigned.
                    value = value.ToLower

                    'the text of the value selected is passed in. This needs to be determined back into a fuel type
                    Dim ft As FuelType = FuelType.Unassigned
                    Select Case True
                        Case RM.GetString("LBL_Biomass").ToLower.StartsWith(value)
                            ft = FuelType.Biomass
                        Case RM.GetString("LBL_Biogas").ToLower.StartsWith(value)
                            ft = FuelType.Biogas
                        Case RM.GetString("LBL_WasteHeat").ToLower.StartsWith(value)
                            ft = FuelType.WasteHeat
                        Case RM.GetString("LBL_NaturalGas").ToLower.StartsWith(value)
                            ft = FuelType.NaturalGas
                        Case RM.GetString("LBL_LPG").ToLower.StartsWith(value)
                            ft = FuelType.LPG
                        Case RM.GetString("LBL_FuelOil").ToLower.StartsWith(value)
                            ft = FuelType.FuelOil
                        Case RM.GetString("LBL_Anthracite").ToLower.StartsWith(value)
                            ft = FuelType.Anthracite
                        Case RM.GetString("LBL_DualFuelAppliancesMineralAndWood").ToLower.StartsWith(value)
                            ft = FuelType.DualFuel
                        Case RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke").ToLower.StartsWith(value)
                            ft = FuelType.ManufacturedSmokelessFuel
                        Case RM.GetString("LBL_Coal").ToLower.StartsWith(value)
                            ft = FuelType.Coal
                        Case RM.GetString("LBL_GridSuppliedElectricity").ToLower.StartsWith(value)
                            ft = FuelType.GridSuppliedElectricity
                        Case RM.GetString("LBL_GridDisplacedElectricity").ToLower.StartsWith(value)
                            ft = FuelType.GridDisplacedElectricity
                        Case RM.GetString("LBL_DistrictHeating").ToLower.StartsWith(value)
                            ft = FuelType.DistrictHeating
                    End Select
                    SetFuelType(ft)
                Else
                    If value IsNot Nothing Then
                        ' The plain-string first entry clears the fuel. A ListItem is matched by
                        ' GUID against the plantroom's fuel sources, and if none match, an
                        ' imported copy is added so later picks reuse it.
                        If value.GetType Is GetType(String) Then
                            Boiler.FuelSource = Nothing
                        Else
                            Dim li As ListItem = value
                            Dim FSrc As IFuelSource = Nothing
                            For Each Fs As IFuelSource In frm.TheProject.Plantroom.FuelSources
                                If Fs.GUID = li.tag.GUID Then
                                    FSrc = Fs
                                    Exit For
                                End If
                            Next
                            If FSrc Is Nothing Then
                                FSrc = New FuelSourceTPDImport(li.tag, False)
                                frm.TheProject.Plantroom.FuelSources.Add(FSrc)
                            End If
                            Boiler.FuelSource = FSrc
                        End If
                        frm.SelectBoiler(frm.SelectedBoiler)
                        frm.InitCombination()
                    End If
                End If
            End Set
        End Property

        Public Property HeatPump As Boolean
            Get
                Return Boiler.IsHeatPump
            End Get
            Set(ByVal value As Boolean)
                Boiler.IsHeatPump = value
            End Set
        End Property

        Public ReadOnly Property Carbon As String
            Get
                Dim carbonStr As String
                If Boiler.FuelSource Is Nothing Then
                    carbonStr = "-"
                Else
                    ' The CO2 factor is shown in brackets, and "-" is shown when no fuel source is
                    ' assigned.
                    carbonStr = "(" & Boiler.FuelSource.CO2Factor.ToString & ")"
                End If
                Return carbonStr
            End Get
        End Property

        Private Sub SetFuelType(ByVal type As FuelType)
            Dim FSrc As IFuelSource = Nothing

            ' Unassigned leaves FSrc as Nothing. Any other type reuses the first plantroom fuel
            ' source of that type, or adds a default one that later picks of the same type will
            ' share.
            If type <> FuelType.Unassigned Then
                For Each Fs As IFuelSource In frm.TheProject.Plantroom.FuelSources
                    If Fs.Type = type Then
                        FSrc = Fs
                        Exit For
                    End If
                Next
                If FSrc Is Nothing Then
                    FSrc = New FuelSourceDefaults(type)
                    frm.TheProject.Plantroom.FuelSources.Add(FSrc)
                End If
            End If

            Boiler.FuelSource = FSrc

            frm.SelectBoiler(frm.SelectedBoiler)
            frm.InitCombination()
        End Sub

        Public Property Capacity As String
            Get
                Dim d As Double = 0
                If Boiler IsNot Nothing Then d = Boiler.Capacity
                Return d.ToString
            End Get
            Set(ByVal value As String)
                ' The property is passed ByRef, so VB writes TryParse's result back. Text that
                ' does not parse sets the capacity to 0, which the closing check then rejects.
                Double.TryParse(value, Boiler.Capacity)
                frm.SelectBoiler(frm.SelectedBoiler)
                frm.InitCombination()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Point-list node for the selected profile; its setters write into the wrapped point and then
    ''' redraw both the profile and the combined graphs.
    ''' </summary>
    Public Class BlrEfficiencyNode
        Inherits EfficiencyNode

        Sub New(ByVal pt As ProfilePoint, ByVal par As frmBoilerEditor)
            MyBase.New(pt)
            frm = par
        End Sub

        Private frm As frmBoilerEditor

        Public Overrides Property X As String
            Get
                Return xField.ToString
            End Get
            Set(ByVal value As String)
                Dim temp As Double
                ' A value that does not parse is ignored, but the redraw still runs. When
                ' SelectBoiler re-sorts the profile, a changed X can move the point to a new row.
                If Double.TryParse(value, temp) Then
                    effPointField.X = value
                    xField = value
                End If
                frm.SelectBoiler(frm.SelectedBoiler)
                frm.InitCombination()
            End Set
        End Property

        Public Overrides Property Y As String
            Get
                Return yField.ToString
            End Get
            Set(ByVal value As String)
                Dim temp As Double
                If Double.TryParse(value, temp) Then
                    effPointField.Y = value
                    yField = value
                End If
                frm.SelectBoiler(frm.SelectedBoiler)
                frm.InitCombination()
            End Set
        End Property
    End Class

End Class
