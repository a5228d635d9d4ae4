' Represents one chiller inside a compChiller: its share of capacity as a percentage, a COP
' efficiency curve of (X, Y) points, and an optional fuel source. New profiles start with a flat
' two-point curve. A profile evolved from a parent instead copies the parent's name and points.
' Clone and Serialise carry the curve, capacity and fuel source, and ChillerProfileEditor opens a
' modal form on a profile collection.
Imports CYDAFEN.DynamicPropertyHolder
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Public Class compChillerProfile
    Inherits compBase

    Private FuelSourceField As FuelSource = Nothing
    Private ParField As compChiller = Nothing
    Private ProfileField As New List(Of COPPoint)
    ''' <summary>
    ''' Percentage passed to the TPD chiller by compChiller.Export, 100 by default.
    ''' </summary>
    Private CapacityField As Double = 100

    Dim rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()
        Me.Name = rm.GetString("LBL_NewChiller")
        ' Default curve: COP 2 at both ends of the X range, 0 and 100.
        Me.ProfileField.Add(New COPPoint(0, 2))
        Me.ProfileField.Add(New COPPoint(100, 2))
    End Sub

    Public Sub New(par As compChiller, Optional evolve As Boolean = False)
        MyBase.New()
        ParField = par
        ' Evolving takes the parent's name and a point-by-point copy of its efficiency profile. It
        ' falls back to the flat default curve when the parent has no points. Capacity is 100
        ' either way.
        If evolve Then
            Name = par.Name
            Capacity = 100
            If par.EfficiencyProfile.Count = 0 Then
                EfficiencyProfile.Add(New COPPoint(0, 2))
                EfficiencyProfile.Add(New COPPoint(100, 2))
            Else
                For Each cp As COPPoint In par.EfficiencyProfile
                    EfficiencyProfile.Add(New COPPoint(cp.X, cp.Y))
                Next
            End If
        Else
            Me.Name = rm.GetString("LBL_NewChiller")
            Me.ProfileField.Add(New COPPoint(0, 2))
            Me.ProfileField.Add(New COPPoint(100, 2))
        End If
    End Sub

    Public Property Parent As compChiller
        Get
            Return ParField
        End Get
        Set(ByVal value As compChiller)
            ParField = value
        End Set
    End Property

    Public Property Capacity As Double
        Get
            Return CapacityField
        End Get
        Set(ByVal value As Double)
            CapacityField = value
        End Set
    End Property


    Public Property EfficiencyProfile As List(Of COPPoint)
        Get
            Return ProfileField
        End Get
        Set(ByVal value As List(Of COPPoint))
            ProfileField = value
        End Set
    End Property

    <OurDisplayName("LBL_FuelSource"), Browsable(False)> Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(ByVal nv As FuelSource)
            FuelSourceField = nv
        End Set
    End Property

    Public Overrides Function Clone(sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource), dcs As Dictionary(Of DesignCondition, DesignCondition), grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' The non-evolving constructor adds the two default points, which are cleared before the
        ' source curve is copied. Parent is shared, not cloned, and compChiller.Clone replaces it
        ' afterwards.
        Dim cpn As New compChillerProfile(Parent)
        cpn.EfficiencyProfile.Clear()
        cpn.Name = Name
        cpn.Capacity = Capacity
        For Each co As COPPoint In EfficiencyProfile
            cpn.EfficiencyProfile.Add(New COPPoint(co.X, co.Y))
        Next
        ' srcs must contain the fuel source as a key whenever one is set, or the lookup throws.
        If FuelSource IsNot Nothing Then
            cpn.FuelSource = srcs(FuelSource)
        End If

        Return cpn
    End Function

    ''' <summary>
    ''' Sorts points by ascending X through adjacent swaps. Full passes repeat by recursion until a
    ''' pass makes no swap.
    ''' </summary>
    Public Sub SortProfile()
        Dim allFine As Boolean = True
        For i As Integer = 0 To ProfileField.Count - 1
            If i = Me.ProfileField.Count - 1 Then Exit For
            Dim a As COPPoint = ProfileField(i)
            Dim b As COPPoint = ProfileField(i + 1)
            Dim indexb As Integer = ProfileField.IndexOf(b)
            If a.X > b.X Then
                allFine = False
                ' Removing a shifts b down to position i, so inserting at b's old index i + 1
                ' places a right after b, which swaps the pair. For example, X values 50, 0, 100
                ' become 0, 50, 100 in one pass, and a second pass finds no swap and ends.
                ProfileField.Remove(a)
                ProfileField.Insert(indexb, a)
            End If
        Next
        If allFine = False Then SortProfile()
    End Sub

    Public Sub SetFuelSource(ByVal y As FuelSource)
        Me.FuelSourceField = y
    End Sub
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        ' Read and written in the same order: fuel source, points, then capacity.
        node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise(Of COPPoint)("Profile", ProfileField)
        node.Serialise("Capacity", CapacityField)
    End Sub

End Class

''' <summary>
''' Follows the same modal pattern as ChillerEditor but opens frmChillerProfileEditor on
''' value.profiles. This is the editor named on the chiller's profile properties.
''' </summary>
Public Class ChillerProfileEditor
    Inherits UITypeEditor
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim sGrid As IWindowsFormsEditorService = DirectCast(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
        If sGrid IsNot Nothing Then
            Using edit As New frmChillerProfileEditor(value.profiles)
                sGrid.ShowDialog(edit)
            End Using
        End If
        Return value
    End Function
End Class
