' Dialog for editing a set of chiller profiles that share one parent, each with a capacity, a fuel
' source and a part-load efficiency curve, and for charting how they perform together. The chiller
' list drives a tree of ChillerNode rows; selecting a row fills a second tree of
' ChlrEfficiencyNode points and a chart of that curve. Every edit, whether from the buttons, the
' strategy radio buttons or the node setters, ends by calling InitCombination. It recomputes the
' combined COP and normalised CO2 curves for the parent's control strategy across loads 1 to 100
' and rebinds two reports. Closing validates the data, offers to normalise capacities to 100 and
' pads each curve to span 0 to 100.
Option Strict Off

Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Data
Imports System.Math
Imports System.Text
Imports System.Windows.Forms
Imports EDSL.Controls.Tree 
Imports EDSL.Controls.Tree.NodeControls 

''' <summary>
''' Edits the collection passed to the constructor in place, so adds, removes, reorders and value
''' changes made here are seen by the caller without any copy back.
''' </summary>
Public Class frmChillerProfileEditor


    ''' <summary>
    ''' Resource lookup for every caption, message and tooltip; strings resolve in the UI culture
    ''' set at the start of the constructor, because GetString reads the current UI culture at call
    ''' time.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

#Region "Dialog Building"
    ''' <summary>
    ''' Owner shared by all profiles, taken from the first one; its Sequence holds the control
    ''' strategy that picks the calculation in InitCombination and is written by the radio buttons.
    ''' </summary>
    Private ParentField As compChiller
    ''' <summary>
    ''' Same collection object the caller passed in; its order is the loading order for the serial
    ''' strategies, and its first item is the modulating chiller for SerialPlus.
    ''' </summary>
    Private ChillersField As Collection(Of compChillerProfile)
    Private ModelField As New TreeModel
    ''' <summary>
    ''' True while the constructor sets up controls, so the strategy radio handler neither writes
    ''' Sequence back nor recomputes before the tree exists.
    ''' </summary>
    Private isInit As Boolean
    ''' <summary>
    ''' Tree model for the selected chiller's points, cleared and refilled by SelectChiller.
    ''' </summary>
    Private EffModel As New TreeModel
    ''' <summary>
    ''' Chiller whose curve is shown in the lower group; Nothing when no row is selected, which
    ''' disables that group.
    ''' </summary>
    Private SelectedChiller As compChillerProfile

    ''' <summary>
    ''' Initializes a chiller profile editor for the specified chillers.
    ''' </summary>
    ''' <param name="chlrs">The chiller profiles being edited.</param>
    Public Sub New(ByVal chlrs As Collection(Of compChillerProfile))

        ' This call is required by the designer.
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage())
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        grpIndividual.Text = rm.GetString("LBL_ChillerSetup")
        tcName.Header = rm.GetString("LBL_ChillerName")
        tcFuel.Header = rm.GetString("LBL_FuelSource")
        tcCap.Header = rm.GetString("LBL_PCOfTotalCap")

        ' This fixed list holds only labels; for every client other than UKBRStudio it is replaced
        ' further down.
        nodFuel.DropDownItems.Clear()
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Unassigned"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Biogas"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_NaturalGas"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_LPG"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_GridSuppliedElectricity"))

        lblStrategy.Text = rm.GetString("LBL_ControlStrategy")
        radSerial.Text = rm.GetString("LBL_SerialStandard")
        radParrallel.Text = rm.GetString("LBL_ParallelStandard")
        radSerialPlus.Text = rm.GetString("LBL_SerialFirstUnitOperatesAtPartLoadOtherUnitsAtFullLoadOnly")
        tpEff.Text = rm.GetString("LBL_Efficiency")
        lblInfo.Text = rm.GetString("STR_TheAboveGraphShowsTheCombinedEfficiencyChillers")
        tpCO2.Text = rm.GetString("LBL_Carbon")
        lblCarbon.Text = rm.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsChillers")
        grpSelected.Text = rm.GetString("LBL_SelectedChillerNone")
        tcPL.Header = rm.GetString("LBL_PartLoadPC")
        tcEff.Header = rm.GetString("LBL_COP")
        btnOK.Text = rm.GetString("LBL_OK")
        Me.Text = rm.GetString("LBL_ChillerEditor")

        ' Set before any radio button is checked, so the shared CheckedChanged handler returns
        ' early instead of rewriting Sequence and drawing charts before the tree is built.
        isInit = True
        ' Needs at least one profile in the collection; the parent of the first is taken as the
        ' parent of all.
        ParentField = chlrs(0).Parent
        ChillersField = chlrs

        Select Case ParentField.Sequence
            Case tpdxEnums.BoilerControlStrategy.Serial
                radSerial.Checked = True
            Case tpdxEnums.BoilerControlStrategy.Parallel
                radParrallel.Checked = True
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                radSerialPlus.Checked = True
        End Select

        ' Other clients pick from the custom fuel sources: a plain string entry for no fuel, then
        ' a ListItem per source that carries the source object, which the FuelSource setter
        ' matches by GUID.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            nodFuel.DropDownItems.Clear()
            nodFuel.DropDownItems.Add(rm.GetString("LBL_UnassignedNoGaps"))
            For Each f As TPD.FuelSource In tpdxGlobals.CustomFuelSources
                Call nodFuel.DropDownItems.Add(New ListItem(f.Name, f))
            Next
        End If


        ' InitTree also runs InitCombination, so the charts are drawn before isInit is cleared.
        Call InitTree()
        isInit = False
    End Sub

    Private ReadOnly Property Chillers() As Collection(Of compChillerProfile)
        Get
            Return Me.ChillersField
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the chiller tree from scratch in list order, so every node and any selection held
    ''' before is replaced; callers that need a selection afterwards reselect by object with
    ''' SelectChiller.
    ''' </summary>
    Private Sub InitTree()
        ModelField.Nodes.Clear()
        For Each c In Chillers
            Dim pn As ChillerNode
            pn = New ChillerNode(c, imgs.Images("chlr"), Me)

            ModelField.Nodes.Add(pn)
        Next
        tvwBoilers.Model = ModelField
        tvwBoilers.Refresh()

        Call InitCombination()
    End Sub
    ''' <summary>
    ''' Recomputes both combined curves for loads s = 1 to 100, where s is a percent of total
    ''' capacity. Each curve is sorted first because the bracket search and the closing checks
    ''' assume ascending X. Each efficiency point is (s, combined COP), and each carbon point is the
    ''' delivered load times CO2 factor over COP, summed over running chillers and later scaled so
    ''' the largest is 1.
    ''' </summary>
    Private Sub InitCombination()

        Dim all_ok As Boolean = True


        For Each c In Chillers
            c.SortProfile()
            If c.FuelSource Is Nothing Then
                all_ok = False
            End If
        Next

        ' Any chiller without a fuel source hides the carbon chart and shows an explanation
        ' instead, although the curve is still computed with a factor of 0 for that chiller.
        If all_ok = False Then
            Me.rptCO2.Visible = False
            lblCarbon.Text = rm.GetString("STR_CarbonEmissionsCannotBeCalculatedChillersNoFuelSource")
        Else
            Me.rptCO2.Visible = True
            lblCarbon.Text = rm.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsChillers")
        End If

        rptGraph.LocalReport.DataSources.Clear()

        Dim eff_src As New Microsoft.Reporting.WinForms.ReportDataSource("ProfilePoint")
        Dim co2_src As New Microsoft.Reporting.WinForms.ReportDataSource("ProfilePoint")
        Dim eff_merge As New Microsoft.VisualBasic.Collection
        Dim co2_merge As New Microsoft.VisualBasic.Collection

        rptGraph.LocalReport.DataSources.Clear()
        rptCO2.LocalReport.DataSources.Clear()

        Select Case ParentField.Sequence
            Case tpdxEnums.BoilerControlStrategy.Serial
                ' Serial: chillers load one after another in list order, each full before the next
                ' starts. sx is the capacity of all earlier chillers, so this chiller covers s0 to
                ' s1 on the total-load axis.
                For s As Double = 1 To 100
                    Dim tot_comb As Double = 0
                    Dim sx As Double = 0
                    Dim chlr_temp As New Collection(Of ChlrTemp)
                    For Each c In Me.ChillersField

                        ' Find the position where this chiller will appear on the graph.
                        Dim t As New ChlrTemp

                        t.co2 = 0

                        Dim s0 As Double = sx
                        Dim s1 As Double = sx + c.Capacity
                        ' Part load of this chiller in percent. With capacities 40 and 60 at s =
                        ' 70, the first gets sc = 175, clamped to 100 below. The second has s0 =
                        ' 40 and s1 = 100, giving sc = (70 - 40) / 60 * 100 = 50.
                        Dim sc As Double = (s - s0) / (s1 - s0) * 100
                        ' Bracket search: pt0 ends as the point with the largest X not above sc
                        ' and pt1 as the smallest X not below it. The defaults at X 0 and 100
                        ' reuse the first and last Y, so loads outside the curve extend its end
                        ' values flat.
                        Dim pt0 As COPPoint = New COPPoint(0, c.EfficiencyProfile.First.Y)
                        Dim pt1 As COPPoint = New COPPoint(100, c.EfficiencyProfile.Last.Y)
                        For Each p As COPPoint In c.EfficiencyProfile
                            If p.X <= sc AndAlso p.X >= pt0.X Then pt0 = p
                            If p.X >= sc AndAlso p.X <= pt1.X Then pt1 = p
                        Next
                        ' Clamped after the search, so a chiller that is past its capacity uses
                        ' its full-load value. COP is the curve's Y scaled by 1/100, and that
                        ' scale cancels out in COP_tot.
                        If sc > 100 Then sc = 100
                        Dim COP As Double = Me.LinearInterpolation(pt0.X, pt1.X, pt0.Y, pt1.Y, sc) / 100

                        Dim s2 As Double = s1
                        If s2 > s Then s2 = s

                        ' Adds this chiller's load share, min(s1, s) minus s0, divided by its COP;
                        ' sx still equals s0 at this point. For one chiller with a flat Y of 2 at
                        ' s = 50, this gives 50 / 100 / 0.02 = 25, and COP_tot = 50 / 25 = 2.
                        tot_comb += (s2 - sx) / 100 / COP
                        t.eff = COP

                        If Not c.FuelSource Is Nothing Then t.co2 = c.FuelSource.CO2Factor

                        ' t.cap is the fraction of the current load s that this chiller carries:
                        ' all of its capacity when it is already full, otherwise (s - s0) / s.
                        If s > s1 Then
                            t.cap = c.Capacity / s
                        Else
                            t.cap = sc / 100 * c.Capacity / s
                        End If
                        chlr_temp.Add(t)

                        ' Increment the sub-total capacity.
                        sx = s1
                        ' Chillers after the one that absorbs the remaining load are off and are
                        ' left out. When s equals s1 exactly, the next chiller is still visited
                        ' but adds zero load.
                        If s < sx Then Exit For
                    Next

                    ' Load-weighted harmonic mean of the running chillers' COPs, in the same units
                    ' as the curve's Y.
                    Dim COP_tot As Double = s / tot_comb

                    ' At s = 1, a point at load 0 is added first, with the same COP and zero
                    ' carbon, so both charts start at the axis; passing Nothing as the key adds it
                    ' without a key.
                    If s = 1 Then
                        eff_merge.Add(New ProfilePoint(0, COP_tot), vbNullString)
                        co2_merge.Add(New ProfilePoint(0, 0), vbNullString)
                    End If

                    eff_merge.Add(New ProfilePoint(s, COP_tot))

                    Dim tc As Double = 0
                    For Each t As ChlrTemp In chlr_temp
                        tc += t.cap * t.co2 / t.eff
                    Next
                    ' Multiplying the load fractions back by s gives absolute load times factor
                    ' over COP, the same measure the other strategies produce before normalising.
                    co2_merge.Add(New ProfilePoint(s, s * tc))
                Next
            Case tpdxEnums.BoilerControlStrategy.Parallel
                ' Parallel: all chillers run together at the same part load, so each sits at sc =
                ' s on its own curve, and no clamp is needed because s never exceeds 100.
                For s As Double = 1 To 100
                    Dim chlr_temp As New Collection(Of ChlrTemp)
                    For Each c In Me.ChillersField

                        Dim t As New ChlrTemp

                        t.co2 = 0

                        t.cap = c.Capacity
                        If Not c.FuelSource Is Nothing Then t.co2 = c.FuelSource.CO2Factor
                        Dim sc As Double = s
                        Dim pt0 As COPPoint = New COPPoint(0, c.EfficiencyProfile.First.Y)
                        Dim pt1 As COPPoint = New COPPoint(100, c.EfficiencyProfile.Last.Y)
                        For Each p As COPPoint In c.EfficiencyProfile
                            If p.X <= sc AndAlso p.X >= pt0.X Then pt0 = p
                            If p.X >= sc AndAlso p.X <= pt1.X Then pt1 = p
                        Next

                        t.eff = Me.LinearInterpolation(pt0.X, pt1.X, pt0.Y, pt1.Y, sc) / 100
                        chlr_temp.Add(t)
                    Next

                    Dim tot_comb As Double = 0
                    Dim tot_co2 As Double = 0

                    For Each t As ChlrTemp In chlr_temp
                        ' Capacity-weighted sum of 1/COP; inverting it and multiplying by 100
                        ' gives the combined COP. For two chillers of 50 with Y 2 each: 0.5 / 0.02
                        ' * 2 = 50, and 1 / 50 * 100 = 2.
                        tot_comb += t.cap / 100 / t.eff
                        ' Capacity share per unit of part load; multiplied by s when stored, this
                        ' gives absolute load times factor over COP.
                        tot_co2 += t.cap / 100 * t.co2 / t.eff
                    Next

                    tot_comb = 1 / tot_comb * 100

                    If s = 1 Then
                        eff_merge.Add(New ProfilePoint(0, tot_comb), vbNullString)
                        co2_merge.Add(New ProfilePoint(0, 0), vbNullString)
                    End If

                    eff_merge.Add(New ProfilePoint(s, tot_comb))

                    co2_merge.Add(New ProfilePoint(s, s * tot_co2))
                Next
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                ' Serial plus: the first chiller modulates and every other one runs only at full
                ' load. Any later chiller larger than the first is cut to the first's capacity,
                ' and this writes that chiller's stored Capacity, not a local copy. That keeps the
                ' remainder left to the first chiller, which is always smaller than the next
                ' chiller, within the first's capacity.
                Dim maxcap As Double = 0
                For Each c As compChillerProfile In ChillersField
                    If c Is ChillersField.First Then
                        maxcap = c.Capacity
                    Else
                        If c.Capacity > maxcap Then c.Capacity = maxcap
                    End If
                Next
                For s As Double = 1 To 100
                    Dim sumcap As Double = 0
                    Dim chlr_temp As New Collection(Of ChlrTemp)
                    ' cx is the load still unassigned. Later chillers, in list order, each take
                    ' their full capacity while it fits; the first one larger than the remainder
                    ' ends the walk, and all further chillers stay off.
                    Dim cx As Double = s
                    For Each c In Me.ChillersField
                        If c IsNot ChillersField.First Then
                            If cx >= c.Capacity Then
                                'chiller runs at full load
                                Dim b2 As New ChlrTemp With {.cap = c.Capacity, .eff = c.EfficiencyProfile.Last.Y / 100}
                                If Not c.FuelSource Is Nothing Then b2.co2 = c.FuelSource.CO2Factor

                                cx -= c.Capacity
                                sumcap += c.Capacity / 100 / (c.EfficiencyProfile.Last.Y / 100)

                                chlr_temp.Add(b2)
                                Continue For
                            Else
                                Exit For
                            End If
                        End If
                    Next

                    ' The lead chiller takes whatever remains. With the first at 40 and two more
                    ' at 30, s = 70 runs both followers full, leaving cx = 10, so the lead runs at
                    ' sc = 10 / 40 * 100 = 25.
                    Dim b As compChillerProfile = ChillersField.First
                    Dim t As New ChlrTemp With {.cap = cx}
                    If Not b.FuelSource Is Nothing Then t.co2 = b.FuelSource.CO2Factor

                    Dim sc As Double = cx / b.Capacity * 100

                    Dim pt0 As COPPoint = New COPPoint(0, b.EfficiencyProfile.First.Y)
                    Dim pt1 As COPPoint = New COPPoint(100, b.EfficiencyProfile.Last.Y)
                    For Each p As COPPoint In b.EfficiencyProfile
                        If p.X <= sc AndAlso p.X >= pt0.X Then pt0 = p
                        If p.X >= sc AndAlso p.X <= pt1.X Then pt1 = p
                    Next
                    ' Clamped after the bracket search, as in the serial case, for a remainder
                    ' above the lead's capacity.
                    If sc > 100 Then sc = 100

                    Dim COP As Double = Me.LinearInterpolation(pt0.X, pt1.X, pt0.Y, pt1.Y, sc) / 100
                    t.eff = COP
                    chlr_temp.Add(t)
                    sumcap += cx / 100 / COP

                    ' Same harmonic-mean form as the serial case: total load over the summed
                    ' load-over-COP terms.
                    Dim COP_tot As Double = s / sumcap
                    If s = 1 Then
                        eff_merge.Add(New ProfilePoint(0, COP_tot), vbNullString)
                        co2_merge.Add(New ProfilePoint(0, 0), vbNullString)
                    End If

                    eff_merge.Add(New ProfilePoint(s, COP_tot))

                    Dim tc As Double = 0
                    For Each t0 As ChlrTemp In chlr_temp
                        ' cap holds absolute load here, not a fraction of s, so the carbon point
                        ' is stored without multiplying by s.
                        tc += t0.cap * t0.co2 / t0.eff
                    Next
                    co2_merge.Add(New ProfilePoint(s, tc))

                Next
        End Select

        ' Scales the carbon curve so its highest point is 1, so only its shape is charted, not
        ' absolute emissions.
        Dim maxy As Double = 0
        For Each p As ProfilePoint In co2_merge
            If p.Y > maxy Then maxy = p.Y
        Next

        For Each p As ProfilePoint In co2_merge
            p.Y /= maxy
        Next

        eff_src.Value = eff_merge
        co2_src.Value = co2_merge
        ' Only the carbon report receives isEfficiency set to False; the efficiency report gets an
        ' empty parameter list.
        Dim pr As New Microsoft.Reporting.WinForms.ReportParameter("isEfficiency", CStr(False))
        Dim commonPRs As New List(Of Microsoft.Reporting.WinForms.ReportParameter)
        Dim cop_pr As New List(Of Microsoft.Reporting.WinForms.ReportParameter)

        cop_pr.Add(pr)

        rptGraph.LocalReport.SetParameters(commonPRs)
        rptCO2.LocalReport.SetParameters(cop_pr)

        ' Both data sources are named ProfilePoint and carry the merged point collections, in load
        ' order with the extra point at 0 first.
        rptGraph.LocalReport.DataSources.Add(eff_src)
        rptGraph.RefreshReport()

        rptCO2.LocalReport.DataSources.Add(co2_src)
        rptCO2.RefreshReport()


    End Sub

    ''' <summary>
    ''' Straight-line interpolation between (x0, y0) and (x1, y1). Exact matches return the end
    ''' value, which also covers x0 = x1 when the load falls on a curve point and both brackets are
    ''' that point. For x0 0, x1 50, y0 2, y1 4 and x 25, the result is (25 * 4 + 25 * 2) / 50 = 3.
    ''' </summary>
    Public Function LinearInterpolation(ByVal x0 As Double, ByVal x1 As Double, ByVal y0 As Double, ByVal y1 As Double, ByVal x As Double) As Double
        Dim y As Double
        If x = x0 Then
            y = y0
        ElseIf x = x1 Then
            y = y1
        Else
            y = ((x - x0) * y1 + (x1 - x) * y0) / (x1 - x0)
        End If
        Return y
    End Function

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' The new profile goes to the end of the list, last in loading order for the serial
        ' strategies.
        Chillers.Add(New compChillerProfile(ParentField, False))
        InitTree()
    End Sub
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        For Each n As TreeNodeAdv In tvwBoilers.SelectedNodes
            ' n.Tag is the ChillerNode and its Tag is the chiller, resolved late-bound under
            ' Option Strict Off.
            Dim b As compChillerProfile = n.Tag.Tag
            Chillers.Remove(b)
        Next
        ' Keeps at least one chiller, which the First lookups in the SerialPlus calculation need.
        If Chillers.Count = 0 Then
            Chillers.Add(New compChillerProfile(ParentField, False))
        End If
        InitTree()
    End Sub
    Private Sub btnCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        For Each n As TreeNodeAdv In tvwBoilers.SelectedNodes
            Dim b As compChillerProfile = n.Tag.Tag
            ' The copy is appended after all existing chillers, not beside its source.
            Chillers.Add(b.Clone(Nothing, Nothing, Nothing, Nothing))
        Next
        InitTree()
    End Sub
    Private Sub btnClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Chillers.Clear()
        ' Clearing leaves one fresh default profile rather than an empty list.
        Chillers.Add(New compChillerProfile(ParentField, False))
        InitTree()
    End Sub
    Private Sub btnMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' List order is the loading order, so moving a chiller changes the serial results.
        ' InitTree discards all nodes, so the moved chiller is reselected by object afterwards.
        If Chillers.Count = 1 OrElse tvwBoilers.SelectedNode Is Nothing Then Exit Sub
        Dim b As compChillerProfile = tvwBoilers.SelectedNode.Tag.Tag
        Dim i = Chillers.IndexOf(b)
        If i - 1 < 0 Then Exit Sub
        Chillers.Remove(b)
        Chillers.Insert(i - 1, b)
        InitTree()
        Me.SelectChiller(b)
    End Sub

    Private Sub btnMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If Chillers.Count = 1 OrElse tvwBoilers.SelectedNode Is Nothing Then Exit Sub
        Dim b As compChillerProfile = tvwBoilers.SelectedNode.Tag.Tag
        Dim i = Chillers.IndexOf(b)
        If i + 1 >= Chillers.Count Then Exit Sub
        Chillers.Remove(b)
        Chillers.Insert(i + 1, b)
        InitTree()
        Me.SelectChiller(b)
    End Sub
    ''' <summary>
    ''' Makes chlr the selected chiller: updates the group caption and selects its row by matching
    ''' each node's chiller reference. It then rebuilds the point tree and the point chart from the
    ''' sorted curve. Point nodes are created anew on each call, so the point setters call this
    ''' again to show the re-sorted curve.
    ''' </summary>
    Private Sub SelectChiller(ByVal chlr As compChillerProfile)

        Me.SelectedChiller = chlr
        grpSelected.Text = String.Format(rm.GetString("FMT_SelectedChiller"), chlr.Name)
        For Each n As TreeNodeAdv In tvwBoilers.Root.Children
            If Not n.Tag.tag Is chlr Then
                Continue For
            End If
            tvwBoilers.SelectedNode = n
            Exit For
        Next

        EffModel.Nodes.Clear()
        Me.rptSelected.LocalReport.DataSources.Clear()

        Dim rptds As New Microsoft.Reporting.WinForms.ReportDataSource("ProfilePoint")
        Dim merge_coll As New Microsoft.VisualBasic.Collection

        If chlr IsNot Nothing Then
            chlr.SortProfile()
            For Each p As COPPoint In chlr.EfficiencyProfile
                EffModel.Nodes.Add(New ChlrEfficiencyNode(p, Me))
                merge_coll.Add(p, vbNullString)
            Next
        End If
        tvwEff.Model = EffModel

        rptds.Value = merge_coll
        Me.rptSelected.LocalReport.DataSources.Add(rptds)
        Me.rptSelected.RefreshReport()

    End Sub

    Private Sub btnEqualCap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEqualCap.Click
        For Each n As Node In ModelField.Nodes
            ' Splits 100 equally; for example, 3 chillers get 33.333... each, and the closing
            ' check rounds the total to three decimals so this still counts as 100.
            CType(n, ChillerNode).Tag.Capacity = 100 / ModelField.Nodes.Count
        Next
        InitTree()
    End Sub
    Private Sub radSerial_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radSerial.CheckedChanged, radParrallel.CheckedChanged, radSerialPlus.CheckedChanged
        ' All three radios share this handler. A switch raises it once for the button being
        ' cleared and once for the one being checked, and only the checked one gets past this
        ' line, so the strategy is written and the charts redrawn once.
        If isInit OrElse Not (CType(sender, RadioButton)).Checked Then Exit Sub
        Select Case True
            Case radSerial.Checked
                ParentField.Sequence = tpdxEnums.BoilerControlStrategy.Serial
            Case radParrallel.Checked
                ParentField.Sequence = tpdxEnums.BoilerControlStrategy.Parallel
            Case radSerialPlus.Checked
                ParentField.Sequence = tpdxEnums.BoilerControlStrategy.SerialPlus
        End Select
        Call InitCombination()
    End Sub
    Private Sub btnNormaliseCap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNormaliseCap.Click
        ' Scales capacities proportionally so they sum to 100; for example, 50 and 30 (total 80)
        ' become 62.5 and 37.5.
        Dim totcap As Double = 0
        For Each n As Node In ModelField.Nodes
            Dim b As compChillerProfile = CType(n, ChillerNode).Tag
            totcap += b.Capacity
        Next
        For Each n As Node In ModelField.Nodes
            Dim b As compChillerProfile = CType(n, ChillerNode).Tag
            b.Capacity = b.Capacity / totcap * 100
        Next
        InitTree()
    End Sub
    ''' <summary>
    ''' Validates every chiller before the form may close and cancels with a message on the first
    ''' failure. Capacity must be above 0, and each point needs a COP above 0 and a part load from 0
    ''' to 100, with no two points at the same part load.
    ''' </summary>
    Private Sub frmBoilerEditor_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        For Each n As Node In ModelField.Nodes
            Dim c As compChillerProfile = CType(n, ChillerNode).Tag
            If c.Capacity <= 0 Then
                MsgBox(rm.GetString("LBL_ChillerCapacityMustBeGreaterThan0"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                e.Cancel = True
                Exit Sub
            End If
            For Each p As COPPoint In c.EfficiencyProfile
                If p.Y <= 0 Then
                    MsgBox(rm.GetString("LBL_COPMustBeGreaterThan0"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
                If p.X < 0 Then
                    MsgBox(rm.GetString("LBL_PartLoadMustBeNoLessThan0"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
                If p.X > 100 Then
                    MsgBox(rm.GetString("LBL_PartLoadMustBeNoGreaterThan100"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
            Next

            ' Duplicates are found by comparing neighbours, which relies on the curve having been
            ' sorted in InitCombination; -1 cannot equal any X that passed the range check above.
            Dim ppx As Double = -1
            ' Then cycle through it again and check for two efficiencies at the same part load.
            For Each p As COPPoint In c.EfficiencyProfile
                If p.X = ppx Then
                    MsgBox(rm.GetString("LBL_CannotHaveTwoPointsAtTheSamePartLoad"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                Else
                    ppx = p.X
                End If
            Next
        Next

        Dim totcap As Double = 0
        For Each n As Node In ModelField.Nodes
            Dim b As compChillerProfile = CType(n, ChillerNode).Tag
            totcap += b.Capacity
        Next

        ' Rounding to three decimals through Decimal absorbs floating-point drift, such as a sum
        ' of thirds landing just below 100.
        Dim capcheck As New Decimal(totcap)
        capcheck = Decimal.Round(capcheck, 3)


        If Decimal.ToDouble(capcheck) <> 100 Then
            ' Declining keeps the dialog open; accepting rescales each capacity by 100 over the
            ' total.
            If MsgBox(rm.GetString("STR_TotalCapacityIsNot100PCAutoNormaliseCapacities"), MsgBoxStyle.YesNo, rm.GetString("LBL_Error")) = MsgBoxResult.Yes Then
                For Each n As Node In ModelField.Nodes
                    Dim b As compChillerProfile = CType(n, ChillerNode).Tag
                    b.Capacity = b.Capacity / totcap * 100
                Next
            Else
                e.Cancel = True
            End If
        End If


        ' Pads each curve to span 0 to 100 by copying its end values to new end points, matching
        ' how InitCombination extends curves flat beyond their ends.
        For Each b As compChillerProfile In Chillers
            If b.EfficiencyProfile.First.X <= 0 Then
            Else
                Dim oy As Double = b.EfficiencyProfile.First.Y
                b.EfficiencyProfile.Insert(0, New COPPoint(0, oy))
            End If
            If b.EfficiencyProfile.Last.X >= 100 Then
            Else
                Dim oy As Double = b.EfficiencyProfile.Last.Y
                b.EfficiencyProfile.Add(New COPPoint(100, oy))
            End If
        Next

    End Sub

    ''' <summary>
    ''' One handler gives each toolbar button its tooltip, chosen by which button raised the event.
    ''' </summary>
    Private Sub btnAdd_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.MouseHover, btnCopy.MouseHover, btnRemove.MouseHover, btnClear.MouseHover, btnMoveUp.MouseHover, btnMoveDown.MouseHover, btnEqualCap.MouseHover, btnNormaliseCap.MouseHover, btnPtAdd.MouseHover, btnPtDel.MouseHover, btnPtClear.MouseHover
        Dim sTip As String = ""
        Select Case True
            Case sender Is btnAdd
                sTip = rm.GetString("LBL_AddAChillerProfile")
            Case sender Is btnClear
                sTip = rm.GetString("LBL_ClearProfiles")
            Case sender Is btnCopy
                sTip = rm.GetString("LBL_DuplicateProfile")
            Case sender Is btnEqualCap
                sTip = rm.GetString("LBL_EqualiseCapacities")
            Case sender Is btnMoveDown
                sTip = rm.GetString("LBL_MoveProfileDown")
            Case sender Is btnMoveUp
                sTip = rm.GetString("LBL_MoveProfileUp")
            Case sender Is btnNormaliseCap
                sTip = rm.GetString("LBL_NormaliseCapacities")
            Case sender Is btnRemove
                sTip = rm.GetString("LBL_RemoveProfile")
            Case sender Is btnPtAdd
                sTip = rm.GetString("LBL_AddEfficiencyPoint")
            Case sender Is btnPtDel
                sTip = rm.GetString("LBL_DeleteEfficiencyPoint")
            Case sender Is btnPtClear
                sTip = rm.GetString("LBL_ClearEfficiencyPoints")
        End Select
        ttBoilerEditor.Show(sTip, sender)
    End Sub

    ''' <summary>
    ''' Dropdown entry that displays its text and carries the fuel source object; the FuelSource
    ''' setter reads the source's GUID from tag.
    ''' </summary>
    Private Class ListItem
        Public txt As String
        Public tag As Object
        Public Sub New(ByVal _txt As String, ByVal _tag As Object)
            txt = _txt
            tag = _tag
        End Sub
        Public Overrides Function ToString() As String
            Return txt
        End Function
    End Class

    ''' <summary>
    ''' One chiller's contribution at one load step. eff is the interpolated COP scaled by 1/100,
    ''' and co2 is its fuel's factor or 0. cap is a fraction of the load in the serial case, the
    ''' capacity share in the parallel case and the absolute load in serial plus.
    ''' </summary>
    Private Class ChlrTemp
        Public eff As Double
        Public cap As Double
        Public co2 As Double
    End Class

#End Region

    ''' <summary>
    ''' The Tag of the selected tree node is the ChillerNode built in InitTree.
    ''' </summary>
    Private Sub tvwBoilers_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwBoilers.SelectionChanged
        If Not tvwBoilers.SelectedNode Is Nothing Then
            Dim n As ChillerNode = tvwBoilers.SelectedNode.Tag
            SelectChiller(n.Chiller)
        Else
            Me.SelectedChiller = Nothing
        End If
        ' SelectedChiller is cleared when the selection empties, so the point group is then
        ' disabled.
        If Me.SelectedChiller Is Nothing Then
            grpSelected.Enabled = False
        Else
            grpSelected.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a point at part load 100 with Y 2; sorting places it at the end of the curve.
    ''' </summary>
    Private Sub btnPtAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPtAdd.Click
        If Not Me.SelectedChiller Is Nothing Then
            SelectedChiller.EfficiencyProfile.Add(New COPPoint(100, 2))
            SelectedChiller.SortProfile()
            SelectChiller(SelectedChiller)
            Call InitCombination()
        End If
    End Sub

    Private Sub btnPtDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPtDel.Click
        If Not SelectedChiller Is Nothing Then
            If Not tvwEff.SelectedNode Is Nothing Then
                ' At least one point must remain, because every calculation reads the curve's
                ' First and Last.
                If tvwEff.ItemCount = 1 Then
                    MsgBox(rm.GetString("LBL_YouMayNotDeleteTheLastEfficiencyItem"), , rm.GetString("LBL_Error"))
                    Call InitCombination()
                    Exit Sub
                End If
                ' Removes the point by object, using the point that the selected node wraps.
                Dim n As EfficiencyNode = tvwEff.SelectedNode.Tag
                SelectedChiller.EfficiencyProfile.Remove(n.ThePoint)
                SelectChiller(SelectedChiller)
                Call InitCombination()
            End If
        End If
    End Sub

    Private Sub btnPtClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPtClear.Click
        If Not SelectedChiller Is Nothing Then
            SelectedChiller.EfficiencyProfile.Clear()
            ' Resets the curve to a flat Y of 2 from 0 to 100.
            SelectedChiller.EfficiencyProfile.Add(New COPPoint(0, 2))
            SelectedChiller.EfficiencyProfile.Add(New COPPoint(100, 2))
            SelectedChiller.SortProfile()
            SelectChiller(SelectedChiller)
            Call InitCombination()
        End If
    End Sub


    ''' <summary>
    ''' Redraws both the selected chiller's curve and the combined charts.
    ''' </summary>
    Private Sub btnChartRef_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Call SelectChiller(Me.SelectedChiller)
        Call InitCombination()
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Closing raises FormClosing, whose checks may cancel it and keep the dialog open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Row of the chiller tree whose Tag holds the chiller. Its setters write into that chiller and
    ''' then redraw the form's charts through frm.
    ''' </summary>
    Private Class ChillerNode
        Inherits Node
        Dim frm As frmChillerProfileEditor

        Public Sub New(ByVal chlr As compChillerProfile, ByVal img As Image, ByVal par As frmChillerProfileEditor)
            Me.Tag = chlr
            Me.Text = chlr.Name
            Me.Image = img
            frm = par
        End Sub
        Public ReadOnly Property Chiller() As compChillerProfile
            Get
                Return Me.Tag
            End Get
        End Property

        Public Property [Name]() As String
            Get
                Dim ret As String = ""
                If Me.Chiller IsNot Nothing Then
                    ret = Me.Chiller.Name
                End If
                Return ret
            End Get
            Set(ByVal value As String)
                If Me.Chiller Is Nothing Then Exit Property
                Me.Chiller.Name = value
            End Set
        End Property

        ''' <summary>
        ''' Shown as text: in UKBRStudio, the label of the fuel type; otherwise, the fuel source's
        ''' own name; and the Unassigned label when no fuel is set.
        ''' </summary>
        Public Property FuelSource() As Object
            Get
                Dim txt As String = ""

                Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
                If Me.Chiller.FuelSource Is Nothing Then
                    txt = rm.GetString("LBL_Unassigned")
                Else
                    If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                        Select Case Me.Chiller.FuelSource.Type
                            Case tpdxEnums.FuelType.Biomass
                                txt = rm.GetString("LBL_Biomass")
                            Case tpdxEnums.FuelType.Biogas
                                txt = rm.GetString("LBL_Biogas")
                            Case tpdxEnums.FuelType.WasteHeat
                                txt = rm.GetString("LBL_WasteHeat")
                            Case tpdxEnums.FuelType.NaturalGas
                                txt = rm.GetString("LBL_NaturalGas")
                            Case tpdxEnums.FuelType.LPG
                                txt = rm.GetString("LBL_LPG")
                            Case tpdxEnums.FuelType.FuelOil
                                txt = rm.GetString("LBL_FuelOil")
                            Case tpdxEnums.FuelType.Anthracite
                                txt = rm.GetString("LBL_Anthracite")
                            Case tpdxEnums.FuelType.MineralWood
                                txt = rm.GetString("LBL_DualFuelAppliancesMineralAndWood")
                            Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                                txt = rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                            Case tpdxEnums.FuelType.Coal
                                txt = rm.GetString("LBL_Coal")
                            Case tpdxEnums.FuelType.GridSuppliedElectricity
                                txt = rm.GetString("LBL_GridSuppliedElectricity")
                            Case tpdxEnums.FuelType.GridDisplacedElectricity
                                txt = rm.GetString("LBL_GridDisplacedElectricity")
                            Case tpdxEnums.FuelType.DistrictHeating
                                txt = rm.GetString("LBL_DistrictHeating")
                            Case Else
                                txt = rm.GetString("LBL_Custom")
                        End Select
                    Else
                        txt = Me.Chiller.FuelSource.Name
                    End If
                End If

                Return txt
            End Get
            Set(ByVal value As Object)
                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    ' Typed text is matched case-insensitively as a prefix of each localized fuel
                    ' label, in the order listed. The first label that starts with it wins, and no
                    ' match leaves Unassigned, which clears the fuel source.
                    value = value.ToLower

                    Dim fst As tpdxEnums.FuelType = tpdxEnums.FuelType.Unassigned
                    Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager
                    Select Case True
                        Case rm.GetString("LBL_Biomass").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.Biomass
                        Case rm.GetString("LBL_Biogas").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.Biogas
                        Case rm.GetString("LBL_WasteHeat").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.WasteHeat
                        Case rm.GetString("LBL_NaturalGas").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.NaturalGas
                        Case rm.GetString("LBL_LPG").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.LPG
                        Case rm.GetString("LBL_FuelOil").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.FuelOil
                        Case rm.GetString("LBL_Anthracite").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.Anthracite
                        Case rm.GetString("LBL_DualFuelAppliancesMineralAndWood").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.MineralWood
                        Case rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.ManufacturedSmokelessFuel
                        Case rm.GetString("LBL_Coal").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.Coal
                        Case rm.GetString("LBL_GridSuppliedElectricity").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.GridSuppliedElectricity
                        Case rm.GetString("LBL_GridDisplacedElectricity").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.GridDisplacedElectricity
                        Case rm.GetString("LBL_DistrictHeating").ToLower.StartsWith(value)
                            fst = tpdxEnums.FuelType.DistrictHeating

                    End Select

                    SetFuelType(fst)
                    Exit Property
                End If

                ' For other clients, the value is either the plain string entry, meaning no fuel,
                ' or a ListItem carrying a fuel source; a Nothing value changes nothing.
                If value Is Nothing Then
                Else
                    If value.GetType Is GetType(String) Then
                        Me.Chiller.FuelSource = Nothing
                    Else
                        Dim li As ListItem = CType(value, ListItem)
                        Dim f As FuelSource = Nothing
                        ' Reuses the project's fuel source with the same GUID. Otherwise it wraps
                        ' the picked source in a new CustomFuelSource and registers it in the
                        ' plantroom, so later picks of that source find and share the same object.
                        For Each g As FuelSource In tpdxGlobals.TheProject.Plantroom.FuelSources
                            If g.GUID = li.tag.GUID Then
                                f = g
                                Exit For
                            End If
                        Next

                        If f Is Nothing Then
                            f = New CustomFuelSource(CType(li.tag, TPD.FuelSource))
                            tpdxGlobals.TheProject.Plantroom.FuelSources.Add(f)
                        End If

                        Me.Chiller.FuelSource = f
                    End If
                    ' Redraws so the carbon chart can appear once every chiller has a fuel.
                    frm.SelectChiller(frm.SelectedChiller)
                    frm.InitCombination()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Text of the fuel's CO2 factor in brackets, or a dash when no fuel is set.
        ''' </summary>
        Public ReadOnly Property Carbon() As String
            Get
                Dim co2 As String
                If Me.Chiller.FuelSource Is Nothing Then
                    co2 = "-"
                Else
                    co2 = "(" & Me.Chiller.FuelSource.CO2Factor.ToString & ")"
                End If
                Return co2
            End Get
        End Property

        ''' <summary>
        ''' Assigns a fuel source of the given type, sharing the first one of that type already in
        ''' the plantroom or creating and adding a new one; Unassigned sets Nothing.
        ''' </summary>
        Private Sub SetFuelType(ByVal type As tpdxEnums.FuelType)
            Dim b As FuelSource = Nothing
            If type = tpdxEnums.FuelType.Unassigned Then
            Else
                ' Try to find an existing one.
                For Each bb As FuelSource In tpdxGlobals.TheProject.Plantroom.FuelSources
                    If bb.Type = type Then
                        b = bb
                        Exit For
                    End If
                Next
                ' If we didn't find one then create a new one.
                If b Is Nothing Then
                    b = New FuelSource(type)
                    tpdxGlobals.TheProject.Plantroom.FuelSources.Add(b)
                End If
            End If
            Me.Chiller.FuelSource = b
            frm.SelectChiller(frm.SelectedChiller)
            frm.InitCombination()
        End Sub

        Public Property Capacity() As String
            Get
                Dim cap As Double = 0
                If Me.Chiller IsNot Nothing Then
                    cap = Me.Chiller.Capacity
                End If
                Return cap.ToString
            End Get
            Set(ByVal value As String)
                ' TryParse writes into Capacity through a temporary that is copied back after the
                ' call, so text that does not parse sets capacity to 0, which the closing check
                ' then rejects.
                Double.TryParse(value, Me.Chiller.Capacity)
                frm.InitCombination()
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Editable point row for the selected chiller's curve, holding the form so each edit can
    ''' redraw it.
    ''' </summary>
    Public Class ChlrEfficiencyNode
        Inherits EfficiencyNode
        Dim frm As frmChillerProfileEditor

        Public Sub New(ByVal pt As ProfilePoint, ByVal par As frmChillerProfileEditor)
            MyBase.New(pt)
            frm = par
        End Sub

        Public Overrides Property X() As String
            Get
                Return Me.xField.ToString
            End Get
            Set(ByVal value As String)
                Dim newdbl As Double = 0
                ' Only numeric text is stored, in both the wrapped point and the displayed field.
                ' The charts are redrawn either way, and SelectChiller re-sorts the curve and
                ' replaces this node.
                If Double.TryParse(value, newdbl) Then
                    Me.effPointField.X = value
                    Me.xField = value
                End If
                frm.SelectChiller(frm.SelectedChiller)
                frm.InitCombination()
            End Set
        End Property

        Public Overrides Property Y() As String
            Get
                Return Me.yField.ToString
            End Get
            Set(ByVal value As String)
                Dim newdbl As Double = 0
                ' Same as X, for the COP value of the point.
                If Double.TryParse(value, newdbl) Then
                    Me.effPointField.Y = value
                    Me.yField = value
                End If
                frm.SelectChiller(frm.SelectedChiller)
                frm.InitCombination()
            End Set
        End Property
    End Class

End Class
