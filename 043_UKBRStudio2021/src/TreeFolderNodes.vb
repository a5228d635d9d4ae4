' Builds tree nodes that mirror a GALDAVIA weather folder. Each FolderNode adds a WeatherYearNode
' for every year in the folder, then a FolderNode for every child folder, so the whole subtree is
' built inside the constructor. Both node types keep the source object in Tag and copy their
' display values once.
Imports EDSL.Controls.Tree

Friend Class FolderNode
    Inherits Node
    Private nameField As String
    Public Sub New(ByVal folder As GALDAVIA.WeatherFolder)
        nameField = folder.name
        Me.Tag = folder
        ' Weather years are read from index 1 until Nothing, and they are added before subfolders,
        ' so years appear first under each folder.
        Dim n As Integer = 1
        Dim wyear As GALDAVIA.WeatherYear = folder.weatherYears(n)
        Do Until wyear Is Nothing
            n += 1
            Me.Nodes.Add(New WeatherYearNode(wyear))
            wyear = folder.weatherYears(n)
        Loop
        n = 1
        Dim cfolder As GALDAVIA.WeatherFolder = folder.childFolders(n)
        Do Until cfolder Is Nothing
            n += 1
            ' The recursion stops only at folders with no child folders.
            Me.Nodes.Add(New FolderNode(cfolder))
            cfolder = folder.childFolders(n)
        Loop
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return nameField
        End Get
    End Property
End Class

Friend Class WeatherYearNode
    Inherits Node
    Private nameField As String
    Private descriptionField As String
    Private latField As Single
    Private longField As Single
    Private yearField As Long
    ''' <summary>
    ''' The values are copied when the node is built, so later edits to wyear show only through Tag.
    ''' </summary>
    Public Sub New(ByVal wyear As GALDAVIA.WeatherYear)
        nameField = wyear.name
        descriptionField = wyear.description
        latField = wyear.latitude
        longField = wyear.longitude
        yearField = wyear.year
        Me.Tag = wyear
    End Sub
    Public ReadOnly Property Name() As String
        Get
            Return nameField
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return descriptionField
        End Get
    End Property
    Public ReadOnly Property Latitude() As Single
        Get
            Return latField
        End Get
    End Property
    Public ReadOnly Property Longitude() As Single
        Get
            Return longField
        End Get
    End Property
    Public ReadOnly Property Year() As Long
        Get
            Return yearField
        End Get
    End Property
End Class
