' Writes an object graph into an XmlDocument. Scalars become attributes on the current node, and a
' collection becomes a container element named name & "s" with one child element per item. A
' nested IXmlSerialise object gets a new writer bound to a fresh child element and then has its
' own Serialise called with that writer, so the recursion follows the object tree. The generic
' variants also stamp each object element with a __TYPE__ attribute. Every node is created through
' _doc, so _doc must own _node.
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Text
Imports System.Xml

<System.Runtime.InteropServices.ComVisible(False)>
Public Class XmlWrapperWriter
    Inherits XmlWrapper

    ''' <summary>
    ''' Element that receives attributes and children from this writer; child writers share _doc but
    ''' get their own _node.
    ''' </summary>
    Public _node As XmlNode
    Public _doc As XmlDocument

    Public Sub New(d As XmlDocument, n As XmlNode)
        _node = n
        _doc = d
    End Sub

    Public Overrides ReadOnly Property Type As WRType
        Get
            Return WRType.Write
        End Get
    End Property

    ''' <summary>
    ''' A Nothing string writes no attribute at all, while an empty string writes an attribute with
    ''' an empty value, so the two stay distinguishable.
    ''' </summary>
    Public Overrides Sub Serialise(name As String, ByRef val As String)
        If val IsNot Nothing Then
            Dim attr As XmlAttribute = _doc.CreateAttribute(name)
            attr.Value = val
            _node.Attributes.Append(attr)
        End If
    End Sub

    ''' <summary>
    ''' XmlConvert produces culture-invariant text, so a value such as 1234 never gains a
    ''' locale-specific group separator; appending a second attribute with the same name replaces
    ''' the first.
    ''' </summary>
    Public Overrides Sub Serialise(name As String, ByRef val As Integer)
        Dim attr As XmlAttribute = _doc.CreateAttribute(name)
        attr.Value = XmlConvert.ToString(val)
        _node.Attributes.Append(attr)
    End Sub

    Public Overrides Sub SerialiseEnum(Of T As Structure)(name As String, ByRef val As T)
        TasAssert(GetType(T).IsEnum)
        Dim attr As XmlAttribute = _doc.CreateAttribute(name)
        ' The enum is widened to Int32 through IConvertible, so a value outside the Int32 range
        ' raises an overflow, and reordering enum values changes what is read back from existing
        ' files.
        Dim i As Integer = Convert.ToInt32(val)
        attr.Value = XmlConvert.ToString(i)
        _node.Attributes.Append(attr)
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Double)
        Dim attr As XmlAttribute = _doc.CreateAttribute(name)
        ' XmlConvert writes a form that parses back to the same number in any culture, e.g. 0.5
        ' becomes "0.5" rather than "0,5".
        attr.Value = XmlConvert.ToString(val)
        _node.Attributes.Append(attr)
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Single)
        Dim attr As XmlAttribute = _doc.CreateAttribute(name)
        attr.Value = XmlConvert.ToString(val)
        _node.Attributes.Append(attr)
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Boolean)
        Dim attr As XmlAttribute = _doc.CreateAttribute(name)
        attr.Value = XmlConvert.ToString(val)
        _node.Attributes.Append(attr)
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Date)
        Dim attr As XmlAttribute = _doc.CreateAttribute(name)
        ' ToBinary packs the ticks and the DateTimeKind into one Int64, so the attribute holds a
        ' large integer rather than readable date text.
        attr.Value = XmlConvert.ToString(val.ToBinary)
        _node.Attributes.Append(attr)
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Collection(Of String))
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            ' For name "Zone" and items a and b this yields
            ' <Zones><Zone>a</Zone><Zone>b</Zone></Zones>; an empty collection still writes the
            ' empty container, and Nothing writes nothing.
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each s As String In val
                Dim node2 As XmlElement = _doc.CreateElement(name)
                node.AppendChild(node2)
                node2.AppendChild(_doc.CreateTextNode(s))
            Next
        End If
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Collection(Of Integer))
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each s As Integer In val
                Dim node2 As XmlElement = _doc.CreateElement(name)
                node.AppendChild(node2)
                node2.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(s)))
            Next
        End If
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As Collection(Of Double))
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each s As Double In val
                Dim node2 As XmlElement = _doc.CreateElement(name)
                node.AppendChild(node2)
                node2.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(s)))
            Next
        End If
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As List(Of Single))
        If val IsNot Nothing Then
            ' "HourlyValues" is exempt because the compact form below uses name itself as the
            ' element name.
            TasAssert(Right(name, 1) <> "s" OrElse name = "HourlyValues")        ' Singular name, let the code do the rest
            ' A list of exactly 8760 values is written as one element holding space-separated
            ' numbers; any other count uses the container form with one child element per value.
            If val.Count = 8760 Then
                Dim sb As New StringBuilder
                For Each f As Single In val
                    sb.AppendFormat("{0} ", XmlConvert.ToString(f))
                Next

                Dim node2 As XmlElement = _doc.CreateElement(name)
                _node.AppendChild(node2)
                ' The count is 8760 here, so the builder is never empty and Length - 1 is safe;
                ' e.g. "1.5 2 " becomes "1.5 2".
                node2.AppendChild(_doc.CreateTextNode(sb.ToString(0, sb.Length - 1)))   ' strip last space

            Else
                Dim node As XmlElement = _doc.CreateElement(name & "s")
                _node.AppendChild(node)
                For Each s As Single In val
                    Dim node2 As XmlElement = _doc.CreateElement(name)
                    node.AppendChild(node2)
                    node2.AppendChild(_doc.CreateTextNode(XmlConvert.ToString(s)))
                Next
            End If
        End If
    End Sub

    Public Overrides Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As T, ParamArray newargs As Object())
        If val IsNot Nothing Then
            ' The child element is attached before val fills it, so attributes added later by
            ' val.Serialise land on a node already in the tree.
            Dim w As New XmlWrapperWriter(_doc, _doc.CreateElement(name))
            _node.AppendChild(w._node)
            val.Serialise(w)
        End If
    End Sub

    Public Overrides Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As Collection(Of T), ParamArray newargs As Object())
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            ' Each item gets its own writer and element, so items cannot overwrite one another's
            ' attributes.
            For Each o As T In val
                Dim w As New XmlWrapperWriter(_doc, _doc.CreateElement(name))
                node.AppendChild(w._node)
                o.Serialise(w)
            Next
        End If
    End Sub

    Public Overrides Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As List(Of T), ParamArray newargs As Object())
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each o As T In val
                Dim w As New XmlWrapperWriter(_doc, _doc.CreateElement(name))
                node.AppendChild(w._node)
                o.Serialise(w)
            Next
        End If
    End Sub

    Public Overrides Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As T, ParamArray newargs As Object())
        If val IsNot Nothing Then
            Dim w As New XmlWrapperWriter(_doc, _doc.CreateElement(name))
            _node.AppendChild(w._node)

            Dim attr As XmlAttribute = _doc.CreateAttribute("__TYPE__")
            Dim s As String = val.GetType.FullName
            ' The runtime type of val is recorded, not T, as FullName plus the assembly's simple
            ' name, e.g. "Ns.Zone, ZoneLib", a form that Type.GetType accepts.
            attr.Value = s & ", " & Assembly.GetAssembly(val.GetType).GetName.Name
            w._node.Attributes.Append(attr)

            val.Serialise(w)
        End If
    End Sub

    Public Overrides Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As Collection(Of T), ParamArray newargs As Object())
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each o As T In val
                Dim w As New XmlWrapperWriter(_doc, _doc.CreateElement(name))
                node.AppendChild(w._node)

                ' The type is taken per item, so a collection that mixes derived types records
                ' each element's own type.
                Dim s As String = o.GetType.FullName
                Dim attr As XmlAttribute = _doc.CreateAttribute("__TYPE__")
                attr.Value = s & ", " & Assembly.GetAssembly(o.GetType).GetName.Name
                w._node.Attributes.Append(attr)

                o.Serialise(w)
            Next
        End If
    End Sub

    Public Overrides Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As List(Of T), ParamArray newargs As Object())
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each o As T In val
                Dim w As New XmlWrapperWriter(_doc, _doc.CreateElement(name))
                node.AppendChild(w._node)

                Dim s As String = o.GetType.FullName
                Dim attr As XmlAttribute = _doc.CreateAttribute("__TYPE__")
                attr.Value = s & ", " & Assembly.GetAssembly(o.GetType).GetName.Name
                w._node.Attributes.Append(attr)

                o.Serialise(w)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes the position of val within list, e.g. "2" when val is the third entry; Nothing writes
    ''' nothing.
    ''' </summary>
    Public Overrides Sub SerialiseIndex(Of T As IXmlSerialise)(name As String, list As Collection(Of T), ByRef val As T, v As Action(Of T))
        If val IsNot Nothing Then
            Dim attr As XmlAttribute = _doc.CreateAttribute(name)
            Dim i As Integer = list.IndexOf(val)
            TasAssert((i >= 0) Xor (val Is Nothing))
            ' When val is not in list, it is written in full under name & "__Back" and the index
            ' attribute holds -1.
            If i = -1 AndAlso val IsNot Nothing Then Serialise(name & "__Back", val)
            attr.Value = XmlConvert.ToString(i)
            _node.Attributes.Append(attr)
        End If
    End Sub

    ''' <summary>
    ''' Writes each referenced item as an empty element whose Index attribute gives its position in
    ''' list, not the item itself.
    ''' </summary>
    Public Overrides Sub SerialiseIndex(Of T As IXmlSerialise)(name As String, list As Collection(Of T), ByRef val As Collection(Of T))
        If val IsNot Nothing Then
            TasAssert(Right(name, 1) <> "s")        ' Singular name, let the code do the rest
            Dim node As XmlElement = _doc.CreateElement(name & "s")
            _node.AppendChild(node)
            For Each o As T In val
                Dim node2 As XmlElement = _doc.CreateElement(name)
                Dim attr As XmlAttribute = _doc.CreateAttribute("Index")
                node2.Attributes.Append(attr)
                node.AppendChild(node2)
                Dim i As Integer = list.IndexOf(o)
                TasAssert((i >= 0) Xor (val Is Nothing))
                attr.Value = XmlConvert.ToString(i)
            Next
        End If
    End Sub

    Public Overrides Sub SerialiseAndEvolveIfNeeded(Of O As IXmlSerialise, N As IXmlSerialise)(newkey As String, oldkey As String, ByRef Field As N)
        ' The writer ignores oldkey and O and always writes the field as a plain nested object
        ' under newkey, with no __TYPE__ attribute.
        Serialise(newkey, Field)
    End Sub
End Class
