' Base type for renewable components of a plant room. It holds a name, GUID, description, type
' code and the exported TPD object, and writes the name, GUID, type and description to XML. Clone,
' Export and RetrieveResults return Nothing here, so a concrete renewable has to override them to
' produce anything. An override of Serialise can call this one to keep these four fields.
Imports Ionic.Zip
Imports System.Drawing
Imports System.ComponentModel

<System.ComponentModel.TypeConverter(GetType(RenewableConverter)), ComponentModel.Editor(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor)), System.Runtime.InteropServices.ComVisible(False)> _
Public Class Renewable
    Implements IXmlSerialise

    Private NameField As String = ""
    Private GUIDField As String = ""
    ''' <summary>
    ''' Kept as an Integer and converted to and from the enum by the Type property, so Serialise
    ''' writes it as a plain number.
    ''' </summary>
    Private TypeField As Integer = 0
    Private DescriptionField As String = ""
    Private TPDObjectField As Object = Nothing
    ''' <summary>
    ''' Set once by the constructor and exposed only for reading through PlantRoom.
    ''' </summary>
    Private PlantroomField As Plantroom

    Public Sub New(ByVal pl As Plantroom)
        PlantroomField = pl
    End Sub

    Public Overrides Function ToString() As String
        Return ""
    End Function

#Region "Prop"

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_Name")>
    Public Property Name() As String
        Get
            Return Me.NameField
        End Get
        Set(ByVal value As String)
            Me.NameField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property [GUID]() As String
        Get
            Return Me.GUIDField
        End Get
        Set(ByVal value As String)
            Me.GUIDField = value
        End Set
    End Property

    <OurCategory("LBL_Renewable")>
    <OurDisplayName("LBL_Description")>
    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(ByVal value As String)
            Me.DescriptionField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property [Type]() As tpdxEnums.RenewableType
        Get
            Return Me.TypeField
        End Get
        Set(ByVal value As tpdxEnums.RenewableType)
            Me.TypeField = value
        End Set
    End Property

    Public ReadOnly Property PlantRoom() As Plantroom
        Get
            Return PlantroomField
        End Get
    End Property

    <Browsable(False)>
    Public Property TPDObject() As Object
        Get
            Return Me.TPDObjectField
        End Get
        Set(ByVal value As Object)
            Me.TPDObjectField = value
        End Set
    End Property

#End Region

    Public Overridable Function Clone(pl As Plantroom, srcs As Dictionary(Of IFuelSource, IFuelSource)) As Renewable
        Return Nothing
    End Function

    ''' <summary>
    ''' This base version adds nothing to plnt and ignores offset.
    ''' </summary>
    Public Overridable Function Export(ByVal plnt As TPD.PlantRoom, ByVal offset As Point) As TPD.PlantComponent
        Return Nothing
    End Function

    Public Overridable Function RetrieveResults(doc As TPD.TPDDoc) As ResultContainer
        Return Nothing
    End Function

    ''' <summary>
    ''' The same keys and order serve both reading and writing. TPDObject and the plant room are not
    ''' stored, so after loading they hold only what the constructor and later calls give them.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", Me.NameField)
        node.Serialise("GUID", Me.GUIDField)
        node.Serialise("Type", Me.TypeField)
        node.Serialise("Description", Me.DescriptionField)
    End Sub

End Class
