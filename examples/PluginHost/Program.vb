' The host's part for the plug-ins:
'   PluginHost <PluginAssembly.dll> <Namespace.ClassName> <document> [RunMethodName [SetPointer arguments after the document ...]]
' opens the stand-in document (chosen by its extension), creates the plug-in class, calls its SetPointer(doc[, path])
' and then its run method (the first public Run* method when none is named), passing the path where the method takes one;
' afterwards it saves the document, as the host keeps the plug-in's changes.
Imports System.Reflection

Module Program

    <STAThread>
    Function Main(args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: PluginHost <PluginAssembly.dll> <Namespace.ClassName> <document> [RunMethodName [SetPointer arguments after the document ...]]")
            Return 2
        End If
        Dim docPath As String = IO.Path.GetFullPath(args(2))
        Dim doc As Object = OpenDocument(docPath)
        If doc Is Nothing Then
            Console.Error.WriteLine("cannot open " & docPath)
            Return 1
        End If

        Dim pluginType As Type = Assembly.LoadFrom(IO.Path.GetFullPath(args(0))).GetType(args(1), True, True)
        Dim plugin As Object = Activator.CreateInstance(pluginType)
        Invoke(plugin, pluginType.GetMethod("SetPointer"), doc, docPath, args.Skip(4).ToArray())
        Dim run As MethodInfo = If(args.Length > 3, pluginType.GetMethod(args(3)),
            pluginType.GetMethods().First(Function(m) m.Name.StartsWith("Run")))
        Invoke(plugin, run, doc, docPath)
        ' the host keeps what the plug-in changed in its open document
        CallByName(doc, "save", CallType.Method)
        Return 0
    End Function

    ' Each document kind the plug-ins take: add a Case for another stand-in (.t3d, ...).
    Function OpenDocument(path As String) As Object
        Select Case IO.Path.GetExtension(path).ToLowerInvariant()
            Case ".tbd"
                Dim tbdDoc As New TBD.TBDDocument()
                If tbdDoc.open(path) Then Return tbdDoc
            Case ".tpd"
                Dim tpdDoc As New TPD.TPDDocClass()
                If tpdDoc.Open(path) Then Return tpdDoc
        End Select
        Return Nothing
    End Function

    ' Passes the document to a parameter of a document type, the path to a String parameter and, to a parameter
    ' of a component type, the document's first component of that type (a plant room's ground source ...);
    ' extra command-line arguments go, in order, to the parameters after the document (then their defaults).
    Sub Invoke(target As Object, method As MethodInfo, doc As Object, path As String, Optional extras As String() = Nothing)
        Dim values = method.GetParameters().Select(Function(p, i) If(extras Is Nothing OrElse extras.Length = 0 OrElse i = 0,
            If(p.ParameterType Is GetType(String), CObj(path),
                If(p.ParameterType.IsInstanceOfType(doc), doc, FindComponent(doc, p.ParameterType))),
            If(i <= extras.Length, Convert.ChangeType(extras(i - 1), p.ParameterType, Globalization.CultureInfo.InvariantCulture), p.DefaultValue))).ToArray()
        method.Invoke(target, values)
    End Sub

    Function FindComponent(doc As Object, componentType As Type) As Object
        Dim tpdDoc = TryCast(doc, TPD.TPDDoc)
        If tpdDoc Is Nothing Then Return Nothing
        For i = 1 To tpdDoc.EnergyCentre.GetPlantRoomCount()
            Dim room = tpdDoc.EnergyCentre.GetPlantRoom(i)
            For j = 1 To room.GetComponentCount()
                If componentType.IsInstanceOfType(room.GetComponent(j)) Then Return room.GetComponent(j)
            Next
        Next
        Return Nothing
    End Function
End Module
