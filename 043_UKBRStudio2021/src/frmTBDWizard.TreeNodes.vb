' Nested tree node classes for the wizard wrap project objects (source sets, zones, building
' elements, HVAC models and lighting setups) and expose their values as properties, mostly as
' preformatted strings. The infiltration nodes choose each value by BuildFileType. For Design they
' read the stored zone data, for Notional they look values up, and for Reference they use a fixed
' permeability of 10. In each case the result goes through the project's AverageInfiltrationRate
' to get air changes. The setup nodes keep a cached name and description and write any edit
' through to the wrapped model and, while the node is active, to a label. A numeric string
' comparer and a small combo item class complete the file.
Option Explicit On

Imports UKBRData2021
Imports System.Windows.Forms
Imports EDSL.Controls.Tree
Imports CYDAFEN.Reports
Imports System.Drawing.Printing
Imports System.Drawing
Imports EDSL.Controls.CYDAFENText
Imports System.Collections.ObjectModel

Partial Public Class frmTBDWizard
    Inherits System.Windows.Forms.Form

#Region "TV Node Classes"
    ''' <summary>
    ''' Tree node for a whole building source set. Its values depend only on BuildingType, so assign
    ''' that before reading them.
    ''' </summary>
    Friend Class InfiltrationBuildingNode
        Inherits EDSL.Controls.Tree.Node

        ''' <summary>
        ''' Created with a new SourceSet so that GetACH has an object to read CIBSEBuildingSize from
        ''' even before a source set is assigned.
        ''' </summary>
        Private sourceSetField As New SourceSet()

        Public Property SourceSet() As SourceSet
            Get
                Return Me.sourceSetField

            End Get
            Set(ByVal value As SourceSet)
                Me.sourceSetField = value
            End Set
        End Property

        ''' <summary>
        ''' Maps the building file type to a display label. Any other enum value falls through the
        ''' Select and returns an empty string.
        ''' </summary>
        Public ReadOnly Property SourceTBDName() As String
            Get
                Dim RtnValue As String = ""
                Select Case buildFileTypeField
                    Case BuildFileType.Design
                        RtnValue = "Actual"
                    Case BuildFileType.Notional
                        RtnValue = "Notional"
                    Case BuildFileType.Reference
                        RtnValue = "Reference"
                End Select
                Return RtnValue
            End Get

        End Property

        Public Property BuildingType As BuildFileType
            Get
                Return Me.buildFileTypeField
            End Get
            Set(ByVal value As BuildFileType)
                Me.buildFileTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Only Reference buildings get a value, the fixed figure "10". Design and Notional return
        ''' an empty string rather than "-".
        ''' </summary>
        Public ReadOnly Property GetAirPermeability() As String
            Get
                Dim RtnValue As String = ""
                Select Case buildFileTypeField
                    Case BuildFileType.Reference
                        RtnValue = CStr(10)
                End Select
                Return RtnValue
            End Get
        End Property

        ''' <summary>
        ''' Backing field shared by BuildingType, SourceTBDName, GetAirPermeability and GetACH. VB
        ''' allows it to be declared after the members that use it.
        ''' </summary>
        Dim buildFileTypeField As BuildFileType


        ''' <summary>
        ''' For Reference, passes the same 10.0 that GetAirPermeability shows into
        ''' AverageInfiltrationRate, so the two displayed values stay consistent. The rate is
        ''' formatted to three decimals, for example 0.4567 becomes "0.456" or "0.457" by Format's
        ''' rounding. Other types return an empty string.
        ''' </summary>
        Public ReadOnly Property GetACH() As String
            Get
                Dim RtnValue As String = ""
                Select Case buildFileTypeField

                    Case BuildFileType.Reference
                        Dim ACH As Double = frmMain.myProject.AverageInfiltrationRate(SourceSet.CIBSEBuildingSize, 10.0)
                        RtnValue = Format(ACH, "0.000")
                End Select
                Return RtnValue
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node for a group of zones that share an activity and a name. Only the first zone in
    ''' Zones is ever consulted, so the group's zones are treated as alike.
    ''' </summary>
    Friend Class InfiltrationNode
        Inherits EDSL.Controls.Tree.Node
        ''' <summary>
        ''' Starts as an empty collection, which lets the Count checks below run safely before any
        ''' zones are assigned.
        ''' </summary>
        Private zonesField As New Collection(Of Zone)
        Private activityIDField As Integer
        Private icNameField As String
        Private buildFileTypeField As BuildFileType

        Private sourceSetField As New SourceSet()

        ''' <summary>
        ''' Returns the same backing field as ICName, not a label derived from the building type as
        ''' the building node does.
        ''' </summary>
        Public ReadOnly Property SourceTBDName() As String
            Get
                Return icNameField

            End Get
        End Property


        Public Property Zones() As Collection(Of Zone)
            Get
                Return Me.zonesField

            End Get
            Set(ByVal value As Collection(Of Zone))
                Me.zonesField = value
            End Set
        End Property

        Public Property activityID As Integer
            Get
                Return Me.activityIDField

            End Get
            Set(ByVal value As Integer)
                Me.activityIDField = value
            End Set
        End Property

        Public Property ICName As String
            Get
                Return Me.icNameField

            End Get
            Set(ByVal value As String)
                Me.icNameField = value
            End Set
        End Property

        Public Property BuildingType As BuildFileType
            Get
                Return Me.buildFileTypeField

            End Get
            Set(ByVal value As BuildFileType)
                Me.buildFileTypeField = value
            End Set
        End Property

        Public Property SourceSet() As SourceSet
            Get
                Return Me.sourceSetField

            End Get
            Set(ByVal value As SourceSet)
                Me.sourceSetField = value
            End Set
        End Property

        ''' <summary>
        ''' The default "-" is kept for Reference and for any case with no zones. Design returns the
        ''' first zone's stored air permeability.
        ''' </summary>
        Public ReadOnly Property GetAirPermeability() As String
            Get
                Dim RtnValue As String = "-"
                Select Case buildFileTypeField
                    Case BuildFileType.Design
                        If Zones.Count > 0 Then
                            RtnValue = Zones(0).AirPermeability
                        End If
                    Case BuildFileType.Notional
                        ' The notional building is chosen by the project's country, and the
                        ' per-zone lookup depends on that choice.
                        Dim NotionalBuilding As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Project.Country)
                        If Zones.Count > 0 Then
                            ' If no activity data is found for the first zone's ActivityID, the
                            ' permeability stays 0 and is still returned, so the caller sees "0"
                            ' rather than "-".
                            Dim ActivityData As HelperClasses.ActivityData = Project.ActivityLookupv2021(Zones(0).ActivityID)
                            Dim AirPermeabiliy As Double = 0
                            If Not ActivityData Is Nothing Then
                                ' The lookup uses the activity's lighting type and metal-clad
                                ' flag, whether the zone is heated only, and the building's gross
                                ' internal area.
                                AirPermeabiliy = NotionalBuilding.AirPerm.NotionalZoneAirPermLookup(ActivityData.TopLitSideLit, ActivityData.isMetalClad, SourceSet.Building.Project.IsZoneHeatedOnly(Zones(0)), SourceSet.Building.GrossInternalArea)
                            End If
                            ' The Double is converted implicitly with default formatting, so
                            ' unlike GetACH it is not fixed to three decimals.
                            RtnValue = AirPermeabiliy
                        End If

                End Select
                Return RtnValue
            End Get
        End Property


        ''' <summary>
        ''' Air changes per hour come from AverageInfiltrationRate using the building size and the
        ''' permeability found as in GetAirPermeability. Reference nodes return "-".
        ''' </summary>
        Public ReadOnly Property GetACH() As String
            Get
                Dim RtnValue As String = "-"
                Dim ACH As Double = 0
                Select Case buildFileTypeField
                    Case BuildFileType.Design
                        ' For Design, an empty Zones collection leaves the result as "-".
                        If Zones.Count > 0 Then
                            Dim AirPerm As Double = CStr(Zones(0).AirPermeability)
                            ACH = frmMain.myProject.AverageInfiltrationRate(SourceSet.CIBSEBuildingSize, AirPerm)
                            RtnValue = Format(ACH, "0.000")
                        End If
                    ' For Notional, the formatting below sits outside the zone check. An empty
                    ' Zones collection therefore returns "0.000" rather than "-".
                    Case BuildFileType.Notional
                        Dim NotionalBuilding As INotionalBuilding = NotionalFactory.CreateNotionalBuilding(Project.Country)
                        If Zones.Count > 0 Then
                            Dim ActivityData As HelperClasses.ActivityData = Project.ActivityLookupv2021(Zones(0).ActivityID)
                            Dim AirPermeabiliy As Double = 0
                            If Not ActivityData Is Nothing Then
                                AirPermeabiliy = NotionalBuilding.AirPerm.NotionalZoneAirPermLookup(ActivityData.TopLitSideLit, ActivityData.isMetalClad, SourceSet.Building.Project.IsZoneHeatedOnly(Zones(0)), SourceSet.Building.GrossInternalArea)
                            End If
                            ACH = frmMain.myProject.AverageInfiltrationRate(SourceSet.CIBSEBuildingSize, AirPermeabiliy)
                        End If
                        RtnValue = Format(ACH, "0.000")

                End Select
                Return RtnValue
            End Get
        End Property


    End Class


    ''' <summary>
    ''' Tree node for a set of building elements. Its Type is taken from the first element only.
    ''' </summary>
    Friend Class BuildingElementNode
        Inherits EDSL.Controls.Tree.Node

        Private buildingElementsField As New Collection(Of BuildingElement)

        Public Property BuildingElements() As Collection(Of BuildingElement)
            Get
                Return Me.buildingElementsField

            End Get
            Set(ByVal value As Collection(Of BuildingElement))
                Me.buildingElementsField = value
            End Set
        End Property

        ''' <summary>
        ''' Converts the first element's BEType through BETypeToString. An empty collection gives an
        ''' empty string.
        ''' </summary>
        Public ReadOnly Property Type() As String
            Get
                Dim RtnValue As String = ""
                If buildingElementsField.Count > 0 Then
                    RtnValue = (BETypeToString(buildingElementsField.Item(0).BEType))
                End If
                Return RtnValue
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node for one lighting zone. Almost every property reads straight through to the zone's
    ''' CurrentLights, so the values always reflect the zone's current state and nothing is cached.
    ''' </summary>
    Friend Class LightingZoneNode
        Inherits EDSL.Controls.Tree.Node

        Private zoneField As Zone

        ''' <summary>
        ''' Leaves zoneField as Nothing. The Zone property must then be set before any display
        ''' property is read, because each one dereferences the zone.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Sets the node text to the zone name and the Tag to the zone, so code holding only the
        ''' base Node can get back to the Zone.
        ''' </summary>
        Sub New(ByVal _zone As Zone)
            Me.zoneField = _zone
            Me.Text = _zone.Name
            Me.Tag = _zone
        End Sub

        Public Property Zone() As Zone
            Get
                Return Me.zoneField
            End Get
            Set(ByVal value As Zone)
                Me.zoneField = value
            End Set
        End Property

        Public ReadOnly Property APD() As String
            Get
                Return zoneField.CurrentLights.APDFullStr
            End Get
        End Property


        Public ReadOnly Property TopLitSideLit() As LitType
            Get
                Return zoneField.TopLitSideLit
            End Get
        End Property

        Public ReadOnly Property LampType() As ZoneLampType
            Get
                Return zoneField.CurrentLights.LampType
            End Get
        End Property

        Public ReadOnly Property DaylightControl() As String
            Get
                Return zoneField.CurrentLights.DLCFullStr
            End Get

        End Property

        ''' <summary>
        ''' Reads EffStr from the zone itself rather than from CurrentLights, unlike its neighbours.
        ''' </summary>
        Public ReadOnly Property LampEfficacy() As String
            Get
                Return Zone.EffStr
            End Get
        End Property

        Public ReadOnly Property GeneralLightingGain() As String
            Get
                Return zoneField.CurrentLights.GeneralLightingGainStr
            End Get

        End Property

        Public ReadOnly Property MaintenanceFactor() As String
            Get
                Return zoneField.CurrentLights.MaintenanceFactorStr
            End Get
        End Property

        Public ReadOnly Property DaylightFactor() As String
            Get
                Return zoneField.CurrentLights.DLFStr
            End Get
        End Property

        Public ReadOnly Property DesignDaylightFactor() As Double
            Get
                Return zoneField.CurrentLights.DesignDaylightFactor
            End Get
        End Property

        Public ReadOnly Property ConstantIlluminanceControl() As String
            Get
                Return zoneField.CurrentLights.ConstantIlluminanceControlStr
            End Get
        End Property

        Public ReadOnly Property bUserDaylightFactor() As Boolean
            Get
                Return zoneField.CurrentLights.bUserDaylightFactor
            End Get
        End Property

        Public ReadOnly Property UserDaylightFactor() As Double
            Get
                Return zoneField.CurrentLights.UserDaylightFactor
            End Get
        End Property

        Public ReadOnly Property MinimumPercentage() As String
            Get
                Return zoneField.CurrentLights.MinPercStr
            End Get
        End Property

        Public ReadOnly Property DesignIlluminance() As Double
            Get
                Return zoneField.CurrentLights.DesignIlluminance
            End Get
        End Property

        Public ReadOnly Property TargetIlluminance() As Double
            Get
                Return zoneField.CurrentLights.NCMTargetIlluminance
            End Get
        End Property

        Public ReadOnly Property NCMMinIlluminance() As Double
            Get
                Return zoneField.CurrentLights.NCMMinIlluminance
            End Get
        End Property

        Public ReadOnly Property NCMMaxIlluminance() As Double
            Get
                Return zoneField.CurrentLights.NCMMaxIlluminance
            End Get
        End Property

        ''' <summary>
        ''' A minimum illuminance only applies to photocell control. Dimming and on/off both return
        ''' the lights' MinIlluminance, while None or any other control type gives "-".
        ''' </summary>
        Public ReadOnly Property MinIlluminance() As String
            Get
                Dim RtnValue As String = "-"
                Select Case zoneField.CurrentLights.DaylightControl
                    Case DaylightControlType.None
                        RtnValue = "-"
                    Case DaylightControlType.PhotocellDimming
                        RtnValue = (zoneField.CurrentLights.MinIlluminance)
                    Case DaylightControlType.PhotocellOnOff
                        RtnValue = (zoneField.CurrentLights.MinIlluminance)
                End Select
                Return RtnValue
            End Get
        End Property

        Public ReadOnly Property ParasiticPower() As String
            Get
                Return zoneField.CurrentLights.ParaPwrStr
            End Get
        End Property

        Public ReadOnly Property PhotocellOnTimerClock() As String
            Get
                Return zoneField.CurrentLights.SensorTimerFullStr
            End Get
        End Property

        Public ReadOnly Property AreaCutOff() As String
            Get
                Return zoneField.CurrentLights.AreaCutStr
            End Get
        End Property

        Public ReadOnly Property DisplayLightingLampEfficacy() As String
            Get
                Return zoneField.CurrentLights.DispEffStr
            End Get
        End Property

        Public ReadOnly Property DisplayLightingATS() As String
            Get
                Return zoneField.CurrentLights.DispATSFullStr
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node for an HVAC model. It caches the name, description and system count when it is
    ''' constructed.
    ''' </summary>
    Friend Class HVACSetupNode
        Inherits EDSL.Controls.Tree.Node

        Dim isActive As Boolean
        Dim ModelField As TPDx2021.Model
        Dim NameField As String
        Dim DescField As String
        Dim NumField As Integer
        Dim labelField As Label

        Public Sub New(ByVal mdl As TPDx2021.Model, ByVal lbl As Label)
            ModelField = mdl
            NameField = mdl.Name
            DescField = mdl.Description
            ' Number is fixed to the system count at construction and is never refreshed, so
            ' systems added or removed later do not show here.
            NumField = mdl.Systems.Count
            Me.labelField = lbl
        End Sub

        Public Property Active() As Boolean
            Get
                Return isActive
            End Get
            Set(ByVal Value As Boolean)
                isActive = Value
            End Set
        End Property

        ''' <summary>
        ''' A rename updates the cached name and the model together, so the node and model stay in
        ''' step.
        ''' </summary>
        Public Property Name() As String
            Get
                Return NameField
            End Get
            Set(ByVal Value As String)
                NameField = Value
                ModelField.Name = Value
                ' The shared label follows the rename only while this node is flagged Active. The
                ' caller must set Active on the current node for the label to track it.
                If isActive Then
                    labelField.Text = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like Name, the description is written to both the cache and the model, but it never
        ''' touches the label.
        ''' </summary>
        Public Property Description() As String
            Get
                Return DescField
            End Get
            Set(ByVal Value As String)
                DescField = Value
                ModelField.Description = Value
            End Set
        End Property

        Public ReadOnly Property Number() As Integer
            Get
                Return NumField
            End Get
        End Property

        Public ReadOnly Property Model() As TPDx2021.Model
            Get
                Return ModelField
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Tree node for a lighting setup. It mirrors HVACSetupNode: the cached name and description
    ''' are written through to the setup, and the shared label is updated on rename only while
    ''' Active.
    ''' </summary>
    Friend Class LightingSetupNode
        Inherits EDSL.Controls.Tree.Node

        Dim isActive As Boolean
        Dim SetupField As LightingSetup
        Dim NameField As String
        Dim DescField As String
        Dim labelField As Label

        ''' <summary>
        ''' Takes the name and description from the setup once. Later changes made directly on the
        ''' setup do not reach this node's cached fields.
        ''' </summary>
        Public Sub New(ByVal ls As LightingSetup, ByVal lbl As Label)
            SetupField = ls
            NameField = ls.Name
            DescField = ls.Description
            Me.labelField = lbl
        End Sub

        Public Property Active() As Boolean
            Get
                Return isActive
            End Get
            Set(ByVal Value As Boolean)
                isActive = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return NameField
            End Get
            Set(ByVal Value As String)
                NameField = Value
                SetupField.Name = Value
                If isActive Then
                    labelField.Text = Value
                End If
            End Set
        End Property

        Public Property Description() As String
            Get
                Return DescField
            End Get
            Set(ByVal Value As String)
                DescField = Value
                SetupField.Description = Value
            End Set
        End Property

        Public ReadOnly Property Setup() As LightingSetup
            Get
                Return SetupField
            End Get
        End Property

    End Class

#End Region

#Region "Decimal Comparer Class"
    ''' <summary>
    ''' Compares numeric strings by value rather than as text, so "10" sorts after "9". The "-"
    ''' placeholder used by the node properties counts as zero.
    ''' </summary>
    Public Class DecimalComparer
        Implements IComparer(Of String)

        ''' <summary>
        ''' Defaults to ascending when the parameterless constructor is used.
        ''' </summary>
        Private order As SortOrder = SortOrder.Ascending

        Public Sub New()
        End Sub

        Public Sub New(ByVal order As SortOrder)
            Me.order = order
        End Sub
        ''' <summary>
        ''' For example, "-" against "0.5" gives a = 0 and b = 0.5, so the result is -1 ascending or
        ''' 1 descending. "-" against "0" compares equal.
        ''' </summary>
        Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements System.Collections.Generic.IComparer(Of String).Compare
            Dim RtnValue As Integer
            Dim a As Double = 0
            Dim b As Double = 0

            ' Any other non-numeric text makes Double.Parse throw, and parsing follows the current
            ' culture's decimal separator.
            If x <> "-" Then a = Double.Parse(x)
            If y <> "-" Then b = Double.Parse(y)

            ' Select Case True runs the first case whose condition is true, which turns the
            ' numeric comparison into -1, 0 or 1.
            Select Case (True)
                Case a > b : RtnValue = 1
                Case a = b : RtnValue = 0
                Case a < b : RtnValue = -1
            End Select

            ' Descending order is produced by negating the ascending result rather than by
            ' swapping the arguments.
            If Me.order = SortOrder.Descending Then
                RtnValue = (RtnValue * -1)
            End If
            Return RtnValue

        End Function

    End Class
#End Region

End Class

''' <summary>
''' Pairs an integer enum value with a display name, so a list control can show the text while code
''' reads back the numeric value.
''' </summary>
Friend Class ComboItem

    Private NameField As String
    Private EnumValueField As Integer

    Public Sub New(ByVal EnumValue As Integer, ByVal Name As String)
        NameField = Name
        EnumValueField = EnumValue
    End Sub

    Public ReadOnly Property EnumValue As Integer
        Get
            Return EnumValueField
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return NameField
        End Get
    End Property

    ''' <summary>
    ''' Returning the name makes controls that display items through ToString show the name rather
    ''' than the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NameField
    End Function

End Class
