' Provides the interface language and formatted resource messages. OurLanguage reads a language
' number from the current user's registry once and caches the culture name it maps to. FmtStr
' fills placeholders in resource strings.
Imports System.Resources

Module npostudioGlobals
    Private LangString As String
    Private rm As ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' Only the low byte of the stored number selects the culture: 1033 And 255 = 9 gives "en-GB",
    ''' and 2052 And 255 = 4 gives "zh-CHS". A missing value reads as 0 and falls to "en-GB".
    ''' CreateSubKey creates the key if it is absent.
    ''' </summary>
    Public Function OurLanguage() As String
        If String.IsNullOrEmpty(LangString) Then
            Dim ourlang As Integer = 0
            Dim key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Language")
            If key IsNot Nothing Then
                ourlang = CInt(key.GetValue("Language", 0))
                key.Close()
            End If

            Select Case (ourlang And 255)
                Case 4
                    LangString = "zh-CHS"
                Case 9
                    LangString = "en-GB"
                Case 7
                    LangString = "de-DE"
                Case 25
                    LangString = "ru-RU"
                Case 16
                    LangString = "it-IT"
                Case Else
                    LangString = "en-GB"
            End Select
        End If
        Return LangString
    End Function

    ''' <summary>
    ''' The named resource must exist; otherwise GetString returns Nothing and String.Format throws.
    ''' The text fills {0}, or {0} and {1} in the overload below.
    ''' </summary>
    Public Function FmtStr(ResourceString As String, InsertString As String) As String
        Return String.Format(rm.GetString(ResourceString), InsertString)
    End Function

    Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String) As String
        Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2)
    End Function
End Module
