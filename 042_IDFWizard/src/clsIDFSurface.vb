' Models one building surface read from the input and converts it into TBD terms. It carries the
' construction, the outside boundary condition, the parent zone, the vertex geometry and derived
' measurements such as inclination, Z range, area and wall width. Geometry flows from the vertex
' holder, shifted by the parent zone's origin, into a 3-by-N coordinate array. The outside
' boundary condition decides both the integer code from TBDSurfType and the answer from isLink.
' ParentZoneIndex must point at a valid entry of PM.IDF.Zones before Tas3DInputArray or ParentZone
' is called.
Imports TBD
Imports GALDAVIA

''' <summary>
''' Both enum-typed fields are exposed as Integer properties. The CType casts in the setters do not
''' check the range, so any integer can be stored, and only TBDSurfType reacts to an unknown
''' boundary condition.
''' </summary>
Public Class clsIDFSurface

  Private myName As String
  Private myConstructionIndex As Long
  Private myConstructionName As String
  ''' <summary>
  ''' The list starts empty and is exposed read-only, so callers add to it in place. The copy
  ''' constructor leaves it empty.
  ''' </summary>
  Private myFenSurfIndex As New List(Of Long)
  Private myOBoundaryCondition As OBC
  Private myOBoundCondObjIndex As Long
  Private myOBoundCondObjName As String
  Private myParentZoneName As String
  Private myParentZoneIndex As Long
  Private mySurfaceType As ST
  Private myVertexHolder As New clsIDFVertexHolder
  Private mySunWindExposed As Boolean = False

  Private myBEIndex As Long
  Private myIsTheReverseSide As Boolean
  Private myInclination As Single
  Private myMaxZ As Single
  Private myMinZ As Single
  Private myOrientation As Single
  Private myPlanPerimeter As Single 'PEAK calculation
  Private mySurfaceArea As Single
  Private myWallWidth As Single         'for wall fenestration widths

  ''' <summary>
  ''' This public field is left as Nothing by both constructors and is not copied by the copy
  ''' constructor.
  ''' </summary>
  Public TBDSurface As TBD.zoneSurface

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Builds a partial copy. The name gets the suffix _Copy, so copying Wall1 gives Wall1_Copy, and
  ''' the scalar fields are copied. The vertex holder is a newly constructed one rather than the
  ''' original, and FenSurfIndex and TBDSurface keep their fresh defaults, so the geometry has to be
  ''' supplied again.
  ''' </summary>
  Public Sub New(oldSurf As clsIDFSurface)

    myName = oldSurf.Name & "_Copy"
    myConstructionIndex = oldSurf.ConstructionIndex
    myConstructionName = oldSurf.ConstructionName

    myOBoundaryCondition = CType(oldSurf.OBoundaryCondition, OBC)
    myOBoundCondObjIndex = oldSurf.OBoundCondObjIndex
    myOBoundCondObjName = oldSurf.OBoundCondObjName

    myParentZoneName = oldSurf.ParentZoneName
    myParentZoneIndex = oldSurf.ParentZoneIndex

    mySurfaceType = CType(oldSurf.SurfaceType, ST)
    myVertexHolder = New clsIDFVertexHolder

    mySunWindExposed = oldSurf.SunWindExposed

    myBEIndex = oldSurf.BEIndex
    myIsTheReverseSide = oldSurf.IsTheReverseSide

    myInclination = oldSurf.Inclination
    myMaxZ = oldSurf.MaxZ
    myMinZ = oldSurf.MinZ
    myOrientation = oldSurf.Orientation
    myPlanPerimeter = oldSurf.PlanPerimeter
    mySurfaceArea = oldSurf.SurfaceArea
    myWallWidth = oldSurf.WallWidth

  End Sub

  Public Property Name() As String
    Get
      Name = myName
    End Get
    Set(ByVal Value As String)
      myName = Value
    End Set
  End Property

  Public Property BEIndex() As Long
    Get
      BEIndex = myBEIndex
    End Get
    Set(ByVal Value As Long)
      myBEIndex = Value
    End Set
  End Property

  Public Property ConstructionIndex() As Long
    Get
      ConstructionIndex = myConstructionIndex
    End Get
    Set(ByVal Value As Long)
      myConstructionIndex = Value
    End Set
  End Property

  Public Property ConstructionName() As String
    Get
      ConstructionName = myConstructionName
    End Get
    Set(ByVal Value As String)
      myConstructionName = Value
    End Set
  End Property

  Public ReadOnly Property FenSurfIndex As List(Of Long)
    Get
      FenSurfIndex = myFenSurfIndex
    End Get
  End Property

  Public Property IsTheReverseSide() As Boolean
    Get
      IsTheReverseSide = myIsTheReverseSide
    End Get
    Set(ByVal Value As Boolean)
      myIsTheReverseSide = Value
    End Set
  End Property

  Public Property Inclination() As Single
    Get
      Inclination = myInclination
    End Get
    Set(ByVal Value As Single)
      myInclination = Value
    End Set
  End Property

  Public Property MaxZ() As Single
    Get
      MaxZ = myMaxZ
    End Get
    Set(ByVal Value As Single)
      myMaxZ = Value
    End Set
  End Property

  Public Property MinZ() As Single
    Get
      MinZ = myMinZ
    End Get
    Set(ByVal Value As Single)
      myMinZ = Value
    End Set
  End Property

  Public Property OBoundaryCondition() As Integer
    Get
      OBoundaryCondition = CInt(myOBoundaryCondition)
    End Get
    Set(ByVal Value As Integer)
      myOBoundaryCondition = CType(Value, OBC)
    End Set
  End Property

  Public Property OBoundCondObjIndex() As Long
    Get
      OBoundCondObjIndex = myOBoundCondObjIndex
    End Get
    Set(ByVal Value As Long)
      myOBoundCondObjIndex = Value
    End Set
  End Property

  Public Property OBoundCondObjName() As String
    Get
      OBoundCondObjName = myOBoundCondObjName
    End Get
    Set(ByVal Value As String)
      myOBoundCondObjName = Value
    End Set
  End Property

  Public Property Orientation() As Single
    Get
      Orientation = myOrientation
    End Get
    Set(ByVal Value As Single)
      myOrientation = Value
    End Set
  End Property

  Public Property ParentZoneIndex() As Long
    Get
      ParentZoneIndex = myParentZoneIndex
    End Get
    Set(ByVal Value As Long)
      myParentZoneIndex = Value
    End Set
  End Property

  Public Property ParentZoneName() As String
    Get
      ParentZoneName = myParentZoneName
    End Get
    Set(ByVal Value As String)
      myParentZoneName = Value
    End Set
  End Property

  Public Property PlanPerimeter() As Single
    Get
      PlanPerimeter = myPlanPerimeter
    End Get
    Set(ByVal Value As Single)
      myPlanPerimeter = Value
    End Set
  End Property

  Public Property SunWindExposed As Boolean
    Get
      SunWindExposed = mySunWindExposed
    End Get
    Set(value As Boolean)
      mySunWindExposed = value
    End Set
  End Property

  Public Property SurfaceArea() As Single
    Get
      SurfaceArea = mySurfaceArea
    End Get
    Set(ByVal Value As Single)
      mySurfaceArea = Value
    End Set
  End Property

  Public Property SurfaceType() As Integer
    Get
      SurfaceType = CInt(mySurfaceType)
    End Get
    Set(ByVal Value As Integer)
      mySurfaceType = CType(Value, ST)
    End Set
  End Property

  Public Property VH As clsIDFVertexHolder
    Get
      VH = myVertexHolder
    End Get
    Set(Value As clsIDFVertexHolder)
      myVertexHolder = Value
    End Set
  End Property

  Public Property WallWidth As Single
    Get
      WallWidth = myWallWidth
    End Get
    Set(value As Single)
      myWallWidth = value
    End Set
  End Property

  ''' <summary>
  ''' Returns 0 when VH has been set to Nothing through its setter; otherwise it defers to the
  ''' holder's own count.
  ''' </summary>
  Public Function noVertices() As Long
    If myVertexHolder Is Nothing Then
      noVertices = 0
    Else
      noVertices = myVertexHolder.NumVerts
    End If
  End Function

  ''' <summary>
  ''' Only interzone and adiabatic conditions return OBoundCondObjIndex. Every other condition
  ''' returns -45678, so callers must test for that value rather than for -1 or 0.
  ''' </summary>
  Public Function OtherZoneIndex() As Long

    Select Case OBoundaryCondition
      Case OBC.INTERZONE, OBC.ADIABATIC
        OtherZoneIndex = OBoundCondObjIndex
      Case Else
        OtherZoneIndex = -45678
    End Select

  End Function

  ''' <summary>
  ''' Returns a 3-by-N array: row 0 holds X, row 1 holds Y and row 2 holds Z, and column i holds
  ''' vertex i. Each stored coordinate is shifted by the parent zone's origin, so a vertex at (1, 2,
  ''' 0) in a zone with origin (10, 0, 3) becomes column (11, 2, 3).
  ''' </summary>
  Public Function Tas3DInputArray(ByVal PM As clsProjectManager) As Double(,)

    Dim Res As Double(,)
    Dim Zn As clsIDFZone
    Dim i As Long

    ' The second bound is NumVerts - 1 because VB array bounds are inclusive.
    ReDim Res(2, CInt(VH.NumVerts - 1))
    Zn = ParentZone(PM)

    For i = 0 To VH.NumVerts - 1
      Res(0, i) = VH.Coord(i, 0) + Zn.XOrigin
      Res(1, i) = VH.Coord(i, 1) + Zn.YOrigin
      Res(2, i) = VH.Coord(i, 2) + Zn.ZOrigin
    Next i

    Tas3DInputArray = Res

  End Function

  ''' <summary>
  ''' Outside gives 0, ground gives 1 and other-side coefficients give 4. Interzone and adiabatic
  ''' give 4 when the surface refers to itself and 3 otherwise. Interzone tests this by zone index
  ''' and adiabatic by surface name. For example, an adiabatic surface named Roof1 whose object name
  ''' is Roof1 gives 4, and one naming Roof2 gives 3. PM is used only for error reporting.
  ''' </summary>
  Public Function TBDSurfType(ByVal PM As clsProjectManager) As Integer

    Select Case OBoundaryCondition
      Case CInt(OBC.OUTSIDE)
        TBDSurfType = 0
      Case CInt(OBC.GROUND)
        TBDSurfType = 1
      Case CInt(OBC.INTERZONE)
        If OBoundCondObjIndex = ParentZoneIndex Then
          TBDSurfType = 4
        Else
          TBDSurfType = 3
        End If
      Case CInt(OBC.ADIABATIC)
        If OBoundCondObjName = Name Then
          TBDSurfType = 4
        Else
          TBDSurfType = 3
        End If
      Case CInt(OBC.OTHERSIDECOEFS)
        TBDSurfType = 4
      Case Else
        ' No result is assigned on this path.
        Call ErrorAndExit(PM, FmtStr("FMT_UnrecognisedBoundaryCondition", Name, CStr(OBoundaryCondition)), "0169")
    End Select

  End Function

  ''' <summary>
  ''' Returns True exactly where TBDSurfType yields 3: an interzone surface whose object index
  ''' differs from its parent zone index, or an adiabatic surface naming a different object. The
  ''' self-reference tests here and in TBDSurfType must stay in step.
  ''' </summary>
  Public Function isLink() As Boolean

    Select Case OBoundaryCondition
      Case CInt(OBC.INTERZONE)
        If OBoundCondObjIndex <> ParentZoneIndex Then Return True
      Case CInt(OBC.ADIABATIC)
        If OBoundCondObjName <> Name Then Return True
    End Select

    Return False

  End Function

  ''' <summary>
  ''' Looks the zone up by position in PM.IDF.Zones. The Long index is narrowed with CInt, which
  ''' throws OverflowException for values outside the Integer range.
  ''' </summary>
  Public Function ParentZone(ByVal PM As clsProjectManager) As clsIDFZone

    Return PM.IDF.Zones.Item(CInt(ParentZoneIndex))

  End Function

End Class
