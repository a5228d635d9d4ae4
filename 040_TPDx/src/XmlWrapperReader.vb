''' <summary>
''' Loads an object graph from XML through the same ByRef Serialise overloads the writer implements,
''' so one IXmlSerialise.Serialise routine can both save and load; here each call assigns into the
''' caller's variable from an attribute or child element of _node. Nested objects and list items are
''' read by a new reader on their own element that shares _doc and the same _delayLoad list. Index
''' references whose target list is still empty are queued on that list, and Finalise drains it once
''' the whole tree is read. Attributes and elements that are absent leave the caller's value as it
''' was.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Public Class XmlWrapperReader
    Inherits XmlWrapper

    Public _node As System.Xml.XmlNode
    Public _doc As System.Xml.XmlDocument
    ''' <summary>
    ''' Every nested reader created below is given this same list, so all deferred index lookups
    ''' from one load collect in one place for Finalise.
    ''' </summary>
    Public _delayLoad As Generic.List(Of XmlWrapperDelayLoadBase)

    Sub New(ByVal d As System.Xml.XmlDocument, ByVal n As System.Xml.XmlNode, ByVal dl As Generic.List(Of XmlWrapperDelayLoadBase))
        _node = n
        _doc = d
        _delayLoad = dl
    End Sub

    Overrides ReadOnly Property Type() As XmlWrapper.WRType
        Get
            Return XmlWrapper.WRType.Read
        End Get
    End Property

    ''' <summary>
    ''' Scalars are attributes named by the field. When the attribute is absent the ByRef value is
    ''' not touched, so the caller's default survives data that lacks the field.
    ''' </summary>
    Overrides Sub Serialise(ByVal name As String, ByRef val As String)
        Dim attr As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        'new format - fix for old format
        If Not attr Is Nothing Then
            val = attr.Value
        End If
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As Integer)
        Dim attr As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        'new format - fix for old format
        If Not attr Is Nothing Then
            ' XmlConvert parses the culture-invariant text the writer produced and throws
            ' FormatException on text that is not an integer.
            val = System.Xml.XmlConvert.ToInt32(attr.Value)
        End If
    End Sub

    Overrides Sub SerialiseEnum(Of T)(ByVal name As String, ByRef val As T)
        TasAssert(GetType(T).IsEnum AndAlso System.Enum.GetUnderlyingType(GetType(T)) Is GetType(System.Int32))
        Dim attr As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        'new format - fix for old format
        If Not attr Is Nothing Then
            ' Enum.ToObject does not check that the number is a defined member. For example, 33
            ' read as hvacTypeCooling gives Wlhp, and 99 would still load as an unnamed value.
            val = CType(System.Enum.ToObject(GetType(T), System.Xml.XmlConvert.ToInt32(attr.Value)), T)
        End If
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As Double)
        Dim attr As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        'new format - fix for old format
        If Not attr Is Nothing Then val = System.Xml.XmlConvert.ToDouble(attr.Value)
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As Single)
        Dim attr As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        'new format - fix for old format
        If Not attr Is Nothing Then val = System.Xml.XmlConvert.ToSingle(attr.Value)
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As Boolean)
        Dim attr As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        'new format - fix for old format
        If Not attr Is Nothing Then
            val = System.Xml.XmlConvert.ToBoolean(attr.Value)
        End If
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As DateTime)
        Dim xmlDateTime As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        If Not xmlDateTime Is Nothing Then
            ' Any exception inside, overflow included, falls back to CDate, which parses date text
            ' using the current culture and throws InvalidCastException if that also fails.
            Try
                ' The current format is the Int64 from DateTime.ToBinary, which also carries the
                ' Kind.
                Dim binaryDateTime As Long = System.Xml.XmlConvert.ToInt64(xmlDateTime.Value)
                val = DateTime.FromBinary(binaryDateTime)
            Catch ex As Exception
                ' Seriously old file format - try to parse old COleDateTime value
                val = CDate(xmlDateTime.Value)
            End Try
        End If
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of String))
        ' Lists live under a container named name plus s. For example, name Tag reads
        ' <Tags><Tag>a</Tag><Tag></Tag></Tags> as a and an empty string.
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        'build list
        If node Is Nothing Then
            ' An absent container is expected only when the caller has no collection. Otherwise
            ' items are appended to val, which must already exist and is not cleared first.
            TasAssert(val Is Nothing)
        Else
            Dim valueNode As System.Xml.XmlNode
            valueNode = node.FirstChild
            Do Until valueNode Is Nothing
                ' An item element with no text child yields an empty string, which is how an empty
                ' string from the writer comes back.
                val.Add(If(valueNode.FirstChild Is Nothing, "", valueNode.FirstChild.Value))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of Integer))
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        'build list
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            Dim valueNode As System.Xml.XmlNode = node.FirstChild
            Do Until valueNode Is Nothing
                ' Unlike the string list, each item here must contain text, because FirstChild is
                ' dereferenced directly.
                val.Add(System.Xml.XmlConvert.ToInt32(valueNode.FirstChild.Value))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub

    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of Double))
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        'build list
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            Dim valueNode As System.Xml.XmlNode = node.FirstChild
            Do Until valueNode Is Nothing
                val.Add(System.Xml.XmlConvert.ToDouble(valueNode.FirstChild.Value))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Accepts two layouts: the container of item elements the writer produces, or a single element
    ''' named exactly name whose text holds the values separated by single spaces.
    ''' </summary>
    Overrides Sub Serialise(ByVal name As String, ByRef val As System.Collections.Generic.List(Of Single))
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")
        Dim valueNode As System.Xml.XmlNode
        Dim str As String

        'build list
        If node Is Nothing Then
            'try string fromat
            node = _node.SelectSingleNode(name)
            'try errors
            If node Is Nothing Then
                TasAssert(val Is Nothing)
                Exit Sub
            End If
            Dim indexS As Integer
            'process string
            str = node.FirstChild.Value
            indexS = 0
            ' Splits by hand. For 1 2.5 3, the pieces 1 and 2.5 are cut at indexE 1 and 5, the
            ' loop ends at -1, and the remaining 3 is added after the loop.
            Dim indexE As Integer = str.IndexOf(" ")
            Do While indexE <> -1
                ' Doubled, leading or trailing spaces produce an empty piece, which ToSingle
                ' rejects with FormatException.
                Dim substr As String = str.Substring(indexS, indexE - indexS)
                val.Add(System.Xml.XmlConvert.ToSingle(substr))
                indexS = indexE + 1
                indexE = str.IndexOf(" ", indexS)
            Loop
            val.Add(System.Xml.XmlConvert.ToSingle(str.Substring(indexS)))
            TasAssert(val.Count = 8760)
        Else
            'normal loading
            valueNode = node.FirstChild
            Do Until valueNode Is Nothing
                val.Add(System.Xml.XmlConvert.ToSingle(valueNode.FirstChild.Value))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Reads a nested object from the child element called name. An existing instance is filled in
    ''' place, so fields absent from the XML keep their current values; Nothing is replaced by a
    ''' fresh New T.
    ''' </summary>
    Overrides Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As T)
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name)
        If node Is Nothing Then
            TasAssert(val Is Nothing)
            Exit Sub
        End If

        If val Is Nothing Then
            val = New T
        End If

        val.Serialise(New XmlWrapperReader(_doc, node, _delayLoad))
    End Sub

    ''' <summary>
    ''' Items already in val are dropped first. An absent container then leaves val empty, or
    ''' Nothing if none was passed, with no check.
    ''' </summary>
    Overrides Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of T))
        'delete existing items
        If Not val Is Nothing Then
            val.Clear()
        End If

        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        If Not node Is Nothing Then
            Dim valueNode As System.Xml.XmlNode = node.FirstChild

            'make sure a list exists ... call add new if necessary
            If val Is Nothing Then
                val = New System.Collections.ObjectModel.Collection(Of T)
            End If

            Do Until valueNode Is Nothing
                'create new node
                Dim newNode As New T
                ' Each item joins the collection before its own fields are read, so the collection
                ' already counts it while it loads.
                val.Add(newNode)
                newNode.Serialise(New XmlWrapperReader(_doc, valueNode, _delayLoad))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Same as the Collection overload, except that an absent container is checked against val
    ''' being Nothing; by then any passed list has already been emptied.
    ''' </summary>
    Overrides Sub Serialise(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.Generic.List(Of T))
        'delete existing items
        If Not val Is Nothing Then
            val.Clear()
        End If

        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        'build list
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            Dim valueNode As System.Xml.XmlNode = node.FirstChild

            'make sure a list exists ... call add new if necessary
            If val Is Nothing Then
                val = New System.Collections.Generic.List(Of T)
            End If

            Do Until valueNode Is Nothing
                'create new node
                Dim newNode As New T
                val.Add(newNode)
                newNode.Serialise(New XmlWrapperReader(_doc, valueNode, _delayLoad))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Polymorphic form of the object overload. The child element carries a __TYPE__ attribute with
    ''' the full type name, so a subclass of T is rebuilt as that subclass.
    ''' </summary>
    Overrides Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As T)
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name)
        If node Is Nothing Then
            TasAssert(val Is Nothing)
            Exit Sub
        End If

        Dim typeid As System.Xml.XmlNode = node.Attributes.GetNamedItem("__TYPE__")
        ' An instance passed in must already be exactly the stored type; it is then filled in
        ' place rather than replaced.
        TasAssert(val Is Nothing OrElse val.GetType().FullName = typeid.Value)
        TasAssert(Not typeid Is Nothing)
        If val Is Nothing Then
            'create type, serialise
            Dim classtype As System.Type = System.Type.GetType(typeid.Value)
            TasAssert(Not classtype Is Nothing)
            If classtype Is Nothing OrElse Not GetType(T).IsAssignableFrom(classtype) Then
                Throw New InvalidCastException("Type '" & typeid.Value & "' is not a " & GetType(T).FullName)
            End If
            ' GetConstructor with EmptyTypes finds only a public parameterless instance
            ' constructor; a type without one gives Nothing here.
            Dim constructor As System.Reflection.ConstructorInfo = classtype.GetConstructor(System.Type.EmptyTypes)
            TasAssert(Not constructor Is Nothing)
            val = CType(constructor.Invoke(System.Type.EmptyTypes), T)
        End If

        val.Serialise(New XmlWrapperReader(_doc, node, _delayLoad))
    End Sub

    ''' <summary>
    ''' Each item element carries its own __TYPE__, so one collection may mix subclasses of T.
    ''' Resolution and construction follow the single-object overload.
    ''' </summary>
    Overrides Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.ObjectModel.Collection(Of T))
        'delete existing items
        If Not val Is Nothing Then
            val.Clear()
        End If

        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        'build list
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            ' Children are taken as XmlElement, so every child of the container must be an
            ' element. GetAttribute returns an empty string when __TYPE__ is absent, which the
            ' check below catches.
            Dim valueNode As System.Xml.XmlElement = node.FirstChild

            'make sure a list exists ... call add new if necessary
            If val Is Nothing Then
                val = New System.Collections.ObjectModel.Collection(Of T)
            End If

            Do Until valueNode Is Nothing
                Dim ty As String = valueNode.GetAttribute("__TYPE__")
                TasAssert(Not ty Is Nothing AndAlso ty <> "")

                'create type, serialise
                Dim classtype As System.Type = System.Type.GetType(ty)
                TasAssert(Not classtype Is Nothing)
                If classtype Is Nothing OrElse Not GetType(T).IsAssignableFrom(classtype) Then
                    Throw New InvalidCastException("Type '" & ty & "' is not a " & GetType(T).FullName)
                End If
                Dim constructor As System.Reflection.ConstructorInfo = classtype.GetConstructor(System.Type.EmptyTypes)
                TasAssert(Not constructor Is Nothing)
                Dim newnode As T = CType(constructor.Invoke(System.Type.EmptyTypes), T)

                val.Add(newnode)
                newnode.Serialise(New XmlWrapperReader(_doc, valueNode, _delayLoad))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub

    Overrides Sub SerialiseGeneric(Of T As {New, IXmlSerialise})(ByVal name As String, ByRef val As System.Collections.Generic.List(Of T))
        'delete existing items
        If Not val Is Nothing Then
            val.Clear()
        End If

        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")

        'build list
        If node Is Nothing Then
            TasAssert(val Is Nothing)
        Else
            Dim valueNode As System.Xml.XmlElement = node.FirstChild

            'make sure a list exists ... call add new if necessary
            If val Is Nothing Then
                val = New System.Collections.Generic.List(Of T)
            End If

            Do Until valueNode Is Nothing
                Dim ty As String = valueNode.GetAttribute("__TYPE__")
                TasAssert(Not ty Is Nothing AndAlso ty <> "")

                'create type, serialise
                Dim classtype As System.Type = System.Type.GetType(ty)
                TasAssert(Not classtype Is Nothing)
                If classtype Is Nothing OrElse Not GetType(T).IsAssignableFrom(classtype) Then
                    Throw New InvalidCastException("Type '" & ty & "' is not a " & GetType(T).FullName)
                End If
                Dim constructor As System.Reflection.ConstructorInfo = classtype.GetConstructor(System.Type.EmptyTypes)
                TasAssert(Not constructor Is Nothing)
                Dim newnode As T = CType(constructor.Invoke(System.Type.EmptyTypes), T)

                val.Add(newnode)
                newnode.Serialise(New XmlWrapperReader(_doc, valueNode, _delayLoad))
                valueNode = valueNode.NextSibling
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Reads a reference stored as an integer position in list, where -1 means Nothing. When list
    ''' already has items, val is taken from it directly; when list is empty, the lookup is queued
    ''' on _delayLoad with index, list and g, and val is left as is.
    ''' </summary>
    Overrides Sub SerialiseIndex(Of T As {New, IXmlSerialise})(ByVal name As String, ByVal list As System.Collections.ObjectModel.Collection(Of T), ByRef val As T, ByVal g As Action(Of T))
        Dim node As System.Xml.XmlNode = _node.Attributes.GetNamedItem(name)
        If node Is Nothing Then
            TasAssert(val Is Nothing)
            Exit Sub
        End If
        Dim index As Integer = System.Xml.XmlConvert.ToInt32(node.Value)
        If index = -1 Then
            TasAssert(val Is Nothing)
            'reverse link, not delay list loaded object
            Dim back_node As System.Xml.XmlNode = _node.SelectSingleNode(name + "__Back")
            TasAssert(back_node Is Nothing)
            ' If a child element named name__Back is present anyway, it is read as a nested object
            ' through the object overload.
            If Not back_node Is Nothing Then
                Serialise(Of T)(name + "__Back", val)
            End If
        ElseIf list.Count = 0 Then
            Dim load As New XmlWrapperDelayLoad(Of T)
            index = System.Xml.XmlConvert.ToInt32(node.Value)
            load.index = index
            load.list = list
            load.g = g
            _delayLoad.Add(load)
        Else
            'already loaded ... so just set index from list
            index = System.Xml.XmlConvert.ToInt32(node.Value)
            TasAssert(index >= 0 And index < list.Count)
            ' For an attribute of 2 and a list of five items, val becomes the third item.
            val = list.Item(index)
        End If
    End Sub

    ''' <summary>
    ''' Each child of the name-plus-s container holds an Index attribute. Items are added to val in
    ''' element order, or one record per child is queued when list is still empty.
    ''' </summary>
    Overrides Sub SerialiseIndex(Of T As {New, IXmlSerialise})(ByVal name As String, ByVal list As System.Collections.ObjectModel.Collection(Of T), ByRef val As System.Collections.ObjectModel.Collection(Of T))
        TasAssert(val.Count = 0)
        Dim node As System.Xml.XmlNode = _node.SelectSingleNode(name + "s")
        If node Is Nothing Then
            TasAssert(val.Count = 0)
        Else
            Dim n2 As System.Xml.XmlNode

            If list.Count = 0 Then
                n2 = node.FirstChild
                Do While Not n2 Is Nothing
                    Dim index As Integer = System.Xml.XmlConvert.ToInt32(n2.Attributes("Index").Value)
                    Dim load As New XmlWrapperDelayLoadList(Of T)
                    load.index = index
                    load.list = list
                    load.val = val
                    _delayLoad.Add(load)
                    n2 = n2.NextSibling
                Loop
            Else
                n2 = node.FirstChild
                Do While Not n2 Is Nothing
                    Dim index As Integer = System.Xml.XmlConvert.ToInt32(n2.Attributes("Index").Value)
                    TasAssert(index >= 0 And index < list.Count)
                    ' With list A, B, C and indexes 2 then 0, val becomes C, A.
                    val.Add(list.Item(index))
                    n2 = n2.NextSibling
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Run this after the whole tree is read, so every list that was queued against has been
    ''' filled. Each pass calls DoIt on every pending record and keeps the ones returning False for
    ''' the next pass, so the loop ends only when none remain.
    ''' </summary>
    Overloads Sub Finalise()
        'finish up
        Do While _delayLoad.Count > 0
            Dim dl2 As New Generic.List(Of XmlWrapperDelayLoadBase)
            For Each d As XmlWrapperDelayLoadBase In _delayLoad
                If Not d.DoIt Then
                    dl2.Add(d)
                End If
            Next
            _delayLoad = dl2
        Loop
    End Sub

End Class
