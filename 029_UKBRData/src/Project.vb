Imports System.Linq.Expressions
Imports System.Xml.Serialization
Imports HelperClasses
Imports Microsoft.TEAP.CalculationEngineM.ThreadSupport
Imports TPDx.Helpers.StringHelper

''' <summary>
''' Top level hierarchical object.
''' </summary>
<ComClass(Project.ClassId, Project.InterfaceId, Project.EventsId)>
Partial Public Class Project
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Being a Const, this value is compiled into any assembly that reads it, so callers in other
    ''' assemblies keep the old version until they are rebuilt.
    ''' </summary>
    Public Const CurrentFileVersion As FileVersionEnum = FileVersionEnum.v9_4_4
#Region "Public Interface"
    ''' <summary>The GUID is used to uniquely identify the class. For details, see Re-Using GUIDs</summary>
    Public Const ClassId As String = "c20bcdf2-4a8f-4555-9adb-90c0691992a2"
    ''' <summary>The GUID is used to identify the public interface of a class.
    ''' During development of your custom control or component, this GUID may be changed at any time. When you release version 1 of your component,
    ''' THEN you must set this GUID to a value that will never be used again as the GUID for a public interface. For details, see Re-Using GUIDs</summary>
    Public Const InterfaceId As String = "8e342e5f-a6e6-47fb-b8e2-540b5ba22680"
    ''' <summary>The GUID is used to identify the Events dispinterface of a class.
    ''' During development of your custom control or component, this GUID may be changed at any time. When you release version 1 of your component,
    ''' THEN you must set this GUID to a value that will never be used again as the GUID for a public interface. For details, see Re-Using GUIDs</summary>
    Public Const EventsId As String = "ccfd0111-4a70-4219-8cb8-5fb6dbdbc486"

    ''' <summary>
    ''' Shared flags apply to every Project at once, so setting them for one project changes them
    ''' for all.
    ''' </summary>
    Public Shared bModular As Boolean = False
    Public Shared bOldModular As Boolean = False
    Public Shared Country As CountryType = CountryType.England

    Private DescriptionField As String
    Private myProjectField As Project
    Private CurrentRunField As Run
    'Store the data from the last report we ran

    ''' <summary>
    ''' Shared, so one value serves every Project in the process rather than each instance.
    ''' </summary>
    Private Shared CurrentSavingProjectField As Project = Nothing
    ''' <summary>
    ''' One lock object is shared by all projects, so locking on it serialises work across
    ''' instances.
    ''' </summary>
    Private Shared CurrentSerialiseLockField As Object = New Object

    Public Shared iVersion As Integer = 9

    ''' <summary>
    ''' Process-wide, so setting it affects every Project.
    ''' </summary>
    Public Shared AutomatedTest As Boolean = False
#End Region

End Class
