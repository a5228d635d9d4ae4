' Base type for the circuits, groups and components of a plant model, holding a name, a length, a
' lock flag, two export-related flags, an optional parent and a collection of components. The
' overridable hooks Clone, Export, RetrieveResults, InitComponents and Clear do nothing or return
' Nothing at this level, so all real behaviour comes from overrides. The length is edited as text
' through CircuitLengthConv, which routes through the global converter in both directions and
' stores the result through CircuitLength. Serialise writes only the five scalar fields to an
' XmlWrapper. The parent link and the component collection are not written.
Imports System.ComponentModel

'Base class representing a circuit, group or component.  These have names, types and lengths.
<TypeConverterAttribute(GetType(CircuitConverter))>
Public Class BaseCircuit
    Implements IXmlSerialise
    Private NameField As String = ""
    Private ParentField As BaseCircuit = Nothing
    ''' <summary>
    ''' Starts at 0 here, but the constructor sets it to 100, so every new circuit reports a length
    ''' of 100.
    ''' </summary>
    Private CircuitLengthField As Double = 0
    ''' <summary>
    ''' Handed out directly by Components, so callers add and remove entries on this same instance;
    ''' it is not written by Serialise.
    ''' </summary>
    Private ComponentsField As New Collections.ObjectModel.Collection(Of compBase)
    Private LockedField As Boolean = False

    ''' <summary>
    ''' Only stored, exposed and serialised here; nothing in this class reads it.
    ''' </summary>
    Private AlreadyExportedField As Boolean = False
    Private BRUKL_HVACMonitoringField As Boolean = False
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()
        Try
            ' Overrides the field initializer so a fresh circuit has a non-zero default length of
            ' 100.
            CircuitLengthField = 100
        Catch ex As Exception

        End Try
    End Sub

    <Browsable(False)>
    Public Property AlreadyExported() As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set(ByVal value As Boolean)
            AlreadyExportedField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property BRUKL_HVACMonitoring() As Boolean
        Get
            Return BRUKL_HVACMonitoringField
        End Get
        Set(ByVal value As Boolean)
            BRUKL_HVACMonitoringField = value
        End Set
    End Property

    <Browsable(False)>
    Public Overridable ReadOnly Property Components As Collections.ObjectModel.Collection(Of compBase)
        Get
            Return ComponentsField
        End Get
    End Property

    <Browsable(False)>
    Public Property Parent As BaseCircuit
        Get
            Return ParentField
        End Get
        Set(ByVal value As BaseCircuit)
            ' Setting a parent gives that parent a CircuitLength of 100 only when it has none,
            ' keeping any length it had. Assigning Nothing throws inside the Try and is ignored, so only
            ' ParentField is cleared.
            ParentField = value
            Try
                If ParentField.CircuitLength = 0 Then ParentField.CircuitLength = 100
            Catch ex As Exception
            End Try
        End Set
    End Property

    <Browsable(False)>
    Public Overridable Property CircuitLength() As Double
        Get
            Return CircuitLengthField
        End Get
        Set(ByVal value As Double)
            CircuitLengthField = value
        End Set
    End Property
    ''' <summary>
    ''' Browsable(False) keeps this out of the property grid despite its category and display-name
    ''' attributes.
    ''' </summary>
    <Browsable(False)>
    <OurCategoryAttribute("LBL_Circuit"), OurDisplayNameAttribute("LBL_CircuitLength")>
    Public Property CircuitLengthConv() As String
        Get
            Return tpdxGlobals.Converter.GetStringByValue(CircuitLength,
                                                      12, 0, -1)
        End Get
        Set(ByVal value As String)
            Dim TempValue As Double = tpdxGlobals.Converter.GetValueByString(value,
                                                                         12,
                                                                         -1, 0)
            ' Assigning through the property rather than the field means any override of
            ' CircuitLength's setter also runs.
            CircuitLength = TempValue
        End Set
    End Property

    <Browsable(False)>
    Public Overridable ReadOnly Property Type() As tpdxEnums.CircuitType
        Get
            ' The base reports Unassigned; TypeStr calls this overridable property, so it shows
            ' whatever a subclass returns.
            Return tpdxEnums.CircuitType.Unassigned
        End Get
    End Property

    <Browsable(False)>
    Public Overridable Property Locked() As Boolean
        Get
            Return LockedField
        End Get
        Set(ByVal value As Boolean)
            LockedField = value
        End Set
    End Property

    <OurDisplayName("LBL_Type")>
    <OurCategory("LBL_Circuit")>
    Public ReadOnly Property TypeStr() As String
        Get
            Return tpdxEnums.CircuitTypeToString(Type)
        End Get
    End Property
    Public Overridable Sub Clear()

    End Sub
    <OurDisplayName("LBL_Name")>
    <OurCategory("LBL_Circuit")>
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property

    <Browsable(False)>
    Public Overridable ReadOnly Property GroupTypes() As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overridable Function Clone(ByVal srcs As Collections.Generic.Dictionary(Of FuelSource, FuelSource),
                             ByVal renews As Collections.Generic.Dictionary(Of Renewable, Renewable),
                             ByVal grps As Collections.Generic.Dictionary(Of BaseGroup, BaseGroup)) As BaseCircuit
        ' The three mapping dictionaries are not used here and no copy is made.
        Return Nothing
    End Function

    Public Overridable Sub Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point)
        'do nothing   
    End Sub
    Public Overridable Function RetrieveResults(ByVal doc As TPD.TPDDoc) As Collections.ObjectModel.Collection(Of ResultContainer)
        ' Shows a localised error box and returns Nothing, so a caller reaching this base version
        ' gets no result collection.
        MsgBox(rm.GetString("STR_ErrorIncorrectAssignmentOfCircuit"), , rm.GetString("LBL_Error"))
        Return Nothing
    End Function

    ''' <summary>
    ''' Tries each listed TPD component type in turn, and a failed cast throws and is swallowed. The
    ''' result is therefore the GUID from the last cast that succeeds, or an empty string if none
    ''' does. For example, a Pump takes its GUID in the second block, and the later casts fail and
    ''' leave it unchanged.
    ''' </summary>
    Function GetComponentGUID(ByVal comp As TPD.PlantComponent) As String
        Dim Result As String = ""
        Try
            Result = CObj(CType(comp, TPD.MultiBoiler)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.Pump)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.HeatingGroup)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.DHWGroup)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.MultiChiller)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.CoolingGroup)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.CHP)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.Tank)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.HeatExchanger)).GUID
        Catch ex As Exception
        End Try
        Try
            Result = CObj(CType(comp, TPD.AbsorptionChiller)).GUID
        Catch ex As Exception
        End Try
        Return Result
    End Function

    Public Overridable Sub InitComponents()
        'do nothing.
    End Sub 'InitComponents
    <Browsable(False)>
    Public Overridable ReadOnly Property Size() As Point
        Get
            ' Fixed 300 by 170 size unless a subclass overrides it.
            Return New Point(300, 170)
        End Get
    End Property


#Region "serialise function"
    ''' <summary>
    ''' Writes fields under fixed element names; the parent, the components and any overridden
    ''' CircuitLength value are not written, only the backing field.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("CircuitLength", CircuitLengthField)
        node.Serialise("Locked", LockedField)
        node.Serialise("AlreadyExported", AlreadyExportedField)
        node.Serialise("BRUKL_HVACMonitoring", BRUKL_HVACMonitoringField)
    End Sub
#End Region

End Class
