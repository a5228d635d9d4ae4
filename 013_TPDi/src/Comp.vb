''' <summary>
''' Plain data holders describe plant components: CompBase carries a name, a GUID, an untyped
''' pointer to the matching TPD object and a numeric type, Comp adds the applied unit, and each
''' subclass adds the ratings of one kind of component. Most members store and return a backing
''' field without any checks. ExchangerComp builds its own supply and extract FanComp at
''' construction and derives its design flow from them. ChilledBeamComp owns a ChilledBeamSizer and
''' links to optional cooling and heating CompGroup parents, turning all three into one
''' comma-separated schedule row.
''' </summary>
Public Class Comp
    Inherits CompBase

    Private AppliedUnitField As String

    Sub New()
        MyBase.New()
    End Sub
    Property AppliedUnit As String
        Get
            Return AppliedUnitField
        End Get
        Set(value As String)
            AppliedUnitField = value
        End Set
    End Property


End Class

Public Class DXCoilComp
    Inherits Comp

    ''' <summary>
    ''' The DX coil ratings are stored as given; IsUnit is a flag that this class itself never
    ''' reads.
    ''' </summary>
    Private CoolingCapacityField As Double, HeatingCapacityField As Double, IsUnitField As Boolean

    Sub New()
        MyBase.New()
    End Sub

    Property CoolingCapacity As Double
        Get
            Return CoolingCapacityField
        End Get
        Set(value As Double)
            CoolingCapacityField = value
        End Set
    End Property

    Property HeatingCapacity As Double
        Get
            Return HeatingCapacityField
        End Get
        Set(value As Double)
            HeatingCapacityField = value
        End Set
    End Property
    Property IsUnit As Boolean
        Get
            Return IsUnitField
        End Get
        Set(value As Boolean)
            IsUnitField = value
        End Set
    End Property

End Class


Public Class HeatPumpComp
    Inherits Comp

    Private CoolingCapacityField As Double, HeatingCapacityField As Double, AttachedUnitsField As Integer, MethodField As TPD.tpdHeatPumpType

    Sub New()
        MyBase.New()
    End Sub

    Property CoolingCapacity As Double
        Get
            Return CoolingCapacityField
        End Get
        Set(value As Double)
            CoolingCapacityField = value
        End Set
    End Property

    Property HeatingCapacity As Double
        Get
            Return HeatingCapacityField
        End Get
        Set(value As Double)
            HeatingCapacityField = value
        End Set
    End Property

    Property AttachedUnits As Integer
        Get
            Return AttachedUnitsField
        End Get
        Set(value As Integer)
            AttachedUnitsField = value
        End Set
    End Property

    Property Method As TPD.tpdHeatPumpType
        Get
            Return MethodField
        End Get
        Set(value As TPD.tpdHeatPumpType)
            MethodField = value
        End Set
    End Property


End Class

Public Class BoilerComp
    Inherits Comp

    Private HeatingCapacityField As Double

    Sub New()
        MyBase.New()
    End Sub


    Property HeatingCapacity As Double
        Get
            Return HeatingCapacityField
        End Get
        Set(value As Double)
            HeatingCapacityField = value
        End Set
    End Property

End Class

Public Class ExchangerComp
    Inherits Comp

    Private DesignFlowRateField As Double, SupplyFanField As FanComp, ExtractFanField As FanComp

    Sub New()
        MyBase.New()
        ' Both fans are created here and the properties exposing them are read-only, so callers
        ' change fan data through these same instances and DesignFlowRate never meets a Nothing
        ' fan.
        SupplyFanField = New FanComp()
        ExtractFanField = New FanComp()
    End Sub

    ReadOnly Property DesignFlowRate As Double
        Get
            'Return the highest design flow for an exchanger
            DesignFlowRateField = 0
            ' The value is recomputed on every read as the larger of the two fan flows, floored at
            ' zero: supply 1.2 and extract 0.9 give 1.2, while two negative flows give 0. The
            ' field only caches the result until the next read.
            If DesignFlowRateField < SupplyFanField.DesignFlowRate Then DesignFlowRateField = SupplyFanField.DesignFlowRate
            If DesignFlowRateField < ExtractFanField.DesignFlowRate Then DesignFlowRateField = ExtractFanField.DesignFlowRate
            Return DesignFlowRateField
        End Get
    End Property

    ReadOnly Property SupplyFan As FanComp
        Get
            Return SupplyFanField
        End Get
    End Property

    ReadOnly Property ExtractFan As FanComp
        Get
            Return ExtractFanField
        End Get
    End Property


End Class

Public Class FanComp
    Inherits Comp
    Private DesignFlowRateField As Double

    Sub New()
        MyBase.New()
    End Sub


    Property DesignFlowRate As Double
        Get
            Return DesignFlowRateField
        End Get
        Set(value As Double)
            DesignFlowRateField = value
        End Set
    End Property

End Class

Public Class ChilledBeamComp
    Inherits Comp

    ''' <summary>
    ''' The group parents are optional links and may stay Nothing; the sizer is created by the
    ''' constructor, but the setter may replace it.
    ''' </summary>
    Private CoolingGroupParentField As CompGroup, HeatingGroupParentField As CompGroup, ChilledBeamDataField As ChilledBeamSizer
    Sub New()
        MyBase.New()
        ChilledBeamDataField = New ChilledBeamSizer
    End Sub
    Property CoolingGroupParent As CompGroup
        Get
            Return CoolingGroupParentField
        End Get
        Set(value As CompGroup)
            CoolingGroupParentField = value
        End Set
    End Property
    Property HeatingGroupParent As CompGroup
        Get
            Return HeatingGroupParentField
        End Get
        Set(value As CompGroup)
            HeatingGroupParentField = value
        End Set
    End Property
    Property ChilledBeamData As ChilledBeamSizer
        Get
            Return ChilledBeamDataField
        End Get
        Set(value As ChilledBeamSizer)
            ChilledBeamDataField = value
        End Set
    End Property

    Function ScheduleHeaderString() As String
        ' The header holds the sizer's own columns followed by two group columns, in the same
        ' order ScheduleString appends them, so header and rows stay aligned.
        Return ChilledBeamData.ScheduleHeaderString() & ", Cooling Group Name, Heating Group Name"
    End Function

    Function ScheduleString() As String
        ' This needs ChilledBeamData to be set. A missing group parent becomes an empty column
        ' rather than being dropped, so a beam with only a cooling group named CoolName yields the
        ' sizer row, then ", CoolName, " with the last field blank.
        Dim RetVal As String = ChilledBeamData.ScheduleString()
        Dim CoolingGroup As String = ""
        If CoolingGroupParent IsNot Nothing Then CoolingGroup = CoolingGroupParent.Name
        Dim HeatingGroup As String = ""
        If HeatingGroupParent IsNot Nothing Then HeatingGroup = HeatingGroupParent.Name

        Return RetVal & ", " & CoolingGroup & ", " & HeatingGroup
    End Function


End Class

' Base Class for Components and ComponentGroups
Public Class CompBase
    ''' <summary>
    ''' TypeField holds a tpdiEnums.ComponentType, yet the Type property reads and writes it as an
    ''' Integer and relies on implicit conversion between the two.
    ''' </summary>
    Private NameField As String, GUIDField As String, TPDObjectPointerField As Object, TypeField As tpdiEnums.ComponentType

    Sub New()
    End Sub

    Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property

    Property TPDObjectPointer As Object
        Get
            Return TPDObjectPointerField
        End Get
        Set(value As Object)
            TPDObjectPointerField = value
        End Set
    End Property

    Property Type As Integer
        Get
            Return TypeField
        End Get
        Set(value As Integer)
            TypeField = value
        End Set
    End Property


End Class
