' The project's own base of XmlWrapperReader/XmlWrapperWriter: the Serialise members both override.
<System.Runtime.InteropServices.ComVisible(False)> Public MustInherit Class XmlWrapper
    ''' <summary>
    ''' Direction of a wrapper; callers branch on Type, for example
    ''' npoHeatingVentilationMember.Serialise rebuilds its components only after a Read.
    ''' </summary>
    Public Enum WRType
        Read
        Write
    End Enum

    MustOverride ReadOnly Property Type() As WRType
    ''' <summary>
    ''' Each overload takes val ByRef so one call per field serves both directions: a writer reads
    ''' val, a reader can assign into it.
    ''' </summary>
    MustOverride Sub Serialise(ByVal name As String, ByRef val As String)
    MustOverride Sub Serialise(ByVal name As String, ByRef val As Integer)
    ''' <summary>
    ''' Named apart from Serialise because VB cannot overload generic methods that differ only in
    ''' their constraints, and this T has none.
    ''' </summary>
    MustOverride Sub SerialiseEnum(Of T)(ByVal name As String, ByRef val As T)
    MustOverride Sub Serialise(ByVal name As String, ByRef val As Double)
    MustOverride Sub Serialise(ByVal name As String, ByRef val As Single)
    MustOverride Sub Serialise(ByVal name As String, ByRef val As Boolean)
    MustOverride Sub Serialise(ByVal name As String, ByRef val As DateTime)
    MustOverride Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of String))
    MustOverride Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of Integer))
    MustOverride Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of Double))
    MustOverride Sub Serialise(ByVal name As String, ByRef val As Generic.List(Of Single))
    ''' <summary>
    ''' The New constraint lets a reader construct a T before filling it.
    ''' </summary>
    MustOverride Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As T)
    MustOverride Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of T))
    MustOverride Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As Generic.List(Of T))
    MustOverride Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As T)
    MustOverride Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of T))
    MustOverride Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As Generic.List(Of T))
    ''' <summary>
    ''' The g callback receives the item, letting a caller set a reference through a setter such as
    ''' SetZone; the second overload takes the collection through val instead.
    ''' </summary>
    MustOverride Sub SerialiseIndex(Of T As {New, IXmlSerialise})(ByVal name As String, ByVal list As System.Collections.ObjectModel.Collection(Of T), ByRef val As T, ByVal g As Action(Of T))
    MustOverride Sub SerialiseIndex(Of T As {New, IXmlSerialise})(ByVal name As String, ByVal list As System.Collections.ObjectModel.Collection(Of T), ByRef val As System.Collections.ObjectModel.Collection(Of T))
End Class
