' Stand-in for the host's TPD type library: a storage tank (plant component).
Public Class Tank
    Inherits TPDComponentBase
    Implements PlantComponent
    Implements ITank

    Public Property AmbTemp As New ProfileData
    Public Property Setpoint As New ProfileData
    Public Property Height As Double
    Public Property InsConductivity As Double
    Public Property InsThickness As Double
    Public Property Volume As Double
    Public Property DesignPressureDrop1 As Double
    Public Property DesignPressureDrop2 As Double
    Public Property DesignPressureDrop3 As Double
    Public Property HeatExEff1 As Double
    Public Property HeatExEff2 As Double
    Public Property DefinedHeatLoss As Double
    Public Property Flags As Integer

    Private ReadOnly Property ITank_AmbTemp As ProfileData Implements ITank.AmbTemp
        Get
            Return Me.AmbTemp
        End Get
    End Property

    Private ReadOnly Property ITank_Setpoint As ProfileData Implements ITank.Setpoint
        Get
            Return Me.Setpoint
        End Get
    End Property

    Private Property ITank_Height As Double Implements ITank.Height
        Get
            Return Me.Height
        End Get
        Set(value As Double)
            Me.Height = value
        End Set
    End Property

    Private Property ITank_InsConductivity As Double Implements ITank.InsConductivity
        Get
            Return Me.InsConductivity
        End Get
        Set(value As Double)
            Me.InsConductivity = value
        End Set
    End Property

    Private Property ITank_InsThickness As Double Implements ITank.InsThickness
        Get
            Return Me.InsThickness
        End Get
        Set(value As Double)
            Me.InsThickness = value
        End Set
    End Property

    Private Property ITank_Volume As Double Implements ITank.Volume
        Get
            Return Me.Volume
        End Get
        Set(value As Double)
            Me.Volume = value
        End Set
    End Property

    Private Property ITank_DesignPressureDrop1 As Double Implements ITank.DesignPressureDrop1
        Get
            Return Me.DesignPressureDrop1
        End Get
        Set(value As Double)
            Me.DesignPressureDrop1 = value
        End Set
    End Property

    Private Property ITank_DesignPressureDrop2 As Double Implements ITank.DesignPressureDrop2
        Get
            Return Me.DesignPressureDrop2
        End Get
        Set(value As Double)
            Me.DesignPressureDrop2 = value
        End Set
    End Property

    Private Property ITank_DesignPressureDrop3 As Double Implements ITank.DesignPressureDrop3
        Get
            Return Me.DesignPressureDrop3
        End Get
        Set(value As Double)
            Me.DesignPressureDrop3 = value
        End Set
    End Property

    Private Property ITank_HeatExEff1 As Double Implements ITank.HeatExEff1
        Get
            Return Me.HeatExEff1
        End Get
        Set(value As Double)
            Me.HeatExEff1 = value
        End Set
    End Property

    Private Property ITank_HeatExEff2 As Double Implements ITank.HeatExEff2
        Get
            Return Me.HeatExEff2
        End Get
        Set(value As Double)
            Me.HeatExEff2 = value
        End Set
    End Property

    Private Property ITank_DefinedHeatLoss As Double Implements ITank.DefinedHeatLoss
        Get
            Return Me.DefinedHeatLoss
        End Get
        Set(value As Double)
            Me.DefinedHeatLoss = value
        End Set
    End Property

    Private Property ITank_Flags As Integer Implements ITank.Flags
        Get
            Return Me.Flags
        End Get
        Set(value As Integer)
            Me.Flags = value
        End Set
    End Property
End Class
