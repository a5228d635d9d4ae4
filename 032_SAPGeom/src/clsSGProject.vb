''' <summary>
''' Holds the in-memory geometry for surfaces and their windows. A clsSGSurface owns a vertex holder
''' for its polygon, optional holes and windows, and orientation data, and it reaches back into the
''' global mySGData through its parent dwelling index, storey name and extra-surface index. Growable
''' arrays are kept as fields with separate counts, filled either by indexed setters or by the
''' Add...Last methods. The dart methods project a point onto the line given for one vertex index
''' and insert the result as a new vertex, shifting the per-vertex BridgeDone flags so each flag
''' stays with its vertex. Wipe resets a surface or window to sentinel values and marks it ignored,
''' and SimpleTwistCuts keeps two parallel arrays of indices and distances that grow together.
''' </summary>
Public Class clsSGSurface
    ''' <summary>
    ''' Index into mySGData.Dwelling; -1 means no parent is set, so ParentStorey and GetExtraSurface
    ''' cannot be used until it is assigned.
    ''' </summary>
    Private ParentDwellingIndexField As Integer = -1
    Private SubIndexField As Integer = -1
    Private VHField As New clsSGVertexHolder
    Private SurfTypeField As sapSurfType = sapSurfType.Unspecified
    ''' <summary>
    ''' One flag per vertex of VH; it is resized to VH.NumVerts on every access and shifted by the
    ''' dart inserts so flag i stays with vertex i.
    ''' </summary>
    Private BridgeDoneField() As Boolean
    Private DetailedTypeField As sapDetailedType = sapDetailedType.Unspecified
    Private UnitVectorField() As Single
    ''' <summary>
    ''' Wipe sets Orientation and Inclination to -99999; CreateUnitVector takes its angles as
    ''' arguments and does not update these two fields.
    ''' </summary>
    Private OrientationField As Single
    Private InclinationField As Single
    Private BEGuidField As String
    Private IgnoreField As Boolean = False
    Private ZoneSurfaceGUID1Field As String = ""
    Private ZoneSurfaceGUID2Field As String = ""
    Private TBDCodeField As String = ""
    Private WindowsField() As clsSGWindow
    ''' <summary>
    ''' Kept in step by the Windows setter and AddWindowLast, but it can also be assigned directly
    ''' through NumWindows.
    ''' </summary>
    Private NumWindowsField As Integer
    Private StoreyNameField As String
    Private StoreyIndexField As Integer
    Private LinkStoreyIndexField As Integer = -1
    Private AdjustedForIntWallsField As Boolean = False
    Private HasMergedField As Boolean = False
    Private ParentZoneLivingField As Boolean = False
    Private HolesField() As clsSGVertexHolder
    Private NumHolesField As Integer
    ''' <summary>
    ''' -1 means no extra surface; GetExtraSurface uses this value as an index into the dwelling's
    ''' ExtraSurfaces.
    ''' </summary>
    Private ExtraSurfIndexField As Integer = -1
    Private LinkZoneGUIDField As String = ""
    Private SecondaryConsNameField As String = ""
    Private SecondaryBEFractionField As Single = 0

    Public Property SecondaryConsName As String
        Get
            Return SecondaryConsNameField
        End Get
        Set(value As String)
            SecondaryConsNameField = value
        End Set
    End Property
    Public Property SecondaryBEFraction As Single
        Get
            Return SecondaryBEFractionField
        End Get
        Set(value As Single)
            SecondaryBEFractionField = value
        End Set
    End Property

    Public Property LinkZoneGUID As String
        Get
            Return LinkZoneGUIDField
        End Get
        Set(value As String)
            LinkZoneGUIDField = value
        End Set
    End Property
    Public Property ParentZoneLiving As Boolean
        Get
            Return ParentZoneLivingField
        End Get
        Set(value As Boolean)
            ParentZoneLivingField = value
        End Set
    End Property
    Public Property AdjustedForIntWalls As Boolean
        Get
            Return AdjustedForIntWallsField
        End Get
        Set(value As Boolean)
            AdjustedForIntWallsField = value
        End Set
    End Property
    Public Property HasMerged As Boolean
        Get
            Return HasMergedField
        End Get
        Set(value As Boolean)
            HasMergedField = value
        End Set
    End Property
    Public Property StoreyName As String
        Get
            Return StoreyNameField
        End Get
        Set(value As String)
            StoreyNameField = value
        End Set
    End Property
    Public Property StoreyIndex As Integer
        Get
            Return StoreyIndexField
        End Get
        Set(value As Integer)
            StoreyIndexField = value
        End Set
    End Property
    Public Property TBDCode As String
        Get
            Return TBDCodeField
        End Get
        Set(value As String)
            TBDCodeField = value
        End Set
    End Property
    Public Property ParentDwellingIndex As Integer
        Get
            Return ParentDwellingIndexField
        End Get
        Set(value As Integer)
            ParentDwellingIndexField = value
        End Set
    End Property
    Public Property SubIndex As Integer
        Get
            Return SubIndexField
        End Get
        Set(value As Integer)
            SubIndexField = value
        End Set
    End Property
    Public Property VH As clsSGVertexHolder
        Get
            Return VHField
        End Get
        Set(value As clsSGVertexHolder)
            VHField = value
        End Set
    End Property
    ''' <summary>
    ''' The field is an sapSurfType enum but is exposed as Integer, so values are converted on every
    ''' get and set.
    ''' </summary>
    Public Property SurfType As Integer
        Get
            Return SurfTypeField
        End Get
        Set(value As Integer)
            SurfTypeField = value
        End Set
    End Property
    ''' <summary>
    ''' Default indexed property, so surface(i) reads or writes the flag for vertex i.
    ''' </summary>
    Default Public Property BridgeDone(Index As Integer) As Boolean
        Get
            ' ReDim Preserve sizes the array to exactly NumVerts entries before use, so new
            ' entries start False and flags past a reduced vertex count are dropped; an Index
            ' outside 0 to NumVerts - 1 still throws.
            ReDim Preserve BridgeDoneField(VH.NumVerts - 1)
            Return BridgeDoneField(Index)
        End Get
        Set(value As Boolean)
            ReDim Preserve BridgeDoneField(VH.NumVerts - 1)
            BridgeDoneField(Index) = value
        End Set
    End Property
    Public Property DetailedType As Integer
        Get
            Return DetailedTypeField
        End Get
        Set(value As Integer)
            DetailedTypeField = value
        End Set
    End Property
    Public Property UnitVector As Single()
        Get
            Return UnitVectorField
        End Get
        Set(value As Single())
            UnitVectorField = value
        End Set
    End Property
    Public Property Orientation As Single
        Get
            Return OrientationField
        End Get
        Set(value As Single)
            OrientationField = value
        End Set
    End Property
    Public Property Inclination As Single
        Get
            Return InclinationField
        End Get
        Set(value As Single)
            InclinationField = value
        End Set
    End Property
    Public Property BEGuid As String
        Get
            Return BEGuidField
        End Get
        Set(value As String)
            BEGuidField = value
        End Set
    End Property
    Public Property Ignore As Boolean
        Get
            Return IgnoreField
        End Get
        Set(value As Boolean)
            IgnoreField = value
        End Set
    End Property
    Public Property ZoneSurfaceGUID1 As String
        Get
            Return ZoneSurfaceGUID1Field
        End Get
        Set(value As String)
            ZoneSurfaceGUID1Field = value
        End Set
    End Property
    Public Property ZoneSurfaceGUID2 As String
        Get
            Return ZoneSurfaceGUID2Field
        End Get
        Set(value As String)
            ZoneSurfaceGUID2Field = value
        End Set
    End Property
    Public Property Windows(Index As Integer) As clsSGWindow
        Get
            Return WindowsField(Index)
        End Get
        Set(value As clsSGWindow)
            ' Resizes the array to end at Index, so windows stored beyond it are discarded and
            ' NumWindows becomes Index + 1; with 3 windows, setting Windows(0) leaves 1.
            ReDim Preserve WindowsField(Index)
            WindowsField(Index) = value
            NumWindowsField = Index + 1
        End Set
    End Property
    Public Property NumWindows As Integer
        Get
            Return NumWindowsField
        End Get
        Set(value As Integer)
            NumWindowsField = value
        End Set
    End Property
    Public Property LinkStoreyIndex As Integer
        Get
            Return LinkStoreyIndexField
        End Get
        Set(value As Integer)
            LinkStoreyIndexField = value
        End Set
    End Property
    Public Property Holes(Index As Integer) As clsSGVertexHolder
        Get
            Return HolesField(Index)
        End Get
        Set(value As clsSGVertexHolder)
            ' Same resize rule as Windows: assigning at Index drops later holes and sets NumHoles
            ' to Index + 1.
            ReDim Preserve HolesField(Index)
            HolesField(Index) = value
            NumHolesField = Index + 1
        End Set
    End Property
    Public Property NumHoles As Integer
        Get
            Return NumHolesField
        End Get
        Set(value As Integer)
            NumHolesField = value
        End Set
    End Property
    Public Property ExtraSurfIndex As Integer
        Get
            Return ExtraSurfIndexField
        End Get
        Set(value As Integer)
            ExtraSurfIndexField = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the three components for the angles via UnitVectorFromDegAngles and copies them into a
    ''' newly allocated three-element array held only by this surface.
    ''' </summary>
    Public Sub CreateUnitVector(Orient As Single, Inclin As Single)
        Dim myUnitVector() As Single = UnitVectorFromDegAngles(Orient, Inclin)
        ReDim UnitVectorField(2)
        UnitVectorField(0) = myUnitVector(0)
        UnitVectorField(1) = myUnitVector(1)
        UnitVectorField(2) = myUnitVector(2)
    End Sub
    Public Sub RefreshTwoDPoly()
        ' Recomputes the cached 2D polygon from the current vertices; it needs to be called again
        ' after vertices change, for example after a dart insert.
        VHField.TwoDPoly = TwoDPolyFromVH(VHField)
    End Sub
    ''' <summary>
    ''' Sets sentinel values and marks the surface ignored. VH becomes Nothing, so BridgeDone, the
    ''' dart methods, HorizMag and RefreshTwoDPoly need a new VH before use; storey, zone, link and
    ''' secondary-construction fields keep their values.
    ''' </summary>
    Public Sub Wipe()
        ParentDwellingIndexField = -1
        SubIndexField = -1
        VHField = Nothing
        SurfTypeField = sapSurfType.Unspecified
        BridgeDoneField = Nothing
        DetailedTypeField = sapDetailedType.Unspecified
        UnitVectorField = Nothing
        OrientationField = -99999
        InclinationField = -99999
        BEGuidField = "NULL GUID"
        WindowsField = Nothing
        NumWindowsField = 0
        HolesField = Nothing
        NumHolesField = 0
        IgnoreField = True
    End Sub
    Public Sub AddWindowLast(ByVal myWindow As clsSGWindow)
        ' Upper bound NumWindows leaves room for exactly one entry after the counted ones and
        ' discards any array slots beyond them.
        ReDim Preserve WindowsField(NumWindowsField)
        WindowsField(NumWindowsField) = myWindow
        NumWindowsField += 1
    End Sub
    Public Sub AddHoleLast(ByVal myHole As clsSGVertexHolder)
        ReDim Preserve HolesField(NumHolesField)
        HolesField(NumHolesField) = myHole
        NumHolesField += 1
    End Sub
    ''' <summary>
    ''' Finds the parent dwelling in the global mySGData and returns the first storey whose Name
    ''' equals StoreyName; if none matches, ErrorAndExit is called and Nothing is returned.
    ''' </summary>
    Public Function ParentStorey() As clsSGStorey
        Dim myDwell As clsSGDwelling
        myDwell = mySGData.Dwelling(ParentDwellingIndexField)
        For Counter = 0 To myDwell.NumStoreys - 1
            If myDwell.Storeys(Counter).Name = StoreyNameField Then
                Return myDwell.Storeys(Counter)
            End If
        Next
        ErrorAndExit("Data handling error: Didn't find storey.")
        Return Nothing
    End Function
    ''' <summary>
    ''' Projects (x, y, z) onto the infinite line through the two points GetLineFromVH gives for
    ''' Index and returns the foot point. ts is not clamped, so the result can lie beyond either end
    ''' point, and a distance above tolerance is only logged. Example: points (0,0,0) and (10,0,0),
    ''' input (3,4,0): Temp = 30, mycheck = 100, ts = 0.3, result (3,0,0) at distance 4.
    ''' </summary>
    Public Function CalculateSmartDartTarget(ByVal Index As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal tolerance As Single) As Single()
        Dim Px As Single = x
        Dim Py As Single = y
        Dim Pz As Single = z
        Dim myLine As Single(,) = GetLineFromVH(VH, Index)
        Dim x1 As Single = myLine(0, 0)
        Dim y1 As Single = myLine(0, 1)
        Dim z1 As Single = myLine(0, 2)
        Dim x2 As Single = myLine(1, 0)
        Dim y2 As Single = myLine(1, 1)
        Dim z2 As Single = myLine(1, 2)
        Dim Dx As Single = x2 - x1
        Dim Dy As Single = y2 - y1
        Dim Dz As Single = z2 - z1
        'ts = ((x-x0)*dx + (y-y0)*dy + (z-z0)*dz) / (dx*dx+dy*dy+dz*dz)
        Dim Temp = ((Px - x1) * Dx + (Py - y1) * Dy + (Pz - z1) * Dz)
        Dim mycheck = Dx * Dx + Dy * Dy + Dz * Dz
        'ts = ((x-x0)*dx + (y-y0)*dy + (z-z0)*dz) / (dx*dx+dy*dy+dz*dz)
        Dim ts As Single = Temp / mycheck
        'x = x0 + ts*dx
        Dim MyX As Single = x1 + ts * Dx
        Dim MyY As Single = y1 + ts * Dy
        Dim MyZ As Single = z1 + ts * Dz
        Dim myhypot As Single = Hypot(MyX - Px, MyY - Py, MyZ - Pz)
        If myhypot > tolerance Then
            DBGIMPORTANT("Tried to target a dart too far - Limit: " & tolerance & " Target: " & myhypot)
        End If
        Return {MyX, MyY, MyZ}
    End Function
    ''' <summary>
    ''' Inserts a precomputed point as a new vertex after Index and returns True. With CanAbort True
    ''' it returns False and changes nothing when the point lies within 0.01 of vertex Index or of
    ''' the next vertex; with CanAbort False it always inserts.
    ''' </summary>
    Public Function InsertTargettedDartAfter(ByVal Index As Integer, ByVal myDart As Single(), ByVal CanAbort As Boolean) As Boolean
        If CanAbort Then
            Dim NextIndex = Index + 1
            ' After the last vertex the next one is vertex 0, closing the polygon.
            If NextIndex = VHField.NumVerts Then NextIndex = 0
            If Hypot(myDart(0) - VHField.Coord(NextIndex, 0), myDart(1) - VHField.Coord(NextIndex, 1), myDart(2) - VHField.Coord(NextIndex, 2)) <= 0.01 Then
                DBGIMPORTANT("Targetted dart landing too close to an existing point")
                Return False
            End If
            If Hypot(myDart(0) - VHField.Coord(Index, 0), myDart(1) - VHField.Coord(Index, 1), myDart(2) - VHField.Coord(Index, 2)) <= 0.01 Then
                DBGIMPORTANT("Targetted dart landing too close to an existing point")
                Return False
            End If
        End If
        ' The new vertex goes at Index + 1, between the two vertices just checked.
        Index += 1
        VHField.InsertVertex(Index, myDart(0), myDart(1), myDart(2))
        ' Grow the flags to the new vertex count, then shift from the top down so each flag is
        ' copied before it is overwritten. Example: 4 vertices and Index 1 become insert position
        ' 2 with NumVerts 5; Counter runs 3 then 2, moving flags 3 to 4 and 2 to 3, and flag 2 is
        ' then cleared.
        ReDim Preserve BridgeDoneField(VH.NumVerts - 1)
        For Counter = VHField.NumVerts - 2 To Index Step -1
            BridgeDoneField(Counter + 1) = BridgeDoneField(Counter)
        Next
        BridgeDoneField(Index) = False
        Return True
    End Function
    ''' <summary>
    ''' Same projection as CalculateSmartDartTarget, but the foot point is inserted as a vertex
    ''' after Index. It returns False with no change when the point is within 0.01 of vertex Index
    ''' or the next vertex, or farther than tolerance plus 5% from (x, y, z); otherwise it returns
    ''' True. Example: tolerance 2 gives a limit of 2.1, so a throw of 2.05 is inserted.
    ''' </summary>
    Public Function InsertSmartDartAfter(ByVal Index As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal tolerance As Single)
        Dim Px As Single = x
        Dim Py As Single = y
        Dim Pz As Single = z
        Dim myLine As Single(,) = GetLineFromVH(VH, Index)
        Dim x1 As Single = myLine(0, 0)
        Dim y1 As Single = myLine(0, 1)
        Dim z1 As Single = myLine(0, 2)
        Dim x2 As Single = myLine(1, 0)
        Dim y2 As Single = myLine(1, 1)
        Dim z2 As Single = myLine(1, 2)
        Dim Dx As Single = x2 - x1
        Dim Dy As Single = y2 - y1
        Dim Dz As Single = z2 - z1
        'ts = ((x-x0)*dx + (y-y0)*dy + (z-z0)*dz) / (dx*dx+dy*dy+dz*dz)
        Dim Temp = ((Px - x1) * Dx + (Py - y1) * Dy + (Pz - z1) * Dz)
        Dim mycheck = Dx * Dx + Dy * Dy + Dz * Dz
        'ts = ((x-x0)*dx + (y-y0)*dy + (z-z0)*dz) / (dx*dx+dy*dy+dz*dz)
        Dim ts As Single = Temp / mycheck
        'x = x0 + ts*dx
        Dim MyX As Single = x1 + ts * Dx
        Dim MyY As Single = y1 + ts * Dy
        Dim MyZ As Single = z1 + ts * Dz
        Dim NextIndex = Index + 1
        If NextIndex = VHField.NumVerts Then NextIndex = 0
        If Hypot(MyX - VHField.Coord(NextIndex, 0), MyY - VHField.Coord(NextIndex, 1), MyZ - VHField.Coord(NextIndex, 2)) <= 0.01 Then
            Return False
        End If
        If Hypot(MyX - VHField.Coord(Index, 0), MyY - VHField.Coord(Index, 1), MyZ - VHField.Coord(Index, 2)) <= 0.01 Then
            Return False
        End If
        Dim myhypot As Single = Hypot(MyX - Px, MyY - Py, MyZ - Pz)
        If myhypot > tolerance * 1.05 Then
            ' To avoid giving problems with maximal throws ("cold zones")
            ' at corners, we add 5% margin to the tolerance
            DBGIMPORTANT("Tried to throw a dart too far, aborted - Limit: " & tolerance & " Throw: " & myhypot)
            Return False
        End If
        ' Insertion and flag shifting follow the same steps as InsertTargettedDartAfter.
        Index += 1
        VHField.InsertVertex(Index, MyX, MyY, MyZ)
        ReDim Preserve BridgeDoneField(VH.NumVerts - 1)
        For Counter = VHField.NumVerts - 2 To Index Step -1
            BridgeDoneField(Counter + 1) = BridgeDoneField(Counter)
        Next
        BridgeDoneField(Index) = False
        Return True
    End Function
    ''' <summary>
    ''' Diagonal of the XY bounding box of the vertices; X from 0 to 3 and Y from 0 to 4 gives 5.
    ''' </summary>
    Public Function HorizMag() As Single
        Return Hypot(VHField.MaxX() - VHField.MinX(), VHField.MaxY() - VHField.MinY())
    End Function
    ''' <summary>
    ''' Needs ParentDwellingIndex and ExtraSurfIndex to be set, and both default to -1.
    ''' </summary>
    Public Function GetExtraSurface() As clsSGSurface
        Return mySGData.Dwelling(ParentDwellingIndexField).ExtraSurfaces(ExtraSurfIndexField)
    End Function
End Class
''' <summary>
''' A window or door: boundary-element name and GUID, total and pane areas, construction names and
''' its own vertex holder.
''' </summary>
Public Class clsSGWindow
    Private BENameField As String
    Private BEGUIDField As String
    Private TotalAreaField As Single
    ''' <summary>
    ''' Stored as sapBEType but exposed as Integer through BEType.
    ''' </summary>
    Private BETypeField As sapBEType
    Private VHField As New clsSGVertexHolder
    Private IgnoreField As Boolean
    Private PaneAreaField As Single
    Private PaneConstructionNameField As String = "N/A"
    Private FrameConstructionNameField As String = "N/A"
    Public Property PaneArea As Single
        Get
            Return PaneAreaField
        End Get
        Set(value As Single)
            PaneAreaField = value
        End Set
    End Property
    Public Property Ignore As Boolean
        Get
            Return IgnoreField
        End Get
        Set(value As Boolean)
            IgnoreField = value
        End Set
    End Property
    Public Property BEName As String
        Get
            Return BENameField
        End Get
        Set(value As String)
            BENameField = value
        End Set
    End Property
    Public Property BEGUID As String
        Get
            Return BEGUIDField
        End Get
        Set(value As String)
            BEGUIDField = value
        End Set
    End Property
    Public Property TotalArea As Single
        Get
            Return TotalAreaField
        End Get
        Set(value As Single)
            TotalAreaField = value
        End Set
    End Property
    Public Property BEType As Integer
        Get
            Return BETypeField
        End Get
        Set(value As Integer)
            BETypeField = value
        End Set
    End Property
    Public Property VH As clsSGVertexHolder
        Get
            Return VHField
        End Get
        Set(value As clsSGVertexHolder)
            VHField = value
        End Set
    End Property
    Public Property PaneConstructionName As String
        Get
            Return PaneConstructionNameField
        End Get
        Set(value As String)
            PaneConstructionNameField = value
        End Set
    End Property
    Public Property FrameConstructionName As String
        Get
            Return FrameConstructionNameField
        End Get
        Set(value As String)
            FrameConstructionNameField = value
        End Set
    End Property
    ''' <summary>
    ''' True only for SemiGlazedDoor and SolidDoor; every other BEType is not a door.
    ''' </summary>
    Public Function IsDoor() As Boolean
        If (BETypeField = sapBEType.SemiGlazedDoor Or BETypeField = sapBEType.SolidDoor) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Drops the geometry, resets the type and GUID to sentinel values and marks the window
    ''' ignored; the name, areas and construction names are kept.
    ''' </summary>
    Public Sub Wipe()
        VHField = Nothing
        BETypeField = sapBEType.NoneSelected
        BEGUIDField = "NULL GUID"
        IgnoreField = True
    End Sub
End Class
''' <summary>
''' Two parallel arrays read and written by the same index, one Long index and one Single distance
''' per entry. A write beyond the current upper bound through either property grows both arrays, so
''' they stay the same length.
''' </summary>
Public Class SimpleTwistCuts
    Private myRepIndex() As Long
    Private myRepDist() As Single
    Default Public Property RepIndex(Index As Long) As Long
        Get
            ' Reading before any write, or past KitSize, throws.
            Return myRepIndex(Index)
        End Get
        Set(value As Long)
            ' KitSize is the upper bound (-1 when empty), so Index > KitSize means the slot does
            ' not exist yet. With KitSize 2, setting index 5 grows both arrays to 6 entries, and
            ' entries 3 and 4 stay 0.
            If Index > KitSize() Then
                ReDim Preserve myRepIndex(Index)
                ReDim Preserve myRepDist(Index)
            End If
            myRepIndex(Index) = value
        End Set
    End Property
    Public Property RepDist(Index As Long) As Single
        Get
            Return myRepDist(Index)
        End Get
        Set(value As Single)
            If Index > KitSize() Then
                ReDim Preserve myRepIndex(Index)
                ReDim Preserve myRepDist(Index)
            End If
            myRepDist(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the highest valid index, not the count: one entry gives 0 and none gives -1.
    ''' </summary>
    Public Function KitSize() As Long
        If myRepIndex Is Nothing Then
            Return -1
        Else
            Return UBound(myRepIndex)
        End If
    End Function
End Class
