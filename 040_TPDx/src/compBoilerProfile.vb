Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

''' <summary>
''' Represents a boiler 'profile' which is a scaled boiler unit with 
''' X:Y control representing load:efficiency relationship.
''' </summary>
Public Class compBoilerProfile
    Inherits compBase

    Private FuelSourceField As FuelSource = Nothing
    Private ProfileField As New List(Of EfficiencyPoint)
    Private CapacityField As Double = 0
    Private ParentField As compBoiler = Nothing
    Private HeatPumpField As Boolean = False
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        Init()
    End Sub

    Public Sub New(ByVal par As compBoiler)
        ParentField = par
        Init()
    End Sub

    ''' <summary>
    ''' Every constructor runs this, so a new profile always starts with capacity 100 and five
    ''' points at load 0, 25, 50, 75 and 100, each at efficiency 90.
    ''' </summary>
    Protected Overloads Overrides Sub Init()
        Me.Name = rm.GetString("LBL_NewBoiler")
        Me.Capacity = 100
        Me.ProfileField.Add(New EfficiencyPoint(0, 90))
        Me.ProfileField.Add(New EfficiencyPoint(25, 90))
        Me.ProfileField.Add(New EfficiencyPoint(50, 90))
        Me.ProfileField.Add(New EfficiencyPoint(75, 90))
        Me.ProfileField.Add(New EfficiencyPoint(100, 90))
    End Sub

    ''' <summary>
    ''' Gets or sets the parent boiler object for this profile.
    ''' </summary>
    ''' <value>The compBoiler parent.</value>
    ''' <returns>The compBoiler parent.</returns>
    Public Property Parent() As compBoiler
        Get
            Return ParentField
        End Get
        Set(ByVal value As compBoiler)
            ParentField = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the heat pump setting.
    ''' </summary>
    Public Property IsHeatPump() As Boolean
        Get
            Return HeatPumpField
        End Get
        Set(ByVal value As Boolean)
            HeatPumpField = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets this profiles' list of EfficiencyPoints.
    ''' </summary>
    ''' <value>EfficiencyPoints as a List(of EfficiencyPoint)</value>
    ''' <returns>EfficiencyPoints list.</returns>
    Public Property EfficiencyProfile() As List(Of EfficiencyPoint)
        Get
            Return ProfileField
        End Get
        Set(ByVal value As List(Of EfficiencyPoint))
            ProfileField = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the fuel source for this profile.
    ''' </summary>
    ''' <value>Fuel source as FuelSource</value>
    ''' <returns>Source as FuelSource</returns>
    <Browsable(False)>
    <OurDisplayName("LBL_FuelSource")>
    Public Property FuelSource() As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal value As FuelSource)
            FuelSourceField = value

        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the relative capacity for this profile.
    ''' </summary>
    ''' <returns>Capacity as double</returns>
    <Browsable(False)>
    Public Property Capacity() As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal value As Double)
            CapacityField = value
        End Set
    End Property

    ''' <summary>
    ''' The clone has no parent. Its fuel source is remapped through srcs, so srcs must contain
    ''' the current fuel source as a key or the lookup throws.
    ''' </summary>
    Public Overrides Function Clone(ByVal sys As HVACBase, ByVal srcs As System.Collections.Generic.Dictionary(Of FuelSource, FuelSource), ByVal dcs As System.Collections.Generic.Dictionary(Of DesignCondition, DesignCondition), ByVal grps As System.Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As compBase

        Dim c As New compBoilerProfile

        c.Name = Me.Name
        c.Capacity = Me.Capacity
        c.IsHeatPump = Me.IsHeatPump

        ' Removes the five default points added by Init; without this the clone would hold ten
        ' points.
        c.EfficiencyProfile.Clear()

        ' New point objects are made so that editing the clone's profile leaves this profile
        ' unchanged.
        For Each effpt As EfficiencyPoint In Me.EfficiencyProfile
            Dim rf As New EfficiencyPoint
            rf.X = effpt.X
            rf.Y = effpt.Y
            c.EfficiencyProfile.Add(rf)
        Next

        If Not (Me.FuelSource Is Nothing) Then
            c.FuelSource = srcs(Me.FuelSource)
        End If

        Return c
    End Function


    ''' <summary>
    ''' Unlike Clone, this keeps the same parent and the same FuelSource object rather than
    ''' mapping them.
    ''' </summary>
    Public Function Copy() As compBoilerProfile

        Dim c As New compBoilerProfile(Me.Parent)

        c.Name = Me.Name
        c.Capacity = Me.Capacity
        c.IsHeatPump = Me.IsHeatPump

        c.EfficiencyProfile.Clear()

        For Each effpt As EfficiencyPoint In Me.EfficiencyProfile
            Dim rf As New EfficiencyPoint
            rf.X = effpt.X
            rf.Y = effpt.Y
            c.EfficiencyProfile.Add(rf)
        Next

        c.FuelSource = Me.FuelSource

        Return c
    End Function

    ''' <summary>
    ''' Adds nothing to the base export.
    ''' </summary>
    Public Overrides Function Export(ByVal obj As Object, ByVal bAdd As Boolean) As Object
        Return MyBase.Export(obj, bAdd)
    End Function

    ''' <summary>
    ''' Sorts the EfficiencyProfile list
    ''' </summary>
    Public Sub SortProfile()
        ' Swaps adjacent points that are out of order by X, then repeats the whole pass by
        ' recursion until a pass makes no swap. Example: X of 50, 0, 100 becomes 0, 50, 100 in
        ' the first pass, and a second pass confirms the order. Equal X values are never
        ' swapped, so their order is kept and the recursion ends. Empty and one-point lists
        ' return at once.
        Dim bInOrder As Boolean = True
        For p1index As Integer = 0 To Me.EfficiencyProfile.Count - 1
            ' The last point has no successor to compare with.
            If p1index = Me.EfficiencyProfile.Count - 1 Then Exit For
            Dim p1 As EfficiencyPoint = Me.EfficiencyProfile.Item(p1index)
            Dim p2 As EfficiencyPoint = Me.EfficiencyProfile.Item(p1index + 1)
            ' The index is read before Remove. After the removal p2 moves down one place, so
            ' inserting at this index puts p1 just after p2.
            Dim p2index As Integer = Me.EfficiencyProfile.IndexOf(p2)
            If p1.X > p2.X Then
                bInOrder = False
                Me.EfficiencyProfile.Remove(p1)
                Me.EfficiencyProfile.Insert(p2index, p1)
            End If
        Next
        If bInOrder = False Then Me.SortProfile()
    End Sub

    ''' <summary>
    ''' Serves as the SerialiseIndex callback, so a loaded fuel source is assigned to the field
    ''' directly.
    ''' </summary>
    Public Sub SetFuelSource(ByVal y As FuelSource)
        Me.FuelSourceField = y
    End Sub

    Public Overrides Sub Serialise(ByVal node As XmlWrapper)
        MyBase.Serialise(node)
        ' The fuel source is stored as its index in the project's plantroom fuel source list,
        ' so it must belong to that list.
        node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise(Of EfficiencyPoint)("Profile", ProfileField)
        node.Serialise("Capacity", CapacityField)
        node.Serialise("HeatPump", HeatPumpField)
    End Sub

End Class

''' <summary>
''' Custom UITypeEditor to return our BoilerEditor
''' </summary>
Public Class BoilerEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Overridden method to return UITypeEditorEditStyle.Modal
    ''' </summary>
    ''' <returns>UITypeEditorEditStyle.Modal</returns>
    Public Overrides Function GetEditStyle(context As System.ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
        ' A modal style makes the property grid show an ellipsis button that opens the form.
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' Overridden method to launch our custom BoilerEditor screen.
    ''' </summary>
    ''' <param name="context">Parent ITypeDescriptor (the boiler)</param>
    ''' <param name="provider">IServiceProvider</param>
    ''' <param name="value">Parent boiler object</param>
    ''' <returns>The parent boiler object</returns>
    Public Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, provider As System.IServiceProvider, value As Object) As Object
        ' With no editor service, no dialog is shown and the value is returned unchanged.
        Dim edSvc As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If edSvc IsNot Nothing Then

            ' This access is late-bound: value must expose a profiles member holding a
            ' Collection(Of compBoilerProfile), or it fails at run time.
            Dim prfls As Collection(Of compBoilerProfile) = value.profiles

            Using frm As New frmBoilerEditor(prfls)
                ' The form edits the profiles collection in place, so the same object is returned.
                edSvc.ShowDialog(frm)
            End Using

        End If
        Return value
    End Function
End Class
