' Loads an object graph back out of an XmlDocument. Each overload looks up an attribute or child
' element of the current node by name. When it is present, the overload overwrites the ByRef
' argument; when it is absent, the argument is mostly left as it was. Nested objects are loaded by
' building a new reader over their child element and calling the object's own Serialise with it,
' so the recursion follows the object graph and shares one document and one delay-load list. Index
' references into lists that are still empty are queued on that shared list, and Finalise must run
' after loading to resolve them.
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Xml
<ComVisible(False)>
Public Class XmlWrapperReader
    Inherits XmlWrapper

    ''' <summary>
    ''' The element that names are resolved against. Each nested object gets its own reader over its
    ''' own child element rather than moving this one.
    ''' </summary>
    Public _node As XmlNode
    Public _doc As XmlDocument
    ''' <summary>
    ''' The same list object is handed to every child reader, so deferred index lookups made at any
    ''' depth all land here for Finalise.
    ''' </summary>
    Public _delayLoad As List(Of XmlWrapperDelayLoadBase)

    Sub New(ByVal d As XmlDocument, ByVal n As XmlNode, ByVal dl As List(Of XmlWrapperDelayLoadBase))
        _node = n
        _doc = d
        _delayLoad = dl
    End Sub

    Public Overrides ReadOnly Property Type As XmlWrapper.WRType
        Get
            ' Lets a Serialise method shared by loading and saving tell that it is loading.
            Return XmlWrapper.WRType.Read
        End Get
    End Property

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As String)
        Dim attr As XmlNode
        ' A missing attribute leaves val unchanged, so the caller's default value survives in
        ' files that lack this field.
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            val = attr.Value   ' load data from XML file
        End If
    End Sub

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Integer)
        Dim attr As XmlNode
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            ' XmlConvert parses culture-invariantly; text that is not an integer throws and aborts
            ' the load.
            val = XmlConvert.ToInt32(attr.Value)   ' load data from XML file
        End If
    End Sub

    Public Overrides Sub SerialiseEnum(Of T As Structure)(name As String, ByRef val As T)
        ' Only Integer-backed enums are allowed because the text is parsed as Int32. For example,
        ' "3" becomes the member whose value is 3, and Enum.ToObject also accepts values that
        ' match no member.
        TasAssert(GetType(T).IsEnum AndAlso [Enum].GetUnderlyingType(GetType(T)) Is GetType(Integer))
        Dim attr As XmlNode
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            val = CType([Enum].ToObject(GetType(T), XmlConvert.ToInt32(attr.Value)), T)
        End If
    End Sub

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Double)
        Dim attr As XmlNode
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            val = XmlConvert.ToDouble(attr.Value)   ' load data from XML file
        End If
    End Sub

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Single)
        Dim attr As XmlNode
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            val = XmlConvert.ToSingle(attr.Value)   ' load data from XML file
        End If
    End Sub

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Boolean)
        Dim attr As XmlNode
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            Try
                ' XmlConvert accepts "true", "false", "1" and "0". Text such as "True" fails there
                ' and is then accepted by Convert.ToBoolean, which ignores case.
                val = XmlConvert.ToBoolean(attr.Value)
            Catch
                val = Convert.ToBoolean(attr.Value)
            End Try
        End If
    End Sub

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As DateTime)
        Dim attr As XmlNode
        Dim tmp As Long
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            Try
                ' The value is first read as the Int64 form produced by DateTime.ToBinary. If that
                ' parse fails, CDate reads it as date text under the current culture.
                tmp = XmlConvert.ToInt64(attr.Value)
                val = DateTime.FromBinary(tmp)
            Catch ex As Exception
                val = CDate(attr.Value)
            End Try
        End If
    End Sub
    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Collection(Of String))
        Dim ch As XmlNode
        Dim node As XmlNode
        ' Collections sit under a wrapper element named with an extra "s", for example "Tag"
        ' becomes "Tags", with one child per entry. If the wrapper exists, val must already exist,
        ' because entries are appended to it and it is never cleared or created here.
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ch = node.FirstChild
            While ch IsNot Nothing
                ' An empty entry element has no FirstChild and stands for an empty string.
                val.Add(If(ch.FirstChild Is Nothing, "", ch.FirstChild.Value))
                ch = ch.NextSibling
            End While
        End If
    End Sub

    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Collection(Of Integer))
        Dim ch As XmlNode
        Dim node As XmlNode
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ch = node.FirstChild
            While ch IsNot Nothing
                ' Unlike the string version, an empty entry element has no FirstChild here and
                ' throws NullReferenceException.
                val.Add(XmlConvert.ToInt32(ch.FirstChild.Value))
                ch = ch.NextSibling
            End While
        End If
    End Sub

    'Equivalent To Single Serialise As String
    Public Overrides Sub Serialise(ByVal name As String, ByRef val As Collection(Of Double))
        Dim ch As XmlNode
        Dim node As XmlNode
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ch = node.FirstChild
            While ch IsNot Nothing
                val.Add(XmlConvert.ToDouble(ch.FirstChild.Value))
                ch = ch.NextSibling
            End While
        End If
    End Sub

    Public Overrides Sub Serialise(name As String, ByRef val As List(Of Single))
        Dim ch, node As XmlNode
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            ' A second stored form is read when there is no wrapper: one element named name
            ' holding all values as a single space-separated text node.
            node = _node.SelectSingleNode(name)
            If node Is Nothing Then
                TasAssert(val Is Nothing)
            Else
                Dim s = node.FirstChild.Value
                Dim f = 0
                Dim pos = s.IndexOf(" ")
                While pos <> -1
                    Dim x = s.Substring(f, pos - f)
                    val.Add(XmlConvert.ToSingle(x))
                    f = pos + 1
                    pos = s.IndexOf(" ", f)
                End While
                val.Add(XmlConvert.ToSingle(s.Substring(f)))
                ' Only this packed form is checked for count; it must yield exactly 8760 values.
                TasAssert(val.Count = 8760)
            End If
        Else
            ch = node.FirstChild
            While ch IsNot Nothing
                val.Add(XmlConvert.ToSingle(ch.FirstChild.Value))
                ch = ch.NextSibling
            End While
        End If
    End Sub

    ''' <summary>
    ''' Loads one nested object from the child element called name. An existing val is loaded in
    ''' place. Otherwise a new T is built with the constructor matching newargs, or the
    ''' parameterless one when newargs is empty.
    ''' </summary>
    Public Overrides Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As T, ParamArray newargs As Object())
        Dim node As XmlNode
        node = _node.SelectSingleNode(name)
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            If val Is Nothing Then
                ' CreateInstance picks the public constructor whose parameters match the runtime
                ' types of newargs. An empty array selects the parameterless constructor.
                val = CType(Activator.CreateInstance(GetType(T), newargs), T)
            End If
            ' The object reads its own fields through a reader scoped to its child element.
            val.Serialise(New XmlWrapperReader(_doc, node, _delayLoad))
        End If
    End Sub

    ''' <summary>
    '''      any entries already in val are removed before loading from the file.
    '''      if val is Nothing, a new collection is created when the file holds entries.
    ''' </summary>
    Public Overrides Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As Collection(Of T), ParamArray newargs As Object())
        Dim node As XmlNode
        Dim ch As XmlNode
        ' Clearing happens before the lookup, so an existing collection ends up empty when the
        ' file has no wrapper. Unlike the List overload, no assertion fires in that case.
        If val IsNot Nothing Then
            val.Clear()
        End If
        node = _node.SelectSingleNode(name & "s")
        If node IsNot Nothing Then
            ch = node.FirstChild
            If val Is Nothing Then
                val = New Collection(Of T)
            End If
            While ch IsNot Nothing
                Dim tmp = CType(Activator.CreateInstance(GetType(T), newargs), T)
                ' Each item is added before its own load runs, so positions in val follow document
                ' order.
                val.Add(tmp)
                tmp.Serialise(New XmlWrapperReader(_doc, ch, _delayLoad))
                ch = ch.NextSibling
            End While
        End If
    End Sub

    ''' <summary>
    '''      any entries already in val are removed before loading from the file.
    '''      if val is Nothing, a new list is created when the file holds entries.
    ''' </summary>
    Public Overrides Sub Serialise(Of T As IXmlSerialise)(name As String, ByRef val As List(Of T), ParamArray newargs As Object())
        Dim node As XmlNode
        Dim ch As XmlNode
        If val IsNot Nothing Then
            val.Clear()
        End If
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ch = node.FirstChild
            If val Is Nothing Then
                val = New List(Of T)
            End If
            While ch IsNot Nothing
                Dim tmp = CType(Activator.CreateInstance(GetType(T), newargs), T)
                val.Add(tmp)
                tmp.Serialise(New XmlWrapperReader(_doc, ch, _delayLoad))
                ch = ch.NextSibling
            End While
        End If
    End Sub
    Public Overrides Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As T, ParamArray newargs As Object())
        Dim node As XmlNode
        Dim a As XmlNode
        node = _node.SelectSingleNode(name)
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            a = node.Attributes.GetNamedItem("__TYPE__")
            TasAssert(a IsNot Nothing)
            ' An existing val must be exactly the recorded type, written as full type name, ", "
            ' and the assembly's simple name, for example "Ns.Widget, Lib".
            TasAssert(val Is Nothing OrElse val.GetType.FullName & ", " & Assembly.GetAssembly(val.GetType).GetName.Name = a.Value)
            If val Is Nothing Then
                ' Type.GetType resolves that assembly-qualified string and returns Nothing when it
                ' cannot resolve it.
                Dim typ = System.Type.GetType(a.Value)
                TasAssert(typ IsNot Nothing)
                ' Types not assignable to T are rejected before any instance is built, so the
                ' attribute can only select T or a subtype of T.
                CheckLoadableType(Of T)(typ)
                val = CType(Activator.CreateInstance(typ, newargs), T)
                TasAssert(val IsNot Nothing)
            End If
            val.Serialise(New XmlWrapperReader(_doc, node, _delayLoad))
        End If
    End Sub

    Public Overrides Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As Collection(Of T), ParamArray newargs As Object())
        Dim node As XmlNode
        Dim ch As XmlElement
        If val IsNot Nothing Then
            val.Clear()
        End If
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ' DirectCast to XmlElement throws InvalidCastException if the first child is not an
            ' element, for example a comment.
            ch = DirectCast(node.FirstChild, XmlElement)
            If val Is Nothing Then
                val = New Collection(Of T)
            End If
            While ch IsNot Nothing
                Dim typestring = ch.GetAttribute("__TYPE__")
                ' GetAttribute returns an empty string rather than Nothing when the attribute is
                ' absent, so the empty-string test is what detects a missing type name.
                TasAssert(typestring IsNot Nothing AndAlso typestring <> "")
                Dim typ = System.Type.GetType(typestring)
                TasAssert(typ IsNot Nothing)
                CheckLoadableType(Of T)(typ)
                Dim tmp = CType(Activator.CreateInstance(typ, newargs), T)
                TasAssert(tmp IsNot Nothing)
                val.Add(tmp)
                tmp.Serialise(New XmlWrapperReader(_doc, ch, _delayLoad))
                ch = DirectCast(ch.NextSibling, XmlElement)
            End While
        End If
    End Sub

    Public Overrides Sub SerialiseGeneric(Of T As IXmlSerialise)(name As String, ByRef val As List(Of T), ParamArray newargs As Object())
        Dim node As XmlNode
        Dim ch As XmlElement
        If val IsNot Nothing Then
            val.Clear()
        End If
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ch = DirectCast(node.FirstChild, XmlElement)
            If val Is Nothing Then
                val = New List(Of T)
            End If
            While ch IsNot Nothing
                Dim typestring = ch.GetAttribute("__TYPE__")

                TasAssert(typestring IsNot Nothing AndAlso typestring <> "")
                Dim typ = System.Type.GetType(typestring)
                TasAssert(typ IsNot Nothing)
                CheckLoadableType(Of T)(typ)
                Dim tmp = CType(Activator.CreateInstance(typ, newargs), T)
                TasAssert(tmp IsNot Nothing)
                val.Add(tmp)
                tmp.Serialise(New XmlWrapperReader(_doc, ch, _delayLoad))
                ch = DirectCast(ch.NextSibling, XmlElement)
            End While
        End If
    End Sub

    Public Overrides Sub SerialiseIndex(Of T As IXmlSerialise)(name As String, list As Collection(Of T), ByRef val As T, g As Action(Of T))
        Dim attr As XmlNode
        attr = _node.Attributes.GetNamedItem(name)
        If attr IsNot Nothing Then
            Dim p = XmlConvert.ToInt32(attr.Value)
            ' -1 means no reference. A standalone copy may sit under name plus "__Back"; any
            ' failure while loading it leaves val as Nothing.
            If p = -1 Then
                TasAssert(val Is Nothing)
                If _node.SelectSingleNode(name & "__Back") IsNot Nothing Then
                    Try
                        ' This resolves to the Serialise(Of T) overload with no newargs, so T
                        ' needs a parameterless constructor.
                        Serialise(name & "__Back", val)
                    Catch
                        val = Nothing
                    End Try
                End If
            Else
                ' An empty list means the target list has not been loaded yet. The position, the
                ' list and the setter g are queued for Finalise, and val stays untouched for now.
                If list.Count = 0 Then
                    Dim pos = XmlConvert.ToInt32(attr.Value)
                    Dim nval = New XmlWrapperDelayLoad(Of T)
                    nval.index = pos
                    nval.list = list
                    nval.g = g
                    _delayLoad.Add(nval)
                Else
                    Dim pos = XmlConvert.ToInt32(attr.Value)
                    ' The position must index the list; for example, Count 4 accepts 0 to 3.
                    TasAssert(pos >= 0 And pos < list.Count)
                    val = list(pos)
                End If
            End If
        End If
    End Sub
    Public Overrides Sub SerialiseIndex(Of T As IXmlSerialise)(name As String, list As Collection(Of T), ByRef val As Collection(Of T))
        Dim node As XmlNode
        ' The caller must pass an existing, empty collection; entries are appended in document
        ' order.
        TasAssert(val.Count = 0)
        node = _node.SelectSingleNode(name & "s")
        If node Is Nothing Then
            TasAssert(val.Count = 0)
        Else
            If list.Count = 0 Then
                Dim ch = node.FirstChild
                While ch IsNot Nothing
                    ' Every entry needs an Index attribute; a missing one yields Nothing, and
                    ' reading its Value throws.
                    Dim pos = XmlConvert.ToInt32(ch.Attributes("Index").Value)
                    ' One deferred record is made per entry, holding its position, the source list
                    ' and the target collection.
                    Dim nval As New XmlWrapperDelayLoadList(Of T)
                    nval.index = pos
                    nval.list = list
                    nval.val = val
                    _delayLoad.Add(nval)
                    ch = ch.NextSibling
                End While
            Else
                Dim ch = node.FirstChild
                While ch IsNot Nothing
                    Dim pos = XmlConvert.ToInt32(ch.Attributes("Index").Value)
                    TasAssert(pos >= 0 And pos < list.Count)
                    val.Add(list(pos))
                    ch = ch.NextSibling
                End While
            End If
        End If
    End Sub
    ''' <summary>
    ''' The old key is tried first. If that data is found, N is built by passing the old O object to
    ''' N's constructor, so N needs a constructor that accepts an O. Otherwise the new key is loaded
    ''' as usual.
    ''' </summary>
    Public Overrides Sub SerialiseAndEvolveIfNeeded(Of O As IXmlSerialise, N As IXmlSerialise)(newkey As String, oldkey As String, ByRef Field As N)
        ' Because ovar starts as Nothing, Serialise creates an O only when an element named oldkey
        ' exists.
        Dim ovar As O = Nothing
        Serialise(oldkey, ovar)
        If ovar IsNot Nothing Then
            Field = CType(Activator.CreateInstance(GetType(N), ovar), N)
        Else
            Serialise(newkey, Field)
        End If
    End Sub

    Private Shared Sub CheckLoadableType(Of T)(typ As System.Type)
        ' A Nothing type passes silently here; every caller asserts it is not Nothing beforehand.
        If typ IsNot Nothing AndAlso Not GetType(T).IsAssignableFrom(typ) Then
            Throw New InvalidCastException(String.Format("Type '{0}' is not a '{1}'.", typ.FullName, GetType(T).FullName))
        End If
    End Sub

    ''' <summary>
    ''' Each queued entry's DoIt runs once per call, since AddRange materialises the query. Entries
    ''' returning True are dropped, and those returning False are kept for a later call. Finalise
    ''' should run only after every referenced list is loaded.
    ''' </summary>
    Sub Finalise()
        Dim newlist = New List(Of XmlWrapperDelayLoadBase)
        newlist.AddRange((From x In _delayLoad Where Not x.DoIt()))
        ' The field is replaced by a new list, so child readers created earlier still hold the old
        ' list object.
        _delayLoad = newlist
    End Sub
End Class
