' Describes a design condition with a type, a name, a description and a start and end hour, plus a
' link to the matching TPD design-condition object. Name and the hours can only be changed for a
' Standard condition that has not been exported, and Description only until export. Export does
' nothing once AlreadyExported is set. For Standard it creates a new condition in the energy
' centre. For cooling and heating design days it searches the energy centre's existing conditions
' by name and type. In each case it stores the result in TPDObject. Serialise persists the scalar
' fields but not TPDObject.
Imports System.ComponentModel

Public Class DesignCondition
    Implements IXmlSerialise

    Private NameField As String = ""
    Private DescField As String = ""
    ''' <summary>
    ''' Holds a tpdxEnums.DesignConditionType value as an Integer, widened back to the enum by
    ''' TypeEnum.
    ''' </summary>
    Private TypeField As Integer = 0
    Private StartHourField As Integer = 0
    Private EndHourField As Integer = 0
    'define TPD object for results
    Private TPDObjectField As Object = Nothing
    ''' <summary>
    ''' Set by Export to the created or matched TPD.DesignConditionLoad; not copied by Clone and not
    ''' serialised.
    ''' </summary>
    Public Property TPDObject As Object
        Get
            Return TPDObjectField
        End Get
        Set(ByVal value As Object)
            TPDObjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Only stored and serialised here; nothing in this class reads it.
    ''' </summary>
    Private isMultiField As Boolean = False
    Private AlreadyExportedField As Boolean = False
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Sub New()
        TypeField = 0
    End Sub

    ''' <summary>
    ''' Writes the fields directly, bypassing the setters' Standard and AlreadyExported checks, so
    ''' this is the only way to give a non-Standard condition its name and hours.
    ''' </summary>
    Sub New(ByVal type As tpdxEnums.DesignConditionType, ByVal name As String,
            ByVal startHour As Integer, ByVal endHour As Integer)
        TypeField = type
        NameField = name
        StartHourField = startHour
        EndHourField = endHour
    End Sub

    <Browsable(False)>
    Public Property IsMulti() As Boolean
        Get
            Return isMultiField
        End Get
        Set(ByVal value As Boolean)
            isMultiField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property AlreadyExported() As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set(ByVal value As Boolean)
            AlreadyExportedField = value
        End Set
    End Property

    <System.ComponentModel.Category("Design Condition")>
    Public Property Name() As String
        Get
            Return NameField
        End Get
        Set(ByVal value As String)
            ' The assignment is silently dropped after export or for any non-Standard type, so
            ' cooling and heating conditions keep their constructed name, which Export uses to
            ' find the matching TPD object.
            If Not AlreadyExported Then
                If TypeField = tpdxEnums.DesignConditionType.Standard Then
                    NameField = value
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Design Condition")>
    Public Property Description() As String
        Get
            Return DescField
        End Get
        Set(ByVal value As String)
            If Not AlreadyExported Then
                DescField = value
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Design Condition")>
    Public ReadOnly Property Type() As String
        Get
            Dim TypeStr As String = ""
            ' Maps the stored type to a localised label; a value outside the four listed cases
            ' returns an empty string.
            Select Case TypeField
                Case tpdxEnums.DesignConditionType.Standard
                    TypeStr = rm.GetString("LBL_Standard")
                Case tpdxEnums.DesignConditionType.CoolingDay
                    TypeStr = rm.GetString("LBL_CoolingDesignDay")
                Case tpdxEnums.DesignConditionType.HeatingDay
                    TypeStr = rm.GetString("LBL_HeatingDesignDay")
                Case tpdxEnums.DesignConditionType.Imported
                    TypeStr = rm.GetString("LBL_Imported")
            End Select

            Return TypeStr
        End Get
    End Property

    Public ReadOnly Property TypeEnum() As tpdxEnums.DesignConditionType
        Get
            Return TypeField
        End Get
    End Property

    <System.ComponentModel.Category("Design Condition")>
    Public Property StartHour() As Integer
        Get
            Return StartHourField
        End Get
        Set(ByVal value As Integer)
            If Not AlreadyExported Then
                If TypeField = tpdxEnums.DesignConditionType.Standard Then
                    StartHourField = value
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Category("Design Condition")>
    Public Property EndHour() As Integer
        Get
            Return EndHourField
        End Get
        Set(ByVal value As Integer)
            If Not AlreadyExported Then
                If TypeField = tpdxEnums.DesignConditionType.Standard Then
                    EndHourField = value
                End If
            End If
        End Set
    End Property


    Public Function Clone() As DesignCondition
        ' Uses the constructor so type, name and hours copy even for non-Standard conditions.
        ' Description goes through its setter, which the new object accepts because its
        ' AlreadyExported starts False. isMulti, AlreadyExported and TPDObject are not copied.
        Dim NewDC As New DesignCondition(TypeField, NameField, StartHourField, EndHourField)
        NewDC.Description = Description
        Return NewDC

    End Function
    Public Sub Export(ByVal ec As TPD.EnergyCentre)
        ' No TPD object is created or looked up again once the condition has been exported; an
        ' Imported condition matches no case below.
        If Not AlreadyExported Then
            Dim ECDCObject As TPD.DesignConditionLoad = Nothing

            Select Case TypeEnum
                Case tpdxEnums.DesignConditionType.Standard
                    'create a new DC object
                    ECDCObject = ec.AddDesignCondition
                    ECDCObject.Name = Name
                    ECDCObject.Type = TPD.tpdDesignConditionType.tpdSimpleDesignDay
                    ' Stored hours are shifted down by one on export, so StartHour 1 and EndHour
                    ' 24 are sent as 0 and 23.
                    ECDCObject.StartHour = StartHour - 1
                    ECDCObject.EndHour = EndHour - 1

                    TPDObject = ECDCObject
                Case tpdxEnums.DesignConditionType.CoolingDay
                    'get one already existing
                    Dim NoOfDCs As Integer = ec.GetDesignConditionCount
                    ' TPD conditions are fetched by index from 1 to GetDesignConditionCount; the
                    ' first one whose name and cooling type both match is kept.
                    For i As Integer = 1 To NoOfDCs
                        Dim DC As TPD.DesignConditionLoad = ec.GetDesignCondition(i)
                        If DC.Name = Name _
                        And DC.Type = TPD.tpdDesignConditionType.tpdCoolingDesignDay Then
                            ECDCObject = DC
                            Exit For
                        End If
                    Next
                    'hmmm...This assumes we'll have found it...
                    TPDObject = ECDCObject
                Case tpdxEnums.DesignConditionType.HeatingDay
                    'get one already existing
                    Dim NoOfDCs As Integer = ec.GetDesignConditionCount
                    ' Same search as the cooling case, but it matches the heating design-day type
                    ' instead.
                    For i As Integer = 1 To NoOfDCs
                        Dim DC As TPD.DesignConditionLoad = ec.GetDesignCondition(i)
                        If DC.Name = Name _
                        And DC.Type = TPD.tpdDesignConditionType.tpdHeatingDesignDay Then
                            ECDCObject = DC
                            Exit For
                        End If
                    Next
                    'hmmm...This assumes we'll have found it...
                    TPDObject = ECDCObject

            End Select
        End If
    End Sub 'Export

#Region "serialise function"
    ''' <summary>
    ''' Writes the raw Integer type and all scalar fields, including the export flag, so a reloaded
    ''' condition keeps its edit locks.
    ''' </summary>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("Desc", DescField)
        node.Serialise("Type", TypeField)
        node.Serialise("StartHour", StartHourField)
        node.Serialise("EndHour", EndHourField)
        node.Serialise("isMulti", isMultiField)
        node.Serialise("AlreadyExported", AlreadyExportedField)
    End Sub
#End Region

End Class
