' Stand-in for the host's TPD type library: the stand-in's own plain XML file format.
' Each object is an element named by its type, with <P n="property">value</P> for its settings,
' <Series n="k">hourly values</Series> for its results, then its owned objects, ducts/pipes and links.
Imports System.Globalization
Imports System.Reflection

Friend Module TPDXml

    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private Function IsSimple(t As Type) As Boolean
        Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Double) OrElse t Is GetType(Date) OrElse t Is GetType(Decimal)
    End Function

    Private Function Settable(t As Type) As IEnumerable(Of PropertyInfo)
        Return t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.GetIndexParameters().Length = 0)
    End Function

    Private Sub WriteProps(target As Object, prefix As String, el As XElement)
        For Each p In Settable(target.GetType())
            If IsSimple(p.PropertyType) AndAlso p.CanWrite Then
                Dim v = p.GetValue(target, Nothing)
                If v IsNot Nothing Then el.Add(New XElement("P", New XAttribute("n", prefix & p.Name), Convert.ToString(v, Inv)))
            ElseIf Not p.PropertyType.IsValueType AndAlso Not IsSimple(p.PropertyType) AndAlso p.PropertyType.Namespace = "TPD" AndAlso Not GetType(TPDComponentBase).IsAssignableFrom(p.PropertyType) Then
                Dim inner = p.GetValue(target, Nothing)
                If inner IsNot Nothing Then WriteProps(inner, prefix & p.Name & ".", el)
                WriteTables(inner, prefix & p.Name, el)
            End If
        Next
    End Sub

    ' Table modifiers of a value, and a table held as a property, as <Table n="property path">.
    Private Sub WriteTables(inner As Object, path As String, el As XElement)
        Dim table = TryCast(inner, ProfileDataModifierTable)
        If table IsNot Nothing Then el.Add(table.ToXml(path))
        Dim data = TryCast(inner, ProfileData)
        If data IsNot Nothing Then
            For Each m In data.Modifiers.OfType(Of ProfileDataModifierTable)()
                el.Add(m.ToXml(path))
            Next
        End If
    End Sub

    Private Sub ReadTable(target As Object, el As XElement)
        Dim inner As Object = target
        For Each part In CStr(el.Attribute("n")).Split("."c)
            Dim p = inner.GetType().GetProperty(part)
            If p Is Nothing Then Return
            inner = p.GetValue(inner, Nothing)
            If inner Is Nothing Then Return
        Next
        If TypeOf inner Is ProfileDataModifierTable Then
            CType(inner, ProfileDataModifierTable).FromXml(el)
        ElseIf TypeOf inner Is ProfileData Then
            CType(inner, ProfileData).AddModifierTable().FromXml(el)
        End If
    End Sub

    Private Sub ReadProp(target As Object, path As String, text As String)
        Dim dot = path.IndexOf("."c)
        Dim p = target.GetType().GetProperty(If(dot < 0, path, path.Substring(0, dot)))
        If p Is Nothing Then Return
        If dot >= 0 Then
            Dim inner = p.GetValue(target, Nothing)
            If inner IsNot Nothing Then ReadProp(inner, path.Substring(dot + 1), text)
        ElseIf p.CanWrite Then
            Dim value As Object = If(p.PropertyType.IsEnum, [Enum].Parse(p.PropertyType, text), Convert.ChangeType(text, p.PropertyType, Inv))
            p.SetValue(target, value, Nothing)
        End If
    End Sub

    Private Sub Number(c As TPDComponentBase, ByRef nextId As Integer)
        nextId += 1
        c.Id = nextId
        For Each child In c.Children.Concat(c.Connections)
            Number(child, nextId)
        Next
    End Sub

    Function Write(root As TPDComponentBase) As XDocument
        Dim nextId = 0
        Number(root, nextId)
        Return New XDocument(New XElement("TPD", ToElement(root)))
    End Function

    Private Function ToElement(c As TPDComponentBase) As XElement
        Dim el As New XElement(c.GetType().Name, New XAttribute("id", c.Id))
        Dim conn = TryCast(c, TPDConnectionBase)
        If conn IsNot Nothing Then
            el.Add(New XAttribute("from", conn.Upstream.Id), New XAttribute("to", conn.Downstream.Id))
        End If
        WriteProps(c, "", el)
        For Each s In c.Series
            el.Add(New XElement("Series", New XAttribute("n", s.Key), String.Join(" ", s.Value.Select(Function(v) v.ToString("R", Inv)))))
        Next
        For Each child In c.Children.Concat(c.Connections)
            el.Add(ToElement(child))
        Next
        For Each l In c.Links
            el.Add(New XElement("Link", New XAttribute("id", l.Id)))
        Next
        Return el
    End Function

    Function Read(doc As XDocument) As TPDComponentBase
        Dim byId As New Dictionary(Of Integer, TPDComponentBase)
        Dim pending As New List(Of KeyValuePair(Of XElement, TPDComponentBase))
        Dim root = FromElement(doc.Root.Elements().First(), Nothing, byId, pending)
        For Each pair In pending
            Dim el = pair.Key, c = pair.Value
            Dim conn = TryCast(c, TPDConnectionBase)
            If conn IsNot Nothing Then
                conn.Upstream = byId(CInt(el.Attribute("from")))
                conn.Downstream = byId(CInt(el.Attribute("to")))
            End If
            For Each l In el.Elements("Link")
                c.Links.Add(byId(CInt(l.Attribute("id"))))
            Next
        Next
        Return root
    End Function

    Private Function FromElement(el As XElement, owner As TPDComponentBase, byId As Dictionary(Of Integer, TPDComponentBase), pending As List(Of KeyValuePair(Of XElement, TPDComponentBase))) As TPDComponentBase
        Dim t = GetType(TPDComponentBase).Assembly.GetType("TPD." & el.Name.LocalName, True)
        Dim c = CType(Activator.CreateInstance(t), TPDComponentBase)
        c.Owner = owner
        byId(CInt(el.Attribute("id"))) = c
        pending.Add(New KeyValuePair(Of XElement, TPDComponentBase)(el, c))
        For Each child In el.Elements()
            Select Case child.Name.LocalName
                Case "P"
                    ReadProp(c, CStr(child.Attribute("n")), child.Value)
                Case "Series"
                    c.Series(CInt(child.Attribute("n"))) = child.Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(v) Single.Parse(v, Inv)).ToArray()
                Case "Link"
                Case "Table"
                    ReadTable(c, child)
                Case Else
                    Dim item = FromElement(child, c, byId, pending)
                    If TypeOf item Is TPDConnectionBase Then c.Connections.Add(item) Else c.Children.Add(item)
            End Select
        Next
        Return c
    End Function
End Module
