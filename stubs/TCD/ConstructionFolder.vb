' Stand-in for the host's TCD type library (constructions database): a folder of constructions and child folders, both numbered from 1.
<DataContract(IsReference:=True)>
Public Class ConstructionFolder
    <DataMember> Public Property name As String = ""
    <DataMember> Private foldersField As New List(Of ConstructionFolder)
    <DataMember> Private constructionsField As New List(Of Construction)

    Public Function AddChildFolder() As ConstructionFolder
        Dim f As New ConstructionFolder()
        foldersField.Add(f)
        Return f
    End Function

    Public Function AddConstruction() As Construction
        Dim c As New Construction()
        constructionsField.Add(c)
        Return c
    End Function

    ''' <summary>1-based; Nothing past the last one.</summary>
    Public ReadOnly Property childFolders(index As Integer) As ConstructionFolder
        Get
            If index < 1 OrElse index > foldersField.Count Then Return Nothing
            Return foldersField(index - 1)
        End Get
    End Property

    ''' <summary>1-based; Nothing past the last one.</summary>
    Public ReadOnly Property constructions(index As Integer) As Construction
        Get
            If index < 1 OrElse index > constructionsField.Count Then Return Nothing
            Return constructionsField(index - 1)
        End Get
    End Property
End Class
