' Keeps the optical and thermal data of one pane as plain fields behind read/write properties,
' with no calculation tying them together. Reflectance and infrared emissivity are held separately
' for the front and back, so a pane that differs by side is kept as given, while solar and visible
' transmittance each have a single value with no front/back split. Callers fill the properties in
' any order; each Get returns exactly the last Set, and numbers never assigned read as 0.
Option Strict Off
Option Explicit On
''' <summary>
''' One glass pane with separate front and back values for solar reflectance, visible reflectance
''' and infrared emissivity, plus transmittances, thickness and conductivity.
''' </summary>
Public Class clsIDFPane
    ''' <summary>
    ''' Name starts as Nothing and accepts Nothing, or a name another pane already uses, without
    ''' complaint.
    ''' </summary>
    Private myName As String
    Private myConductivity As Single
    Private myBackIREmiss As Single
    Private myBackSolarRefl As Single
    Private myBackVisRefl As Single
    ''' <summary>
    ''' Front and back fields pair up by name; turning the pane the other way round means exchanging
    ''' each Front value with its Back counterpart, since nothing in this class does that.
    ''' </summary>
    Private myFrontIREmiss As Single
    Private myFrontSolarRefl As Single
    Private myFrontVisRefl As Single
    ''' <summary>
    ''' All values are stored as given, with no range check. For a physically valid pane,
    ''' transmittance plus reflectance on one side stays at or below 1.
    ''' </summary>
    Private mySolarTrans As Single
    ''' <summary>
    ''' Thickness and Conductivity are stored apart and never combined here; a caller wanting
    ''' conductance divides Conductivity by Thickness, which gives Infinity if Thickness is still 0,
    ''' or NaN when both are 0.
    ''' </summary>
    Private myThickness As Single
    Private myVisTrans As Single

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property

    Public Property BackIREmiss As Single
        Get
            BackIREmiss = myBackIREmiss
        End Get
        Set(value As Single)
            myBackIREmiss = value
        End Set
    End Property
    Public Property BackSolarRefl As Single
        Get
            BackSolarRefl = myBackSolarRefl
        End Get
        Set(value As Single)
            myBackSolarRefl = value
        End Set
    End Property
    Public Property BackVisRefl As Single
        Get
            BackVisRefl = myBackVisRefl
        End Get
        Set(value As Single)
            myBackVisRefl = value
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
    Public Property FrontIREmiss As Single
        Get
            FrontIREmiss = myFrontIREmiss
        End Get
        Set(value As Single)
            myFrontIREmiss = value
        End Set
    End Property
    Public Property FrontSolarRefl As Single
        Get
            FrontSolarRefl = myFrontSolarRefl
        End Get
        Set(value As Single)
            myFrontSolarRefl = value
        End Set
    End Property
    Public Property FrontVisRefl As Single
        Get
            FrontVisRefl = myFrontVisRefl
        End Get
        Set(value As Single)
            myFrontVisRefl = value
        End Set
    End Property
    Public Property SolarTrans As Single
        Get
            SolarTrans = mySolarTrans
        End Get
        Set(value As Single)
            mySolarTrans = value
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
    Public Property VisTrans As Single
        Get
            VisTrans = myVisTrans
        End Get
        Set(value As Single)
            myVisTrans = value
        End Set
    End Property
End Class
