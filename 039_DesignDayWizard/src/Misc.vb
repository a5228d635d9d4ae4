''' <summary>
''' Holds state shared across the wizard: the active TBD document, the main form and a file path. It
''' also has helpers for localized text. RM returns the project's resource manager, and FmtStr looks
''' up a resource pattern and fills its {0} and {1} placeholders.
''' </summary>
Public Module Misc

    Public tbdActiveDoc As TBD.TBDDocument

    Public theMainForm As frmMain

    Public Enum CustomWeatherSource
        GALDAVIA
        TBD
        XML
    End Enum

    ''' <summary>
    ''' The resource string must contain {0}, which is replaced by InsertString1.
    ''' </summary>
    Public Function FmtStr(ResourceString As String, InsertString1 As String) As String

        Return String.Format(RM.GetString(ResourceString), InsertString1)

    End Function

    Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String) As String

        Return String.Format(RM.GetString(ResourceString), InsertString1, InsertString2)

    End Function

    Public ReadOnly Property RM As Resources.ResourceManager
        Get
            Return My.Resources.ResourceManager
        End Get
    End Property

    Public Filepath As String

    ''' <summary>
    ''' The culture name the resources are read in (the user's language, see OurLanguage).
    ''' </summary>
    Public ReadOnly Property RMCultureString As String
        Get
            Return OurLanguage()
        End Get
    End Property

End Module
