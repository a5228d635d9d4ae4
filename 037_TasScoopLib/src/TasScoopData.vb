' Creates, opens, saves and closes a Karvonite object library file that holds one ScoopDocument,
' and exposes this to COM under the fixed IDs below. NewProject or Open must run first to build
' the ObjectSpace and set Document; Save and Close need that open ObjectSpace.
Imports MP.Karvonite
Imports System.Reflection

Imports System.Runtime.InteropServices


<ComClass(TasScoopData.ClassId, TasScoopData.InterfaceId, TasScoopData.EventsId)>
Public Class TasScoopData
    Const modelSource As String = "TasScoopLib4.kvtmodel"
    Const assemblyName As String = "TasScoopLib"

    Dim os As ObjectSpace

    Public Sub NewProject(strFilePath As String)

        os = New ObjectSpace(modelSource, assemblyName)
        ' Any existing file at this path is replaced.
        os.CreateObjectLibrary(strFilePath, ExistingFileAction.Overwrite)
        os.Open(strFilePath)
        Document = New ScoopDocument
        ' Storing the document lets Open find it later by type.
        os.Add(Document)


    End Sub


    Public Sub Open(strFilePath As String)
        os = New ObjectSpace(modelSource, assemblyName)

        'use Open to open the Karvonite project and work with the loaded objects.
        os.Open(strFilePath)

        'retrieve the "Document" object in the ObjectSpace
        Document = os.OfType(Of ScoopDocument).First

    End Sub


    Public Sub Save()
        os.Save()
    End Sub

    Public Sub Close()
        os.Close()
        ' Clearing os makes ObjectSpaceHasChanges report False once closed.
        os = Nothing
    End Sub

    Public Property Document() As ScoopDocument


    Public Function ObjectSpaceHasChanges() As Boolean
        Dim result As Boolean = False
        ' With no project open there is nothing to save, so the result stays False.
        If Not os Is Nothing Then
            If os.HasChanges Then
                result = True
            Else
                result = False
            End If
        End If
        Return result
    End Function

    Public Const ClassId As String = "420ff17f-8392-4cf6-bfa8-a27a08043bbd"
    Public Const InterfaceId As String = "61c27cd1-d247-4dfb-838e-9b1060be2a6b"
    Public Const EventsId As String = "d5ed6e83-ffdb-4d16-99cc-92f3aceef169"

End Class
