' Base renewable with a name, GUID, description and type, plus a TPDObject link for renewables
' that have been converted. Clone, Export and RetrieveResults return Nothing at this level. The
' type converter and empty editor attributes control how it appears as an expandable row in the
' property grid. Serialise writes the four scalar fields but not the TPDObject link.
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<TypeConverterAttribute(GetType(RenewableConverter))>
<EditorAttribute(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor))>
<ComVisible(False)>
Public Class Renewable
    Implements IXmlSerialise
    Private NameField As String = ""
    Private GUIDField As String = ""
    ''' <summary>
    ''' Stored as an Integer and converted to and from tpdxEnums.RenewableType by the Type property.
    ''' </summary>
    Private TypeField As Integer = 0
    Private DescriptionField As String = ""

    <OurCategory("LBL_Renewable"),
   OurDisplayName("LBL_Name")>
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property GUID() As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property

    <OurCategory("LBL_Renewable"),
    OurDisplayName("LBL_Description")>
    Public Property Description() As String
        Get
            Return DescriptionField
        End Get
        Set(ByVal value As String)
            DescriptionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property Type() As tpdxEnums.RenewableType
        Get
            Return TypeField
        End Get
        Set(ByVal value As tpdxEnums.RenewableType)
            TypeField = value
        End Set
    End Property

    'converted renewables have a TPDObject
    Private TPDObjectField As Object = Nothing
    <Browsable(False)>
    Public Property TPDObject As Object
        Get
            Return TPDObjectField
        End Get
        Set(ByVal value As Object)
            TPDObjectField = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' An empty string makes the converter's text for a Renewable row blank, leaving only the
        ' expandable sub-properties.
        Return ""
    End Function

    Public Overridable Function Clone(ByVal srcs As Collections.Generic.Dictionary(Of FuelSource,
                                                                                      FuelSource)
                                      ) As Renewable
        ' The fuel-source map is not used here; no copy is made.
        Return Nothing
    End Function

    Public Overridable Function Export(ByVal plnt As TPD.PlantRoom, ByVal offset As System.Drawing.Point) As TPD.PlantComponent
        Return Nothing
    End Function

    Public Overridable Function RetrieveResults(ByVal doc As TPD.TPDDoc) As ResultContainer
        Return Nothing
    End Function

#Region "serialise function"
    ''' <summary>
    ''' GUID is persisted, but TPDObject is not, so the link to a converted TPD object is lost on
    ''' reload.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("Type", TypeField)
        node.Serialise("Description", DescriptionField)
    End Sub
#End Region
End Class
