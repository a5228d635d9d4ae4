' Keeps state shared across the project: the active document, the model, and the database folder
' and file paths. The path getters read values under a current-user registry key and cache them in
' module properties, while the setters write the cache and the registry together. OurLanguage maps
' the stored language number to a culture name once and then reuses it.
Imports Microsoft.Win32

Module tpdiGlobals
    Public Const dbVersion = 2

    Public tpdActiveDoc As TPD.TPDDoc

    ''' <summary>
    ''' Created when the module is first used, so tpdiModel starts out non-null.
    ''' </summary>
    Private tpdiModelField As New Model
    Public Property tpdiModel As Model
        Get
            Return tpdiModelField
        End Get
        Set(value As Model)
            tpdiModelField = value
        End Set
    End Property

    Private dbDirectoryField As String
    Public Property dbDirectory As String
        Get
            Return dbDirectoryField
        End Get
        Set(value As String)
            dbDirectoryField = value
        End Set
    End Property

    Private LangString As String

    '*****************************************************
    'Function:      GetDBPath
    'Purpose:       Retrieves PlantDB from registry
    '*****************************************************
    Private dbPathField As String
    Public Property dbPath As String
        Get
            Return dbPathField
        End Get
        Set(value As String)
            dbPathField = value
        End Set
    End Property

    ''' <summary>
    ''' The key must already exist, because OpenSubKey returns Nothing otherwise and the GetValue
    ''' call then throws. A missing value yields an empty path, which also replaces the cached
    ''' dbPath.
    ''' </summary>
    Public Function GetDBPath(Optional strDB As String = "PlantDB") As String

        'This is how they do it in C++
        Using keyPath As RegistryKey = Registry.CurrentUser.OpenSubKey(
             "Software\EDSL\TasManager\Directories")

            dbPath = CType(keyPath.GetValue(strDB, ""), String)
        End Using
        Return dbPath
    End Function

    Public Sub SetDBPath(ByVal strPath As String)
        ' Always writes the PlantDB value, whatever name GetDBPath was given; opening the key with
        ' write access is needed for SetValue.
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(
             "Software\EDSL\TasManager\Directories", True)

            dbPath = strPath
            key.SetValue("PlantDB", strPath)
        End Using
    End Sub

    Private gfuncDBPathField As String
    Public Property gfuncDB As String
        Get
            Return gfuncDBPathField
        End Get
        Set(value As String)
            gfuncDBPathField = value
        End Set
    End Property

    Public Function GetGFuncDBPath() As String
        Using keyPath As RegistryKey = Registry.CurrentUser.OpenSubKey(
             "Software\EDSL\TasManager\Directories")
            gfuncDB = CType(keyPath.GetValue("GFuncDB", ""), String)
        End Using
        Return gfuncDB
    End Function

    Public Sub SetGFuncDBPath(ByVal strPath As String)
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(
             "Software\EDSL\TasManager\Directories", True)

            ' The cache is updated before the write, so it holds the new path even if SetValue
            ' fails.
            gfuncDB = strPath
            key.SetValue("GFuncDB", strPath)
        End Using
    End Sub

    Public Function OurLanguage() As String

        ' The registry is read only on the first call; later calls return the cached culture name.
        If String.IsNullOrEmpty(LangString) Then

            Dim Language As Integer = 0
            Dim regKey As Microsoft.Win32.RegistryKey
            Dim primaryLangID As Integer

            ' CreateSubKey makes the key if it is absent, so a first run gets Language 0, which
            ' falls through to the en-GB default.
            regKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Language")
            If Not IsNothing(regKey) Then
                Language = (CType(regKey.GetValue("Language", 0), Integer))
                regKey.Close()
            End If

            ' Only the low byte, the primary language, decides the culture: 0x0407 gives 7 and so
            ' "de-DE".
            primaryLangID = (Language And &HFF)

            Select Case primaryLangID
                Case 4 'Chinese
                    LangString = "zh-CHS"
                Case 9 'English
                    LangString = "en-GB"
                Case 7 'German
                    LangString = "de-DE"
                Case 25 'Russian
                    LangString = "ru-RU"
                Case 16 'Italian
                    LangString = "it-IT"
                Case Else
                    LangString = "en-GB" 'English was the fallback
            End Select
        End If

        Return LangString

    End Function

End Module
