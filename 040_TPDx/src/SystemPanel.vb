' Draws a system diagram on the control's Image. Init clones the unmarked base picture into
' _imgSystem, paints every component's sized or unsized marker plus the selected component's
' highlight, then displays it. While nothing is selected, mouse moves show the highlight of the
' component under the pointer on a separate copy, _imgTemp; a click selects the component under
' the pointer, or none, and reruns Init. Component pictures are embedded resources chosen by type
' and turned by direction. Nothing is drawn until a base image exists, from SetSystemImage or the
' Components setter.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class SystemPanel

    <System.Runtime.InteropServices.ComVisible(False)> _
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

    ''' <summary>
    ''' Orientation GetImage applies to every component picture; the two vertical values rotate by a
    ''' quarter turn, which swaps the picture's width and height.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Enum ComponentDirection
        Left2Right
        Right2Left
        Top2Bottom
        Bottom2Top
    End Enum

    ''' <summary>
    ''' One element of the diagram: its position in base-image pixels, which pictures its type uses,
    ''' whether it is marked sized, and whether its plain picture is repainted first.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class Component

        Private _type As ComponentType
        Private _location As Point
        ''' <summary>
        ''' No constructor sets this, so it starts False and SizeImage shows the unsized marker
        ''' until Sized is assigned.
        ''' </summary>
        Private _sized As Boolean
        Private _name As String
        Private _direction As ComponentDirection
        Private _redraw As Boolean

        ''' <summary>
        ''' Highlight picture for the type, loaded anew on every read; the caller owns it and must
        ''' dispose it. Unassigned, or any unlisted value, picks no type-specific file name.
        ''' </summary>
        Public ReadOnly Property Image As Image
            Get
                Dim _img As String = ""

                Select Case _type
                    Case ComponentType.CoolingCoil
                        _img = "comp_coolcoil_sel.png"
                    Case ComponentType.HeatingCoil
                        _img = "comp_heatcoil_sel.png"
                    Case ComponentType.Damper
                        _img = "comp_damper_sel.png"
                    Case ComponentType.Exchanger
                        _img = "comp_exchanger_sel.png"
                    Case ComponentType.Optimiser
                        _img = "comp_optimiser_sel.png"
                    Case ComponentType.FanCoil
                        _img = "comp_fancoil_sel.png"
                    Case ComponentType.Zone
                        _img = "comp_zone_sel.png"
                    Case ComponentType.Unassigned
                End Select

                Return GetImage(_img)

            End Get
        End Property

        Public ReadOnly Property SizeImage As Image
            Get
                If Sized Then
                    Return GetImage("sized_true.png")
                End If
                Return GetImage("sized_false.png")
            End Get
        End Property

        ''' <summary>
        ''' Untyped: the setter passes the value through CInt, so an enum or integer works and
        ''' anything not convertible to Integer throws; the getter returns the enum as Object.
        ''' </summary>
        Public Property Direction
            Get
                Return _direction
            End Get
            Set(value)
                _direction = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' When true, Init paints BaseImage at Location before the highlight and marker, covering
        ''' what the base diagram shows there.
        ''' </summary>
        Public Property Redraw
            Get
                Return _redraw
            End Get
            Set(value)
                _redraw = CBool(value)
            End Set
        End Property

        ''' <summary>
        ''' Loads an embedded PNG and orients it for _direction. Manifest resource names are
        ''' namespace-qualified, so a bare name such as comp_zone.png gets this type's namespace
        ''' prepended; an already prefixed name is kept. Returns Nothing when the resource is
        ''' absent; otherwise a new Bitmap the caller owns.
        ''' </summary>
        Private Function GetImage(_path As String) As Image

            Dim _image As Image = Nothing

            If Not _path.StartsWith(Me.GetType().Namespace()) Then
                _path = Me.GetType().Namespace() & "." & _path
            End If

            Dim _stream As IO.Stream

            _stream = Me.GetType().Assembly().GetManifestResourceStream(_path)

            If _stream IsNot Nothing Then
                Dim bmp As Bitmap
                bmp = New Bitmap(_stream)
                If bmp IsNot Nothing Then
                    _image = bmp

                    Dim flipType As RotateFlipType

                    ' Right2Left mirrors horizontally; Top2Bottom turns 90 degrees clockwise and
                    ' Bottom2Top 270, so after either rotation a 60x40 picture becomes 40x60.
                    Select Case _direction
                        Case ComponentDirection.Left2Right
                            flipType = RotateFlipType.RotateNoneFlipNone
                        Case ComponentDirection.Right2Left
                            flipType = RotateFlipType.RotateNoneFlipX
                        Case ComponentDirection.Bottom2Top
                            flipType = RotateFlipType.Rotate270FlipNone
                        Case ComponentDirection.Top2Bottom
                            flipType = RotateFlipType.Rotate90FlipNone
                    End Select

                    _image.RotateFlip(flipType)

                End If
            End If

            Return _image

        End Function

        Public Sub New(name As String, type As ComponentType, location As Point)

            _name = name
            _type = type
            _location = location
            _direction = ComponentDirection.Left2Right
            _redraw = False

        End Sub


        Public Sub New(name As String, type As ComponentType, location As Point, redraw As Boolean)

            _name = name
            _type = type
            _location = location
            _direction = ComponentDirection.Left2Right
            _redraw = redraw

        End Sub

        Public Sub New(name As String, type As ComponentType, location As Point, direction As ComponentDirection)

            _name = name
            _type = type
            _location = location
            _direction = direction
            _redraw = False

        End Sub

        Public Sub New(name As String, type As ComponentType, location As Point, direction As ComponentDirection, redraw As Boolean)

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
            Set(value As String)
                _name = value
            End Set
        End Property

        Public Property Type As ComponentType
            Get
                Return _type
            End Get
            Set(value As ComponentType)
                _type = value
            End Set
        End Property

        Public Property Location As Point
            Get
                Return _location
            End Get
            Set(value As Point)
                _location = value
            End Set
        End Property

        Public Property Sized As Boolean
            Get
                Return _sized
            End Get
            Set(value As Boolean)
                _sized = value
            End Set
        End Property

        ''' <summary>
        ''' Unhighlighted picture for the type, drawn by Init only for components with Redraw set; a
        ''' new bitmap on each read.
        ''' </summary>
        Public ReadOnly Property BaseImage As Image
            Get
                Dim _img As String = ""

                Select Case _type
                    Case ComponentType.CoolingCoil
                        _img = "comp_coolcoil.png"
                    Case ComponentType.HeatingCoil
                        _img = "comp_heatcoil.png"
                    Case ComponentType.Damper
                        _img = "comp_damper.png"
                    Case ComponentType.Exchanger
                        _img = "comp_exchanger.png"
                    Case ComponentType.Optimiser
                        _img = "comp_optimiser.png"
                    Case ComponentType.FanCoil
                        _img = "comp_fancoil.png"
                    Case ComponentType.Zone
                        _img = "comp_zone.png"
                    Case ComponentType.Unassigned
                End Select

                Return GetImage(_img)

            End Get
        End Property

    End Class

    ''' <summary>
    ''' _imgBase is the pristine background and is never drawn on; _imgSystem is the composite Init
    ''' builds; _imgTemp is the hover copy and _hoverComponent the component it shows.
    ''' </summary>
    Private _imgBase As Image
    Private _imgSystem As Image
    Private _imgTemp As Image
    Private _components As Collection(Of Component)
    Private _selectedComponent As Component
    Private _hoverComponent As Component

    ''' <summary>
    ''' Half the difference between control and base-image size, used to turn pointer positions into
    ''' image pixels. Example: width 501 and image width 400 give 50.5, which CInt rounds to even,
    ''' 50; a control smaller than the image gives a negative offset.
    ''' </summary>
    Private Xoffset As Integer
    Private Yoffset As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Setting it rebuilds through Init so the highlight moves at once; Nothing clears the
    ''' highlight and lets hover previews run again.
    ''' </summary>
    Public Property SelectedComponent As Component
        Get
            Return _selectedComponent
        End Get
        Set(value As Component)
            _selectedComponent = value
            Init()
        End Set
    End Property

    ''' <summary>
    ''' Only an assignment made while no base image is known adopts the control's current Image as
    ''' the base. Assigning does not redraw; Init must run afterwards.
    ''' </summary>
    Public Property Components As Collection(Of Component)
        Get
            Return _components
        End Get
        Set(value As Collection(Of Component))
            _components = value
            If _imgBase Is Nothing Then
                _imgBase = MyBase.Image
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing is ignored. The new base is shown without markers until Init runs, and the offsets
    ''' follow only at the next resize or Init.
    ''' </summary>
    Public Sub SetSystemImage(_image As Image)
        If Not _image Is Nothing Then
            _imgBase = _image
            MyBase.Image = _image
        End If
    End Sub

    Private Sub SystemPanel_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        If Not _imgBase Is Nothing Then
            Xoffset = CInt((MyBase.Width - _imgBase.Width) / 2)
            Yoffset = CInt((MyBase.Height - _imgBase.Height) / 2)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds from a fresh clone of the base on each call, so markers and highlights never pile
    ''' up. Exceptions are swallowed; one raised before the swap leaves the previous picture
    ''' showing.
    ''' </summary>
    Public Sub Init()
        Try
            If _imgBase Is Nothing Then
                Exit Sub
            End If
            ' The old composite is disposed only after the new one is displayed, so the control
            ' never holds a disposed image.
            Dim oldSystem As Image = _imgSystem
            _imgSystem = DirectCast(_imgBase.Clone(), System.Drawing.Image)

            Dim g As Graphics
            g = Graphics.FromImage(_imgSystem)

            Xoffset = CInt((MyBase.Width - _imgBase.Width) / 2)
            Yoffset = CInt((MyBase.Height - _imgBase.Height) / 2)

            If Not _components Is Nothing Then
                For Each _component As Component In _components

                    Dim _loc As Point = _component.Location
                    ' Loaded for every component, selected or not, because its size positions the
                    ' marker.
                    Dim ci As Image = _component.Image

                    If CBool(_component.Redraw) Then
                        Dim bi As Image = _component.BaseImage
                        g.DrawImage(bi, _loc.X, _loc.Y, bi.Width, bi.Height)
                        bi.Dispose()
                    End If

                    If _component Is _selectedComponent Then
                        g.DrawImage(ci, _loc.X, _loc.Y, ci.Width, ci.Height)
                    End If

                    _loc.X = _loc.X + ci.Width
                    _loc.Y = _loc.Y + ci.Height
                    ci.Dispose()

                    ' The marker starts at the bottom-right corner of the possibly rotated
                    ' highlight picture, then per-type shifts pull it back over the picture.
                    ' Example: a Left2Right FanCoil at (100,40) with a 60x40 picture has corner
                    ' (160,80), then (145,65); Right2Left gives (105,65); Top2Bottom stays at
                    ' (160,80). Exchanger, Optimiser and Damper move up 15; other types stay at
                    ' the corner.
                    Select Case _component.Type
                        Case ComponentType.FanCoil
                            Select Case _component.Direction
                                Case ComponentDirection.Left2Right
                                    _loc.X = _loc.X - 15
                                    _loc.Y = _loc.Y - 15
                                Case ComponentDirection.Right2Left
                                    _loc.X = _loc.X - 55
                                    _loc.Y = _loc.Y - 15
                                Case ComponentDirection.Top2Bottom
                                Case ComponentDirection.Bottom2Top
                                    _loc.X = _loc.X - 15
                                    _loc.Y = _loc.Y - 55
                            End Select
                        Case ComponentType.Exchanger, ComponentType.Optimiser
                            _loc.X = _loc.X - 0
                            _loc.Y = _loc.Y - 15
                        Case ComponentType.Damper
                            _loc.X = _loc.X - 0
                            _loc.Y = _loc.Y - 15
                    End Select

                    Dim si As Image = _component.SizeImage
                    g.DrawImage(si, _loc.X, _loc.Y, si.Width, si.Height)
                    si.Dispose()

                Next
            End If

            g.Dispose()
            MyBase.Image = _imgSystem
            MyBase.Refresh()
            If oldSystem IsNot Nothing Then oldSystem.Dispose()

        Catch _ex As Exception
            'Do Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Previews only while nothing is selected. The first component in collection order under the
    ''' pointer wins; over none, the plain composite is put back, and only if it is not already
    ''' shown.
    ''' </summary>
    Private Sub PointerMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If Not Components Is Nothing Then
            If Not Image Is Nothing Then
                If _selectedComponent Is Nothing Then
                    Dim pt As Point = e.Location
                    Dim drawn As Boolean = False
                    For Each oComponent As Component In _components
                        If OverComponent(oComponent, pt) Then
                            DrawComponent(oComponent)
                            drawn = True
                            Exit For
                        End If
                    Next
                    If Not drawn And Not Image Is _imgSystem Then
                        MyBase.Image = _imgSystem
                        MyBase.Refresh()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hit test in base-image pixels with strict bounds, so edge pixels miss. Example: Xoffset 50
    ''' turns pointer X 120 into 70, inside a component at X 40 that is 60 wide (40 &lt; 70 &lt;
    ''' 100). Point is a structure passed by value, so the caller's point is untouched.
    ''' </summary>
    Private Function OverComponent(_component As Component, _point As Point) As Boolean
        _point.X = _point.X - Xoffset
        _point.Y = _point.Y - Yoffset
        Using ci As Image = _component.Image
            If _point.X > _component.Location.X And
                _point.X < (_component.Location.X + ci.Width) And
                _point.Y > _component.Location.Y And
                _point.Y < (_component.Location.Y + ci.Height) Then
                Return True
            End If
        End Using
        Return False
    End Function

    ''' <summary>
    ''' First component whose Name equals the argument, returned as Object; Nothing when there is no
    ''' collection or no match.
    ''' </summary>
    Public Function GetComponentByName(_name As String)
        Dim act As Component = Nothing
        If Components Is Nothing Then
            Return Nothing
        End If
        For Each oComponent As Component In _components
            If oComponent.Name = _name Then
                act = oComponent
                Exit For
            End If
        Next
        Return act
    End Function

    ''' <summary>
    ''' Shows one component's highlight on a copy, leaving _imgSystem untouched so PointerMove can
    ''' put it back.
    ''' </summary>
    Private Sub DrawComponent(_component As Component)
        ' The hover copy is built only when this component's one isn't already displayed.
        If Not Image Is _imgTemp OrElse Not _component Is _hoverComponent Then
            Dim oldTemp As Image = _imgTemp
            ' Cloning the composite rather than the previous hover copy keeps a single highlight
            ' on screen.
            _imgTemp = DirectCast(_imgSystem.Clone(), System.Drawing.Image)
            Dim g As Graphics
            g = Graphics.FromImage(_imgTemp)
            Dim ci As Image = _component.Image
            g.DrawImage(ci, _component.Location.X, _component.Location.Y, ci.Width, ci.Height)
            ci.Dispose()
            g.Dispose()
            _hoverComponent = _component
            MyBase.Image = _imgTemp
            MyBase.Refresh()
            If oldTemp IsNot Nothing Then oldTemp.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The first component under the click becomes selected; a click on empty space selects
    ''' Nothing, removing the highlight and re-enabling hover. Writing the field then calling Init
    ''' has the same effect as the SelectedComponent setter.
    ''' </summary>
    Private Sub ClickComponent(sender As Object, e As MouseEventArgs) Handles Me.MouseClick
        If Not Image Is Nothing Then
            If Not _components Is Nothing Then
                Dim comp As Component = Nothing
                For Each _component As Component In _components
                    If OverComponent(_component, e.Location) Then
                        comp = _component
                        Exit For
                    End If
                Next
                _selectedComponent = comp
                Init()
            End If
        End If
    End Sub

End Class
