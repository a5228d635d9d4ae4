' Holds the settings of one frame as private fields behind read/write properties, with no logic,
' validation or events linking them. Each Get returns its field through the property name and each
' Set overwrites it, so callers may set values in any order and read back exactly what they
' stored. Option Strict Off lets callers assign values of other numeric or string types, which are
' converted implicitly on assignment.
Option Strict Off
Option Explicit On
''' <summary>
''' Plain property holder for a frame object. Every field starts at zero, False or Nothing until it
''' is set.
''' </summary>
Public Class clsIDFFrame
    ''' <summary>
    ''' Name starts as Nothing and accepts Nothing, or a name another frame already uses, without
    ''' complaint.
    ''' </summary>
    Private myName As String
    ''' <summary>
    ''' Stored as given. AverageFrameThickness on the fenestration surface derives its own width
    ''' from areas and outline and does not read this value.
    ''' </summary>
    Private myFrameWidth As Single
    ''' <summary>
    ''' Conductance, emissivity and absorptance are held as Single, about seven significant digits,
    ''' so a Double assigned under Option Strict Off is rounded when stored.
    ''' </summary>
    Private myFrameConductance As Single
    Private myFrameEmissivity As Single
    Private myFrameSolarAbs As Single
    Private myFrameVisibleAbs As Single
    Private myAHTResolved As Boolean
    ''' <summary>
    ''' Long is 64-bit in VB.NET, so an index set from an Integer widens without loss; zero is also
    ''' the value before any assignment, so a stored zero cannot be told from an unset index.
    ''' </summary>
    Private myBEIndex As Long
    Private myConstrIndex As Long
    ''' <summary>
    ''' IsExposed and AHTResolved both start False, so a frame whose flags were never set reads as
    ''' not exposed.
    ''' </summary>
    Private myIsExposed As Boolean

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property AHTResolved As Boolean
        Get
            AHTResolved = myAHTResolved
        End Get
        Set(value As Boolean)
            myAHTResolved = value
        End Set
    End Property
    Public Property BEIndex As Long
        Get
            BEIndex = myBEIndex
        End Get
        Set(value As Long)
            myBEIndex = value
        End Set
    End Property
    Public Property ConstrIndex As Long
        Get
            ConstrIndex = myConstrIndex
        End Get
        Set(value As Long)
            myConstrIndex = value
        End Set
    End Property
    Public Property FrameConductance As Single
        Get
            FrameConductance = myFrameConductance
        End Get
        Set(value As Single)
            myFrameConductance = value
        End Set
    End Property
    Public Property FrameEmissivity As Single
        Get
            FrameEmissivity = myFrameEmissivity
        End Get
        Set(value As Single)
            myFrameEmissivity = value
        End Set
    End Property
    Public Property FrameSolarAbs As Single
        Get
            FrameSolarAbs = myFrameSolarAbs
        End Get
        Set(value As Single)
            myFrameSolarAbs = value
        End Set
    End Property
    Public Property FrameVisibleAbs As Single
        Get
            FrameVisibleAbs = myFrameVisibleAbs
        End Get
        Set(value As Single)
            myFrameVisibleAbs = value
        End Set
    End Property
    Public Property FrameWidth As Single
        Get
            FrameWidth = myFrameWidth
        End Get
        Set(value As Single)
            myFrameWidth = value
        End Set
    End Property
    Public Property IsExposed As Boolean
        Get
            IsExposed = myIsExposed
        End Get
        Set(value As Boolean)
            myIsExposed = value
        End Set
    End Property
End Class
