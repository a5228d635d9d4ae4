' Shows a system diagram in a picture box, overlays component artwork on it, and lets the user
' hover over and click components. Each Component loads its plain artwork, its highlighted artwork
' and a sizing badge from embedded resources, rotated or mirrored to match its direction. Init
' builds _imgSystem from a clone of _imgBase plus the redrawn components, the selected highlight
' and the badges. Hovering draws onto a further clone of _imgSystem, held in _imgTemp. A
' background must exist first, set either through SetSystemImage or as an Image assigned before
' Components. Mouse positions are shifted by the centring offsets into image coordinates.
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Resources
Imports System.Collections.ObjectModel

<System.Runtime.InteropServices.ComVisible(False)> Public Class SystemPanel
    Inherits PictureBox

    ''' <summary>
    ''' _imgBase is the untouched background, _imgSystem is the composed picture that Init rebuilds,
    ''' and _imgTemp is _imgSystem plus one hover highlight.
    ''' </summary>
    Private _imgBase As Image
    Private _imgSystem As Image
    Private _imgTemp As Image

    Private _components As Collection(Of Component)
    ''' <summary>
    ''' The selection is matched by reference in Init, while _hoverComponent only records which
    ''' highlight _imgTemp currently holds.
    ''' </summary>
    Private _selectedComponent As Component
    Private _hoverComponent As Component

    ''' <summary>
    ''' Distance from the control's top-left corner to the top-left corner of the centred
    ''' background; subtracting it from mouse positions gives image coordinates.
    ''' </summary>
    Private Xoffset As Integer
    Private Yoffset As Integer

    <System.Runtime.InteropServices.ComVisible(False)>
    Public Enum ComponentType
        Unassigned
        FanCoil
        Exchanger
        Optimiser
        Damper
        HeatingCoil
        CoolingCoil
        Zone
    End Enum

    <System.Runtime.InteropServices.ComVisible(False)>
    Public Enum ComponentDirection
        Left2Right
        Right2Left
        Top2Bottom
        Bottom2Top
    End Enum

    <System.Runtime.InteropServices.ComVisible(False)>
    Public Class Component

        Private _type As ComponentType
        Private _location As Point
        Private _sized As Boolean
        Private _name As String
        Private _direction As ComponentDirection
        Private _redraw As Boolean

        ''' <summary>
        ''' Highlighted artwork used for both selection and hover; its width and height also define
        ''' the component's clickable box.
        ''' </summary>
        Public ReadOnly Property Image() As Image
            Get
                Dim sPath As String = ""
                Select Case _type
                    Case ComponentType.CoolingCoil
                        sPath = "comp_coolcoil_sel.png"
                    Case ComponentType.HeatingCoil
                        sPath = "comp_heatcoil_sel.png"
                    Case ComponentType.Damper
                        sPath = "comp_damper_sel.png"
                    Case ComponentType.Exchanger
                        sPath = "comp_exchanger_sel.png"
                    Case ComponentType.Optimiser
                        sPath = "comp_optimiser_sel.png"
                    Case ComponentType.FanCoil
                        sPath = "comp_fancoil_sel.png"
                    Case ComponentType.Zone
                        sPath = "comp_zone_sel.png"
                End Select
                Return GetImage(sPath)
            End Get
        End Property

        ''' <summary>
        ''' Badge that Init draws at every component to show whether it has been sized.
        ''' </summary>
        Public ReadOnly Property SizeImage() As Image
            Get
                If Sized Then
                    Return GetImage("sized_true.png")
                Else
                    Return GetImage("sized_false.png")
                End If
            End Get
        End Property

        ''' <summary>
        ''' Typed as Object, so the getter returns the enum boxed and the setter converts whatever
        ''' it receives back to ComponentDirection.
        ''' </summary>
        Public Property Direction As Object
            Get
                Return _direction
            End Get
            Set(ByVal value As Object)
                _direction = CType(value, ComponentDirection)
            End Set
        End Property

        ''' <summary>
        ''' Stored as a Boolean and read by Init through CBool; when true, the component's plain
        ''' artwork is painted over the background before any highlight.
        ''' </summary>
        Public Property Redraw As Object
            Get
                Return _redraw
            End Get
            Set(ByVal value As Object)
                _redraw = value
            End Set
        End Property

        ''' <summary>
        ''' A name without the namespace prefix is qualified with this type's namespace, so
        ''' "comp_zone.png" becomes that namespace plus ".comp_zone.png". When no resource matches,
        ''' the stream is Nothing and the function returns Nothing. The bitmap is turned in place,
        ''' so the returned size reflects the rotation: a 60 by 40 image comes back 40 by 60 for the
        ''' vertical directions.
        ''' </summary>
        Private Function GetImage(ByVal _path As String) As Image
            Dim img As Image = Nothing
            If Not _path.StartsWith(Me.GetType().Namespace) Then
                _path = Me.GetType().Namespace & "." & _path
            End If
            Dim s As IO.Stream = Me.GetType().Assembly.GetManifestResourceStream(_path)
            If Not (s Is Nothing) Then
                Dim b As Bitmap = New Bitmap(s)
                If Not (b Is Nothing) Then
                    img = b
                    Dim rf As RotateFlipType
                    Select Case _direction
                        Case ComponentDirection.Left2Right
                            rf = RotateFlipType.RotateNoneFlipNone
                        Case ComponentDirection.Right2Left
                            ' Right2Left mirrors the artwork horizontally instead of rotating it,
                            ' so the artwork stays upright.
                            rf = RotateFlipType.RotateNoneFlipX
                        Case ComponentDirection.Bottom2Top
                            rf = RotateFlipType.Rotate270FlipNone
                        Case ComponentDirection.Top2Bottom
                            rf = RotateFlipType.Rotate90FlipNone
                    End Select
                    img.RotateFlip(rf)
                End If
            End If
            Return img
        End Function

        ''' <summary>
        ''' Every constructor leaves Sized False; constructors without a direction default to
        ''' Left2Right, and those without a redraw flag default to False.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal type As ComponentType, ByVal location As Point)
            _name = name
            _type = type
            _location = location
            _direction = ComponentDirection.Left2Right
            _redraw = False
        End Sub

        Public Sub New(ByVal name As String, ByVal type As ComponentType, ByVal location As Point, ByVal redraw As Boolean)
            _name = name
            _type = type
            _location = location
            _direction = ComponentDirection.Left2Right
            _redraw = redraw
        End Sub

        Public Sub New(ByVal name As String, ByVal type As ComponentType, ByVal location As Point, ByVal direction As ComponentDirection)
            _name = name
            _type = type
            _location = location
            _direction = direction
            _redraw = False
        End Sub

        Public Sub New(ByVal name As String, ByVal type As ComponentType, ByVal location As Point, ByVal direction As ComponentDirection, ByVal redraw As Boolean)
            _name = name
            _type = type
            _location = location
            _direction = direction
            _redraw = redraw
        End Sub

        Public Property Name As String
            Get
                Return _name
            End Get
            Set
                _name = Value
            End Set
        End Property

        Public Property Type As ComponentType
            Get
                Return _type
            End Get
            Set
                _type = Value
            End Set
        End Property

        Public Property Location As Point
            Get
                Return _location
            End Get
            Set
                _location = Value
            End Set
        End Property

        Public Property Sized As Boolean
            Get
                Return _sized
            End Get
            Set
                _sized = Value
            End Set
        End Property

        ''' <summary>
        ''' Plain artwork, which Init paints only for components whose Redraw flag is set.
        ''' </summary>
        Public ReadOnly Property BaseImage() As Image
            Get
                Dim sPath As String = ""
                Select Case _type
                    Case ComponentType.CoolingCoil
                        sPath = "comp_coolcoil.png"
                    Case ComponentType.HeatingCoil
                        sPath = "comp_heatcoil.png"
                    Case ComponentType.Damper
                        sPath = "comp_damper.png"
                    Case ComponentType.Exchanger
                        sPath = "comp_exchanger.png"
                    Case ComponentType.Optimiser
                        sPath = "comp_optimiser.png"
                    Case ComponentType.FanCoil
                        sPath = "comp_fancoil.png"
                    Case ComponentType.Zone
                        sPath = "comp_zone.png"
                End Select
                Return GetImage(sPath)
            End Get
        End Property

    End Class

    Public Property SelectedComponent As Component
        Get
            Return _selectedComponent
        End Get
        Set(ByVal value As Component)
            ' Setting the selection rebuilds the composed image at once.
            _selectedComponent = value
            Init()
        End Set
    End Property

    Public Property Components As Collection(Of Component)
        Get
            Return _components
        End Get
        Set(ByVal value As Collection(Of Component))
            ' Adopts the current picture as the background only if none was set before, so Image
            ' must be assigned before Components unless SetSystemImage is used.
            _components = value
            If _imgBase Is Nothing Then _imgBase = Me.Image
        End Set
    End Property

    ''' <summary>
    ''' A Nothing image is ignored and the previous background is kept; otherwise the image becomes
    ''' both the background and the displayed picture until Init runs.
    ''' </summary>
    Public Sub SetSystemImage(ByVal _image As Image)
        If Not _image Is Nothing Then
            _imgBase = _image
            Image = _image
        End If
    End Sub

    Private Sub SystemPanel_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If Not _imgBase Is Nothing Then
            ' Assigning to an Integer rounds the halved difference, so a 600-pixel-wide control
            ' with a 400-pixel image gives Xoffset 100; a negative result means the image is wider
            ' than the control.
            Xoffset = ((Me.Width - _imgBase.Width) / 2)
            Yoffset = ((Me.Height - _imgBase.Height) / 2)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds _imgSystem from the background in collection order, so later components draw over
    ''' earlier ones. For each component it draws the plain artwork when Redraw is set, the
    ''' highlight only for the selected component, then a sizing badge. It also recomputes the
    ''' centring offsets.
    ''' </summary>
    Public Sub Init()
        ' Any exception ends the rebuild without raising an error, and the control keeps showing
        ' whichever image it had.
        Try
            If _imgBase Is Nothing Then Return
            ' The previous composed image is kept so that it can be disposed only after the
            ' control has switched to the new one.
            Dim oldSystem As Image = _imgSystem
            _imgSystem = _imgBase.Clone()
            Dim g As Graphics = Graphics.FromImage(_imgSystem)

            Xoffset = ((Me.Width - _imgBase.Width) / 2)
            Yoffset = ((Me.Height - _imgBase.Height) / 2)

            If Not _components Is Nothing Then
                For Each c As Component In _components
                    Dim p As Point = c.Location
                    Dim ci As Image = c.Image
                    ' Plain artwork is drawn first, so the selection highlight drawn next lies on
                    ' top of it.
                    If CBool(c.Redraw) Then
                        Dim bi As Image = c.BaseImage
                        g.DrawImage(bi, p.X, p.Y, bi.Width, bi.Height)
                        bi.Dispose()
                    End If
                    If c Is _selectedComponent Then
                        g.DrawImage(ci, p.X, p.Y, ci.Width, ci.Height)
                    End If
                    ' p moves to the bottom-right corner of the oriented highlight image, and the
                    ' type-specific shifts below pull the badge back onto the component. For
                    ' example, a Left2Right FanCoil at (100,50) with a 60 by 40 image gets its
                    ' badge at (145,75). A Top2Bottom fan coil, heating coils, cooling coils and
                    ' zones keep the corner unchanged.
                    p.X += ci.Width
                    p.Y += ci.Height
                    ci.Dispose()

                    Select Case c.Type
                        Case ComponentType.FanCoil
                            Select Case c.Direction
                                Case ComponentDirection.Left2Right
                                    p.X -= 15
                                    p.Y -= 15
                                Case ComponentDirection.Right2Left
                                    p.X -= 55
                                    p.Y -= 15
                                Case ComponentDirection.Top2Bottom
                                Case ComponentDirection.Bottom2Top
                                    p.X -= 15
                                    p.Y -= 55
                            End Select
                        Case ComponentType.Exchanger
                            p.X -= 0
                            p.Y -= 15
                        Case ComponentType.Optimiser
                            p.X -= 0
                            p.Y -= 15
                        Case ComponentType.Damper
                            p.X -= 0
                            p.Y -= 15
                    End Select

                    Dim si As Image = c.SizeImage
                    g.DrawImage(si, p.X, p.Y, si.Width, si.Height)
                    si.Dispose()
                Next
            End If

            ' The graphics object is released before display, and the old composed image is
            ' disposed last, after Refresh, so the control never paints a disposed bitmap.
            g.Dispose()
            Image = _imgSystem
            Me.Refresh()
            If oldSystem IsNot Nothing Then oldSystem.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Hover highlighting runs only while nothing is selected. The first component in collection
    ''' order whose box contains the pointer wins.
    ''' </summary>
    Private Sub PointerMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        If Not (Components Is Nothing OrElse Image Is Nothing) Then
            If (_selectedComponent Is Nothing) Then
                Dim p As Point = e.Location

                Dim bComp As Boolean = False
                For Each cp As Component In _components
                    If OverComponent(cp, p) Then
                        DrawComponent(cp)
                        bComp = True
                        Exit For
                    End If
                Next

                ' Once the pointer is off every component, the composed image is restored, but
                ' only if a hover image is showing, so idle moves do not repaint.
                If Not bComp Then
                    If Image IsNot _imgSystem Then
                        Image = _imgSystem
                        Me.Refresh()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' _point is a copied structure, so shifting it into image coordinates leaves the caller's
    ''' value alone. The comparisons are strict, so the box's edges count as outside. With offsets
    ''' (100,50) and a 60 by 40 component at (20,30), pointer (130,90) maps to (30,40) and hits,
    ''' while pointer (120,90) maps to x 20 and misses.
    ''' </summary>
    Private Function OverComponent(ByVal _component As Component, ByVal _point As Point) As Boolean
        _point.X -= Xoffset
        _point.Y -= Yoffset

        If _point.X > _component.Location.X Then
            ' The size comes from a freshly loaded highlight image, so the box follows the
            ' component's rotation.
            If _point.X < (_component.Location.X + _component.Image.Width) Then
                If _point.Y > _component.Location.Y Then
                    If _point.Y < (_component.Location.Y + _component.Image.Height) Then
                        Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns the first component whose name equals the argument, or Nothing when there is no
    ''' collection or no match.
    ''' </summary>
    Public Function GetComponentByName(ByVal _name As String) As Object
        If _components Is Nothing Then Return Nothing
        Dim comp As Component = Nothing
        For Each c As Component In _components
            If c.Name = _name Then
                comp = c
                Exit For
            End If
        Next
        Return comp
    End Function

    Private Sub DrawComponent(ByVal _component As Component)
        ' Skips the clone and repaint while this component's hover image is already shown, so
        ' repeated move events do not redraw.
        If Not Image Is _imgTemp OrElse Not _component Is _hoverComponent Then
            Dim oldTemp As Image = _imgTemp
            ' Draws on a copy of the composed image at the component's image coordinates, without
            ' offsets, so the highlight lands on the same spot where Init would draw a selection.
            _imgTemp = _imgSystem.Clone()
            Dim g As Graphics = Graphics.FromImage(_imgTemp)
            Dim ci As Image = _component.Image
            g.DrawImage(ci, _component.Location.X, _component.Location.Y, ci.Width, ci.Height)
            ci.Dispose()
            g.Dispose()
            _hoverComponent = _component
            Image = _imgTemp
            Me.Refresh()
            ' The previous hover image is disposed only after the control shows the new one.
            If oldTemp IsNot Nothing Then oldTemp.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A click picks the first component under the pointer, or Nothing on empty space, which clears
    ''' the selection and re-enables hover highlighting; Init then repaints.
    ''' </summary>
    Private Sub ClickComponent(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        If Not Image Is Nothing Then
            If Not Components Is Nothing Then
                Dim comp As Component = Nothing
                For Each c As Component In _components
                    If OverComponent(c, e.Location) Then
                        comp = c
                        Exit For
                    End If
                Next
                _selectedComponent = comp
                Init()
            End If
        End If
    End Sub

End Class
