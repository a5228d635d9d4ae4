' Stores a simple glazing system from an IDF input: a name with a U-value, a solar heat gain
' coefficient and a visible transmittance, with no range checks. All three numbers default to 0,
' so an unset value reads the same as an explicit zero.
Option Strict Off
Option Explicit On
Public Class clsIDFSimpleGlazingSystem
    Private myName As String
    Private myUValue As Single
    Private mySHGC As Single
    Private myVisTrans As Single

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property UValue As Single
        Get
            UValue = myUValue
        End Get
        Set(value As Single)
            myUValue = value
        End Set
    End Property
    Public Property SHGC As Single
        Get
            SHGC = mySHGC
        End Get
        Set(value As Single)
            mySHGC = value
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
