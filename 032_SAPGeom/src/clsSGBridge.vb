Partial Public Class clsSGBridge
    'Made up from two or more surfaces meeting at a junction
    'Used for calculating cold bridge heat loss

    'Description is arbitrary
    Private DescriptionField As String = ""
    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    'BridgeType is stored as sapBridgeType and exposed as its number
    Private BridgeTypeField As sapBridgeType = sapBridgeType.Unspecified
    Public Property BridgeType As Integer
        Get
            Return CInt(BridgeTypeField)
        End Get
        Set(value As Integer)
            ' Any integer is stored, including ones with no named sapBridgeType member, and is
            ' read back unchanged.
            BridgeTypeField = CType(value, sapBridgeType)
        End Set
    End Property

    'Length in m of junction between surfaces, ignoring concavity
    Private LengthField As Single = -1
    Public Property Length As Single
        Get
            Return LengthField
        End Get
        Set(value As Single)
            LengthField = value
        End Set
    End Property

    'Index of the dwelling this bridge belongs to
    Private ParentDwellingIndexField As Integer = -1
    Public Property ParentDwellingIndex As Integer
        Get
            Return ParentDwellingIndexField
        End Get
        Set(value As Integer)
            ParentDwellingIndexField = value
        End Set
    End Property

    'Unordered collection of surface (dwelling scope) indexes
    Private SurfaceIndexField() As Integer
    ''' <summary>
    ''' Set indexes in ascending order. The setter resizes the array to Index + 1, so writing index
    ''' 0 after index 1 drops the entry at 1.
    ''' </summary>
    Default Public Property SurfaceIndex(Index As Integer) As Integer
        Get
            Return SurfaceIndexField(Index)

        End Get
        Set(value As Integer)
            ReDim Preserve SurfaceIndexField(Index)
            SurfaceIndexField(Index) = value

        End Set
    End Property

    'Horizontal flag, set by TestHoriz
    Private IsHorizontalField As Boolean = False
    Public Property IsHorizontal As Boolean
        Get
            Return IsHorizontalField
        End Get
        Set(value As Boolean)
            IsHorizontalField = value
        End Set
    End Property

    'Concave flag, set by TestConvex
    Private IsConcaveField As Boolean = False
    Public Property IsConcave As Boolean
        Get
            Return IsConcaveField
        End Get
        Set(value As Boolean)
            IsConcaveField = value
        End Set
    End Property

    'Start point of the bridge (x, y, z)
    Private StartPointField() As Single
    Public Property StartPoint As Single()
        Get
            Return StartPointField
        End Get
        Set(value As Single())
            StartPointField = value
        End Set
    End Property

    'End point of the bridge (x, y, z)
    Private EndPointField() As Single
    Public Property EndPoint As Single()
        Get
            Return EndPointField
        End Get
        Set(value As Single())
            EndPointField = value
        End Set
    End Property

    'Descriptive text, set by RefreshExtraDetails
    Private ExtraDetailsField As String = ""
    Public Property ExtraDetails As String
        Get
            Return ExtraDetailsField
        End Get
        Set(value As String)
            ExtraDetailsField = value
        End Set
    End Property

    Private IgnoreField As Boolean = False
    Public Property Ignore As Boolean
        Get
            Return IgnoreField
        End Get
        Set(value As Boolean)
            IgnoreField = value
        End Set
    End Property

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''' HELPER SUBROUTINES''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

    Public Function GetParentDwelling() As clsSGDwelling
        ' ParentDwellingIndex must be a valid index into mySGData.Dwellings. It stays -1 until
        ' set, for example by clsSGDwelling when the bridge is added.
        Return mySGData.Dwelling(ParentDwellingIndexField)
    End Function

    Public Function GetSurface(Index As Integer) As clsSGSurface
        Return GetParentDwelling().Surface(SurfaceIndex(Index))
    End Function

    ''' <summary>
    ''' Sets IsConcave from the sign of (bridge direction x Surface1 direction) . Surface2 unit
    ''' vector. Needs StartPoint, EndPoint, Length and at least two surface indexes, as
    ''' SurfaceIndex(1) is always read.
    ''' </summary>
    Public Sub TestConvex()

        Dim bp2(2) As Single
        Dim Surface1 As clsSGSurface = GetSurface(0)
        Dim DirectionVector() As Single
        Dim Surface2 As clsSGSurface = GetSurface(1)

        'Establish an x-value, by constructing a co-ordinate in the direction of the 1st surface
        DirectionVector = Surface1.UnitVector
        ' The constructed point is EndPoint moved Length along Surface1's unit vector, so b below
        ' is that unit vector scaled by Length. A negative Length, such as the -1 default,
        ' reverses b and flips the concave result.
        bp2(0) = EndPoint(0) + LengthField * DirectionVector(0)
        bp2(1) = EndPoint(1) + LengthField * DirectionVector(1)
        bp2(2) = EndPoint(2) + LengthField * DirectionVector(2)

        'Cross product of the bridge direction (a) and the constructed direction (b)
        'a,b and c equate to x, y and z.
        Dim ax As Single = EndPoint(0) - StartPoint(0)
        Dim ay As Single = EndPoint(1) - StartPoint(1)
        Dim az As Single = EndPoint(2) - StartPoint(2)
        Dim bx As Single = bp2(0) - EndPoint(0)
        Dim by As Single = bp2(1) - EndPoint(1)
        Dim bz As Single = bp2(2) - EndPoint(2)
        Dim cx As Single = (ay * bz) - (az * by)
        Dim cy As Single = (az * bx) - (ax * bz)
        Dim cz As Single = (ax * by) - (ay * bx)

        'x-value is the cross product projected onto the 2nd surface's unit vector
        Dim NormalVector() As Single = Surface2.UnitVector
        ' Example: a = (0,0,2) and b = (2,0,0) give c = (0,4,0). With Surface2's unit vector
        ' (0,-1,0), XValue is -4, so the bridge is concave.
        Dim XValue As Single = (NormalVector(0) * cx) + (NormalVector(1) * cy) + (NormalVector(2) * cz)
        ' XValue grows with both the bridge span and Length, so this fixed 0.0001 band is
        ' relatively tighter on long bridges. A NaN XValue fails all three tests and leaves
        ' IsConcave at its earlier value.
        If IsWithin(0.0001, XValue, 0) Then
            IsConcaveField = False 'A co-linear bridge (i.e. not concave or convex) is designated as non-concave (i.e. convex)
        ElseIf XValue > 0 Then
            IsConcaveField = False
        ElseIf XValue < 0 Then
            IsConcaveField = True
        Else
            'this is raised in cases where the input x-valueis non-numeric (which puts it in these categories), this should never happen
        End If
    End Sub

    Public Sub TestHoriz()
        ' Horizontal when the start and end heights (z, index 2) agree within 0.01. Both points
        ' must be set.
        If IsWithin(0.01, StartPointField(2), EndPointField(2)) Then
            IsHorizontalField = True
        Else
            IsHorizontalField = False
        End If
    End Sub

    ''' <summary>
    ''' Reads IsHorizontal, so call TestHoriz first or the altitude sentence follows a stale or
    ''' default flag.
    ''' </summary>
    Public Sub RefreshExtraDetails()
        Dim Temp As String = ""
        Dim Surface1 As clsSGSurface
        Surface1 = GetSurface(0)

        ' A single stored index means both faces of the junction belong to one surface, so only
        ' one description is written.
        If SurfaceIndexField.Count = 1 Then

            'Both sides of this bridge are the same surface
            Temp = "Both surfaces: orientation " & Rnd3(Surface1.Orientation) & ", inclination " & Rnd3(Surface1.Inclination) & ". "
        Else

            'The two sides of this bridge are separate surfaces
            Dim Surface2 As clsSGSurface
            Surface2 = GetSurface(1)

            Temp = EnumToStringDetailedType(Surface1.DetailedType) & ": orientation " & Rnd3(Surface1.Orientation) & ", inclination " & Rnd3(Surface1.Inclination) & ". "
            Temp = Temp & EnumToStringDetailedType(Surface2.DetailedType) & ": orientation " & Rnd3(Surface2.Orientation) & ", inclination " & Rnd3(Surface2.Inclination) & "."

        End If

        If IsHorizontalField Then
            ' Altitude is taken from the start point's z.
            Temp = Temp & " Horizontal bridge at altitude " & Rnd3(StartPointField(2)) & "m."
        End If

        ExtraDetailsField = Temp

    End Sub

    Public Function IsMulti() As Boolean
        'Covers bridge types 201-205
        Select Case Me.BridgeType
            Case Is = 201, 202, 203, 204, 205 : Return True
            Case Else : Return False
        End Select
    End Function

End Class
