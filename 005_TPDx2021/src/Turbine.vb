' Models a wind turbine renewable. It holds hub height, swept area, minimum and cut-off wind
' speeds, a multiplicity, an optional fuel source and an efficiency curve of TurbinePoint pairs.
' Each value has a raw property and a grid-facing string twin converted by Converter. The curve
' reaches the property grid through TurbineProfileObject, which wraps the live list so
' TurbineEditor can open a modal form on it. Export builds a TPD wind turbine and writes the curve
' as a modifier table, and RetrieveResults finds that component again by GUID.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports TPD

Public Class Turbine
    Inherits Renewable

    Private HubHeightField As Double = 10
    Private SweptAreaField As Double = 10
    Private MinWindSpeedField As Double = 3
    Private CutoffWindSpeedField As Double = 20
    ''' <summary>
    ''' The efficiency curve. The constructor fills it with a default, Clone copies it point by
    ''' point, and Export writes its points in list order.
    ''' </summary>
    Private ProfileField As New List(Of TurbinePoint)
    Private FuelSourceField As IFuelSource = Nothing
    Private MultiplicityField As Integer = 1

    Public Sub New(pl As Plantroom)
        MyBase.New(pl)
        Type = tpdxEnums.RenewableType.Turbine
        Name = RM.GetString("LBL_NewTurbine")

        ' The default curve as (X, Y) pairs is (0,0), (3,20), (4,20), (5,19), (6,16), (7,15),
        ' (8,14), (9,14).
        Dim t1 As New TurbinePoint
        Dim t2 As New TurbinePoint
        Dim t3 As New TurbinePoint
        Dim t4 As New TurbinePoint
        Dim t5 As New TurbinePoint
        Dim t6 As New TurbinePoint
        Dim t7 As New TurbinePoint
        Dim t8 As New TurbinePoint
        t1.X = 0
        t2.X = 3
        t3.X = 4
        t4.X = 5
        t5.X = 6
        t6.X = 7
        t7.X = 8
        t8.X = 9
        t1.Y = 0
        t2.Y = 20
        t3.Y = 20
        t4.Y = 19
        t5.Y = 16
        t6.Y = 15
        t7.Y = 14
        t8.Y = 14

        ProfileField.Add(t1)
        ProfileField.Add(t2)
        ProfileField.Add(t3)
        ProfileField.Add(t4)
        ProfileField.Add(t5)
        ProfileField.Add(t6)
        ProfileField.Add(t7)
        ProfileField.Add(t8)
    End Sub

    <Browsable(False)>
    Property FuelSource() As IFuelSource
        Get
            Return FuelSourceField
        End Get
        Set(value As IFuelSource)
            FuelSourceField = value
        End Set
    End Property

    <Browsable(False)>
    Property HubHeight() As Double
        Get
            Return HubHeightField
        End Get
        Set(value As Double)
            HubHeightField = value
        End Set
    End Property

    <OurDisplayName("LBL_MultiplicationFactor"), OurCategory("LBL_Renewable")>
    Property Multiplicity() As Integer
        Get
            Return MultiplicityField
        End Get
        Set(value As Integer)
            MultiplicityField = value
        End Set
    End Property

    <OurDisplayName("LBL_HubHeight"), OurCategory("LBL_Renewable")>
    Property HubHeightConv() As String
        Get
            Return Converter.GetStringByValue(HubHeightField, 12)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 12)
            HubHeightField = newval
        End Set
    End Property

    <Browsable(False)>
    Property SweptArea() As Double
        Get
            Return SweptAreaField
        End Get
        Set(value As Double)
            SweptAreaField = value
        End Set
    End Property

    <OurDisplayName("LBL_SweptArea"), OurCategory("LBL_Renewable")>
    Property SweptAreaConv() As String
        Get
            Return Converter.GetStringByValue(SweptAreaField, 81)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 81)
            SweptAreaField = newval
        End Set
    End Property

    <Browsable(False)>
    Property MinWindSpeed() As Double
        Get
            Return MinWindSpeedField
        End Get
        Set(value As Double)
            MinWindSpeedField = value
        End Set
    End Property

    <OurDisplayName("LBL_MinWindSpeed"), OurCategory("LBL_Renewable")>
    Property MinWindSpeedConv() As String
        Get
            Return Converter.GetStringByValue(MinWindSpeedField, 32)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 32)
            MinWindSpeedField = newval
        End Set
    End Property

    <Browsable(False)>
    Property CutoffWindSpeed() As Double
        Get
            Return CutoffWindSpeedField
        End Get
        Set(value As Double)
            CutoffWindSpeedField = value
        End Set
    End Property

    <OurDisplayName("LBL_CutOffWindSpeedMS"), OurCategory("LBL_Renewable")>
    Property CutoffWindSpeedConv() As String
        Get
            Return Converter.GetStringByValue(CutoffWindSpeedField, 32)
        End Get
        Set(value As String)
            Dim newval As Double = Converter.GetValueByString(value, 32)
            CutoffWindSpeedField = newval
        End Set
    End Property

    <OurDisplayName("LBL_EfficiencyProfile"), OurCategory("LBL_Renewable"), Editor(GetType(TurbineEditor), GetType(UITypeEditor))>
    ReadOnly Property Profiles As TurbineProfileObject
        Get
            ' A new wrapper is built on each read, but it holds the same list object that
            ' EfficiencyProfile returns.
            Return New TurbineProfileObject(PlantRoom.Project, EfficiencyProfile)

        End Get
    End Property

    <Editor(GetType(TurbineEditor), GetType(UITypeEditor)), OurDisplayName("LBL_EfficiencyProfile"), OurCategory("LBL_Renewable"), Browsable(False)>
    ReadOnly Property EfficiencyProfile() As List(Of TurbinePoint)
        Get
            ' Returns the live list, so adding or clearing through it changes this turbine's curve
            ' directly; Clone relies on that for the new turbine.
            Return ProfileField
        End Get
    End Property

    Public Overrides Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource)) As Renewable
        Dim x As New Turbine(pl)
        x.Name = Name
        x.GUID = GUID
        x.HubHeight = HubHeight
        x.SweptArea = SweptArea
        x.MinWindSpeed = MinWindSpeed
        x.CutoffWindSpeed = CutoffWindSpeed
        x.Multiplicity = Multiplicity


        ' The fuel source is mapped through srcs to its counterpart. If the turbine has none, or
        ' srcs has no entry for it, the clone gets Nothing.
        Dim fs As IFuelSource = Nothing
        If FuelSource IsNot Nothing Then
            If srcs.ContainsKey(FuelSource) Then fs = srcs(FuelSource)
        End If

        x.FuelSource = fs

        ' The constructor's default curve is removed first. Every point is then copied into a new
        ' TurbinePoint, so the two turbines share no point objects.
        x.EfficiencyProfile.Clear()

        For Each tp In ProfileField
            Dim t As New TurbinePoint
            t.X = tp.X
            t.Y = tp.Y
            x.EfficiencyProfile.Add(t)
        Next tp

        Return x
    End Function

    Public Overrides Function Export(plnt As TPD.PlantRoom, offset As Point) As TPD.PlantComponent

        Dim turb As WindTurbine = plnt.AddWindTurbine()
        ' The turbine is placed at the offset the caller passes.
        turb.SetPosition(offset.X, offset.Y)

        turb.CutOffSpeed = CutoffWindSpeed
        turb.HubHeight = HubHeight
        turb.MinSpeed = MinWindSpeed
        turb.Area = SweptArea
        turb.Multiplicity = Multiplicity

        turb.Name = Name
        turb.Description = Description
        ' Fuel source slot 1 is set only when a source is assigned, using that source's own TPD
        ' object.
        If FuelSource IsNot Nothing Then turb.SetFuelSource(1, FuelSource.TPDObject)
        ' The TPD GUID and object are recorded before the efficiency setup, for RetrieveResults.
        GUID = turb.GUID
        TPDObject = turb

        ' Efficiency gets a base of 1.0 and its earlier modifiers are removed. A single table
        ' modifier then carries the curve, with multiplier 2 and variable 1 set to 28.
        turb.Efficiency.Value = 1.0
        turb.Efficiency.ClearModifiers()

        Dim tmt = turb.Efficiency.AddModifierTable
        tmt.Multiplier = 2
        tmt.SetVariable(1, 28)
        ' The new table is cleared before the points are added, so it holds exactly the profile
        ' points, in list order.
        tmt.Clear()

        For Each pt In EfficiencyProfile
            tmt.AddPoint(pt.X, pt.Y)
        Next pt

        Return turb

    End Function


    Public Overrides Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer

        ' Searches plant room 1 only and matches components by GUID; a failed cast leaves gd
        ' empty, so that component is passed over.
        Dim plntroom As TPD.PlantRoom = doc.EnergyCentre.GetPlantRoom(1)

        Dim r As Array

        For i As Integer = 1 To plntroom.GetComponentCount


            Dim comp = plntroom.GetComponent(i)

            Dim gd = ""
            Try
                gd = CType(comp, TPD.WindTurbine).GUID
            Catch ex As Exception

            End Try

            If gd = GUID Then
                TPDObject = comp
                Exit For
            End If

        Next i

        ' If nothing matched, TPDObject stays as Export left it. The results are wrapped as
        ' turbine-generated, with the fuel source attached.
        r = CType(TPDObject, TPD.WindTurbine).GetResultsData(CType(0, tpdResultsPeriod), CType(0, tpdCombinerType), 2, 1, 8760)

        Return New ResultContainer(Me, ResultCategoryType.TurbineGenerated, FuelSource, r)
    End Function

    ''' <summary>
    ''' Public so that Serialise can pass it to SerialiseIndex as the setter callback.
    ''' </summary>
    Public Sub SetFuelSource(y As IFuelSource)
        FuelSourceField = y
    End Sub

    ''' <summary>
    ''' The property-grid value for the curve. It carries the project and the live point list, and
    ''' its ToString gives the grid its click-to-edit text.
    ''' </summary>
    Public Class TurbineProfileObject
        Public Project As Model
        Public profiles As List(Of TurbinePoint)


        Public Sub New(proj As Model, prof As List(Of TurbinePoint))
            Project = proj
            profiles = prof
        End Sub


        Public Overrides Function ToString() As String
            Return RM.GetString("LBL_ClickToEdit")
        End Function
    End Class

    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("HubHeight", HubHeightField)
        node.Serialise("SweptArea", SweptAreaField)
        node.Serialise("MinWindSpeed", MinWindSpeedField)
        node.Serialise("CutoffWindSpeed", CutoffWindSpeedField)
        node.Serialise(Of TurbinePoint)("Profile", ProfileField)
        ' The fuel source is written as its position in PlantRoom.FuelSources, with SetFuelSource
        ' as the callback for setting it.
        node.SerialiseIndex(Of IFuelSource)("FuelSource", PlantRoom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
        node.Serialise("Multiplicity", MultiplicityField)
    End Sub
End Class

#Region "Classes for Representation"


Public Class TurbineEditor
    Inherits UITypeEditor

    ''' <summary> 
    ''' Indicates whether the UITypeEditor provides a form-based (modal) dialog,  
    ''' drop down dialog, or no UI outside of the properties window. 
    ''' </summary> 
    Public Overrides Function GetEditStyle(context As ITypeDescriptorContext) As UITypeEditorEditStyle
        Return UITypeEditorEditStyle.Modal
    End Function

    ''' <summary>
    ''' Gets the Windows Forms editor service, and without it no dialog opens. The profiles field of
    ''' value is read late-bound. The same wrapper is returned unchanged, so the dialog can affect
    ''' the turbine only through the list it was handed.
    ''' </summary>
    Public Overrides Function EditValue(context As ITypeDescriptorContext, provider As IServiceProvider, value As Object) As Object
        Dim svc As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)

        If svc IsNot Nothing Then

            Using frm As New frmTurbineEditor(CType(value.profiles, List(Of TurbinePoint)))
                svc.ShowDialog(frm)
            End Using
        End If

        Return value
    End Function


End Class

#End Region
