' Describes a window or door opening read from an IDF input, plus the geometry and links added
' when it is placed into a TBD model. The pane and frame outlines are kept in two separate vertex
' holders. Tas3DInputArray shifts the frame outline into project coordinates, using the zone found
' through ParentSurface and then ParentZone. For that reason, BuildingSurfaceIndex must address an
' entry of PM.IDF.Surfaces before either method is called. AverageFrameThicknessMM turns the
' stored pane and frame areas into a frame width by treating the opening as a rectangle with a
' border of uniform width.
Option Strict Off
Option Explicit On
Imports TBD
Public Class clsIDFFenestrationSurface

    Private myName As String
    Private myBuildingSurfaceIndex As Long
    Private myBuildingSurfaceName As String
    Private myConstructionIndex As Long
    Private myConstructionName As String
    Private myFrameAndDividerIndex As Long
    Private myFrameAndDividerName As String
    Private myOBoundCondObjIndex As Long
    Private myOBoundCondObjName As String
    ''' <summary>
    ''' The holder is created with the object, so noVertices normally reads a real holder; the PaVH
    ''' setter can replace it, even with Nothing.
    ''' </summary>
    Private myPaneVertexHolder As New clsIDFVertexHolder

    'the above is from the IDF file and the below will have been adjusted by TBD
    Private myBEIndex As Long 'building equipment index from IDF obj at which user-defined construction is layed out

    Private myFrameArea As Single
    Private myFramePlanPerimeter As Single
    ''' <summary>
    ''' This is the frame outline. Tas3DInputArray and the thickness estimate read this holder
    ''' rather than the pane one, and the FrVH setter can swap it out.
    ''' </summary>
    Private myFrameVertexHolder As New clsIDFVertexHolder
    Private myIsTheReverseSide As Boolean = False
    Private myInclination As Single
    Private myMaxZ As Single
    Private myMinZ As Single
    Private myOrientation As Single
    Private myPaneArea As Single
    Private myPanePlanPerimeter As Single
    ''' <summary>
    ''' Parent surface on the TBD side, reached through TBDParentSurface. It is separate from the
    ''' IDF host surface that ParentSurface looks up by index.
    ''' </summary>
    Private TBDFileParentSurface As RoomSurface
    Public KeywordWindow As Boolean = False 'if a window was defined directly and not by intersection
    ''' <summary>
    ''' The TBD-side pane and frame surfaces are public fields that are assigned from outside the
    ''' class.
    ''' </summary>
    Public TBDPaneSurface As zoneSurface
    Public TBDFrameSurface As zoneSurface

    Public Property Name As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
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
    Public Property BuildingSurfaceIndex As Long
        Get
            BuildingSurfaceIndex = myBuildingSurfaceIndex
        End Get
        Set(value As Long)
            myBuildingSurfaceIndex = value
        End Set
    End Property
    Public Property BuildingSurfaceName As String
        Get
            BuildingSurfaceName = myBuildingSurfaceName
        End Get
        Set(value As String)
            myBuildingSurfaceName = value
        End Set
    End Property
    Public Property ConstructionIndex As Long
        Get
            ConstructionIndex = myConstructionIndex
        End Get
        Set(value As Long)
            myConstructionIndex = value
        End Set
    End Property
    Public Property ConstructionName As String
        Get
            ConstructionName = myConstructionName
        End Get
        Set(value As String)
            myConstructionName = value
        End Set
    End Property
    Public Property FrameAndDividerIndex As Long
        Get
            FrameAndDividerIndex = myFrameAndDividerIndex
        End Get
        Set(value As Long)
            myFrameAndDividerIndex = value
        End Set
    End Property
    Public Property FrameAndDividerName As String
        Get
            FrameAndDividerName = myFrameAndDividerName
        End Get
        Set(value As String)
            myFrameAndDividerName = value
        End Set
    End Property
    Public Property FrameArea As Single
        Get
            FrameArea = myFrameArea
        End Get
        Set(value As Single)
            myFrameArea = value
        End Set
    End Property
    Public Property FramePlanPerimeter As Single
        Get
            FramePlanPerimeter = myFramePlanPerimeter
        End Get
        Set(value As Single)
            myFramePlanPerimeter = value
        End Set
    End Property
    Public Property FrVH As clsIDFVertexHolder
        Get
            FrVH = myFrameVertexHolder
        End Get
        Set(value As clsIDFVertexHolder)
            myFrameVertexHolder = value
        End Set
    End Property
    Public Property IsTheReverseSide As Boolean
        Get
            IsTheReverseSide = myIsTheReverseSide
        End Get
        Set(value As Boolean)
            myIsTheReverseSide = value
        End Set
    End Property
    Public Property Inclination As Single
        Get
            Inclination = myInclination
        End Get
        Set(value As Single)
            myInclination = value
        End Set
    End Property
    Public Property MaxZ As Single
        Get
            MaxZ = myMaxZ
        End Get
        Set(value As Single)
            myMaxZ = value
        End Set
    End Property
    Public Property MinZ As Single
        Get
            MinZ = myMinZ
        End Get
        Set(value As Single)
            myMinZ = value
        End Set
    End Property
    Public Property OBoundCondObjIndex As Long
        Get
            OBoundCondObjIndex = myOBoundCondObjIndex
        End Get
        Set(value As Long)
            myOBoundCondObjIndex = value
        End Set
    End Property
    Public Property OBoundCondObjName As String
        Get
            OBoundCondObjName = myOBoundCondObjName
        End Get
        Set(value As String)
            myOBoundCondObjName = value
        End Set
    End Property
    Public Property Orientation As Single
        Get
            Orientation = myOrientation
        End Get
        Set(value As Single)
            myOrientation = value
        End Set
    End Property
    Public Property PaneArea As Single
        Get
            PaneArea = myPaneArea
        End Get
        Set(value As Single)
            myPaneArea = value
        End Set
    End Property
    Public Property PanePlanPerimeter As Single
        Get
            PanePlanPerimeter = myPanePlanPerimeter
        End Get
        Set(value As Single)
            myPanePlanPerimeter = value
        End Set
    End Property
    Public Property PaVH As clsIDFVertexHolder
        Get
            PaVH = myPaneVertexHolder
        End Get
        Set(value As clsIDFVertexHolder)
            myPaneVertexHolder = value
        End Set
    End Property
    Public Property TBDParentSurface As RoomSurface
        Get
            TBDParentSurface = TBDFileParentSurface
        End Get
        Set(value As RoomSurface)
            TBDFileParentSurface = value
        End Set
    End Property
    ''' <summary>
    ''' Counts pane vertices only, not frame vertices, and returns 0 instead of failing when no pane
    ''' holder is attached.
    ''' </summary>
    Public Function noVertices() As Long
        If myPaneVertexHolder Is Nothing Then
            noVertices = 0
        Else
            noVertices = myPaneVertexHolder.NumVerts
        End If
    End Function
    Public Function Tas3DInputArray(PM As clsProjectManager) As Double(,)
        'this function will return the 3d coordinates of the fenestration surface
        ' in the project coordinate system
        Dim Coords(,) As Double
        ' The array has three rows and one column per frame vertex: row 0 holds X, row 1 holds Y
        ' and row 2 holds Z.
        ReDim Coords(2, myFrameVertexHolder.NumVerts - 1)
        Dim pointCount As Long
        Dim TasZ As clsIDFZone
        'the frame should be arranged counterclockwise (Bottom LC to top RC)
        TasZ = ParentZone(PM)

        ' Each frame vertex is moved by the parent zone origin, so coordinates stored relative to
        ' the zone come out in project coordinates. For example, a vertex (1, 0, 2) in a zone with
        ' origin (10, 5, 0) becomes the column (11, 5, 2).
        For pointCount = 0 To myFrameVertexHolder.NumVerts - 1

            Coords(0, pointCount) = myFrameVertexHolder.Coord(pointCount, 0) + TasZ.XOrigin
            Coords(1, pointCount) = myFrameVertexHolder.Coord(pointCount, 1) + TasZ.YOrigin
            Coords(2, pointCount) = myFrameVertexHolder.Coord(pointCount, 2) + TasZ.ZOrigin

        Next pointCount

        Tas3DInputArray = Coords
    End Function
    ''' <summary>
    ''' Looks up the host surface by the stored index, not by BuildingSurfaceName.
    ''' </summary>
    Public Function ParentSurface(ByVal PM As clsProjectManager) As clsIDFSurface
        ParentSurface = PM.IDF.Surfaces.Item(myBuildingSurfaceIndex)
    End Function
    ''' <summary>
    ''' Delegates to the host surface, so a zone is found only when the surface lookup succeeds.
    ''' </summary>
    Public Function ParentZone(ByVal PM As clsProjectManager) As clsIDFZone
        ParentZone = ParentSurface(PM).ParentZone(PM)
    End Function
    ''' <summary>
    ''' For a rectangle S by L with a border of width x, frame area = S*L - (S - 2x)(L - 2x) = 2x(S
    ''' + L) - 4x². This rearranges to 4x² - 2(S + L)x + FrameArea = 0. A, B and C below are those
    ''' coefficients, with S the longest frame side and L the other side.
    ''' </summary>
    Private Function AverageFrameThickness(PM As clsProjectManager) As Single
        'a closed form solution was found for constant thickness frames in one direction
        'the quadratic equation solving for the average thickness of a frame with constant thickness
        'but of unknown dimension in one direction
        'INPUT the area of the frame
        'INPUT the perimeter of the frame
        'INPUT the dimension perpendicular to the continuous direction of the frame

        If FrameArea = 0 Then
            AverageFrameThickness = 0
            Exit Function
        End If
        ' A zero frame area returns 0 silently. A zero pane area also returns 0, but reports it
        ' through DBGMSG first.
        If PaneArea = 0 Then
            DBGMSG(PM, "Zero Pane Area")
            AverageFrameThickness = 0
            Exit Function
        End If

        Dim L As Single '                  minimum     length of frame parallel to longest side
        Dim LongestSide As Single '                 longest fenestration surface side length perpendicular to L
        Dim A As Single '                  a coefficient of the quadratic equation, etc.
        Dim B As Single
        Dim C As Single
        Dim Xes() As Single
        Dim PWIdth As Single '          "effective frame width"

        LongestSide = myFrameVertexHolder.LongestSideLength
        ' L is the other side of a rectangle whose area equals the combined pane and frame area.
        ' Example: pane 1.6, frame 0.4 and longest side 2 give L = 2.0 / 2 = 1.
        L = TotalArea() / LongestSide
        A = 4
        B = -2 * (LongestSide + L)
        C = FrameArea

        ' Xes(0) and Xes(1) are taken as the two roots. With S = 2, L = 1 and frame area 0.4, the
        ' equation is 4x² - 6x + 0.4 = 0, with roots of about 1.430 and 0.070.
        Xes = Quad(A, B, C)

        ' A root wider than half of L would make the inner pane length negative, so it is dropped.
        ' In the example, 1 - 2 × 1.430 < 0, so 0.070 is kept. When neither root is dropped, the
        ' smaller one is used.
        If L - 2 * Xes(0) < 0 Then
            PWIdth = Xes(1)
        Else
            If L - 2 * Xes(1) < 0 Then
                PWIdth = Xes(0)
            Else
                PWIdth = System.Math.Min(Xes(0), Xes(1))
            End If
        End If
        AverageFrameThickness = PWIdth
    End Function
    Public Function AverageFrameThicknessMM(ByVal PM As clsProjectManager) As Single

        ' Multiplies by 1000 to express the width in millimetres, so the example's 0.070 becomes
        ' about 70.
        AverageFrameThicknessMM = AverageFrameThickness(PM) * 1000.0
    End Function
    ''' <summary>
    ''' Sum of the pane and frame areas, giving the whole opening that AverageFrameThickness uses to
    ''' derive L.
    ''' </summary>
    Public Function TotalArea() As Single
        TotalArea = myPaneArea + myFrameArea
    End Function

End Class
