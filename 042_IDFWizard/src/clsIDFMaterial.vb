' Stores a material definition from an IDF input as independent properties, with no logic of its
' own. The physical fields all default to 0, so an unset value cannot be told apart from a real
' zero. These are conductivity, density, specific heat, thickness, thermal resistance and the
' three absorptances. HasProperties, IsIRT and IsAirGap are separate flags that callers set and
' read. The class does not derive any of them from the numeric values.
Option Strict Off
Option Explicit On
Public Class clsIDFMaterial
    'material objects have different schemas defined by their names
    'without any affiliation to which class or subclass it belongs to
    'thus the TAs have no restriction as to what is the parent of materials
    'since materials are so important then we should force it to be the project
    'since release 1804 (but not before!)
    Private myName As String
    ''' <summary>
    ''' A free-text description kept alongside Name and not derived from it.
    ''' </summary>
    Private myOurDescription As String
    Private myConductivity As Single
    Private myDensity As Single
    ''' <summary>
    ''' The flag is stored exactly as given; the class never sets it based on whether the numeric
    ''' fields were filled.
    ''' </summary>
    Private myHasProperties As Boolean
    Private mySolarAbs As Single
    Private mySpecificHeat As Single
    Private myThermalAbs As Single
    ''' <summary>
    ''' Thermal resistance is held separately from conductivity and thickness and is not computed
    ''' from them.
    ''' </summary>
    Private myThermResist As Single
    Private myThickness As Single
    Private myVisibleAbs As Single
    ''' <summary>
    ''' IsIRT and IsAirGap are independent booleans, so both can be True at the same time.
    ''' </summary>
    Private myIsIRT As Boolean
    Private myIsAirGap As Boolean

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property OurDescription As String
        Get
            OurDescription = myOurDescription
        End Get
        Set(value As String)
            myOurDescription = value
        End Set
    End Property
    Public Property Conductivity As Single
        Get
            Conductivity = myConductivity
        End Get
        Set(value As Single)
            myConductivity = value
        End Set
    End Property
    Public Property Density As Single
        Get
            Density = myDensity
        End Get
        Set(value As Single)
            myDensity = value
        End Set
    End Property
    Public Property HasProperties As Boolean
        Get
            HasProperties = myHasProperties
        End Get
        Set(value As Boolean)
            myHasProperties = value
        End Set
    End Property
    Public Property IsAirGap As Boolean
        Get
            IsAirGap = myIsAirGap
        End Get
        Set(value As Boolean)
            myIsAirGap = value
        End Set
    End Property
    Public Property IsIRT As Boolean
        Get
            IsIRT = myIsIRT
        End Get
        Set(value As Boolean)
            myIsIRT = value
        End Set
    End Property

    Public Property SolarAbs As Single
        Get
            SolarAbs = mySolarAbs
        End Get
        Set(value As Single)
            mySolarAbs = value
        End Set
    End Property
    Public Property SpecificHeat As Single
        Get
            SpecificHeat = mySpecificHeat
        End Get
        Set(value As Single)
            mySpecificHeat = value
        End Set
    End Property
    Public Property ThermResist As Single
        Get
            ThermResist = myThermResist
        End Get
        Set(value As Single)
            myThermResist = value
        End Set
    End Property
    Public Property ThermalAbs As Single
        Get
            ThermalAbs = myThermalAbs
        End Get
        Set(value As Single)
            myThermalAbs = value
        End Set
    End Property

    Public Property Thickness As Single
        Get
            Thickness = myThickness
        End Get
        Set(value As Single)
            myThickness = value
        End Set
    End Property
    Public Property VisibleAbs As Single
        Get
            VisibleAbs = myVisibleAbs
        End Get
        Set(value As Single)
            myVisibleAbs = value
        End Set
    End Property

End Class
