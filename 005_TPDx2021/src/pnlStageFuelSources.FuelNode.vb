' Defines the tree node used for fuel-source rows, localizes the panel's labels and menus, and
' sorts the fuel-source tree when a column header is clicked. A FuelNode keeps its backing object
' in Tag; when that object is an IFuelSource, the node's type, CO2 and PE columns read from it and
' the factor setters write back to it, while any other object gives blank columns. Sorting
' reorders the clicked tree's model nodes by removing and re-adding them, then flips the column's
' SortOrder so the next click reverses the order. The constructor sets the UI culture before
' InitializeComponent runs.
Imports EDSL.Controls.Tree
Imports System.ComponentModel
Partial Public Class pnlStageFuelSources
    Inherits pnlBase

    ''' <summary>
    ''' Tree row for a fuel source or one of its children; its Name, Type, CO2Factor and PEFactor
    ''' properties are the strings shown in the four columns and used as sort keys.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)>
    Public Class FuelNode
        Inherits EDSL.Controls.Tree.Node
        Private _CHPElec As Boolean
        ''' <summary>
        ''' Set only in the constructor: true when the object passed in was an IFuelSource.
        ''' Assigning a different Tag later does not update it.
        ''' </summary>
        Private _IsFuelSourceParentNode As Boolean

        Public Property CHPElec() As Boolean
            Get
                Return _CHPElec
            End Get
            Set(ByVal value As Boolean)
                _CHPElec = value
            End Set
        End Property

        Public ReadOnly Property IsFuelSourceParentNode() As Boolean
            Get
                Return _IsFuelSourceParentNode
            End Get
        End Property

        ''' <summary>
        ''' For a fuel source, the name argument is shown only briefly, because SetDisplayName
        ''' replaces it with the type text or, for Imported sources, with the source's own Name.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal img As Image, ByVal obj As Object)
            Me.Text = name
            Me.Image = img
            Me.Tag = obj

            If TypeOf obj Is IFuelSource Then
                Dim fs As IFuelSource = CType(Me.Tag, IFuelSource)
                Me._IsFuelSourceParentNode = True
                SetDisplayName(fs.Type)
            Else
                Me._IsFuelSourceParentNode = False
            End If
        End Sub

        Public Property Name() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Non-source nodes return an empty string. The setter acts only when Type is the Custom or
        ''' District Heating text and the value parses as a Double. For example, "0.21" calls
        ''' SetCustomCO2Factor(0.21), while "abc" or any other fuel type is silently ignored.
        ''' </summary>
        Public Property CO2Factor() As String
            Get
                If (IsFuelSourceParentNode AndAlso Not (Tag Is Nothing)) Then
                    Return CType(Tag, IFuelSource).CO2Factor.ToString()
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                Select Case Me.Type
                    Case tpdxEnums.FuelType.Custom.ToFullString(), tpdxEnums.FuelType.DistrictHeating.ToFullString()
                        Dim result As Double = 0.0
                        ' Double.TryParse without a culture argument uses the thread's current
                        ' culture, so the decimal separator follows that culture.
                        If Double.TryParse(value, result) Then
                            CType(Me.Tag, IFuelSource).SetCustomCO2Factor(result)
                        End If
                End Select
            End Set
        End Property

        ''' <summary>
        ''' Same rules as CO2Factor, but reads AnnualPEFactor and writes through SetCustomPEFactor.
        ''' </summary>
        Public Property PEFactor() As String
            Get
                If (IsFuelSourceParentNode AndAlso Not (Tag Is Nothing)) Then
                    Return CType(Tag, IFuelSource).AnnualPEFactor.ToString()
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                Select Case Me.Type
                    Case tpdxEnums.FuelType.Custom.ToFullString(), tpdxEnums.FuelType.DistrictHeating.ToFullString()
                        Dim result As Double = 0.0
                        If Double.TryParse(value, result) Then
                            CType(Me.Tag, IFuelSource).SetCustomPEFactor(result)
                        End If
                End Select
            End Set
        End Property

        ''' <summary>
        ''' This is the full-name text of the source's fuel type, which the factor setters compare
        ''' against. Non-source nodes give an empty string, so no setter case matches them.
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Dim s As String = ""

                If (IsFuelSourceParentNode AndAlso Not (Me.Tag Is Nothing)) Then
                    Return CType(Me.Tag, IFuelSource).Type.ToFullString()
                Else
                    Return s
                End If
            End Get
        End Property

        ''' <summary>
        ''' The Tag is changed only when it is a FuelSourceDefaults. The display name is refreshed
        ''' in every case, so a non-source node given a non-Imported type ends up with empty text,
        ''' because Type is "".
        ''' </summary>
        Public Sub SetFuelType(ByVal ftype As tpdxEnums.FuelType)
            If (IsFuelSourceParentNode AndAlso Not (Me.Tag Is Nothing) AndAlso TypeOf Me.Tag Is FuelSourceDefaults) Then
                CType(Me.Tag, FuelSourceDefaults).Type = ftype
            End If

            SetDisplayName(ftype)
        End Sub

        ''' <summary>
        ''' Imported sources show Tag.Name through late binding. Any exception, such as a null Tag
        ''' or one without a Name member, is swallowed and the previous text stays.
        ''' </summary>
        Private Sub SetDisplayName(ByVal ftype As tpdxEnums.FuelType)
            If (Not (ftype = tpdxEnums.FuelType.Imported)) Then
                Try
                    Me.Text = Me.Type
                Catch ex As Exception

                End Try
            Else
                Try
                    Me.Text = Me.Tag.Name
                Catch ex As Exception

                End Try
            End If
        End Sub
    End Class

    ''' <summary>
    ''' The UI culture is set before InitializeComponent so designer resources load in
    ''' tpdxGlobals.OurLanguage. The captions below are then replaced with strings from
    ''' tpdxGlobals.RM.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(tpdxGlobals.OurLanguage)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'language code
        grpComponents.Text = tpdxGlobals.RM.GetString("LBL_UnassignedComponents")
        tvwComponents.Text = tpdxGlobals.RM.GetString("LBL_UnassignedComponents")
        tcComps.Header = tpdxGlobals.RM.GetString("LBL_Components")
        btnExpandComps.Text = tpdxGlobals.RM.GetString("LBL_Expand")
        btnCollapseComps.Text = tpdxGlobals.RM.GetString("LBL_Collapse")
        btnRefreshComps.Text = tpdxGlobals.RM.GetString("LBL_Refresh")

        grpCircuits.Text = tpdxGlobals.RM.GetString("LBL_FuelSources")
        btnNewCirc.ToolTipText = tpdxGlobals.RM.GetString("LBL_AddAFuelSource")
        btnRemCirc.ToolTipText = tpdxGlobals.RM.GetString("LBL_RemoveFuelSource")
        btnCircExpand.ToolTipText = tpdxGlobals.RM.GetString("LBL_Expand")
        btnCircCollapse.ToolTipText = tpdxGlobals.RM.GetString("LBL_Collapse")
        btnCircRefresh.ToolTipText = tpdxGlobals.RM.GetString("LBL_Refresh")

        tvwCircuits.Text = tpdxGlobals.RM.GetString("LBL_Systems")
        tcCircName.Header = tpdxGlobals.RM.GetString("LBL_SourceName")
        tcCircType.Header = tpdxGlobals.RM.GetString("LBL_Type")
        tcCO2.Header = tpdxGlobals.RM.GetString("LBL_CO2FactorKGKWH")
        tcPE.Header = tpdxGlobals.RM.GetString("LBL_PEFactorKWHKWH")
        BiomassToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Biomass")
        BiogasToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Biogas")
        WasteHeatToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_WasteHeat")
        NaturalGasToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_NaturalGas")
        DualFuelAppliancesMineralWoodToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
        LPGToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_LPG")
        FuelOilToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_FuelOil")
        AnthraciteToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Anthracite")
        ManufacturedSmokelessFuelincCokeToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
        CoalToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Coal")
        GridSuppliedElectricityToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_GridSuppliedElectricity")
        GridDisplacedElectricityToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_GridDisplacedElectricity")
        DistrictHeatingToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_DistrictHeating")
        CustomToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Custom")
        UnassignToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Unassign")

        btnRemoveSystem.Text = tpdxGlobals.RM.GetString("LBL_Remove")
        RemoveToolStripMenuItem.Text = tpdxGlobals.RM.GetString("LBL_Remove")
    End Sub

    ''' <summary>
    ''' Visibility is re-evaluated each time the menu opens, so District Heating appears only while
    ''' tpdxMisc.LCUKBR() returns true.
    ''' </summary>
    Private Sub mnuFuelSources_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles mnuFuelSources.Opening
        If tpdxMisc.LCUKBR() Then
            DistrictHeatingToolStripMenuItem.Visible = True
        Else
            DistrictHeatingToolStripMenuItem.Visible = False
        End If
    End Sub

    Private componentModelField As New EDSL.Controls.Tree.TreeModel()
    Private circuitModelField As New EDSL.Controls.Tree.TreeModel()

    ''' <summary>
    ''' Columns 0 and 1 sort by text with NaturalStringComparer, and columns 2 and 3 sort by parsed
    ''' factor. Any exception, including a node that is not a FuelNode, is caught and leaves the
    ''' order as it was.
    ''' </summary>
    Private Sub tvwCircuits_ColumnClicked(ByVal sender As Object, ByVal e As EDSL.Controls.Tree.TreeColumnEventArgs) Handles tvwCircuits.ColumnClicked
        Try
            Dim tree As TreeViewAdv = DirectCast(sender, TreeViewAdv)
            Dim model As TreeModel = DirectCast(tree.Model, TreeModel)

            Dim sorted As IOrderedEnumerable(Of Node) = Nothing

            ' A column that has never been clicked (None) is treated like Ascending, so the first
            ' click sorts ascending.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    Select Case e.Column.Index
                        Case 0 'First Column
                            sorted = model.Nodes.OrderBy(Function(x) CType(x, FuelNode).Name, New NaturalStringComparer())
                        Case 1
                            sorted = model.Nodes.OrderBy(Function(x) CType(x, FuelNode).Type, New NaturalStringComparer())
                        Case 2
                            ' Factors are compared as Double values; rows with no factor sort first.
                            sorted = model.Nodes.OrderBy(Function(x) FactorSortKey(CType(x, FuelNode).CO2Factor))
                        Case 3
                            sorted = model.Nodes.OrderBy(Function(x) FactorSortKey(CType(x, FuelNode).PEFactor))
                    End Select
                Case SortOrder.Descending
                    Select Case e.Column.Index
                        Case 0 'First Column
                            sorted = model.Nodes.OrderByDescending(Function(x) CType(x, FuelNode).Name, New NaturalStringComparer())
                        Case 1
                            sorted = model.Nodes.OrderByDescending(Function(x) CType(x, FuelNode).Type, New NaturalStringComparer())
                        Case 2
                            sorted = model.Nodes.OrderByDescending(Function(x) FactorSortKey(CType(x, FuelNode).CO2Factor))
                        Case 3
                            sorted = model.Nodes.OrderByDescending(Function(x) FactorSortKey(CType(x, FuelNode).PEFactor))
                    End Select
            End Select

            ' OrderBy reads the whole source before it yields the first node, so changing
            ' model.Nodes inside the loop is allowed. Each node moves to the end in sorted order,
            ' and this leaves the list sorted. Example: B, A, C becomes B, C, A, then C, A, B,
            ' then A, B, C.
            For Each n As FuelNode In sorted
                model.Nodes.Remove(n)
                model.Nodes.Add(n)
            Next

            ' The stored SortOrder holds the direction for the next click, not the one just
            ' applied.
            Select Case e.Column.SortOrder
                Case SortOrder.None, SortOrder.Ascending
                    e.Column.SortOrder = SortOrder.Descending
                Case SortOrder.Descending
                    e.Column.SortOrder = SortOrder.Ascending
            End Select

            tree.Update()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing for text that does not parse, such as the "" from non-source nodes. Nullable
    ''' comparison puts Nothing below every number, so these rows come last in a descending sort.
    ''' Example: "", "0.5", "0.2" sort ascending as "", 0.2, 0.5.
    ''' </summary>
    Private Shared Function FactorSortKey(ByVal text As String) As Double?
        Dim result As Double
        If Double.TryParse(text, result) Then
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The context-menu Remove item hands off to the panel's RemoveSystems.
    ''' </summary>
    Private Sub RemoveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveToolStripMenuItem.Click
        RemoveSystems()
    End Sub

End Class
