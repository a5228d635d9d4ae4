' Stand-in for the host's TAS3D 3D model library: the rest of T3DDocument as 033 uses it: the window point
' calculation at the set calculation time (plain sun path of DaylightWindowSunlit, no physics) and its factors.
Imports System.Linq
Imports System.Runtime.InteropServices

Partial Public Class T3DDocument

    Private windowFactors As Double()

    Public Sub DaylightGrid(size As Single, margin As Single, height As Single, buildingAngle As Integer)
        DaylightGrid(size, margin, height, buildingAngle <> 0)
    End Sub

    ''' <summary>Works out every opening's factor at the calculation time: 1 when sunlit, else 0. Returns 0 on
    ''' success, 1 when no model is open.</summary>
    Public Function DoWindowPointCalculation(a As Integer, b As Integer, c As Integer, d As Integer) As Integer
        If buildingField Is Nothing Then Return 1
        windowFactors = GetWindowRefs().Select(Function(r) If(DaylightWindowSunlit(r, calcDay, calcHour), 1.0, 0.0)).ToArray()
        Return 0
    End Function

    ''' <summary>The openings' references and their factors from the last window point calculation.</summary>
    Public Sub GetWindowFactors(<Out> ByRef names As Object, <Out> ByRef factors As Object)
        names = GetWindowRefs()
        factors = windowFactors
    End Sub
End Class
