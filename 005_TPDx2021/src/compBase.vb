Imports System.ComponentModel
Imports System.Drawing.Design

''' <summary>
''' Base class for HVAC components.
''' This base class defines their common properties and methods.
''' </summary>
<System.ComponentModel.TypeConverterAttribute(GetType(ComponentConverter)), Editor(GetType(EmptyEditor), GetType(System.Drawing.Design.UITypeEditor))>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class compBase
    Implements IXmlSerialise

#Region "Private Variables"
    ''' <summary>
    ''' Common state of all components. SpecialOptions is a bit mask tested with UsesExtraOption.
    ''' </summary>
    Private NameField As String = ""
    Private GUIDField As String = ""
    Private GroupTypeField As Integer = 0
    Private SpecialOptionsField As Integer = 0
    Private TPDObjectPointer As Object = Nothing
#End Region
    Sub New()
    End Sub
    Public Overrides Function ToString() As String
        Return ""
    End Function
#Region "Properties"
    <Browsable(False)>
    Public Property GUID() As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property
    <Browsable(False)>
    Public Property GroupType() As tpdxEnums.GroupType
        Get
            Return GroupTypeField
        End Get
        Set(value As tpdxEnums.GroupType)
            GroupTypeField = value
        End Set
    End Property
    <Browsable(False)>
    Public Overridable ReadOnly Property ComponentType() As tpdxEnums.ComponentType
        Get
            ' Derived classes override this. Code that switches on ComponentType (for example
            ' compPort.Efficiency) relies on the value being correct before it casts.
            Return tpdxEnums.ComponentType.Unassigned
        End Get
    End Property
    ''' <summary>Property with additional checkbox-able options</summary>
    ''' <returns>A bitwise-OR of options such as tpdxEnums.MixingBoxSpecial.HighLimitShutoffDryBulb</returns>
    <Browsable(False)>
    Public Property SpecialOptions() As Integer
        Get
            Return SpecialOptionsField
        End Get
        Set(value As Integer)
            SpecialOptionsField = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the simulation object from the last Export. It stays Nothing until then.
    ''' </summary>
    <Browsable(False)>
    Public Property TPDObject() As Object
        Get
            Return TPDObjectPointer
        End Get
        Set(value As Object)
            TPDObjectPointer = value
        End Set
    End Property
#End Region

#Region "Methods"
    Protected Overridable Sub Init()
    End Sub
    ''' <summary>
    '''  can be called after object created and init has taken place to 
    '''  allow special case initialisation based on location in the model
    ''' </summary>
    Public Overridable Sub InitSpecial(ByVal type As tpdxEnums.InitType)

    End Sub
    ''' <summary>
    ''' The defaults do nothing and return Nothing. Components without an override export no object
    ''' and yield no results.
    ''' </summary>
    Public Overridable Function Export(obj As Object, bAdd As Boolean) As Object
        Return Nothing
    End Function
    Public Overridable Function GetResults() As Object
        Return Nothing
    End Function

    ''' <summary>
    ''' serialisation of write needs to be overriden by derived classes to allow
    ''' them to write their own properties. This is because Write is called externally
    ''' with a generic component reference and it ends up calling the base method.
    ''' If a derived class just calls the base implementation, but doesn't override then it
    ''' will just reproduce the base class implementation.
    ''' </summary>
    ''' <param name="node">XML output stream wrapper</param>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("GroupType", GroupTypeField)
        node.Serialise("SpecialOptions", SpecialOptionsField)
    End Sub
    ''' <summary>
    ''' For components, which are derived from CompBase, which have more than one 
    ''' special property such that 'SpecialOptions' is a bit-mask of those 
    ''' properties we can use and set and clear one of the bits
    ''' </summary>
    ''' <param name="value">The bit to set to 1 and then add to SpecialOptions.</param>
    ''' <param name="checked">If true then add value to SpecialOptions or set bit to 1 otherwise set bit to 0</param>
    ''' <remarks>The second parameter has been called 'checked' from when this function drove a checkbox state.</remarks>
    Public Sub SetExtraOption(ByVal value As Integer, ByVal [checked] As Boolean)
        ' Addition and subtraction stand in for setting and clearing the bit. This holds for a
        ' single-bit value, because the test above makes sure the bit is clear before adding and
        ' set before subtracting.
        If UsesExtraOption(value) Then
            If [checked] = False Then
                SpecialOptions = SpecialOptions - value
            End If
        ElseIf [checked] = True Then
            SpecialOptions = SpecialOptions + value
        End If
    End Sub
    ''' <summary>
    ''' For components, which are derived from compBase, which have more than one 
    ''' special property such that 'SpecialOptions' is a bit-mask of those 
    ''' properties we can test whether one of the bits is set
    ''' </summary>
    ''' <param name="value">the bit we want to test</param>
    ''' <returns>True if the bit is set in SpecialOptions</returns>
    Public Function UsesExtraOption(ByVal value As Integer) As Boolean
        ' This is true if any bit of value is present, so with a multi-bit value it reports a
        ' partial match as set.
        Return (SpecialOptions And value) > 0
    End Function
#End Region

End Class
