' Models a wind turbine renewable: hub height, swept area, minimum and cut-off wind speeds, a
' multiplicity count, an optional fuel source and an efficiency profile of X/Y points. The string
' properties shown in the property grid convert to and from the hidden double fields through
' Converter. Export adds a WindTurbine to a TPD plant room, copies these values across and takes
' back the GUID and object it is given. RetrieveResults later finds the component with that GUID
' in plant room 1 and reads its results. Serialise reads or writes the fields, and TurbineEditor
' opens a modal form on the profile list wrapped by TurbineProfileObject.
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports TPD
Public Class Turbine
    Inherits Renewable

    ''' <summary>
    ''' Defaults for a new turbine; they hold until edited in the grid, replaced by Clone or
    ''' overwritten by Serialise on read.
    ''' </summary>
    Private HubHeightField As Double = 10
    Private SweptAreaField As Double = 10
    Private MinWindSpeedField As Double = 3
    Private CutoffWindSpeedField As Double = 20
    ''' <summary>
    ''' Export writes each point's X as the wind-speed variable of a modifier table and Y as its
    ''' value, in list order.
    ''' </summary>
    Private ProfileField As List(Of TurbinePoint) = New List(Of TurbinePoint)
    Private FuelSourceField As FuelSource = Nothing
    Private MultiplicityField As Integer = 1

    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()
        MyBase.New()

        Type = RenewableType.Turbine
        Name = rm.GetString("LBL_NewTurbine")

        ' The default curve has eight points in ascending X: a zero point at X=0, then X=3 to 9 in
        ' steps of one, with Y falling from 20 to 14.
        Dim t0 As New TurbinePoint
        Dim t1 As New TurbinePoint
        Dim t2 As New TurbinePoint
        Dim t3 As New TurbinePoint
        Dim t4 As New TurbinePoint
        Dim t5 As New TurbinePoint
        Dim t6 As New TurbinePoint
        Dim t7 As New TurbinePoint

        t0.X = 0
        t1.X = 3
        t2.X = 4
        t3.X = 5
        t4.X = 6
        t5.X = 7
        t6.X = 8
        t7.X = 9

        t0.Y = 0
        t1.Y = 20
        t2.Y = 20
        t3.Y = 19
        t4.Y = 16
        t5.Y = 15
        t6.Y = 14
        t7.Y = 14

        ' The order of these Add calls is the order of the points in the exported table.
        ProfileField.Add(t0)
        ProfileField.Add(t1)
        ProfileField.Add(t2)
        ProfileField.Add(t3)
        ProfileField.Add(t4)
        ProfileField.Add(t5)
        ProfileField.Add(t6)
        ProfileField.Add(t7)

    End Sub


    <ComponentModel.Browsable(False)>
    Public Property FuelSource As FuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As FuelSource)
            FuelSourceField = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property HubHeight As Double
        Get
            Return HubHeightField
        End Get
        Set(value As Double)
            HubHeightField = value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to the exported turbine's Multiplicity.
    ''' </summary>
    <OurDisplayName("LBL_MultiplicationFactor")>
    <OurCategory("LBL_Renewable")>
    Public Property Multiplicity As Integer
        Get
            Return MultiplicityField
        End Get
        Set(value As Integer)
            MultiplicityField = value
        End Set
    End Property

    ''' <summary>
    ''' The getter formats HubHeightField through Converter and the setter parses back into it. Both
    ''' pass the same code with the last two arguments swapped, the same pattern as the other Conv
    ''' properties.
    ''' </summary>
    <OurDisplayName("LBL_HubHeight")>
    <OurCategory("LBL_Renewable")>
    Public Property HubHeightConv As String
        Get
            Return Converter.GetStringByValue(HubHeightField, 12, 0, -1)
        End Get
        Set(value As String)
            HubHeightField = Converter.GetValueByString(value, 12, -1, 0)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property SweptArea As Double
        Get
            Return SweptAreaField
        End Get
        Set(value As Double)
            SweptAreaField = value
        End Set
    End Property

    <OurDisplayName("LBL_SweptArea")>
    <OurCategory("LBL_Renewable")>
    Public Property SweptAreaConv As String
        Get
            Return Converter.GetStringByValue(SweptAreaField, 81, 0, -1)
        End Get
        Set(value As String)
            SweptAreaField = Converter.GetValueByString(value, 81, -1, 0)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property MinWindSpeed As Double
        Get
            Return MinWindSpeedField
        End Get
        Set(value As Double)
            MinWindSpeedField = value
        End Set
    End Property

    <OurDisplayName("LBL_MinWindSpeed")>
    <OurCategory("LBL_Renewable")>
    Public Property MinWindSpeedConv As String
        Get
            Return Converter.GetStringByValue(MinWindSpeedField, 32, 0, -1)
        End Get
        Set(value As String)
            MinWindSpeedField = Converter.GetValueByString(value, 32, -1, 0)
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Property CutoffWindSpeed As Double
        Get
            Return CutoffWindSpeedField
        End Get
        Set(value As Double)
            CutoffWindSpeedField = value
        End Set
    End Property

    <OurDisplayName("LBL_CutOffWindSpeedMS")>
    <OurCategory("LBL_Renewable")>
    Public Property CutoffWindSpeedConv As String
        Get
            Return Converter.GetStringByValue(CutoffWindSpeedField, 32, 0, -1)
        End Get
        Set(value As String)
            CutoffWindSpeedField = Converter.GetValueByString(value, 32, -1, 0)
        End Set
    End Property

    ''' <summary>
    ''' Each read builds a new wrapper around the same list object, not a copy. The form opened by
    ''' TurbineEditor therefore gets the list that EfficiencyProfile returns.
    ''' </summary>
    <OurDisplayName("LBL_EfficiencyProfile")>
    <OurCategory("LBL_Renewable")>
    <ComponentModel.Editor(GetType(TurbineEditor), GetType(UITypeEditor))>
    Public ReadOnly Property Profiles As TurbineProfileObject
        Get
            Return New TurbineProfileObject(EfficiencyProfile)
        End Get
    End Property

    ''' <summary>
    ''' Hidden from the grid. The setter replaces the list reference, so a TurbineProfileObject made
    ''' before the change still points to the old list.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    <OurDisplayName("LBL_EfficiencyProfile")>
    <OurCategory("LBL_Renewable")>
    <ComponentModel.Editor(GetType(TurbineEditor), GetType(UITypeEditor))>
    Public Property EfficiencyProfile As List(Of TurbinePoint)
        Get
            Return ProfileField
        End Get
        Set(value As List(Of TurbinePoint))
            ProfileField = value
        End Set
    End Property

    ''' <summary>
    ''' The new Turbine's constructor fills in the default eight-point profile. That profile is
    ''' cleared and then rebuilt with new TurbinePoint objects, so the clone shares no points with
    ''' the source. The GUID is copied so both refer to the same exported component.
    ''' </summary>
    Public Overrides Function Clone(srcs As Dictionary(Of FuelSource, FuelSource)) As Renewable
        Dim res As New Turbine

        res.Name = Name
        res.GUID = GUID
        res.HubHeight = HubHeight
        res.SweptArea = SweptArea
        res.MinWindSpeed = MinWindSpeed
        res.CutoffWindSpeed = CutoffWindSpeed
        res.Multiplicity = Multiplicity
        ' The fuel source is mapped through srcs from original to cloned source. If the turbine
        ' has none, or srcs has no entry for it, the clone gets Nothing.
        Dim src As FuelSource = Nothing
        If Me.FuelSource IsNot Nothing Then
            If srcs.ContainsKey(Me.FuelSource) Then
                src = srcs(Me.FuelSource)
            End If
        End If
        res.FuelSource = src

        res.EfficiencyProfile.Clear()
        For Each point As TurbinePoint In ProfileField
            Dim p As New TurbinePoint
            p.X = point.X
            p.Y = point.Y
            res.EfficiencyProfile.Add(p)
        Next

        Return res
    End Function

    ''' <summary>
    ''' Places a new WindTurbine at offset and copies the scalar settings. When a fuel source is
    ''' set, its TPDObject is passed as fuel source 1.
    ''' </summary>
    Public Overrides Function Export(plnt As TPD.PlantRoom, offset As Point) As PlantComponent
        Dim tpdT As WindTurbine = plnt.AddWindTurbine
        tpdT.SetPosition(offset.X, offset.Y)

        tpdT.CutOffSpeed = CutoffWindSpeed
        tpdT.HubHeight = HubHeight
        tpdT.MinSpeed = MinWindSpeed
        tpdT.Area = SweptArea
        tpdT.Multiplicity = Multiplicity

        tpdT.Name = Name
        tpdT.Description = Description
        If Not (FuelSource Is Nothing) Then
            tpdT.SetFuelSource(1, FuelSource.TPDObject)
        End If

        ' The stored GUID is replaced by the one the TPD object holds. RetrieveResults uses it to
        ' find this component again.
        GUID = tpdT.GUID
        TPDObject = tpdT

        'Set profile here
        tpdT.Efficiency.Value = 1
        ' Clearing the modifiers first means a repeat export leaves one table, not several. With
        ' the default profile, wind speed 5 maps to 19.
        tpdT.Efficiency.ClearModifiers()
        Dim tpdPTable As ProfileDataModifierTable = tpdT.Efficiency.AddModifierTable
        tpdPTable.Multiplier = tpdProfileDataModifierMultiplier.tpdProfileDataModifierMultiplierCPLR
        tpdPTable.SetVariable(1, tpdProfileDataVariableType.tpdProfileDataVariableTypeWindSpeed)
        tpdPTable.Clear()
        For Each profpoint As TurbinePoint In EfficiencyProfile
            tpdPTable.AddPoint(profpoint.X, profpoint.Y)
        Next

        Return tpdT
    End Function

    ''' <summary>
    ''' Components are indexed from 1 to GetComponentCount. A component that is not a WindTurbine
    ''' makes the cast throw; the exception is swallowed and the loop goes on. If no GUID matches,
    ''' TPDObject keeps the value it had before, such as the one set by Export.
    ''' </summary>
    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer
        Dim tpdPR As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)
        For i As Integer = 1 To tpdPR.GetComponentCount
            Dim comp As PlantComponent = tpdPR.GetComponent(i)
            Dim compguid As String = ""
            Try
                compguid = CType(comp, WindTurbine).GUID
            Catch ex As Exception

            End Try
            If compguid = Me.GUID Then
                TPDObject = comp
                Exit For
            End If
        Next
        ' The data comes from the component found above. It is requested as annual daily averages
        ' with the total combiner, then wrapped with this turbine's fuel source as
        ' TurbineGenerated.
        Dim result As Array = CType(TPDObject, WindTurbine).GetResultsData(tpdResultsPeriod.tpdResultsPeriodAnnualDailyAverages,
                                                                                 tpdCombinerType.tpdCombinerTypeTotal,
                                                                                 2,
                                                                                 1,
                                                                                 8760)

        Dim resall As New ResultContainer(Me, ResultCategoryType.TurbineGenerated, FuelSource, result)
        Return resall
    End Function

    ''' <summary>
    ''' Sets the field without other side effects. Serialise passes it to SerialiseIndex as the
    ''' callback that restores the fuel source.
    ''' </summary>
    Public Sub SetFuelSource(y As FuelSource)
        Me.FuelSourceField = y
    End Sub

    ''' <summary>
    ''' The same calls serve reading and writing, so key names and their order must not change. The
    ''' fuel source is stored as its position in TheProject.Plantroom.FuelSources, so that list must
    ''' be in place before a turbine is read.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("HubHeight", Me.HubHeightField)
        node.Serialise("SweptArea", Me.SweptAreaField)
        node.Serialise("MinWindSpeed", Me.MinWindSpeedField)
        node.Serialise("CutoffWindSpeed", Me.CutoffWindSpeedField)
        node.Serialise(Of TurbinePoint)("Profile", Me.ProfileField)
        node.SerialiseIndex(Of FuelSource)("FuelSource",
                                           TheProject.Plantroom.FuelSources,
                                           Me.FuelSourceField,
                                           AddressOf Me.SetFuelSource)
        node.Serialise("Multiplicity", Me.MultiplicityField)
    End Sub

    ''' <summary>
    ''' Gives the grid a localised "click to edit" label and an object to which TurbineEditor can be
    ''' attached.
    ''' </summary>
    Public Class TurbineProfileObject
        Public profiles As List(Of TurbinePoint)
        Private rm As Resources.ResourceManager = My.Resources.ResourceManager
        Public Sub New(prof As List(Of TurbinePoint))
            profiles = prof
        End Sub

        Public Overrides Function ToString() As String
            Return rm.GetString("LBL_ClickToEdit")
        End Function
    End Class
End Class

''' <summary>
''' A modal UITypeEditor for the efficiency profile.
''' </summary>
Public Class TurbineEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(context As ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' value.profiles is reached by late binding on Object. The form is shown only when the editor
    ''' service is available. The same value object is returned, so the grid sees no new object.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
        Dim edSvc As IWindowsFormsEditorService = _
           provider.GetService( _
           GetType(IWindowsFormsEditorService))
        Dim frm As frmTurbineEditor
        If Not (edSvc Is Nothing) Then
            frm = New frmTurbineEditor(CType(value.profiles, List(Of TurbinePoint)))
            edSvc.ShowDialog(frm)
            frm.Dispose()
        End If

        Return value
    End Function
End Class
