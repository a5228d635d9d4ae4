''' <summary>
''' Saves an object graph to XML through the same ByRef Serialise overloads the reader implements,
''' so one IXmlSerialise routine per class writes here and loads there. Scalars become attributes on
''' _node, and lists become a name-plus-s container of name elements. Each nested object or item is
''' written by a new writer on its own child element, sharing _doc. SerialiseGeneric adds a __TYPE__
''' attribute so the reader can rebuild subclasses, and SerialiseIndex stores a reference as its
''' position in a given list. Nothing is deferred, so no finishing step follows writing.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class XmlWrapperWriter
    Inherits XmlWrapper

    Public _node As System.Xml.XmlNode
    Public _doc As System.Xml.XmlDocument

    ''' <summary>
    ''' The public two-argument constructor stores n as given, so the result is n itself.
    ''' </summary>
    Public Overloads Shared Function Convert(ByVal d As System.Xml.XmlDocument, ByVal n As System.Xml.XmlNode) As System.Xml.XmlNode
        'don't add fake routine
        Dim newwr As New XmlWrapperWriter(d, n)
        Return newwr._node
    End Function

    Public Sub New(ByVal d As System.Xml.XmlDocument, ByVal n As System.Xml.XmlNode)
        _node = n
        _doc = d
    End Sub


    ''' <summary>
    ''' With fake True, the writer targets a new element X that CreateNode leaves unattached, so
    ''' anything written through it never reaches the document. With False it behaves like the
    ''' public constructor.
    ''' </summary>
    Private Sub New(ByVal d As System.Xml.XmlDocument, ByVal n As System.Xml.XmlNode, ByVal fake As Boolean)
        If fake Then
            _node = d.CreateNode(System.Xml.XmlNodeType.Element, "X", "")
        Else
            _node = n
        End If
        _doc = d
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Sub Add(ByVal node As System.Xml.XmlNode, ByVal name As String, ByVal value As String)
        Dim classt As System.Xml.XmlAttribute
        classt = node.OwnerDocument.CreateAttribute(name)
        classt.Value = value
        node.Attributes.SetNamedItem(classt)
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function Add(ByVal node As System.Xml.XmlNode, ByVal name As String) As System.Xml.XmlNode
        ' CObj makes the call pick the Object overload, which creates an element. A bare Nothing
        ' would bind to the more specific String overload and set an attribute instead.
        Return Add(node, name, CObj(Nothing))
    End Function

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function Add(ByVal node As System.Xml.XmlNode, ByVal name As String, ByVal value As Object) As System.Xml.XmlNode
        Dim newnode As System.Xml.XmlElement = node.OwnerDocument.CreateElement(name)
        If Not value Is Nothing Then
            newnode.AppendChild(node.OwnerDocument.CreateTextNode(value.ToString))
        End If
        node.AppendChild(newnode)
        Return newnode
    End Function

    Overrides ReadOnly Property Type() As WRType
        Get
            Return XmlWrapper.WRType.Write
        End Get
    End Property

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As String)
        ' A String argument binds to the attribute overload of Add, so strings are stored as
        ' attributes like the other scalars.
        Add(_node, name, val)
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As Integer)
        ' XmlConvert writes culture-invariant text, which the reader's XmlConvert calls parse
        ' back.
        Add(_node, name, System.Xml.XmlConvert.ToString(val))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub SerialiseEnum(Of T)(ByVal name As String, ByRef val As T)
        TasAssert(GetType(T).IsEnum AndAlso System.Enum.GetUnderlyingType(GetType(T)) Is GetType(System.Int32))
        ' The enum is stored as its integer, for example hvacTypeCooling.Wlhp as 33, so renaming a
        ' member keeps files loadable while renumbering does not.
        Add(_node, name, System.Xml.XmlConvert.ToString(System.Convert.ToInt32(val)))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As Double)
        Add(_node, name, System.Xml.XmlConvert.ToString(val))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As Single)
        Add(_node, name, System.Xml.XmlConvert.ToString(val))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As Boolean)
        ' Writes true or false.
        Add(_node, name, System.Xml.XmlConvert.ToString(val))
    End Sub

    'always saves to new format 
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As DateTime)
        ' ToBinary packs the ticks and the Kind into one Int64, which the reader's FromBinary
        ' unpacks.
        Add(_node, name, System.Xml.XmlConvert.ToString(val.ToBinary))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of String))
        Dim node As System.Xml.XmlNode = _node
        ' For example, Tag with a and b gives <Tags><Tag>a</Tag><Tag>b</Tag></Tags>. The container
        ' is written even when val is empty, and val must not be Nothing because it is enumerated.
        Dim n As System.Xml.XmlNode = Add(node, name + "s")

        For Each v As String In val
            Dim cn As System.Xml.XmlNode = Add(n, name)
            cn.AppendChild(node.OwnerDocument.CreateTextNode(v))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of Integer))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")

        For Each v As Integer In val
            Dim cn As System.Xml.XmlNode = Add(n, name)
            cn.AppendChild(node.OwnerDocument.CreateTextNode(System.Xml.XmlConvert.ToString(v)))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of Double))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")

        For Each v As Double In val
            Dim cn As System.Xml.XmlNode = Add(n, name)
            cn.AppendChild(node.OwnerDocument.CreateTextNode(System.Xml.XmlConvert.ToString(v)))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(ByVal name As String, ByRef val As Generic.List(Of Single))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")

        For Each v As Single In val
            Dim cn As System.Xml.XmlNode = Add(n, name)
            cn.AppendChild(node.OwnerDocument.CreateTextNode(System.Xml.XmlConvert.ToString(v)))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As T)
        ' Nothing is written as no node, which the reader loads back as Nothing; a nested object gets its own child
        ' element.
        If val Is Nothing Then Exit Sub
        Dim node As System.Xml.XmlNode = Add(_node, name)
        val.Serialise(New XmlWrapperWriter(_doc, node))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of T))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")
        For Each v As T In val
            Dim c As System.Xml.XmlNode = Add(n, name)
            v.Serialise(New XmlWrapperWriter(_doc, c, False))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As Generic.List(Of T))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")
        For Each v As T In val
            Dim c As System.Xml.XmlNode = Add(n, name)
            v.Serialise(New XmlWrapperWriter(_doc, c, False))
        Next
    End Sub


    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As T)
        ' Nothing is written as no node, which the reader loads back as Nothing.
        If val Is Nothing Then Exit Sub
        Dim node As System.Xml.XmlNode = Add(_node, name)
        ' The type's FullName goes into __TYPE__ before the object writes its fields, letting the
        ' reader construct the same class.
        Add(node, "__TYPE__", val.GetType.FullName)
        val.Serialise(New XmlWrapperWriter(_doc, node))
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of T))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")
        For Each v As T In val
            Dim c As System.Xml.XmlNode = Add(n, name)
            ' Each item records its own type, so a collection that mixes subclasses of T survives
            ' a round trip.
            Add(c, "__TYPE__", v.GetType.FullName)
            v.Serialise(New XmlWrapperWriter(_doc, c, False))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As Generic.List(Of T))
        Dim node As System.Xml.XmlNode = _node
        Dim n As System.Xml.XmlNode = Add(node, name + "s")
        For Each v As T In val
            Dim c As System.Xml.XmlNode = Add(n, name)
            Add(c, "__TYPE__", v.GetType.FullName)
            v.Serialise(New XmlWrapperWriter(_doc, c, False))
        Next
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub SerialiseIndex(Of T As {New, IXmlSerialise})(ByVal name As String, ByVal list As System.Collections.ObjectModel.Collection(Of T), ByRef val As T, ByVal g As Action(Of T))
        'serialise as number
        If val Is Nothing Then
            ' -1 stands for Nothing. A val that is not in list also gets -1 from IndexOf, so both
            ' read back as Nothing.
            Add(_node, name, "-1")
        Else
            ' IndexOf gives the position of the first equal item, so the third item of list is
            ' written as 2.
            Dim index As Integer = list.IndexOf(val)
            Add(_node, name, System.Xml.XmlConvert.ToString(index))
        End If
    End Sub

    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Overrides Sub SerialiseIndex(Of T As {New, IXmlSerialise})(ByVal name As String, ByVal list As System.Collections.ObjectModel.Collection(Of T), ByRef val As System.Collections.ObjectModel.Collection(Of T))
        TasAssert(val IsNot Nothing)
        ' For list A, B, C, val C, A and name Ref, this writes <Refs><Ref Index=2/><Ref
        ' Index=0/></Refs>. Positions refer to list, so list must load back in the same order for
        ' the reader to match them.
        Dim x As System.Xml.XmlElement = Add(_node, name + "s")
        For Each n As T In val
            Dim startNode As System.Xml.XmlNode = Add(x, name)
            Dim index As Integer = list.IndexOf(n)
            Dim nAttr As System.Xml.XmlAttribute = _doc.CreateAttribute("Index")
            nAttr.Value = System.Xml.XmlConvert.ToString(index)
            startNode.Attributes.SetNamedItem(nAttr)
        Next
    End Sub


End Class
