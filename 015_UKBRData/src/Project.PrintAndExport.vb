' Adds two Project members: a reflection-based dump of an object graph to indented text, and an
' export that copies a project file, reopens the copy without its runs, serialises it to XML and
' writes that XML into a zip over the copy. PrintAll recurses through fields whose types
' IsMyOwnType accepts, sharing one seen dictionary that maps each visited object to its path so
' repeats print as references. Export works on myProject after OpenProject and must serialise it
' before calling CloseProject.
Imports System.Reflection
Imports System.Text
Imports System.IO
Imports System.Resources
Imports System.Xml
Imports System.Collections.ObjectModel
Imports Ionic.Zip

Partial Class Project
    Implements TPDx.IXmlSerialise

    Private Structure AirPermPair
        Public AP As Double
        Public AIR As Double
    End Structure

    ''' <summary>
    ''' Writes one line per field from GetAllFields, indented two spaces per level. Nested objects
    ''' recurse at level+1, and list items at level+2. The seen dictionary is created only on a
    ''' top-level call that passes none.
    ''' </summary>
    Public Function PrintAll(ByRef o1 As Object, Optional level As Integer = 0, Optional path As String = "/", Optional seen As Dictionary(Of Object, String) = Nothing) As String

        If seen Is Nothing And level = 0 Then
            seen = New Dictionary(Of Object, String)()
        End If

        ' Recording o1 before walking its fields makes a cycle back to it print "(recursive path)"
        ' instead of recursing forever.
        seen(o1) = path

        Dim sb As New StringBuilder()

        Dim all As System.Collections.Generic.List(Of FieldInfo) = GetAllFields(o1)


        For Each p As FieldInfo In all

            sb.Append(New String(" "c, 2 * level))
            sb.Append(p.Name)
            sb.Append(" = ")

            Dim value As Object = p.GetValue(o1)

            ' A null String field prints as an empty value, and any other null prints "<null>".
            If (value Is Nothing) Then
                If (p.FieldType Is GetType(String)) Then
                    sb.AppendLine("")
                Else
                    sb.AppendLine("<null>")
                End If
            ElseIf p.FieldType.IsGenericType AndAlso TypeOf value Is IList Then

                ' Count and the indexer are late-bound, so only a generic value that is an IList
                ' is walked here; any other (a nullable number, a dictionary) prints as below. An
                ' empty collection prints "<coll 0>" with no items.
                Dim cnt As Integer = value.Count ' = 8760 Then value.GetType is list(of single)

                ' A list of 8760 items whose first item is a Single goes on one line via
                ' PrintList, not one line per item.
                If cnt = 8760 AndAlso TypeOf value(0) Is Single Then
                    sb.AppendFormat("<coll 8760 singles> = ") 'PrintAll called whenever we add a single to startup result array, so it doesnt need to be printed loads of times
                    sb.AppendLine(PrintList(value))
                Else
                    sb.AppendFormat("<coll {0}>{1}", cnt, Environment.NewLine)

                    For i As Integer = 0 To cnt - 1
                        Dim ki As Object = value(i)

                        sb.Append(New String(" "c, 2 * (level + 1)))
                        sb.Append(i)
                        sb.Append(" = ")

                        If ki Is Nothing Then
                            sb.AppendLine("<null>")
                            Continue For
                        End If
                        Dim kt As Type = ki.GetType

                        If seen.ContainsKey(ki) Then
                            sb.AppendLine(kt.Name & " (recursive " & seen(ki) & ")")
                            Continue For
                        End If

                        ' Item types that IsMyOwnType accepts are expanded, with a path such as
                        ' "/Field 3/". Other items print via ToString.
                        If IsMyOwnType(kt) Then
                            sb.AppendLine(kt.Name)
                            sb.Append(PrintAll(ki, (level + 2), path + p.Name + " " + i.ToString + "/", seen))
                        Else
                            sb.AppendLine(ki.ToString)
                        End If
                    Next
                End If
            Else
                ' Applies the same cycle check to plain fields as to list items.
                If seen.ContainsKey(value) Then
                    sb.AppendLine(value.GetType().Name & " (recursive " & seen(value) & ")")
                    Continue For
                End If

                If IsMyOwnType(p.FieldType) Then
                    sb.AppendLine(value.GetType.Name)

                    sb.Append(PrintAll(value, (level + 1), path + p.Name + "/", seen))
                Else
                    ' A ResourceManager prints only its type name.
                    If p.FieldType Is GetType(ResourceManager) Then
                        sb.AppendLine(value.GetType.Name)
                    Else
                        sb.AppendLine(value.ToString)
                    End If
                End If
            End If

        Next
        Return sb.ToString
    End Function

    Public Sub Export(filepath As String)
        ' The export target is the source path with "2013" appended, and File.Copy overwrites any
        ' existing file there.
        Dim exportPath As String = filepath & "2013"
        'copy file
        Call TPDx.Model.ForceClient(TPDx.tpdxEnums.LaunchClientType.VersionIndependant)
        File.Copy(filepath, exportPath, True)
        OpenProject(exportPath)






        ' Clears the current run and run list on the opened copy so no runs are serialised.
        myProject.CurrentRunField = Nothing
        myProject.RunsField.Clear()

        Try
            Dim xdoc As New XmlDocument
            xdoc.AppendChild(xdoc.CreateXmlDeclaration("1.0", "UTF-8", ""))

            Dim root As XmlElement = xdoc.CreateElement("UKBrData")

            Dim versionnode As XmlElement = xdoc.CreateElement("Version")
            versionnode.AppendChild(xdoc.CreateTextNode(CStr(5)))

            root.AppendChild(versionnode)
            xdoc.AppendChild(root)
            ' The wrapper's Project element is appended under root after Version, and Serialise
            ' writes into it.
            Dim xw As New TPDx.XmlWrapperWriter(xdoc, xdoc.CreateElement("Project"))

            root.AppendChild(xw._node)

            myProject.Serialise(xw)


            ' The project can be closed here because the whole XML document is already held in
            ' xdoc.
            CloseProject()

            'zip file


            Using zip1 As ZipFile = New ZipFile
                Using xmlStream As MemoryStream = New MemoryStream

                    xdoc.Save(xmlStream)


                    ' Rewinds the stream so the zip entry reads the XML from the start. Save runs
                    ' inside the Using block while the stream is still open, and it replaces the
                    ' copied file with the zip.
                    xmlStream.Seek(0, SeekOrigin.Begin)
                    zip1.AddEntry("database", xmlStream)
                    zip1.Save(exportPath)
                End Using
            End Using
        Catch ex As Exception
            ' Any failure in serialising or zipping is only shown in a message box, and the copied
            ' file is left as it was.
            MsgBox(String.Format("Error saving file: {0}", ex.Message))
        End Try

    End Sub
End Class
