' Describes one job as a WCF data contract: file paths, work type, daylight settings, zones with
' their measured lux points, status flags, a day range that defaults to days 1 through 365 in
' steps of 15, and the identity of the sending machine and user. Copy and the clone constructors
' copy level by level, each building new child objects through the next copy constructor down
' (WorkItem to Zone to LuxResult, plus sender and daylight settings). EncryptionImplementation and
' Dispose walk the same tree, handing work down to the paths and zones.
Imports EDSL.Controls.Security.BlowFish
Imports System.Runtime.Serialization
Imports TasPeerWCFComm.TasPeerWCFComm.FileTransfers
Namespace TasPeerWCFComm
<DataContract>
Public Class WorkItem
    Inherits EDSL.Controls.Security.Encryptable

    ''' <summary>
    ''' Backing value for both WorkItemId and the read-only guid property, so the two always agree.
    ''' </summary>
    Private privateWorkItemId As Guid

    Private pathT3DField As FileTransfers.DynFilePath = Nothing

    Private pathTBDField As FileTransfers.DynFilePath = Nothing

    Private workTypeField As Global.TasPeerWCFComm.TasPeerWCFComm.WorkType = Global.TasPeerWCFComm.TasPeerWCFComm.WorkType.CBDM

    Private daylightField As New DaylightSettings

    Private zonesField As ObjectModel.Collection(Of Zone) = New ObjectModel.Collection(Of Zone)

    Private isFinishedField As Boolean = False

    Private isProcessedField As Boolean = False

    Private isAbortedField As Boolean = False

    Private isErroredField As Boolean = False

    Private senderField As JobSenderIdentity = Nothing

    Private intStartDayField As Integer = 1

    Private intEndDayField As Integer = 365

    Private intStepSizeField As Integer = 15

    ''' <summary>
    ''' Clone constructor
    ''' </summary>
    ''' <param name="source">The source WorkItem to clone</param>
    Public Sub New(ByVal source As WorkItem)
        ' VB field initializers run after this base call and before the copying below, so each
        ' default (daylight settings, empty zone list) is created first and then replaced.
        MyBase.New()

        'Clone all values
        privateWorkItemId = source.privateWorkItemId

        ' PathT3D is handed to the DynFilePath copy constructor as is; only PathTBD is treated as
        ' optional and left Nothing when the source has none.
        PathT3D = New DynFilePath(source.PathT3D)

        If source.PathTBD IsNot Nothing Then
            PathTBD = New DynFilePath(source.PathTBD)
        End If

        workTypeField = source.workTypeField
        DaylightSetup = New DaylightSettings(source.DaylightSetup)

        ' When the source has no zone list, Zones keeps the empty collection from the field
        ' initializer, so the clone has an empty list here rather than Nothing.
        If source.zonesField IsNot Nothing Then
            Zones = New ObjectModel.Collection(Of Zone)
            For Each sourceZone In source.zonesField
                Zones.Add(New Zone(sourceZone))
            Next
        End If
        ' isFinished and isProcessed have no DataMember, so they survive Copy but not a trip
        ' through the serializer.
        isFinishedField = source.isFinishedField
        isProcessedField = source.isProcessedField
        isAbortedField = source.isAbortedField
        isErroredField = source.isErroredField
        ' The sender comes from the source, not from the process making the copy.
        Sender = New JobSenderIdentity(source.Sender)
        intStartDayField = source.intStartDayField
        intEndDayField = source.intEndDayField
        intStepSizeField = source.intStepSizeField
    End Sub

    ''' <summary>
    ''' The field initializer leaves senderField as Nothing, so a new item records the current
    ''' machine and Windows user as its sender.
    ''' </summary>
    Public Sub New()
        MyBase.New
        If Me.senderField Is Nothing Then
            Me.senderField = New JobSenderIdentity
        End If
    End Sub

    ''' <summary>
    ''' Creates a new copy of the item.
    ''' </summary>
    Public Function Copy() As WorkItem
        Return New WorkItem(Me)
    End Function

    <DataMember>
    Public Property WorkItemId As Guid
        Get
            Return Me.privateWorkItemId
        End Get
        Set(ByVal value As Guid)
            Me.privateWorkItemId = value
        End Set
    End Property
    <DataMember>
    Public Property PathT3D As FileTransfers.DynFilePath
        Get
            Return Me.pathT3DField
        End Get
        Set(ByVal value As FileTransfers.DynFilePath)
            Me.pathT3DField = value
        End Set
    End Property
    <DataMember>
    Public Property PathTBD As FileTransfers.DynFilePath
        Get
            Return Me.pathTBDField
        End Get
        Set(ByVal value As FileTransfers.DynFilePath)
            Me.pathTBDField = value
        End Set
    End Property
    ''' <summary>
    ''' The getter turns the enum into its numeric text and the setter parses with CInt, so only
    ''' numeric strings round-trip: "3" sets the member with value 3, while non-numeric text throws
    ''' InvalidCastException.
    ''' </summary>
    <DataMember>
    Public Property WorkType As String
        Get
            Return workTypeField
        End Get
        Set(value As String)
            workTypeField = CInt(value)
        End Set
    End Property
    <DataMember>
    Public Property DaylightSetup As DaylightSettings
        Get
            Return Me.daylightField
        End Get
        Set(ByVal value As DaylightSettings)
            Me.daylightField = value
        End Set
    End Property

    <DataMember>
    Public Property Zones As ObjectModel.Collection(Of Zone)
        Get
            Return Me.zonesField
        End Get
        Set(ByVal value As ObjectModel.Collection(Of Zone))
            Me.zonesField = value
        End Set
    End Property

    <DataMember>
    Public Property intStartDay As Integer
        Get
            Return Me.intStartDayField
        End Get
        Set(ByVal value As Integer)
            Me.intStartDayField = value
        End Set
    End Property
    <DataMember>
    Public Property intEndDay As Integer
        Get
            Return Me.intEndDayField
        End Get
        Set(ByVal value As Integer)
            Me.intEndDayField = value
        End Set
    End Property
    <DataMember>
    Public Property intStepSize As Integer
        Get
            Return Me.intStepSizeField
        End Get
        Set(ByVal value As Integer)
            Me.intStepSizeField = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the Zone from a given Guid
    ''' </summary>
    ''' <param name="strGUID">The guid to get the zone for.</param>
    Public Function GetZoneFromGUID(ByVal strGUID As String) As Zone
        Dim returnValue As Zone = Nothing
        ' The dictionary is rebuilt on every call, a full pass over the zones. Two zones with the
        ' same GUID, such as two still holding the default empty string, make ToDictionary throw
        ' ArgumentException. Keys compare case-sensitively, so "ABC" does not find "abc". Returns
        ' Nothing when no zone matches.
        Dim dict As Generic.Dictionary(Of String, Zone) = Zones.ToDictionary(Function(x) x.GUID)
        If dict.ContainsKey(strGUID) Then
            returnValue = dict(strGUID)
        End If
        GetZoneFromGUID = returnValue
    End Function

    ''' <summary>
    ''' Not a DataMember, unlike isAborted and isErrored, so this flag stays with the process
    ''' holding the item.
    ''' </summary>
    Public Property isFinished As Boolean
        Get
            Return Me.isFinishedField
        End Get
        Set(ByVal value As Boolean)
            Me.isFinishedField = value
        End Set
    End Property
    Public Property isProcessed As Boolean
        Get
            Return Me.isProcessedField
        End Get
        Set(ByVal value As Boolean)
            Me.isProcessedField = value
        End Set
    End Property

    <DataMember>
    Public Property isAborted As Boolean
        Get
            Return Me.isAbortedField
        End Get
        Set(ByVal value As Boolean)
            Me.isAbortedField = value
        End Set
    End Property

    <DataMember>
    Public Property isErrored As Boolean
        Get
            Return Me.isErroredField
        End Get
        Set(ByVal value As Boolean)
            Me.isErroredField = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the same field as WorkItemId but has no DataMember, so it is not serialized on its
    ''' own.
    ''' </summary>
    Public ReadOnly Property guid As Guid
        Get
            Return Me.privateWorkItemId
        End Get
    End Property

    <DataMember>
    Public Property Sender As JobSenderIdentity
        Get
            Return Me.senderField
        End Get
        Set(ByVal value As JobSenderIdentity)
            Me.senderField = value
        End Set
    End Property

    ''' <summary>
    ''' The base class's isEncrypted flag picks the direction: an encrypted item is decrypted and a
    ''' plain one encrypted, using the same BlowFish object for both paths and every zone. Zones
    ''' change only their names; work type, day range, daylight settings and sender stay plain.
    ''' </summary>
    Public Overrides Sub EncryptionImplementation(bfish As BlowFish)
        Try
            If isEncrypted Then
                If PathT3D IsNot Nothing Then
                    PathT3D.Decrypt(bfish)
                End If

                If PathTBD IsNot Nothing Then
                    PathTBD.Decrypt(bfish)
                End If
                ' zonesField is walked without a Nothing check, so after Dispose this loop throws
                ' and the failure surfaces as the EncryptionException below.
                For Each item In zonesField
                    item.Decrypt(bfish)
                Next
            Else
                If PathT3D IsNot Nothing Then
                    PathT3D.Encrypt(bfish)
                End If

                If PathTBD IsNot Nothing Then
                    PathTBD.Encrypt(bfish)
                End If
                For Each item In zonesField
                    item.Encrypt(bfish)
                Next
            End If
        Catch ex As Exception
            ' Only the message is carried over; the original exception type and stack trace are
            ' not attached.
            Throw New EDSL.Controls.Security.EncryptionException(ex.Message)
        End Try

    End Sub

    'IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Children are released only when the first call has disposing True; a first call with
        ' False still sets disposedValue, so a later explicit Dispose skips child cleanup. The
        ' base Dispose runs on every call.
        If Not Me.disposedValue Then
            If disposing Then
                ' Assigning Nothing to a Guid stores Guid.Empty.
                Me.WorkItemId = Nothing
                Me.PathT3D = Nothing
                Me.PathTBD = Nothing
                Me.DaylightSetup = Nothing
                Me.Sender = Nothing
                If zonesField IsNot Nothing Then
                    For Each item In zonesField
                        ' Each zone disposes its own lux results, so the whole tree is released.
                        item.Dispose()
                    Next
                    zonesField = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
        MyBase.Dispose(disposing)
    End Sub
End Class

<DataContract>
Public Class Zone
    Inherits EDSL.Controls.Security.Encryptable

    ''' <summary>
    ''' Name and GUID start as empty strings, so fresh zones share the same empty GUID until one is
    ''' assigned.
    ''' </summary>
    Private nameField As String = ""
    Private guidField As String = ""
    Private groundLuxField As Double
    Private luxResultsField As ObjectModel.Collection(Of LuxResult) = New ObjectModel.Collection(Of LuxResult)()

    <DataMember()>
    Public Property Name As String
        Get
            Return Me.nameField
        End Get
        Set(value As String)
            Me.nameField = value
        End Set
    End Property

    <DataMember()>
    Public Property GUID As String
        Get
            Return Me.guidField
        End Get
        Set(value As String)
            Me.guidField = value
        End Set
    End Property

    <DataMember()>
    Public Property GroundLux As Double
        Get
            Return Me.groundLuxField
        End Get
        Set(value As Double)
            Me.groundLuxField = value
        End Set
    End Property

    <DataMember()>
    Public Property LuxResults As ObjectModel.Collection(Of LuxResult)
        Get
            Return Me.luxResultsField
        End Get
        Set(value As ObjectModel.Collection(Of LuxResult))
            Me.luxResultsField = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal source As Zone)
        MyBase.New()
        Me.nameField = source.nameField
        Me.guidField = source.guidField
        ' The lux results below are copied one by one with LuxResult.Copy, so the clone's points
        ' are separate objects.
        Me.GroundLux = source.groundLuxField
        If source.luxResultsField IsNot Nothing Then
            Me.LuxResults = New Collections.ObjectModel.Collection(Of LuxResult)
            For Each value As LuxResult In source.luxResultsField
                Me.LuxResults.Add(value.Copy())
            Next
        End If
    End Sub

    ''' <summary>
    ''' The four point getters build parallel arrays in LuxResults order, so index i in each refers
    ''' to the same LuxResult. With three results each array spans indices 0 to 2, and an empty list
    ''' gives an upper bound of -1, a zero-length array. This one returns its Double array typed as
    ''' Array.
    ''' </summary>
    Public Function GetLuxResultsOverGroundLux() As Array
        Dim counter As Integer = 0
        Dim results(Me.LuxResults.Count - 1) As Double
        For Each result As LuxResult In Me.LuxResults
            results(counter) = result.luxValueOverGroundLux
            counter = counter + 1
        Next
        GetLuxResultsOverGroundLux = results
    End Function

    Public Function GetXPoints() As Double()
        Dim counter As Integer = 0
        Dim xPoints(Me.LuxResults.Count - 1) As Double
        For Each result As LuxResult In Me.LuxResults
            xPoints(counter) = result.X
            counter = counter + 1
        Next
        GetXPoints = xPoints
    End Function

    Public Function GetYPoints() As Double()
        Dim counter As Integer = 0
        Dim yPoints(Me.LuxResults.Count - 1) As Double
        For Each result As LuxResult In Me.LuxResults
            yPoints(counter) = result.Y
            counter = counter + 1
        Next
        GetYPoints = yPoints
    End Function

    Public Function GetZPoints() As Double()
        Dim counter As Integer = 0
        Dim zPoints(Me.LuxResults.Count - 1) As Double
        For Each result As LuxResult In Me.LuxResults
            zPoints(counter) = result.Z
            counter = counter + 1
        Next
        GetZPoints = zPoints
    End Function

    ''' <summary>
    ''' Only the name is transformed; GUID stays readable, so GetZoneFromGUID still finds zones
    ''' while the item is encrypted.
    ''' </summary>
    Public Overrides Sub EncryptionImplementation(bfish As BlowFish)
        If isEncrypted Then
            nameField = bfish.Decrypt_CBC(nameField, True)
        Else
            nameField = bfish.Encrypt_CBC(nameField)
        End If
    End Sub

    'IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overrides Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.nameField = Nothing
                Me.guidField = Nothing
                ' Assigning Nothing to a Double stores 0.
                Me.GroundLux = Nothing
                If Me.luxResultsField IsNot Nothing Then
                    For Each item In Me.luxResultsField
                        item.Dispose()
                    Next
                    luxResultsField = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
        MyBase.Dispose(disposing)
    End Sub
End Class

<DataContract>
Public Class LuxResult
    Implements IDisposable

    Private xField As Double
    <DataMember>
    Public Property X As Double
        Get
            Return Me.xField
        End Get
        Set(value As Double)
            Me.xField = value
        End Set
    End Property

    Private yField As Double
    <DataMember>
    Public Property Y As Double
        Get
            Return Me.yField
        End Get
        Set(value As Double)
            Me.yField = value
        End Set
    End Property

    Private zField As Double
    <DataMember>
    Public Property Z As Double
        Get
            Return Me.zField
        End Get
        Set(value As Double)
            Me.zField = value
        End Set
    End Property

    Private luxValueField As Double
    <DataMember>
    Public Property LuxValue As Double
        Get
            Return Me.luxValueField
        End Get
        Set(value As Double)
            Me.luxValueField = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as received; nothing in this class computes it from LuxValue and the zone's
    ''' GroundLux.
    ''' </summary>
    Private luxValueOverGroundLuxField As Double

    <DataMember>
    Public Property luxValueOverGroundLux As Double
        Get
            Return Me.luxValueOverGroundLuxField
        End Get
        Set(value As Double)
            Me.luxValueOverGroundLuxField = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Field-by-field copy; every member is a Double, so nothing is shared with the source.
    ''' </summary>
    Public Sub New(ByVal source As LuxResult)
        MyBase.New()
        Me.xField = source.xField
        Me.yField = source.yField
        Me.zField = source.zField
        Me.LuxValue = source.LuxValue
        Me.luxValueOverGroundLux = source.luxValueOverGroundLux
    End Sub

    Public Function Copy() As LuxResult
        Return New LuxResult(Me)
    End Function

    'IDisposable
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.xField = Nothing
                Me.yField = Nothing
                Me.zField = Nothing
                Me.LuxValue = Nothing
                Me.luxValueOverGroundLux = Nothing
            End If
        End If
        ' LuxResult is not Encryptable, so there is no base Dispose to chain to.
        Me.disposedValue = True
    End Sub

#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region
End Class

<DataContract>
Public Class JobSenderIdentity
    ''' <summary>
    ''' Initializers capture the machine name and Windows account of the process creating the
    ''' object; the copy constructor then overwrites both with the source's values.
    ''' </summary>
    Private computerNameField As String = Environment.MachineName
    Private userNameField As String = System.Security.Principal.WindowsIdentity.GetCurrent().Name

    Public Sub New()
    End Sub

    Public Sub New(ByVal source As JobSenderIdentity)
        Me.computerNameField = source.computerNameField
        Me.userNameField = source.userNameField
    End Sub

    Public Function Copy() As JobSenderIdentity
        Return New JobSenderIdentity(Me)
    End Function

    ''' <summary>
    ''' Typed Object for callers but backed by a String; the setter converts with CStr, so a
    ''' non-string value is stored as its text.
    ''' </summary>
    <DataMember>
    Public Property computerName As Object
        Get
            Return Me.computerNameField
        End Get
        Set(value As Object)
            Me.computerNameField = CStr(value)
        End Set
    End Property

    <DataMember>
    Public Property userName As Object
        Get
            Return Me.userNameField
        End Get
        Set(value As Object)
            Me.userNameField = CStr(value)
        End Set
    End Property
End Class
End Namespace
