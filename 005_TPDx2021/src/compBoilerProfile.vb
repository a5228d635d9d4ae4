' Holds one boiler efficiency profile that belongs to a compBoiler; when LCUKBR() is true it is
' labelled as a heating source instead. A profile has a fuel source, a capacity, a heat-pump flag
' and a list of efficiency points. New profiles start from Init's defaults, and the copy
' constructor, Copy and CloneProfile replace those defaults with new point objects holding the
' source's values. CloneProfile remaps the fuel source through a dictionary of old-to-new sources,
' while Copy keeps the same fuel source. Serialise needs Parent and its circuit's plant room to be
' set, and BoilerEditor opens a modal form for editing profiles from a property grid.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports TPD
Public Class compBoilerProfile
    Inherits plantCompBase
    ''' <summary>
    ''' Constructor for a new profile under a boiler; the base receives the boiler's circuit, and
    ''' Init then fills in the default name, capacity and points.
    ''' </summary>
    Public Sub New(par As compBoiler)
        MyBase.New(par.ParentCircuit)
        Me.ParentField = par
        Init()
    End Sub
    ''' <summary>
    ''' Copy constructor: parent and fuel source are shared with bp, points are copied one by one
    ''' into new objects, and Name keeps the default that Init gives it.
    ''' </summary>
    Public Sub New(bp As compBoilerProfile)
        MyBase.New(bp.Parent.ParentCircuit)
        Me.ParentField = bp.Parent
        Init()
        Me.FuelSource = bp.FuelSource
        ' Init has already added five default points, so they are removed before bp's points are
        ' copied in.
        Me.ProfileField.Clear()
        For Each pnt As EfficiencyPoint In bp.EfficiencyProfile
            ProfileField.Add(New EfficiencyPoint(pnt.X, pnt.Y))
        Next
        Me.Capacity = bp.Capacity
        Me.HeatPumpField = bp.IsHeatPump
    End Sub
    ''' <summary>
    ''' Default profile: capacity 100 and a flat curve of five points, with X running from 0 to 100
    ''' in steps of 25 and Y 91 at each point.
    ''' </summary>
    Protected Overrides Sub Init()
        If LCUKBR() Then
            Me.Name = RM.GetString("LBL_NewHeatingSouce")
        Else
            Me.Name = RM.GetString("LBL_NewBoiler")
        End If
        Me.Capacity = 100
        ProfileField.Add(New EfficiencyPoint(0, 91))
        ProfileField.Add(New EfficiencyPoint(25, 91))
        ProfileField.Add(New EfficiencyPoint(50, 91))
        ProfileField.Add(New EfficiencyPoint(75, 91))
        ProfileField.Add(New EfficiencyPoint(100, 91))
    End Sub
    Private ParentField As compBoiler = Nothing
    Public Property Parent() As compBoiler
        Get
            Return ParentField
        End Get
        Set(value As compBoiler)
            ParentField = value
        End Set
    End Property
    Private HeatPumpField As Boolean = False
    Public Property IsHeatPump() As Boolean
        Get
            Return HeatPumpField
        End Get
        Set(value As Boolean)
            HeatPumpField = value
        End Set
    End Property
    ''' <summary>
    ''' The list is exposed directly by EfficiencyProfile, so callers can change points in place;
    ''' SortProfile orders it by X.
    ''' </summary>
    Private ProfileField As New List(Of EfficiencyPoint)
    Public ReadOnly Property EfficiencyProfile As List(Of EfficiencyPoint)
        Get
            Return ProfileField
        End Get
    End Property
    Private FuelSourceField As IFuelSource = Nothing
    ''' <summary>
    ''' change Natural Gas to Fuel
    ''' </summary>
    <OurDisplayName("LBL_FuelSource")>
    <Browsable(False)>
    Public Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As IFuelSource)
            FuelSourceField = value
        End Set
    End Property
    Private CapacityField As Double = 0
    <Browsable(False)>
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(value As Double)
            CapacityField = value
        End Set
    End Property

    ''' <summary>
    ''' Copies this profile under a new boiler. srcs maps each fuel source of the old plant room to
    ''' its copy, and the dictionary lookup throws KeyNotFoundException if this profile's source is
    ''' not a key.
    ''' </summary>
    Public Function CloneProfile(parent As compBoiler, srcs As Dictionary(Of IFuelSource, IFuelSource)) As compBase
        Dim retVal As New compBoilerProfile(parent)
        retVal.Name = Name
        retVal.Capacity = Capacity
        retVal.IsHeatPump = IsHeatPump
        retVal.EfficiencyProfile.Clear()
        For Each pt As EfficiencyPoint In EfficiencyProfile
            Dim pntNew As New EfficiencyPoint
            pntNew.X = pt.X
            pntNew.Y = pt.Y
            retVal.EfficiencyProfile.Add(pntNew)
        Next
        If (FuelSource IsNot Nothing) Then
            retVal.FuelSource = srcs(FuelSource)
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Profiles are copied only through CloneProfile or Copy; this circuit-level clone asserts and
    ''' returns Nothing.
    ''' </summary>
    Public Overrides Function Clone(parent As BaseCircuit, srcs As Dictionary(Of IFuelSource, IFuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition)) As compBase
        'should never be created like this
        TasAssert(False)
        Return Nothing
    End Function

    ''' <summary>
    ''' Same-parent copy: the points are new objects, but the fuel source reference is shared with
    ''' this profile.
    ''' </summary>
    Public Function Copy() As compBoilerProfile
        Dim retVal As New compBoilerProfile(Parent)
        retVal.Name = Name
        retVal.Capacity = Capacity
        retVal.IsHeatPump = IsHeatPump
        retVal.EfficiencyProfile.Clear()
        For Each pt As EfficiencyPoint In EfficiencyProfile
            Dim pntNew As New EfficiencyPoint
            pntNew.X = pt.X
            pntNew.Y = pt.Y
            retVal.EfficiencyProfile.Add(pntNew)
        Next
        retVal.FuelSource = FuelSource
        Return retVal
    End Function

    Public Overloads Overrides Function Export(obj As Object, bAdd As Boolean) As Object
        Return MyBase.Export(obj, bAdd)
    End Function

    ''' <summary>
    ''' Makes repeated adjacent-swap passes until a pass makes no swap. With X values 50, 0, 25, the
    ''' first pass swaps 50 with 0 and then 50 with 25, giving 0, 25, 50; the recursive second pass
    ''' finds no pair out of order and stops. Equal X values are never swapped, and a list with
    ''' fewer than two points skips the loop.
    ''' </summary>
    Public Sub SortProfile()
        'sort the profile - keyed by x value in ascending order
        Dim bOK As Boolean = True
        For i As Integer = 0 To EfficiencyProfile.Count - 2
            Dim pt As EfficiencyPoint = EfficiencyProfile(i)
            Dim pt2 As EfficiencyPoint = EfficiencyProfile(i + 1)
            ' inx is pt2's index before pt is removed. Removing pt shifts pt2 down one place, so
            ' inserting at inx puts pt just after it, which swaps the pair.
            Dim inx As Integer = EfficiencyProfile.IndexOf(pt2)
            If (pt.X > pt2.X) Then
                bOK = False
                EfficiencyProfile.Remove(pt)
                EfficiencyProfile.Insert(inx, pt)
            End If
        Next
        If (Not bOK) Then
            SortProfile()
        End If

    End Sub

    ''' <summary>
    ''' Callback for SerialiseIndex; it assigns the field without going through the property.
    ''' </summary>
    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' The fuel source is saved as a reference into the plant room's FuelSources list, and
        ' SetFuelSource is passed to assign the resolved source.
        node.SerialiseIndex("FuelSource", Parent.ParentCircuit.PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("Profile", ProfileField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("HeatPump", HeatPumpField)
    End Sub
End Class
Public Class BoilerEditor
    Inherits UITypeEditor
    Public Sub New()
        MyBase.New()
    End Sub
    Public Overloads Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function
    ''' <summary>
    ''' The form is built from value's Project and profiles members, bound late at run time. The
    ''' same object is returned, so any edits have to be made on it in place. If no editor service
    ''' is available, no dialog is shown.
    ''' </summary>
    Public Overloads Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim attFields As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If (Not attFields Is Nothing) Then
            Using frm As New frmBoilerEditor(value.Project, value.profiles)
                attFields.ShowDialog(frm)
            End Using
        End If
        Return value
    End Function
End Class
