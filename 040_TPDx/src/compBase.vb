''' <summary>
''' A root system component.
''' </summary>
''' <remarks>The Clone() method must be overridden for each component type</remarks>
<System.ComponentModel.TypeConverter(GetType(ComponentConverter)),
System.ComponentModel.Editor(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor)),
System.Runtime.InteropServices.ComVisible(False)>
Public Class compBase
    Implements IXmlSerialise

    Private NameField As String = ""
    Private GUIDField As String = ""
    ''' <summary>
    ''' Stored as an integer so it serialises as a number. The property casts it back to the enum.
    ''' </summary>
    Private GroupTypeField As Int32 = 0
    Private ParentObjectField As HVACBase = Nothing
    ''' <summary>
    ''' Only Name, GUID and GroupType are serialised. This object and ParentObject are Nothing after
    ''' loading until Export sets them again.
    ''' </summary>
    Private TPDObjectPointer As Object = Nothing

    ''' <summary>
    ''' Empty text keeps the property grid row blank beside the component converter's expander.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ""
    End Function

    ''' <summary>
    ''' Component GUID
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Component name
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public Property GroupType As tpdxEnums.GroupType
        Get
            Return CType(GroupTypeField, tpdxEnums.GroupType)
        End Get
        Set(value As tpdxEnums.GroupType)
            GroupTypeField = value
        End Set
    End Property


    ''' <summary>
    ''' Which sort of component is this?
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Overridable ReadOnly Property ComponentType As tpdxEnums.ComponentType
        Get
            ' Unassigned is the base answer. Ports test this value to find a plant exchanger
            ' parent, so subclasses must override it.
            Return tpdxEnums.ComponentType.Unassigned
        End Get
    End Property

    ''' <summary>
    ''' A reference back to our parent system
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    Public Property ParentObject As HVACBase
        Get
            Return ParentObjectField
        End Get
        Set(value As HVACBase)
            ParentObjectField = value
        End Set
    End Property

    ''' <summary>
    ''' The object in TPD to which we are connected
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Public Property TPDObject As Object
        Get
            Return TPDObjectPointer
        End Get
        Set(value As Object)
            TPDObjectPointer = value
        End Set
    End Property

    ''' <summary>
    ''' Subclass constructors call this to set their defaults. The base has none.
    ''' </summary>
    Protected Overridable Sub Init()

    End Sub

    ''' <summary>
    ''' Override here what needs to be done for special create
    ''' </summary>
    ''' <param name="type">The init type</param>
    Public Overridable Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub

    Public Overridable Function Clone(ByVal sys As HVACBase, srcs As Dictionary(Of FuelSource, FuelSource),
                                      dcs As Dictionary(Of DesignCondition, DesignCondition),
                                      grps As Dictionary(Of BaseGroup, BaseGroup)) As compBase
        ' Nothing is returned unless a subclass overrides this. Callers receive no copy for the
        ' base type.
        Return Nothing
    End Function

    ''' <summary>
    ''' Export to TPD
    ''' </summary>
    ''' <param name="obj">An object to export to</param>
    Public Overridable Function Export(obj As Object, ByVal bAdd As Boolean) As Object
        ' The base exports nothing and leaves GUID and TPDObject unchanged.
        Return Nothing
    End Function

    ''' <summary>
    ''' Override to provide the request
    ''' </summary>
    Public Overridable Function GetResults() As Object
        Return Nothing
    End Function

    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("GroupType", GroupTypeField)

    End Sub

End Class
