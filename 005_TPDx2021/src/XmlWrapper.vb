' Defines one set of named Serialise calls that a subclass implements either to write values out
' or to read them back, and Type reports which of the two it does. Every value is passed ByRef so
' that the same call in an object's serialisation routine can emit the current value or assign a
' loaded one. Overloads cover scalars, enums, dates, collections of scalars, nested IXmlSerialise
' objects and their collections, objects tagged with their runtime type, and references stored as
' positions in another collection.
Imports System.Collections.ObjectModel

<System.Runtime.InteropServices.ComVisible(False)>
Public MustInherit Class XmlWrapper
    ''' <summary>
    ''' Direction of a concrete wrapper, so shared serialisation code can branch on whether it is
    ''' saving or loading.
    ''' </summary>
    Public Enum WRType
        Read
        Write
    End Enum

    Public MustOverride ReadOnly Property Type As WRType

    Public MustOverride Sub Serialise(name As String, ByRef val As String)
    Public MustOverride Sub Serialise(name As String, ByRef val As Integer)
    ''' <summary>
    ''' Constrained to Structure because enums are value types; the writer stores the numeric value
    ''' rather than the member name.
    ''' </summary>
    Public MustOverride Sub SerialiseEnum(Of T As Structure)(name As String, ByRef val As T)
    Public MustOverride Sub Serialise(name As String, ByRef val As Single)
    Public MustOverride Sub Serialise(name As String, ByRef val As Double)
    Public MustOverride Sub Serialise(name As String, ByRef val As Boolean)

    Public MustOverride Sub Serialise(name As String, ByRef val As Date)

    Public MustOverride Sub Serialise(name As String, ByRef val As Collection(Of String))
    Public MustOverride Sub Serialise(name As String, ByRef val As Collection(Of Integer))
    Public MustOverride Sub Serialise(name As String, ByRef val As Collection(Of Double))
    Public MustOverride Sub Serialise(name As String, ByRef val As List(Of Single))

    ''' <summary>
    ''' newargs is passed through to implementations alongside the value; in the writer it does not
    ''' affect the output.
    ''' </summary>
    Public MustOverride Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As T, ParamArray newargs As Object())
    Public MustOverride Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As Collection(Of T), ParamArray newargs As Object())
    Public MustOverride Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As List(Of T), ParamArray newargs As Object())
    ''' <summary>
    ''' Unlike Serialise, these variants record the runtime type of each object, so a field typed as
    ''' a base or interface can hold derived instances.
    ''' </summary>
    Public MustOverride Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As T, ParamArray newargs As Object())
    Public MustOverride Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As Collection(Of T), ParamArray newargs As Object())
    Public MustOverride Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As List(Of T), ParamArray newargs As Object())

    ''' <summary>
    ''' Stores val as its position in list instead of as a full object, which keeps shared
    ''' references pointing at one instance.
    ''' </summary>
    Public MustOverride Sub SerialiseIndex(Of T As IXmlSerialise)(name As String, list As Collection(Of T), ByRef val As T, v As Action(Of T))
    Public MustOverride Sub SerialiseIndex(Of T As IXmlSerialise)(name As String, list As Collection(Of T), ByRef val As Collection(Of T))

    ''' <summary>
    ''' O and N name an old and a new type for the same field, stored under oldkey and newkey
    ''' respectively.
    ''' </summary>
    Public MustOverride Sub SerialiseAndEvolveIfNeeded(Of O As IXmlSerialise, N As IXmlSerialise)(newkey As String, oldkey As String, ByRef Field As N)
End Class
