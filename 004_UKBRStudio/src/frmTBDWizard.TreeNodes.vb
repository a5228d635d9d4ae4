' Supplies the wizard's tree-node types, which wrap source sets, infiltration settings, building
' elements, lighting zones and HVAC models and turn their data into display strings, plus two
' comparers for sorting list columns and the code that fills the U-value check tables. Most node
' properties read the wrapped object on every call, so their text follows later edits;
' HVACSetupNode instead copies name, description and system count when it is built. Clicking the
' refresh button recomputes the weighted U-values through frmMain.myProject's Building and passes
' them to PopulateUvalueTable. PopulateUvalueTable picks the country (and, for Northern Ireland,
' the building category), then asks the building for one weighted U-value per element type and
' adds a row for each with its limit values.
Imports UKBRData
Imports TPDx
Imports EDSL.Controls.Tree
Imports EDSL.Controls.Wizard
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Linq
Imports UKBRData.HelperClasses

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

#Region "Sorting & Comparering"

    ' Implements the manual sorting of items by columns.
    Class ListViewItemStringComparer
        Implements IComparer
        ''' <summary>
        ''' Sub-item index to compare; every item being sorted must have at least col + 1 sub-items
        ''' or SubItems(col) throws.
        ''' </summary>
        Private col As Integer
        Private order As SortOrder
        ''' <summary>
        ''' Defaults to the first column, ascending.
        ''' </summary>
        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub
        Public Sub New(column As Integer, order As SortOrder)
            col = column
            Me.order = order
        End Sub
        ''' <summary>
        ''' Uses String.Compare, so order follows the current culture's text rules, not numeric
        ''' value: "10" sorts before "9". For Descending the result is negated, so a result of 1
        ''' becomes -1.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
            Dim returnVal As Integer = -1

            returnVal = [String].Compare(
                                    DirectCast(x, ListViewItem).SubItems(col).Text,
                                    DirectCast(y, ListViewItem).SubItems(col).Text)

            If order = SortOrder.Descending Then
                returnVal *= -1
            End If

            Return returnVal
        End Function
    End Class

#End Region


#Region "Nodes"


    ''' <summary>
    ''' Tree node that shows the file names of one SourceSet; the SourceSet must be assigned before
    ''' any of the file-name properties are read.
    ''' </summary>
    Friend Class SourceSetNode
        Inherits Node
        Private sourceSetField As SourceSet

        Public Property SourceSet() As SourceSet
            Get
                Return Me.sourceSetField
            End Get
            Set(value As SourceSet)
                Me.sourceSetField = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the full FilePath of the source TBD, not just its name, or "" when the SourceSet
        ''' has no SourceTBD.
        ''' </summary>
        Public ReadOnly Property SourceTBDFile() As String
            Get
                Dim returnStr As String = ""
                If sourceSetField.SourceTBD IsNot Nothing Then
                    returnStr = sourceSetField.SourceTBD.FilePath
                End If
                Return returnStr
            End Get
        End Property

        ''' <summary>
        ''' Unlike SourceTBDFile this gives only the FileName; "" when no PCM source TBD is set.
        ''' </summary>
        Public ReadOnly Property PCMSourceTBDFile() As String
            Get
                Dim returnStr As String = ""
                If sourceSetField.PCMSourceTBD IsNot Nothing Then
                    returnStr = sourceSetField.PCMSourceTBD.FileName
                End If
                Return returnStr
            End Get
        End Property

        ''' <summary>
        ''' ReExport wins over any notional file. Otherwise the notional and source paths are
        ''' compared as strings: if they differ the notional file name is shown, if equal the fixed
        ''' "Same as Source" text is shown.
        ''' </summary>
        Public ReadOnly Property NotionalSourceTBDFile() As String
            Get
                Dim returnStr As String = ""
                If sourceSetField.ReExport Then
                    returnStr = "Re-export and Merge"
                Else

                    ' Any exception here, such as from a missing NotionalTBD or SourceTBD, is
                    ' swallowed and the property returns "".
                    Try
                        If [String].Compare(sourceSetField.NotionalTBD.FilePath, sourceSetField.SourceTBD.FilePath) <> 0 Then
                            returnStr = sourceSetField.NotionalTBD.FileName
                        Else
                            returnStr = "Same as Source for Actual"
                        End If
                    Catch ex As Exception

                    End Try

                End If
                Return returnStr
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node for a source set's building reference data; its SourceSet starts as a new instance
    ''' so reading it never yields Nothing unless Nothing is assigned.
    ''' </summary>
    Friend Class SourceSetBuildingNode
        Inherits Node
        Private sourceSetField As New SourceSet
        Private buildFileTypeField As BuildFileType

        Public Property SourceSet() As SourceSet
            Get
                Return Me.sourceSetField
            End Get
            Set(value As SourceSet)
                Me.sourceSetField = value
            End Set
        End Property

        Public ReadOnly Property SourceTBDName() As String
            Get
                Return SourceSet.SourceTBD.FileName
            End Get
        End Property

        Public ReadOnly Property ReferenceType() As String
            Get
                ' The building use type of the SourceSet converted to text by the shared Functions
                ' helper.
                Return Functions.BuildingUseTypeToString(SourceSet.BuildingType)
            End Get
        End Property

        ''' <summary>
        ''' Joins the CIBSE building use text and size text with a comma, e.g. use "A" and size "B"
        ''' give "A, B".
        ''' </summary>
        Public ReadOnly Property GuideADescription() As String
            Get
                Dim returnstr As String = ""
                Dim buildingtype As String = Functions.CIBSEBuildingUseTypeToString(SourceSet.CIBSEBuildingType)
                Dim buildingsize As String = Functions.CIBSEBuildingSizeTypeToString(SourceSet.CIBSEBuildingSize)
                returnstr = buildingtype & ", " & buildingsize
                Return returnstr
            End Get
        End Property

        Public Property BuildingType() As BuildFileType
            Get
                Return Me.buildFileTypeField
            End Get
            Set(value As BuildFileType)
                Me.buildFileTypeField = value
            End Set
        End Property


        ''' <summary>
        ''' Always returns an empty string here; InfiltrationNode has properties of the same two
        ''' names that return values.
        ''' </summary>
        Public ReadOnly Property GetAirPermeability() As String
            Get
                Return ""
            End Get
        End Property

        Public ReadOnly Property GetACH() As String
            Get
                Return ""
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Tree node showing air permeability and air-change rate for one model of a source set, chosen
    ''' by BuildingType (Design, notional or reference).
    ''' </summary>
    Friend Class InfiltrationNode
        Inherits Node
        Private sourceSetField As New SourceSet
        Private buildFileTypeField As BuildFileType

        Public Property SourceSet() As SourceSet
            Get
                Return Me.sourceSetField
            End Get
            Set(value As SourceSet)
                Me.sourceSetField = value
            End Set
        End Property

        ''' <summary>
        ''' Maps the node's BuildingType to a label; any other BuildFileType value gives "".
        ''' </summary>
        Public ReadOnly Property SourceTBDName() As String
            Get
                Dim returnStr As String = ""

                Select Case buildFileTypeField
                    Case BuildFileType.Design
                        returnStr = "Actual"
                    Case BuildFileType.notional
                        returnStr = "Notional"
                    Case BuildFileType.reference
                        returnStr = "Reference"
                End Select

                Return returnStr
            End Get
        End Property

        Public Property BuildingType() As BuildFileType
            Get
                Return Me.buildFileTypeField
            End Get
            Set(value As BuildFileType)
                Me.buildFileTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Design uses the SourceSet's own AirPermeability; notional and reference use the fixed
        ''' values 5 and 10, which become the strings "5" and "10". Any other type shows "-".
        ''' </summary>
        Public ReadOnly Property GetAirPermeability() As String
            Get
                Dim returnstr As String = "-"
                Select Case buildFileTypeField
                    Case BuildFileType.Design
                        returnstr = SourceSet.AirPermeability
                    Case BuildFileType.notional
                        returnstr = 5
                    Case BuildFileType.reference
                        returnstr = 10
                End Select
                Return returnstr
            End Get
        End Property

        ''' <summary>
        ''' Uses the same permeability per type as GetAirPermeability, passes it with the CIBSE
        ''' building size to the project's AverageInfiltrationRate, and formats the result to three
        ''' decimals, so 0.25 shows as "0.250". Any other type shows "-".
        ''' </summary>
        Public ReadOnly Property GetACH() As String
            Get
                Dim returnstr As String = "-"
                Select Case buildFileTypeField
                    Case BuildFileType.Design
                        returnstr = Format(frmMain.myProject.AverageInfiltrationRate(SourceSet.CIBSEBuildingSize, SourceSet.AirPermeability), "0.000")
                    Case BuildFileType.notional
                        returnstr = Format(frmMain.myProject.AverageInfiltrationRate(SourceSet.CIBSEBuildingSize, 5), "0.000")
                    Case BuildFileType.reference
                        returnstr = Format(frmMain.myProject.AverageInfiltrationRate(SourceSet.CIBSEBuildingSize, 10), "0.000")
                End Select
                Return returnstr
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node that groups a collection of building elements, which starts empty rather than
    ''' Nothing.
    ''' </summary>
    Friend Class BuildingElementNode
        Inherits Node
        Private buildingElementsField As New Collection(Of BuildingElement)

        Public Property BuildingElements() As Collection(Of BuildingElement)
            Get
                Return Me.buildingElementsField
            End Get
            Set(value As Collection(Of BuildingElement))
                Me.buildingElementsField = value
            End Set
        End Property

        ''' <summary>
        ''' The type shown comes only from the first element in the collection; an empty collection
        ''' gives "".
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Dim returnstr As String = ""
                If buildingElementsField.Count > 0 Then
                    returnstr = Functions.BETypeToString(buildingElementsField(0).BEType)
                End If

                Return returnstr
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node exposing one zone's lighting and daylight settings as column text; most values
    ''' show "-" when they don't apply to the zone's daylight control type.
    ''' </summary>
    Friend Class LightingZoneNode
        Inherits Node
        Private zoneField As UKBRData.Zone

        ''' <summary>
        ''' Leaves the zone unset; the Zone property must be assigned before any display property is
        ''' read.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sets the inherited Text to the zone name and Tag to the zone itself, so code holding
        ''' only the node can get back to the zone.
        ''' </summary>
        Public Sub New(ByVal _zone As UKBRData.Zone)
            zoneField = _zone
            Text = _zone.Name
            Tag = _zone
        End Sub

        Public Property Zone() As UKBRData.Zone
            Get
                Return zoneField
            End Get
            Set(value As UKBRData.Zone)
                Me.zoneField = value
            End Set
        End Property

        Public ReadOnly Property APD() As String
            Get
                Return Functions.APDToString(zoneField.APD)
            End Get
        End Property

        Public ReadOnly Property TopLitSideLit() As LitType
            Get
                Return zoneField.TopLitSideLit
            End Get
        End Property


        Public ReadOnly Property LampType() As ZoneLampType
            Get
                Return zoneField.LampType
            End Get
        End Property

        Public ReadOnly Property DaylightControl() As String
            Get
                Return Functions.DaylightControlToString(zoneField.DaylightControl)
            End Get
        End Property


        Public ReadOnly Property LampEfficacy() As String
            Get
                Dim returnStr As String

                ' With efficacy-based lighting, the user-entered efficacy is used only for
                ' Other. Every other lamp type is looked up from lamp type
                ' and lit type.
                If zoneField.bEfficacyLightingFunc Then
                    If zoneField.LampType = UKBRData.ZoneLampType.Other Then
                        returnStr = zoneField.LampEfficacy
                    Else
                        returnStr = Functions.LampTypeEfficacyLookup(zoneField.LampType, zoneField.TopLitSideLit)
                    End If

                Else
                    returnStr = "-"
                End If

                Return returnStr
            End Get
        End Property

        ''' <summary>
        ''' The reverse of LampEfficacy: this value is shown only when efficacy-based lighting is
        ''' off, and "-" otherwise.
        ''' </summary>
        Public ReadOnly Property LightingEfficiencyPer100Lux() As String
            Get
                Dim returnStr As String

                If zoneField.bEfficacyLightingFunc Then
                    returnStr = "-"
                Else

                    returnStr = zoneField.LampEfficiencyPer100Lux
                End If

                Return returnStr
            End Get
        End Property

        ''' <summary>
        ''' Shown only when some daylight control is set; the user value wins over the design value
        ''' when bUserDaylightFactor is true, and both are formatted to two decimals, e.g. 2.5
        ''' becomes "2.50".
        ''' </summary>
        Public ReadOnly Property DaylightFactor() As String
            Get
                Dim returnStr As String


                If zoneField.DaylightControl = DaylightControlType.None Then
                    returnStr = "-"
                Else
                    If zoneField.bUserDaylightFactor Then
                        returnStr = Format(zoneField.UserDaylightFactor, "0.00")
                    Else
                        returnStr = Format(zoneField.DesignDaylightFactor, "0.00")
                    End If

                End If
                Return returnStr
            End Get
        End Property

        Public ReadOnly Property DesignDaylightFactor() As Double
            Get
                Return zoneField.DesignDaylightFactor
            End Get
        End Property

        Public ReadOnly Property bUserDaylightFactor() As Boolean
            Get
                Return zoneField.bUserDaylightFactor
            End Get
        End Property

        Public ReadOnly Property UserDaylightFactor() As Double
            Get
                Return zoneField.UserDaylightFactor
            End Get
        End Property

        ''' <summary>
        ''' Applies to photocell and both manual switching modes; "-" when there is no control, and
        ''' "Err" for any other DaylightControlType value.
        ''' </summary>
        Public ReadOnly Property MinimumPercentage() As String
            Get
                Select Case zoneField.DaylightControl
                    Case DaylightControlType.None
                        Return "-"
                    Case DaylightControlType.PhotoCell, DaylightControlType.ManualSwitchingAUTO, DaylightControlType.ManualSwitchingNONAUTO
                        Return zoneField.MinimumPercentage
                    Case Else
                        Return "Err"
                End Select

            End Get
        End Property

        Public ReadOnly Property TargetIlluminance() As Double
            Get
                Return zoneField.TargetIlluminance
            End Get
        End Property

        ''' <summary>
        ''' Only the two manual switching modes show a value; PhotoCell and any other type keep the
        ''' initial "-", with no "Err" case as in the neighbouring properties.
        ''' </summary>
        Public ReadOnly Property MinIlluminance() As String
            Get
                Dim returnStr As String = "-"

                Select Case zoneField.DaylightControl
                    Case DaylightControlType.None
                        returnStr = "-"
                    Case DaylightControlType.ManualSwitchingNONAUTO, DaylightControlType.ManualSwitchingAUTO
                        returnStr = zoneField.MinIlluminance
                End Select

                Return returnStr
            End Get
        End Property

        ''' <summary>
        ''' Only the manual switching modes show the zone's parasitic power; None and PhotoCell show
        ''' "-", other values "Err".
        ''' </summary>
        Public ReadOnly Property ParasiticPower() As String
            Get
                Select Case zoneField.DaylightControl
                    Case DaylightControlType.None, DaylightControlType.PhotoCell
                        Return "-"
                    Case DaylightControlType.ManualSwitchingAUTO, DaylightControlType.ManualSwitchingNONAUTO
                        Return zoneField.ParasiticPower
                    Case Else
                        Return "Err"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Shown as "Yes" or "No" only for the manual switching modes, following the same split as
        ''' ParasiticPower.
        ''' </summary>
        Public ReadOnly Property PhotocellOnTimerClock() As String
            Get
                Select Case zoneField.DaylightControl
                    Case DaylightControlType.None, DaylightControlType.PhotoCell
                        Return "-"
                    Case DaylightControlType.ManualSwitchingAUTO, DaylightControlType.ManualSwitchingNONAUTO
                        If zoneField.PhotocellOnTimerClock Then
                            Return "Yes"
                        Else
                            Return "No"
                        End If

                    Case Else
                        Return "Err"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The reverse split: only PhotoCell shows the area cut-off, the other three known types
        ''' show "-", and any other value "Err".
        ''' </summary>
        Public ReadOnly Property AreaCutOff() As String
            Get
                Select Case zoneField.DaylightControl
                    Case DaylightControlType.PhotoCell
                        Return zoneField.AreaCutOff
                    Case DaylightControlType.None, DaylightControlType.ManualSwitchingAUTO, DaylightControlType.ManualSwitchingNONAUTO
                        Return "-"
                    Case Else
                        Return "Err"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' An efficacy of 0 is shown as "-".
        ''' </summary>
        Public ReadOnly Property DisplayLightingLampEfficacy() As String
            Get
                If zoneField.DisplayLightingLampEfficacy = 0 Then Return "-"
                Return zoneField.DisplayLightingLampEfficacy
            End Get
        End Property

        ''' <summary>
        ''' Whether ATS is shown depends on the display lighting efficacy, not on the ATS flag: with
        ''' efficacy 0 the answer is "-" even when DisplayLightingATS is True.
        ''' </summary>
        Public ReadOnly Property DisplayLightingATS() As String
            Get
                If zoneField.DisplayLightingLampEfficacy = 0 Then Return "-"
                Return If(zoneField.DisplayLightingATS, "Yes", "No")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node for one HVAC model that keeps the model, its name and description in step, and can
    ''' mirror the name on a form label.
    ''' </summary>
    Friend Class HVACSetupNode
        Inherits Node
        Private isActive As Boolean
        Private ModelField As Model
        Private NameField, DescField As String
        ''' <summary>
        ''' Copied once in the constructor, so Number does not change if systems are later added to
        ''' or removed from the model.
        ''' </summary>
        Private NumField As Integer 'Systems
        ''' <summary>
        ''' Label that shows the name of the active model; it is only written while this node is
        ''' Active.
        ''' </summary>
        Private labelField As Label

        ''' <summary>
        ''' Caches the model's name, description and system count; mdl must not be Nothing, since
        ''' its members are read right away.
        ''' </summary>
        Public Sub New(mdl As Model, lbl As Label)
            Me.ModelField = mdl
            Me.NameField = mdl.Name
            Me.DescField = mdl.Description
            Me.NumField = mdl.Systems.Count
            Me.labelField = lbl
        End Sub

        Public Property Active() As Boolean
            Get
                Return isActive
            End Get
            Set(value As Boolean)
                Me.isActive = value
            End Set
        End Property

        ''' <summary>
        ''' Setting the name updates the cached copy and the model together, and the label text too
        ''' when this node is active, so all three stay the same.
        ''' </summary>
        Public Property Name() As String
            Get
                Return NameField
            End Get
            Set(value As String)
                Me.NameField = value
                Me.ModelField.Name = value
                If isActive Then Me.labelField.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Writes through to the model as the name does, but no label is touched.
        ''' </summary>
        Public Property Description() As String
            Get
                Return DescField
            End Get
            Set(value As String)
                Me.DescField = value
                Me.ModelField.Description = value
            End Set
        End Property

        Public ReadOnly Property Number() As Integer
            Get
                Return NumField
            End Get
        End Property

        Public ReadOnly Property Model() As Model
            Get
                Return ModelField
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Compares strings as decimal numbers for sorting numeric columns that may hold "-".
    ''' </summary>
    Public Class DecimalComparer
        Implements IComparer(Of String)

        Private order As SortOrder

        Sub New()
            order = SortOrder.Ascending
        End Sub

        Sub New(order As SortOrder)
            Me.order = order
        End Sub

        ''' <summary>
        ''' A "-" counts as 0, so "-" and "0" compare equal, and "-" against "1.5" gives -1
        ''' ascending or 1 descending. Any other text must parse as a Double, or Double.Parse
        ''' throws.
        ''' </summary>
        Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            Dim Cindex As Integer = 0

            Dim v1 As Double = 0
            Dim v2 As Double = 0
            If x <> "-" Then v1 = Double.Parse(x)
            If y <> "-" Then v2 = Double.Parse(y)

            ' Select Case True runs the first branch whose condition is true, giving 1, 0 or -1
            ' before the sort direction is applied.
            Select Case True
                Case v1 > v2
                    Cindex = 1
                Case v1 = v2
                    Cindex = 0
                Case v1 < v2
                    Cindex = -1
            End Select

            If Me.order = SortOrder.Descending Then
                Cindex *= -1
            End If

            Return Cindex
        End Function
    End Class

#End Region
    ''' <summary>
    ''' Both list views are emptied first, so rows never build up across calls. For a country not
    ''' listed below nothing more happens and both tables stay empty.
    ''' </summary>
    Private Sub PopulateUvalueTable(ByVal col As Collection(Of WeightedUValueObj))
        Dim bld As Building = frmMain.myProject.Building
        Dim UObj As HelperClasses.WeightedUValueObj
        lvwUValues.Items.Clear()
        lvwUValuesIreland.Items.Clear()
        Select Case bld.Country
            ' England and Wales share one table with Scotland. Each row passes the display text of
            ' the two limits and the same limits as numbers, e.g. wall "0.35" and 0.35 with "0.7"
            ' and 0.7.
            Case CountryType.EnglandAndWales, CountryType.Scotland
                lvwUValues.Visible = True
                lvwUValuesIreland.Visible = False
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True

                WizardPageBase5.Description = "Part L U-Value Check"
                lblStep4Label2.Text = "** Automatic U-value check by the tool does not apply to curtain walls whose limiting standards are similar to those for windows."
                lblStep4Label3.Text = "*** Display windows and similar glazing are not required to meet the standard given in this table."

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.wall, col)
                AddUValueItem(UObj, "Wall**", "0.35", "0.7", 0.35, 0.7)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.floor, col)
                AddUValueItem(UObj, "Floor", "0.25", "0.7", 0.25, 0.7)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.roof, col)
                AddUValueItem(UObj, "Roof", "0.25", "0.35", 0.25, 0.35)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.Windows, col)
                AddUValueItem(UObj, "Windows***, roof windows, and rooflights", "2.2", "3.3", 2.2, 3.3)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.PedestrianDoors, col)
                AddUValueItem(UObj, "Personnel doors", "2.2", "3", 2.2, 3.0)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessDoors, col)
                AddUValueItem(UObj, "Vehicle access doors", "1.5", "4", 1.5, 4.0)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.HighUsageEntranceDoors, col)
                AddUValueItem(UObj, "High usage entrance doors", "3.5", "6", 3.5, 6.0)
            Case CountryType.NorthernIreland
                lvwUValues.Visible = True
                lvwUValuesIreland.Visible = False
                Label10.Visible = True
                Label11.Visible = True
                Label12.Visible = True

                WizardPageBase5.Description = "Section 6 U-Value Check"

                ' In Northern Ireland the limits depend on the building category from the
                ' compliance data; only dwelling, office and other have a table.
                Select Case bld.Project.BRUKLData.Compliance.eBR_S6_BTYPE
                    Case BuildingCategoryType.dwelling
                        lblStep4Label2.Text = "** Display windows and similar glazing are not required to meet standard given in this table."
                        lblStep4Label3.Text = "*** 0.35 for modular and portable buildings."

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.wall, col)
                        ' The "***" on the wall limit points to the modular-building note set in
                        ' lblStep4Label3 above.
                        AddUValueItem(UObj, "Wall**", "0.3***", "0.7", 0.3, 0.7)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.floor, col)
                        AddUValueItem(UObj, "Floor", "0.25", "0.7", 0.25, 0.7)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.roof, col)
                        AddUValueItem(UObj, "Roof", "0.25", "0.35", 0.25, 0.35)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.Windows, col)
                        AddUValueItem(UObj, "Windows***, roof windows, and rooflights", "2.2", "3.3", 2.2, 3.3)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.PedestrianDoors, col)
                        AddUValueItem(UObj, "Personnel doors", "2.2", "3.3", 2.2, 3.3)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessDoors, col)
                        AddUValueItem(UObj, "Vehicle access doors", "1.5", "1.5", 1.5, 1.5)


                    Case BuildingCategoryType.office
                        lblStep4Label2.Text = "** Display windows and similar glazing are not required to meet standard given in this table."
                        lblStep4Label3.Text = "*** For pitched roof insulation between ceiling ties or collars. 0.2 for flat or pitched roof insulation between rafters or roof with integral insulation."

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.wall, col)
                        AddUValueItem(UObj, "Wall", "0.27", "0.7", 0.27, 0.7)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.floor, col)
                        AddUValueItem(UObj, "Floor", "0.22", "0.7", 0.22, 0.7)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.roof, col)
                        ' Here "***" on the roof limit points to the pitched-roof note in
                        ' lblStep4Label3.
                        AddUValueItem(UObj, "Roof", "0.16***", "0.35", 0.16, 0.35)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.Windows, col)
                        AddUValueItem(UObj, "Windows***, roof windows, and rooflights", "1.8", "3.3", 1.8, 3.3)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.PedestrianDoors, col)
                        AddUValueItem(UObj, "Personnel doors", "1.8", "3.3", 1.8, 3.3)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessDoors, col)
                        AddUValueItem(UObj, "Vehicle access doors", "1.5", "1.5", 1.5, 1.5)

                    Case BuildingCategoryType.other
                        lblStep4Label2.Text = "** Display windows and similar glazing are not required to meet standard given in this table."
                        lblStep4Label3.Text = ""


                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.wall, col)
                        AddUValueItem(UObj, "Wall**", "0.25", "0.7", 0.25, 0.7)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.floor, col)
                        AddUValueItem(UObj, "Floor", "0.22", "0.7", 0.22, 0.7)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.roof, col)
                        AddUValueItem(UObj, "Roof", "0.16", "0.35", 0.16, 0.35)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.Windows, col)
                        AddUValueItem(UObj, "Windows***, roof windows, and rooflights", "1.8", "3.3", 1.8, 3.3)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.PedestrianDoors, col)
                        AddUValueItem(UObj, "Personnel doors", "1.8", "3.3", 1.8, 3.3)

                        UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessDoors, col)
                        AddUValueItem(UObj, "Vehicle access doors", "1.5", "1.5", 1.5, 1.5)

                    ' Any other category leaves the table empty, but the view stays visible and
                    ' the footnote labels keep whatever text they had before.
                    Case Else : Exit Sub
                End Select
            ' Ireland uses a second list view with one limit per row, and hides the standard view
            ' and its three labels.
            Case CountryType.RepublicOfIreland
                lvwUValues.Visible = False
                lvwUValuesIreland.Visible = True
                Label10.Visible = False
                Label11.Visible = False
                Label12.Visible = False
                WizardPageBase5.Description = "Part L U-Value Check"

                lblStep4Label2.Text = "U Max = Maximum area-weighted average U-values [W/(m2K)]"
                lblStep4Label3.Text = "U Calc = This building's calculated area-weighted average U-values [W/(m2K)]"

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.wall, col)
                AddUValueItemIreland(UObj, "Walls", "0.37", 0.37)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.floor, col)
                AddUValueItemIreland(UObj, "Floors (ground and exposed)", "0.37", 0.37)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.roof, col)
                AddUValueItemIreland(UObj, "Roofs", "0.25", 0.25)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.Windows, col)
                ' Openings get "-" with a numeric limit of 0.
                AddUValueItemIreland(UObj, "Windows, roof windows, and rooflights", "-", 0)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.PedestrianDoors, col)
                AddUValueItemIreland(UObj, "Personnel doors", "-", 0)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.VehicleAccessDoors, col)
                AddUValueItemIreland(UObj, "Vehicle access & similar large doors", "-", 0)

                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.HighUsageEntranceDoors, col)
                AddUValueItemIreland(UObj, "High usage entrance doors", "-", 0)

                ' U Calc Ireland XS formula = 0.24 + 0.19 * total volume / total area of all elements
                UObj = bld.WeightedUValueByType(Functions.WeightedUValueObjType.AllElements, col)
                ' Worked example: a total volume of 1000 and a total area of 500 give 0.24 + 0.19
                ' × 2 = 0.62.
                Dim XS As Single = (0.24 + 0.19 * bld.TotalVolume / UObj.TotalArea)
                ' The value is rounded to at most two decimals and the same rounded text is
                ' converted back with CSng, so the shown limit and the numeric limit match; 0.6
                ' shows as "0.6", not "0.60".
                AddUValueItemIreland(UObj, "Area-weighted average of all elements", Format(XS, "0.##"), CSng(Format(XS, "0.##")))

        End Select

    End Sub
    ''' <summary>
    ''' Recomputes the weighted U-values from the project's building on every click and rebuilds
    ''' whichever table fits the building's country.
    ''' </summary>
    Private Sub btnUVRefresh_Click(sender As Object, e As EventArgs) Handles btnUVRefresh.Click
        Dim proj = frmMain.myProject
        Dim bld As Building = proj.Building

        PopulateUvalueTable(bld.CalcWeightedUValue(Nothing))
    End Sub
End Class
