' Edits a list of boiler profiles that share one parent compBoiler and charts how the set performs
' together. A grid of BoilerNode rows edits each profile's name, heat-pump flag, fuel source and
' capacity. A second grid of BlrEfficiencyNode rows edits the selected profile's part-load
' efficiency points. Both kinds of row write straight into the profile objects and call back into
' SelectBoiler and InitCombination, so the charts follow every edit. InitCombination steps the
' total load from 1 to 100 percent under the parent's control strategy, builds a combined
' efficiency curve and a carbon curve, and binds them to two report viewers. Closing the form
' validates the profiles, offers to normalise capacities, and pads each profile out to 0 and 100
' percent part load.
Imports System.Collections.ObjectModel
Imports System.Globalization
Imports System.Resources
Imports System.Threading
Imports EDSL.Controls
Imports Microsoft.Reporting.WinForms

Public Class frmBoilerEditor
    ''' <summary>
    ''' Source of every localized caption, header, dropdown label and message box text on the form.
    ''' </summary>
    Dim rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Dropdown entry that shows txt through ToString and carries a fuel source in tag. The
    ''' FuelSource setter uses the tag to find or create the project's matching fuel by GUID.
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

    ''' <summary>
    ''' Working values for one boiler at one load step. eff is a fraction (efficiency percent / 100)
    ''' and co2 is the fuel's CO2Factor, or 0 with no fuel. cap means different things per strategy:
    ''' Serial stores the boiler's share of the current load, Parallel stores its percent of total
    ''' capacity, and SerialPlus stores the load points it carries.
    ''' </summary>
    Private Class BlrTemp
        Public eff As Double
        Public cap As Double
        Public co2 As Double
    End Class

    ''' <summary>
    ''' One row of the boiler grid, bound to a compBoilerProfile held in Tag. Its properties are the
    ''' grid columns, and setters write through to the profile.
    ''' </summary>
    Private Class BoilerNode
        Inherits Tree.Node
        ''' <summary>
        ''' Owning form, used to redraw the selected profile and recompute the combined charts after
        ''' an edit.
        ''' </summary>
        Dim frm As frmBoilerEditor

        Public Sub New(blr As compBoilerProfile, img As Image, par As frmBoilerEditor)
            MyBase.New

            Tag = blr
            Text = blr.Name
            Image = img
            frm = par
        End Sub

        ''' <summary>
        ''' The profile stored in Tag. SelectBoiler and the click handlers reach the same object
        ''' through TreeNodeAdv.Tag.Tag.
        ''' </summary>
        Public ReadOnly Property Boiler() As compBoilerProfile
            Get
                Return Tag
            End Get
        End Property

        ''' <summary>
        ''' Shows an empty name when no profile is bound, and ignores writes in that case.
        ''' </summary>
        Public Property Name() As String
            Get
                Dim e As String = ""
                If Boiler IsNot Nothing Then e = Boiler.Name
                Return e
            End Get
            Set(value As String)
                If Boiler IsNot Nothing Then
                    Boiler.Name = value
                End If
            End Set
        End Property

        Public Property FuelSource() As Object
            Get
                ' For UKBRStudio, the cell shows a localized label chosen from the fuel type, and
                ' any unlisted type shows as Custom. For other clients it shows the fuel source's
                ' own name.
                Dim txt = ""
                Dim rm As ResourceManager = My.Resources.ResourceManager

                ' A profile with no fuel reads as Unassigned. InitCombination also treats such a
                ' profile as blocking the carbon chart.
                If Boiler.FuelSource Is Nothing Then
                    txt = rm.GetString("LBL_Unassigned")
                    Return txt
                End If

                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    Select Case Boiler.FuelSource.Type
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
                    txt = Boiler.FuelSource.Name
                End If

                Return txt
            End Get
            Set(value As Object)
                ' For UKBRStudio, the cell takes typed or picked text and matches it
                ' case-insensitively as a prefix of each label in turn. For example, "bio" becomes
                ' Biomass, because Select Case True takes the first true case, so Biomass wins
                ' over Biogas.
                If tpdxGlobals.LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio Then
                    value = value.ToLower
                    Dim type As tpdxEnums.FuelType = tpdxEnums.FuelType.Unassigned
                    Dim rm As ResourceManager = My.Resources.ResourceManager
                    ' Text that prefixes none of these labels, such as the Unassigned entry,
                    ' leaves type at Unassigned. SetFuelType then clears the profile's fuel.
                    Select Case True
                        Case rm.GetString("LBL_Biomass").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.Biomass
                        Case rm.GetString("LBL_Biogas").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.Biogas
                        Case rm.GetString("LBL_WasteHeat").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.WasteHeat
                        Case rm.GetString("LBL_NaturalGas").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.NaturalGas
                        Case rm.GetString("LBL_LPG").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.LPG
                        Case rm.GetString("LBL_FuelOil").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.FuelOil
                        Case rm.GetString("LBL_Anthracite").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.Anthracite
                        Case rm.GetString("LBL_DualFuelAppliancesMineralAndWood").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.MineralWood
                        Case rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.ManufacturedSmokelessFuel
                        Case rm.GetString("LBL_Coal").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.Coal
                        Case rm.GetString("LBL_GridSuppliedElectricity").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.GridSuppliedElectricity
                        Case rm.GetString("LBL_GridDisplacedElectricity").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.GridDisplacedElectricity
                        Case rm.GetString("LBL_DistrictHeating").ToLower.StartsWith(value)
                            type = tpdxEnums.FuelType.DistrictHeating
                    End Select
                    SetFuelType(type)
                Else
                    ' For other clients, the dropdown holds a plain string for "unassigned" and
                    ' ListItem entries for custom fuels. Any string value therefore clears the
                    ' fuel, and only a ListItem assigns one.
                    If value IsNot Nothing Then
                        If value.GetType Is GetType(String) Then
                            ' Type txt into node control
                            Boiler.FuelSource = Nothing
                        Else
                            ' Item selected from drop down
                            Dim li As ListItem = value
                            Dim cUse As FuelSource = Nothing
                            ' Fuels are shared across the plantroom by GUID, so picking the same
                            ' preset for several boilers reuses a single project fuel source.
                            For Each fs As FuelSource In tpdxGlobals.TheProject.Plantroom.FuelSources
                                If fs.GUID = li.tag.GUID Then
                                    cUse = fs
                                    Exit For
                                End If
                            Next
                            ' The first use of a preset copies it into a CustomFuelSource and
                            ' registers it in the plantroom, so later picks find it in the loop
                            ' above.
                            If cUse Is Nothing Then
                                ' No match found, create new custom fuel from preset
                                cUse = New CustomFuelSource(li.tag)
                                tpdxGlobals.TheProject.Plantroom.FuelSources.Add(cUse)
                            End If

                            Boiler.FuelSource = cUse
                        End If
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Passes straight through to the profile's IsHeatPump flag, with no recalculation.
        ''' </summary>
        Public Property HeatPump() As Boolean
            Get
                Return Boiler.IsHeatPump
            End Get
            Set(value As Boolean)
                Boiler.IsHeatPump = value
            End Set
        End Property

        ''' <summary>
        ''' Shows the fuel's CO2 factor in brackets, or "-" when no fuel is assigned.
        ''' </summary>
        Public ReadOnly Property Carbon() As String
            Get
                Dim s As String
                If Boiler.FuelSource Is Nothing Then
                    s = "-"
                Else
                    s = "(" & Boiler.FuelSource.CO2Factor.ToString & ")"
                End If
                Return s
            End Get
        End Property

        ''' <summary>
        ''' Resolves a fuel type to one shared FuelSource per type in the plantroom. It reuses the
        ''' first source of that type, or creates and registers a new one. Unassigned leaves cUse as
        ''' Nothing, so the profile loses its fuel.
        ''' </summary>
        Private Sub SetFuelType(ByVal type As tpdxEnums.FuelType)
            Dim cUse As FuelSource = Nothing
            If type <> tpdxEnums.FuelType.Unassigned Then
                ' Check for a match within the project already
                For Each f As FuelSource In tpdxGlobals.TheProject.Plantroom.FuelSources
                    If f.Type = type Then
                        cUse = f
                        Exit For
                    End If
                Next
                ' No match found, create new fuel
                If cUse Is Nothing Then
                    cUse = New FuelSource(type)
                    tpdxGlobals.TheProject.Plantroom.FuelSources.Add(cUse)
                End If
            End If

            Boiler.FuelSource = cUse

            ' Redraws the selected profile and recomputes the combined charts, because a fuel
            ' change can switch the carbon chart on or off.
            frm.SelectBoiler(frm.SelectedBoiler)
            frm.InitCombination()
        End Sub

        ''' <summary>
        ''' Capacity is a percentage of the total plant. FormClosing expects the values to sum to
        ''' 100 and offers to normalise them when they do not.
        ''' </summary>
        Public Property Capacity() As String
            Get
                Dim d As Double = 0
                If Boiler IsNot Nothing Then d = Boiler.Capacity
                Return d.ToString
            End Get
            Set(value As String)
                ' Passing the property ByRef writes TryParse's result back into it. Unparsable
                ' text therefore sets the capacity to 0, which FormClosing later rejects.
                Double.TryParse(value, Boiler.Capacity)
                frm.SelectBoiler(frm.SelectedBoiler)
                frm.InitCombination()
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Row of the efficiency grid for one ProfilePoint of the selected boiler. Its setters also
    ''' refresh the form's charts.
    ''' </summary>
    Public Class BlrEfficiencyNode
        Inherits EfficiencyNode
        Dim frm As frmBoilerEditor

        Public Sub New(ByVal pt As ProfilePoint, par As frmBoilerEditor)
            MyBase.New(pt)
            frm = par
        End Sub

        ''' <summary>
        ''' Part-load column. Only text that parses as a number updates both the point and the
        ''' cached field. The charts are recomputed whether or not the parse succeeds.
        ''' </summary>
        Public Overrides Property X() As String
            Get
                Return xField.ToString
            End Get
            Set(value As String)
                Dim d As Double
                If Double.TryParse(value, d) Then
                    effPointField.X = value
                    xField = value
                End If
                frm.SelectBoiler(frm.SelectedBoiler)
                frm.InitCombination()
            End Set
        End Property

        ''' <summary>
        ''' Efficiency column, with the same parse-then-refresh rule as X.
        ''' </summary>
        Public Overrides Property Y() As String
            Get
                Return yField.ToString
            End Get
            Set(value As String)
                Dim d As Double
                If Double.TryParse(value, d) Then
                    effPointField.Y = value
                    yField = value
                End If
                frm.SelectBoiler(frm.SelectedBoiler)
                frm.InitCombination()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The compBoiler that owns every edited profile. Its ControlStrategy picks the combination
    ''' method and is changed by the radio buttons.
    ''' </summary>
    Dim ParentField As compBoiler

    ''' <summary>
    ''' The caller's collection, edited in place. Adds, removals, copies and reorders here are what
    ''' the caller sees after the form closes.
    ''' </summary>
    Dim BoilersField As Collection(Of compBoilerProfile)
    Private ReadOnly Property Boilers() As Collection(Of compBoilerProfile)
        Get
            Return BoilersField
        End Get
    End Property

    ''' <summary>
    ''' Model behind tvwBoilers. InitTree rebuilds it from Boilers, and the capacity buttons and
    ''' FormClosing walk its nodes.
    ''' </summary>
    Dim ModelField As New EDSL.Controls.Tree.TreeModel
    ''' <summary>
    ''' True only while the constructor sets the initial radio button. This keeps
    ''' radSerial_CheckedChanged from writing the strategy back and recalculating before the tree
    ''' exists.
    ''' </summary>
    Private isInit As Boolean


    ''' <summary>
    ''' Takes the boilers to edit. At least one profile is needed, because the shared parent is read
    ''' from the first one.
    ''' </summary>
    Public Sub New(ByVal blrs As Collection(Of compBoilerProfile))
        ' The UI culture must be set before InitializeComponent and the GetString calls, so the
        ' resources load in the project's language.
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)

        ' This call is required by the designer.
        InitializeComponent()

        grpIndividual.Text = rm.GetString("LBL_BoilerSetup")

        tcName.Header = rm.GetString("LBL_BoilerName")
        tcHeatPump.Header = rm.GetString("LBL_HeatPump")
        tcFuel.Header = rm.GetString("LBL_FuelSource")
        tcCap.Header = rm.GetString("LBL_PCOfTotalCap")

        ' These labels match the ones the FuelSource setter tests against, so picking any entry
        ' maps back to a fuel type.
        nodFuel.DropDownItems.Clear()
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Unassigned"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Biomass"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Biogas"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_WasteHeat"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_NaturalGas"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_LPG"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_FuelOil"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Anthracite"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_DualFuelAppliancesMineralAndWood"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_Coal"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_GridSuppliedElectricity"))
        nodFuel.DropDownItems.Add(rm.GetString("LBL_DistrictHeating"))

        lblStrategy.Text = rm.GetString("LBL_ControlStrategy")
        radSerial.Text = rm.GetString("LBL_SerialStandard")
        radParrallel.Text = rm.GetString("LBL_ParallelStandard")
        radSerialPlus.Text = rm.GetString("LBL_StagedOnlyFirstUnitRunsAtPartLoad")

        tpEff.Text = rm.GetString("LBL_Efficiency")
        lblInfo.Text = rm.GetString("STR_TheAboveGraphShowsTheCombinedEfficiencyBoilers")
        tpCO2.Text = rm.GetString("LBL_Carbon")
        lblCarbon.Text = rm.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsBoilers")

        grpSelected.Text = rm.GetString("LBL_SelectedBoilerNone")

        tcPL.Header = rm.GetString("LBL_PartLoadPC")
        tcEff.Header = rm.GetString("LBL_EfficiencyPC")

        btnOK.Text = rm.GetString("LBL_OK")

        Me.Text = rm.GetString("LBL_BoilerEditor")

        Me.Refresh()

        ' Suppresses the strategy radio handler while the initial check is applied below.
        isInit = True

        ParentField = blrs(0).Parent
        BoilersField = blrs
        ' Shows the parent's current strategy. Any other value leaves all three radio buttons
        ' unchecked.
        Select Case ParentField.ControlStrategy
            Case tpdxEnums.BoilerControlStrategy.Serial
                radSerial.Checked = True
            Case tpdxEnums.BoilerControlStrategy.Parallel
                radParrallel.Checked = True
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                radSerialPlus.Checked = True
        End Select

        ' Builds the boiler rows and the combined charts. The strategy must be read from
        ' ParentField first, because InitCombination branches on it.
        InitTree()

        ' For other clients, the fuel list is rebuilt from the global custom fuel sources. Each
        ' entry becomes a ListItem, so the FuelSource setter can match it by GUID.
        If tpdxGlobals.LaunchClient <> tpdxEnums.LaunchClientType.UKBRStudio Then
            nodFuel.DropDownItems.Clear()
            nodFuel.DropDownItems.Add(rm.GetString("LBL_UnassignedNoGaps"))
            For Each fs As TPD.FuelSource In tpdxGlobals.CustomFuelSources
                nodFuel.DropDownItems.Add(New ListItem(fs.Name, fs))
            Next
        End If

        isInit = False
    End Sub

    ''' <summary>
    ''' Rebuilds every boiler row from the Boilers collection and recomputes the charts. Every
    ''' handler that changes the list or the capacities ends here, so the grid and charts always
    ''' reflect the collection.
    ''' </summary>
    Private Sub InitTree()
        ModelField.Nodes.Clear()
        For Each blr As compBoilerProfile In Boilers
            Dim btn As New BoilerNode(blr, imgs.Images("blr"), Me)
            ModelField.Nodes.Add(btn)
        Next
        tvwBoilers.Model = ModelField
        tvwBoilers.Refresh()

        InitCombination()
    End Sub

    ''' <summary>
    ''' Recomputes the combined efficiency and carbon curves for the whole set, at every integer
    ''' total load from 1 to 100 percent, under the parent's control strategy. Each profile must
    ''' hold at least one efficiency point, because First and Last are read from it.
    ''' </summary>
    Private Sub InitCombination()
        ' Sort profiles for combination
        Dim profinc As Boolean = True
        ' Each profile is sorted before the neighbour search below, which treats First and Last as
        ' the lowest and highest part loads.
        For Each prof As compBoilerProfile In Boilers
            prof.SortProfile()
            If prof.FuelSource Is Nothing Then profinc = False
        Next

        ' Carbon needs a fuel factor for every boiler. If any profile lacks a fuel, the carbon
        ' chart is hidden and an explanation is shown instead.
        If Not profinc Then
            rptCO2.Visible = False
            Me.lblCarbon.Text = Me.rm.GetString("STR_CarbonEmissionsCannotBeCalculatedBoilersNoFuelSource")
        Else
            rptCO2.Visible = True
            Me.lblCarbon.Text = Me.rm.GetString("STR_TheAboveGraphShowsTheCombinedCarbonEmissionsBoilers")
        End If

        ' Calculate combination
        rptGraph.LocalReport.DataSources.Clear()
        Dim rdEff As New ReportDataSource("ProfilePoint")
        Dim rdCO2 As New ReportDataSource("ProfilePoint")
        ' Each collection gets 101 ProfilePoints: an extra point at load 0 on the first step, then
        ' one point per load from 1 to 100.
        Dim colEff As New Collection
        Dim colCO2 As New Collection

        rptGraph.LocalReport.DataSources.Clear()
        rptCO2.LocalReport.DataSources.Clear()

        Select Case ParentField.ControlStrategy
            Case tpdxEnums.BoilerControlStrategy.Serial
                ' Serial strategy: boilers fire in list order, and each takes load only after the
                ' ones before it are full. DCap is the cumulative capacity of the boilers already
                ' passed, and PartLoad sums fuel input as load / efficiency.
                For Bld As Double = 1 To 100
                    Dim PartLoad As Double = 0
                    Dim DCap As Double = 0

                    ' Create a set of adjusted boilers and efficiencies for this total part load
                    Dim Bs As New Collection(Of BlrTemp)
                    ' Iterate across boilers
                    For Each Bir As compBoilerProfile In BoilersField
                        Dim bT As New BlrTemp
                        bT.co2 = 0
                        Dim AtB As Double = DCap
                        Dim BtA As Double = DCap + Bir.Capacity
                        ' PL is this boiler's own part load in percent. For capacities 60 and 40
                        ' at a load of 70, the first boiler gets PL = 70 / 60 * 100 ≈ 116.7
                        ' (capped to 100 below), and the second gets (70 - 60) / 40 * 100 = 25.
                        Dim PL As Double = (Bld - AtB) / (BtA - AtB) * 100

                        ' The seeds extend the profile flat beyond its ends. The loop then narrows
                        ' e0 to the highest point at or below PL, and e1 to the lowest point at or
                        ' above PL.
                        Dim e0 As New EfficiencyPoint(0, Bir.EfficiencyProfile.First.Y)
                        Dim e1 As New EfficiencyPoint(100, Bir.EfficiencyProfile.Last.Y)
                        ' Iterate through efficiency profile, grabbing values adjacent to PL
                        For Each eff As EfficiencyPoint In Bir.EfficiencyProfile
                            If eff.X <= PL Then
                                If eff.X >= e0.X Then e0 = eff
                            End If
                            If eff.X >= PL Then
                                If eff.X <= e1.X Then e1 = eff
                            End If
                        Next

                        If PL > 100 Then PL = 100
                        ' Efficiency is converted from percent to a fraction. When PL lands
                        ' exactly on a point, e0 and e1 are the same point, and
                        ' LinearInterpolation's equality checks return its Y without dividing by
                        ' zero.
                        Dim EffB As Double = LinearInterpolation(e0.X, e1.X, e0.Y, e1.Y, PL) / 100
                        Dim AtR As Double = BtA
                        If AtR > Bld Then AtR = Bld

                        ' Adds this boiler's fuel input for the load it actually covers. With both
                        ' boilers at 90 percent and a load of 70, this sums to 60 / 100 / 0.9 + 10
                        ' / 100 / 0.9, giving TotEff = 70 / (0.7 / 0.9) = 90.
                        PartLoad += (AtR - DCap) / 100 / EffB

                        bT.eff = EffB
                        If Bir.FuelSource IsNot Nothing Then bT.co2 = Bir.FuelSource.CO2Factor

                        ' cap stores the boiler's share of the current load, such as 60/70 and
                        ' 10/70 in the example above. The carbon sum later multiplies by Bld to
                        ' turn these shares back into load.
                        If Bld > BtA Then
                            ' Boiler min load higher, only runs at 100%
                            bT.cap = Bir.Capacity / Bld
                        Else
                            ' Run at requiured part load
                            bT.cap = (PL / 100) * Bir.Capacity / Bld
                        End If

                        Bs.Add(bT)

                        DCap = BtA

                        ' Boilers after the one that absorbs the remaining load stay off and get
                        ' no BlrTemp entry.
                        If Bld < DCap Then Exit For
                    Next

                    Dim TotEff As Double = Bld / PartLoad
                    ' On the first step, a point at load 0 anchors the curves. It carries the
                    ' load-1 efficiency and zero carbon.
                    If Bld = 1 Then
                        colEff.Add(New ProfilePoint(0, TotEff))
                        colCO2.Add(New ProfilePoint(0, 0))
                    End If
                    colEff.Add(New ProfilePoint(Bld, TotEff))
                    Dim e2 As Double = 0
                    For Each me4 As BlrTemp In Bs
                        e2 += me4.cap * me4.co2 / me4.eff
                    Next
                    colCO2.Add(New ProfilePoint(Bld, Bld * e2))
                Next

            ' Parallel strategy: every boiler modulates together at the same part load Bld. Each
            ' boiler's efficiency is interpolated directly at Bld.
            Case tpdxEnums.BoilerControlStrategy.Parallel
                For Bld As Double = 1 To 100
                    ' Create a set of adjusted boilers and efficiencies for this total part load
                    Dim Bs As New Collection(Of BlrTemp)
                    ' Iterate across boilers
                    For Each Bir As compBoilerProfile In BoilersField
                        Dim bT As New BlrTemp
                        bT.co2 = 0
                        bT.cap = Bir.Capacity
                        If Bir.FuelSource IsNot Nothing Then bT.co2 = Bir.FuelSource.CO2Factor
                        Dim e0 As New EfficiencyPoint(0, Bir.EfficiencyProfile.First.Y)
                        Dim e1 As New EfficiencyPoint(100, Bir.EfficiencyProfile.Last.Y)
                        ' Iterate through efficiency profile, grabbing values adjacent to PL
                        For Each eff As EfficiencyPoint In Bir.EfficiencyProfile
                            If eff.X <= Bld Then
                                If eff.X >= e0.X Then e0 = eff
                            End If
                            If eff.X >= Bld Then
                                If eff.X <= e1.X Then e1 = eff
                            End If
                        Next
                        bT.eff = LinearInterpolation(e0.X, e1.X, e0.Y, e1.Y, Bld) / 100
                        Bs.Add(bT)
                    Next

                    ' PartLoad accumulates fuel input per unit of output, and DCap is reused here
                    ' as the carbon sum, each term weighted by percent capacity.
                    Dim PartLoad As Double = 0
                    Dim DCap As Double = 0
                    For Each me3 As BlrTemp In Bs
                        PartLoad += me3.cap / 100 / me3.eff
                        DCap += me3.cap / 100 * me3.co2 / me3.eff
                    Next

                    ' The sum is inverted back into a percent efficiency. Two boilers of 60 and 40
                    ' at 0.9 give a sum of 1 / 0.9, so the result is 90.
                    PartLoad = 1 / PartLoad * 100
                    If Bld = 1 Then
                        colEff.Add(New ProfilePoint(0, PartLoad))
                        colCO2.Add(New ProfilePoint(0, 0))
                    End If
                    colEff.Add(New ProfilePoint(Bld, PartLoad))
                    colCO2.Add(New ProfilePoint(Bld, Bld * DCap))
                Next

            ' SerialPlus strategy: only the first boiler modulates, and later boilers run only at
            ' full output.
            Case tpdxEnums.BoilerControlStrategy.SerialPlus
                Dim MaxCap As Double = 0
                ' Any later boiler larger than the first is clamped to the first's capacity. This
                ' writes to the profiles themselves, so the change persists and shows in the grid.
                For Each Bir As compBoilerProfile In BoilersField
                    If Bir Is BoilersField.First Then
                        MaxCap = Bir.Capacity
                    Else
                        If Bir.Capacity > MaxCap Then Bir.Capacity = MaxCap
                    End If
                Next

                ' Later boilers switch on in list order while the remaining load optBld covers
                ' their whole capacity, each subtracting its capacity. The loop stops at the first
                ' that does not fit, and the first boiler carries the remainder. For capacities
                ' 50, 30 and 20 at a load of 40, the 30 runs and the first boiler carries 10 (20
                ' percent part load).
                For Bld As Double = 1 To 100
                    Dim PartLoad As Double = 0

                    ' Create a set of adjusted boilers and efficiencies for this total part load
                    Dim Bs As New Collection(Of BlrTemp)
                    Dim optBld As Double = Bld
                    For Each Bir As compBoilerProfile In BoilersField
                        ' Only one unit modulates - is it the first?
                        If Not Bir Is BoilersField.First Then
                            ' No - isOn?
                            If optBld < Bir.Capacity Then Exit For

                            Dim bT As New BlrTemp()
                            bT.cap = Bir.Capacity
                            ' Running boilers always use the efficiency of their last profile
                            ' point, as a fraction.
                            bT.eff = Bir.EfficiencyProfile.Last.Y / 100
                            If Bir.FuelSource IsNot Nothing Then bT.co2 = Bir.FuelSource.CO2Factor
                            optBld -= Bir.Capacity
                            PartLoad += Bir.Capacity / 100 / (Bir.EfficiencyProfile.Last.Y / 100)
                            Bs.Add(bT)
                        End If
                    Next

                    Dim bT2 As New BlrTemp()
                    bT2.cap = optBld
                    Dim fst As compBoilerProfile = BoilersField.First
                    If fst.FuelSource IsNot Nothing Then bT2.co2 = fst.FuelSource.CO2Factor

                    ' Sort part load
                    Dim partl As Double = optBld / fst.Capacity * 100
                    ' The same neighbour search as Serial, run on the first boiler at the
                    ' remainder's part load.
                    Dim ep0 As New EfficiencyPoint(0, fst.EfficiencyProfile.First.Y)
                    Dim ep1 As New EfficiencyPoint(100, fst.EfficiencyProfile.Last.Y)
                    For Each eff As EfficiencyPoint In fst.EfficiencyProfile
                        If eff.X <= partl Then
                            If eff.X >= ep0.X Then ep0 = eff
                        End If
                        If eff.X >= partl Then
                            If eff.X <= ep1.X Then ep1 = eff
                        End If
                    Next

                    ' The remainder can exceed the first boiler's capacity, so the part load is
                    ' capped at 100 before interpolating.
                    If partl > 100 Then partl = 100
                    Dim Eff1 As Double = LinearInterpolation(ep0.X, ep1.X, ep0.Y, ep1.Y, partl) / 100
                    bT2.eff = Eff1
                    Bs.Add(bT2)

                    PartLoad += optBld / 100 / Eff1

                    ' The combined efficiency is the total load divided by the total fuel input.
                    Dim TotEff As Double = Bld / PartLoad
                    If Bld = 1 Then
                        colEff.Add(New ProfilePoint(0, TotEff))
                        colCO2.Add(New ProfilePoint(0, 0))
                    End If
                    colEff.Add(New ProfilePoint(Bld, TotEff))

                    ' Here cap holds load points rather than a share of the load, so the sum is
                    ' already in load units and needs no multiplication by Bld.
                    Dim e2 As Double = 0
                    For Each me4 As BlrTemp In Bs
                        e2 += me4.cap * me4.co2 / me4.eff
                    Next

                    colCO2.Add(New ProfilePoint(Bld, e2))
                Next
        End Select

        ' Rescale emissions based on max value
        Dim mC As Double = 0
        ' The carbon curve is divided by its largest value so that it peaks at 1. An all-zero
        ' curve, such as one with no fuel factors, is left unchanged.
        For Each pt As ProfilePoint In colCO2
            If pt.Y > mC Then mC = pt.Y
        Next
        For Each pt As ProfilePoint In colCO2
            If mC > 0 Then pt.Y /= mC
        Next

        rdEff.Value = colEff
        rdCO2.Value = colCO2

        ' Both viewers receive the same parameter name: true tells rptGraph to draw efficiency,
        ' and false tells rptCO2 to draw carbon.
        Dim tP As New ReportParameter("isEfficiency", True)
        Dim fP As New ReportParameter("isEfficiency", False)
        Dim tpl As New List(Of ReportParameter)
        Dim fpl As New List(Of ReportParameter)
        tpl.Add(tP)
        fpl.Add(fP)

        Me.rptGraph.LocalReport.SetParameters(tpl)
        Me.rptCO2.LocalReport.SetParameters(fpl)

        rptGraph.LocalReport.DataSources.Add(rdEff)
        rptGraph.RefreshReport()

        rptCO2.LocalReport.DataSources.Add(rdCO2)
        rptCO2.RefreshReport()
    End Sub

    ''' <summary>
    ''' Straight-line interpolation between (x0, y0) and (x1, y1). For example, x0 = 25, x1 = 50, y0
    ''' = 80, y1 = 90 and x = 30 give (5 * 90 + 20 * 80) / 25 = 82.
    ''' </summary>
    Public Function LinearInterpolation(ByVal x0 As Double, ByVal x1 As Double, ByVal y0 As Double, ByVal y1 As Double, ByVal x As Double) As Double
        ' The equality checks come first, so that equal end points (x0 = x1 = x) return a value
        ' instead of dividing by zero.
        If x = x0 Then Return y0
        If x = x1 Then Return y1
        Return ((x - x0) * y1 + (x1 - x) * y0) / (x1 - x0)
    End Function

    ''' <summary>
    ''' New profiles are created under the shared parent, so they take part in the same strategy.
    ''' </summary>
    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        Boilers.Add(New compBoilerProfile(ParentField))
        InitTree()
    End Sub

    ''' <summary>
    ''' Each selected row's Tag is a BoilerNode, whose Tag is the profile to remove.
    ''' </summary>
    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        For Each tna As Tree.TreeNodeAdv In tvwBoilers.SelectedNodes
            Dim blr As compBoilerProfile = tna.Tag.Tag
            Boilers.Remove(blr)
        Next

        ' The list is never left empty, because InitCombination and SerialPlus read the first
        ' boiler.
        If Boilers.Count = 0 Then
            Boilers.Add(New compBoilerProfile(ParentField))
        End If

        InitTree()
    End Sub

    ''' <summary>
    ''' Appends a copy of each selected profile at the end of the list.
    ''' </summary>
    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        For Each tna As Tree.TreeNodeAdv In tvwBoilers.SelectedNodes
            Dim blr As compBoilerProfile = tna.Tag.Tag
            Boilers.Add(blr.Copy)
        Next

        InitTree()
    End Sub

    ''' <summary>
    ''' Resets the list to a single new profile.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Boilers.Clear()
        Boilers.Add(New compBoilerProfile(ParentField))

        InitTree()
    End Sub

    ''' <summary>
    ''' Swaps the selected profile with the one before it. The order matters, because Serial and
    ''' SerialPlus fire boilers in list order.
    ''' </summary>
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        If Boilers.Count = 1 Then Exit Sub
        If tvwBoilers.SelectedNode Is Nothing Then Exit Sub

        Dim blr As compBoilerProfile = tvwBoilers.SelectedNode.Tag.Tag
        Dim index As Integer = Boilers.IndexOf(blr)
        If index - 1 >= 0 Then
            Boilers.Remove(blr)
            Boilers.Insert(index - 1, blr)

            ' InitTree replaces every node, so the moved profile is reselected afterwards to keep
            ' it highlighted and shown in the efficiency grid.
            InitTree()
            SelectBoiler(blr)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors btnMoveUp_Click in the other direction. The last profile cannot move further down.
    ''' </summary>
    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        If Boilers.Count = 1 Then Exit Sub
        If tvwBoilers.SelectedNode Is Nothing Then Exit Sub

        Dim blr As compBoilerProfile = tvwBoilers.SelectedNode.Tag.Tag
        Dim index As Integer = Boilers.IndexOf(blr)
        If index + 1 < Boilers.Count Then
            Boilers.Remove(blr)
            Boilers.Insert(index + 1, blr)

            InitTree()
            SelectBoiler(blr)
        End If
    End Sub

    ''' <summary>
    ''' The profile shown in the efficiency grid. BoilerNode and BlrEfficiencyNode pass it back to
    ''' SelectBoiler after every edit.
    ''' </summary>
    Dim SelectedBoiler As compBoilerProfile

    ''' <summary>
    ''' Makes blr the current profile, highlights its row, and rebuilds its efficiency grid and
    ''' chart from its sorted points.
    ''' </summary>
    Private Sub SelectBoiler(ByVal blr As compBoilerProfile)
        ' Nothing is ignored, so the recalculation calls that pass SelectedBoiler do nothing
        ' before the first selection.
        If blr Is Nothing Then Exit Sub
        SelectedBoiler = blr
        Me.grpSelected.Text = String.Format(Me.rm.GetString("FMT_SelectedBoilerName"), blr.Name)

        ' Select boiler in TVW
        For Each tna As Tree.TreeNodeAdv In tvwBoilers.Root.Children
            ' Rows are matched by reference, so this still works after InitTree has rebuilt the
            ' rows.
            If tna.Tag.tag Is blr Then
                tvwBoilers.SelectedNode = tna
                Exit For
            End If
        Next

        EffModel.Nodes.Clear()
        rptSelected.LocalReport.DataSources.Clear()

        Dim rd As New ReportDataSource("ProfilePoint")
        Dim Col As New Collection
        If blr IsNot Nothing Then
            blr.SortProfile()
            For Each pt As EfficiencyPoint In blr.EfficiencyProfile
                ' Each grid row wraps the profile's own point object, so edits in the grid change
                ' the profile directly.
                EffModel.Nodes.Add(New BlrEfficiencyNode(pt, Me))
                Col.Add(pt)
            Next
        End If

        tvwEff.Model = EffModel

        rd.Value = Col
        rptSelected.LocalReport.DataSources.Add(rd)
        rptSelected.RefreshReport()
    End Sub

    ''' <summary>
    ''' Gives every boiler 100 / n percent. Three boilers get 33.333... each.
    ''' </summary>
    Private Sub btnEqualCap_Click(sender As Object, e As EventArgs) Handles btnEqualCap.Click
        For Each bn As BoilerNode In ModelField.Nodes
            CType(bn.Tag, compBoilerProfile).Capacity = 100 / ModelField.Nodes.Count
        Next

        InitTree()
    End Sub


    ''' <summary>
    ''' All three radio buttons share this handler. Only the newly checked button acts, so the
    ''' unchecking event does not recalculate twice.
    ''' </summary>
    Private Sub radSerial_CheckedChanged(sender As Object, e As EventArgs) Handles radSerialPlus.CheckedChanged, radSerial.CheckedChanged, radParrallel.CheckedChanged
        If isInit Then Exit Sub
        If CType(sender, RadioButton).Checked Then
            Select Case True
                Case radSerial.Checked = True
                    ParentField.ControlStrategy = tpdxEnums.BoilerControlStrategy.Serial
                Case radParrallel.Checked = True
                    ParentField.ControlStrategy = tpdxEnums.BoilerControlStrategy.Parallel
                Case radSerialPlus.Checked = True
                    ParentField.ControlStrategy = tpdxEnums.BoilerControlStrategy.SerialPlus
            End Select

            ' Recalc
            SelectBoiler(SelectedBoiler)
            InitCombination()
        End If
    End Sub

#Region "Graph Manipulation"

    Dim EffModel As New EDSL.Controls.Tree.TreeModel

    ''' <summary>
    ''' Rescales the capacities proportionally so they sum to 100. Capacities of 30 and 90 become 25
    ''' and 75.
    ''' </summary>
    Private Sub btnNormaliseCap_Click(sender As Object, e As EventArgs) Handles btnNormaliseCap.Click
        Dim t As Double = 0
        For Each bn As BoilerNode In ModelField.Nodes
            Dim bp As compBoilerProfile = bn.Tag
            t += bp.Capacity
        Next

        For Each bn As BoilerNode In ModelField.Nodes
            Dim bp As compBoilerProfile = bn.Tag
            bp.Capacity = bp.Capacity / t * 100
        Next

        InitTree()
    End Sub

    ''' <summary>
    ''' Validates the profiles before closing and cancels on the first failure, after showing the
    ''' reason. Capacities must be above 0, efficiencies above 0, and part loads between 0 and 100.
    ''' </summary>
    Private Sub frmBoilerEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        For Each bn As BoilerNode In ModelField.Nodes
            Dim bp As compBoilerProfile = bn.Tag
            If bp.Capacity <= 0 Then
                MsgBox(rm.GetString("LBL_BoilerCapacityMustBeGreaterThan0"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                e.Cancel = True
                Exit Sub
            End If

            For Each ep As EfficiencyPoint In bp.EfficiencyProfile
                If ep.Y <= 0 Then
                    MsgBox(rm.GetString("LBL_EfficiencyMustBeGreaterThan0"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
                If ep.X < 0 Then
                    MsgBox(rm.GetString("LBL_PartLoadMustBeNoLessThan0"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
                If ep.X > 100 Then
                    MsgBox(rm.GetString("LBL_PartLoadMustBeNoGreaterThan100"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
            Next

            ' Check for two points at the same partload
            Dim px As Double = -1
            ' Only consecutive points are compared, so this catches duplicates only when equal
            ' part loads sit next to each other in the profile.
            For Each ep As EfficiencyPoint In bp.EfficiencyProfile
                If ep.X = px Then
                    MsgBox(rm.GetString("LBL_CannotHaveTwoPointsAtTheSamePartLoad"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                    e.Cancel = True
                    Exit Sub
                End If
                px = ep.X
            Next
        Next

        ' Check total capacity = 100%
        Dim c As Double = 0
        For Each bn As BoilerNode In ModelField.Nodes
            Dim bp As compBoilerProfile = bn.Tag
            c += bp.Capacity
        Next

        ' The total is rounded to three decimals, so floating-point drift still passes as 100. A
        ' total of 99.9996 rounds to 100.000, while 99.9994 fails.
        Dim d As New Decimal(c)
        d = Decimal.Round(d, 3)
        If Convert.ToDouble(d) <> 100 Then
            If MsgBox(rm.GetString("STR_TotalCapacityIsNot100PCAutoNormaliseCapacities"), MsgBoxStyle.YesNo, rm.GetString("STR_Normalise")) = MsgBoxResult.Yes Then
                For Each bn As BoilerNode In ModelField.Nodes
                    Dim bp As compBoilerProfile = bn.Tag
                    bp.Capacity = bp.Capacity / c * 100
                Next
            Else
                e.Cancel = True
            End If
        End If

        ' Check every profile has a buffer zone
        For Each prof As compBoilerProfile In Boilers
            ' Each profile is padded so it spans 0 to 100 percent part load, copying the
            ' efficiency at each end. This runs even when the user has declined normalisation and
            ' closing is cancelled.
            If prof.EfficiencyProfile.First.X > 0 Then
                Dim fp As Double = prof.EfficiencyProfile.First.Y
                prof.EfficiencyProfile.Insert(0, New EfficiencyPoint(0, fp))
            End If

            If prof.EfficiencyProfile.Last.X < 100 Then
                Dim fp As Double = prof.EfficiencyProfile.Last.Y
                prof.EfficiencyProfile.Add(New EfficiencyPoint(100, fp))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the localized tooltip for whichever toolbar button the mouse is over.
    ''' </summary>
    Private Sub btnAdd_MouseHover(sender As Object, e As EventArgs) Handles btnAdd.MouseHover, btnRemove.MouseHover, btnMoveUp.MouseHover, btnMoveDown.MouseHover, btnCopy.MouseHover, btnClear.MouseHover, btnPtAdd.MouseHover, btnPtDel.MouseHover, btnNormaliseCap.MouseHover, btnEqualCap.MouseHover, btnPtClear.MouseHover
        Dim txt As String = ""
        Select Case True
            Case sender Is btnAdd
                txt = Me.rm.GetString("LBL_AddABoilerProfile")
            Case sender Is btnClear
                txt = Me.rm.GetString("LBL_ClearProfiles")
            Case sender Is btnCopy
                txt = Me.rm.GetString("LBL_DuplicateProfile")
            Case sender Is btnEqualCap
                txt = Me.rm.GetString("LBL_EqualiseCapacities")
            Case sender Is btnMoveDown
                txt = Me.rm.GetString("LBL_MoveProfileDown")
            Case sender Is btnMoveUp
                txt = Me.rm.GetString("LBL_MoveProfileUp")
            Case sender Is btnNormaliseCap
                txt = Me.rm.GetString("LBL_NormaliseCapacities")
            Case sender Is btnRemove
                txt = Me.rm.GetString("LBL_RemoveProfile")
            Case sender Is btnPtAdd
                txt = Me.rm.GetString("LBL_AddEfficiencyPoint")
            Case sender Is btnPtDel
                txt = Me.rm.GetString("LBL_DeleteEfficiencyPoint")
            Case sender Is btnPtClear
                txt = Me.rm.GetString("LBL_ClearEfficiencyPoints")
        End Select

        Me.ttBoilerEditor.Show(txt, sender)
    End Sub

    ''' <summary>
    ''' Loads the clicked boiler into the efficiency editor. The editor stays disabled until a
    ''' boiler has been selected.
    ''' </summary>
    Private Sub tvwBoilers_SelectionChanged(sender As Object, e As EventArgs) Handles tvwBoilers.SelectionChanged
        If tvwBoilers.SelectedNode IsNot Nothing Then
            Dim bn As BoilerNode = tvwBoilers.SelectedNode.Tag
            SelectBoiler(bn.Boiler)
        End If

        If SelectedBoiler Is Nothing Then
            grpSelected.Enabled = False
        Else
            grpSelected.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Adds a point at 100 percent part load and 100 percent efficiency. It is placed by sorting
    ''' and can then be edited in the grid.
    ''' </summary>
    Private Sub btnPtAdd_Click(sender As Object, e As EventArgs) Handles btnPtAdd.Click
        If SelectedBoiler IsNot Nothing Then
            SelectedBoiler.EfficiencyProfile.Add(New EfficiencyPoint(100, 100))
            SelectedBoiler.SortProfile()
            SelectBoiler(SelectedBoiler)
            InitCombination()
        End If
    End Sub

    Private Sub btnPtDel_Click(sender As Object, e As EventArgs) Handles btnPtDel.Click
        If SelectedBoiler IsNot Nothing Then
            If tvwEff.SelectedNode Is Nothing Then Exit Sub
            ' A profile keeps at least one point, because InitCombination reads First and Last
            ' from every profile.
            If tvwEff.ItemCount = 1 Then
                MsgBox(rm.GetString("LBL_YouMayNotDeleteTheLastEfficiencyItem"), MsgBoxStyle.OkOnly, rm.GetString("LBL_Error"))
                InitCombination()
                Exit Sub
            End If
            Dim bn As EfficiencyNode = tvwEff.SelectedNode.Tag
            SelectedBoiler.EfficiencyProfile.Remove(bn.ThePoint)
            SelectBoiler(SelectedBoiler)
            InitCombination()
        End If
    End Sub

    ''' <summary>
    ''' Resets the selected profile to a flat 100 percent efficiency at 0, 25, 50, 75 and 100
    ''' percent part load.
    ''' </summary>
    Private Sub btnPtClear_Click(sender As Object, e As EventArgs) Handles btnPtClear.Click
        If SelectedBoiler IsNot Nothing Then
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

    ''' <summary>
    ''' Redraws the selected profile and recomputes both combined charts.
    ''' </summary>
    Private Sub btnChartRef_Click(sender As Object, e As EventArgs)
        ' Recalc
        SelectBoiler(SelectedBoiler)
        InitCombination()
    End Sub

#End Region

    ''' <summary>
    ''' Closing runs FormClosing's validation, which may keep the form open.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
