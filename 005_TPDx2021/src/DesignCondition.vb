' Holds one design condition's name, description, kind and hour range for editing in a property
' grid, and links it to a design condition load in a TPD energy centre. Export either adds a new
' load for the standard kind or finds an existing cooling or heating design-day load by name and
' type, keeping the result in TPDObject. The AlreadyExported flag freezes the editable setters,
' and Serialise writes the stored fields to XML.
Imports System.ComponentModel

Public Class DesignCondition
    Implements IXmlSerialise


    Private NameField As String = ""
    Private DescField As String = ""
    ''' <summary>
    ''' Holds the kind as a raw Integer; TypeEnum casts it back, while the Name, StartHour and
    ''' EndHour setters compare it with 0 directly.
    ''' </summary>
    Private TypeField As Integer = tpdxEnums.DesignConditionType.Standard

    ''' <summary>
    ''' Hours as the user enters them; Export subtracts one from each before handing them to TPD.
    ''' </summary>
    Private StartHourField, EndHourField As Integer

    Private TPDObjectField As Object = Nothing
    Private isMultiField As Boolean = False
    ''' <summary>
    ''' Once True, the Name, Description, StartHour and EndHour setters silently ignore new values;
    ''' Export reads this flag but never sets it.
    ''' </summary>
    Private AlreadyExportedField As Boolean = False
    ''' <summary>
    ''' Read by Export: when True, a missing design-day load raises an error instead of leaving
    ''' TPDObject empty.
    ''' </summary>
    Private HasAssignedComponentsField As Boolean = False

    'stores the DesignConditionLoad object created when exporting
    Public Property TPDObject As Object
        Get
            Return TPDObjectField
        End Get
        Set(ByVal value As Object)
            TPDObjectField = value
        End Set
    End Property

    'has at least one component been assigned
    Public Property HasAssignedComponents As Boolean
        Get
            Return HasAssignedComponentsField
        End Get
        Set(ByVal value As Boolean)
            HasAssignedComponentsField = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property IsMulti As Boolean
        Get
            Return isMultiField
        End Get
        Set(ByVal value As Boolean)
            isMultiField = value
        End Set
    End Property

    <Browsable(False)> _
    Public Property AlreadyExported As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set(ByVal value As Boolean)
            AlreadyExportedField = value
        End Set
    End Property



    ''' <summary>
    ''' The kind defaults to Standard, the name and description stay empty strings, and both hours
    ''' start at 0.
    ''' </summary>
    Public Sub New()
        TypeField = tpdxEnums.DesignConditionType.Standard
    End Sub

    ''' <summary>
    ''' Sets the fields directly and bypasses the setter guards, so non-Standard kinds can still
    ''' receive a name and hours here.
    ''' </summary>
    Public Sub New(type As tpdxEnums.DesignConditionType, name As String, startHour As Integer, endHour As Integer)
        TypeField = type
        NameField = name
        StartHourField = startHour
        EndHourField = endHour
    End Sub


    <Category("Design Condition")> _
       Public Property Name() As String
        Get
            Name = NameField
        End Get
        Set(ByVal value As String)
            'Only set if not yet exported and only for Standard type
            If Not AlreadyExported AndAlso TypeField = 0 Then
                NameField = value
            End If
        End Set
    End Property

    <Category("Design Condition")> _
    Public Property Description() As String
        Get
            Description = DescField
        End Get
        Set(ByVal value As String)
            ' Unlike Name and the hours, the description stays editable for every kind until
            ' export.
            If Not AlreadyExported Then DescField = value
        End Set
    End Property

    <Category("Design Condition")> _
      ReadOnly Property Type() As String
        Get
            ' Maps the kind to a localised label from the resource manager; any value outside the
            ' four listed kinds yields an empty string.
            Select Case TypeField
                Case tpdxEnums.DesignConditionType.Standard : Type = tpdxGlobals.RM.GetString("LBL_Standard") ' "Standard"
                Case tpdxEnums.DesignConditionType.CoolingDay : Type = tpdxGlobals.RM.GetString("LBL_CoolingDesignDay") ' "Cooling Design Day"
                Case tpdxEnums.DesignConditionType.HeatingDay : Type = tpdxGlobals.RM.GetString("LBL_HeatingDesignDay") ' "Heating Design Day"
                Case tpdxEnums.DesignConditionType.Imported : Type = tpdxGlobals.RM.GetString("LBL_Imported") ' "Imported"
                Case Else
                    Type = ""
            End Select
        End Get
    End Property

    ReadOnly Property TypeEnum As tpdxEnums.DesignConditionType
        Get
            Return CType(TypeField, tpdxEnums.DesignConditionType)
        End Get
    End Property

    ''' <summary>
    ''' Only for standard DC, start hour of day
    ''' </summary>
    <Category("Design Condition")> _
    Public Property StartHour() As Integer
        Get
            StartHour = StartHourField
        End Get
        Set(ByVal value As Integer)
            'Only set if not yet exported and only for Standard type
            If Not AlreadyExported AndAlso TypeField = 0 Then
                StartHourField = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only for standard DC,end hour of day
    ''' </summary>
    <Category("Design Condition")> _
    Public Property EndHour() As Integer
        Get
            EndHour = EndHourField
        End Get
        Set(ByVal value As Integer)
            ' Same guard as StartHour: changes are dropped without error after export or when the
            ' stored kind is not 0.
            If Not AlreadyExported AndAlso TypeField = 0 Then
                EndHourField = value
            End If
        End Set
    End Property

    Public Function Clone() As DesignCondition
        ' The full constructor lets the copy receive its fields despite the guards; Description
        ' goes through its setter, which succeeds because a new object is not yet exported.
        ' IsMulti, AlreadyExported, HasAssignedComponents and TPDObject are not copied, so the
        ' clone starts unexported and unlinked.
        Dim DC As New DesignCondition(CType(TypeField, tpdxEnums.DesignConditionType), NameField, StartHourField, EndHourField) With {.Description = Description}
        Return DC
    End Function

    Public Sub Export(ByVal ec As TPD.EnergyCentre)
        ' Without this check a second export of a standard condition would add another load to the
        ' energy centre.
        If AlreadyExported Then Return
        Dim aDC As TPD.DesignConditionLoad = Nothing
        Select Case TypeEnum
            Case tpdxEnums.DesignConditionType.Standard
                aDC = ec.AddDesignCondition
                aDC.Name = Me.Name
                aDC.Type = TPD.tpdDesignConditionType.tpdDCLTypeNormal
                ' TPD hours are zero based, so a StartHour of 9 becomes 8 and an EndHour of 17
                ' becomes 16.
                aDC.StartHour = Me.StartHour - 1 'zero based
                aDC.EndHour = Me.EndHour - 1
                TPDObject = aDC

            Case tpdxEnums.DesignConditionType.CoolingDay
                ' Design-day loads are not created here but looked up among those already in the
                ' energy centre, indexed from 1 to the count; the first with the same name and the
                ' cooling type wins.
                For i = 1 To ec.GetDesignConditionCount
                    Dim DC = ec.GetDesignCondition(i)
                    If DC.Name = Name AndAlso DC.Type = TPD.tpdDesignConditionType.tpdDCLTypeDesignDayCooling Then
                        aDC = DC
                        Exit For
                    End If
                Next
                ' Without assigned components a missing load is tolerated and TPDObject becomes
                ' Nothing.
                If aDC Is Nothing AndAlso HasAssignedComponentsField = True Then
                    'it's an error and should never happen
                    Throw New Exception(tpdxMisc.FmtStr("FMT_CDDNotFound", Name))
                End If
                TPDObject = aDC
            Case tpdxEnums.DesignConditionType.HeatingDay
                ' Same search as the cooling case, but it matches the heating type instead.
                For i = 1 To ec.GetDesignConditionCount
                    Dim DC = ec.GetDesignCondition(i)

                    If DC.Name = Name AndAlso DC.Type = TPD.tpdDesignConditionType.tpdDCLTypeDesignDayHeating Then
                        aDC = DC
                        Exit For
                    End If
                Next
                If aDC Is Nothing AndAlso HasAssignedComponentsField = True Then
                    'it's an error and should never happen
                    Throw New Exception(tpdxMisc.FmtStr("FMT_HDDNotFound", Name))
                End If
                TPDObject = aDC
            ' Imported and any other kind leave TPDObject untouched.
            Case Else
                Return
        End Select
    End Sub


    ''' <summary>
    ''' Writes seven stored fields under fixed element names; HasAssignedComponents and TPDObject
    ''' are not written, and Type is stored as its integer value rather than the localised label.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("Desc", DescField)
        node.Serialise("Type", TypeField)
        node.Serialise("StartHour", StartHourField)
        node.Serialise("EndHour", EndHourField)
        node.Serialise("isMulti", isMultiField)
        node.Serialise("AlreadyExported", AlreadyExportedField)

    End Sub
End Class
