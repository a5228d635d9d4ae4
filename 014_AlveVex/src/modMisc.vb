' Holds shared state (the active document, the open plant and airside forms, the unit-system flag)
' and helpers for localised text, fatal error messages and numeric prompts. Every FmtStr overload
' first sets the thread UI culture from a language code read once from the registry and cached,
' then looks up a resource by key. Both error helpers build their message from those strings and
' then call ExitAlveVex, which closes and clears the forms and their lists. The input prompts
' repeat until they get a positive number or a blank entry.
Imports System.Threading
Imports EDSL

Module modMisc
    Public rm As Resources.ResourceManager = My.Resources.Resources.ResourceManager 'Creating an Instance of ResourceManager with the base name only.

    ''' <summary>
    ''' Cached culture name. It stays empty until the first OurLanguage call, after which the
    ''' registry is not read again.
    ''' </summary>
    Private LangString As String

    Public tpdActiveDoc As TPD.TPDDoc

    Public thePlantForm As formPlant
    Public theAirSideForm As FormAirSide
    Public myUnitsSystem As Short = 0 'FrmCalcMode .SI = 1; .Standard = 0

    ''' <summary>
    ''' Converts watts to BTU per hour, so 1000 W times BTUW is about 3412.14 BTU/h.
    ''' </summary>
    Public Const BTUW As Double = 3.41214115648838 ' Constant BTU RATIO  BTU/W
    Public Const kWhPerTon As Double = 3.516853333 ' Constant kWh per ton
    Public Const CurrentLuaVersion As String = "9.5.7"

    Public Function OurLanguage() As String
	    Dim LOCALEint As Integer

        If String.IsNullOrEmpty(LangString) Then
            LOCALEint = 0 'Default to English

            Using key As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EDSL\TasManager\Language")
                ' CreateSubKey creates the key if it is absent. A missing value gives 0, which
                ' falls through to en-GB.
                If key IsNot Nothing Then LOCALEint = key.GetValue("Language", 0)
            End Using

            ' Only the low byte is matched, so 1033 (&H409) And &HFF gives 9 and selects en-GB.
            ' Any code not listed also gives en-GB.
            Select Case LOCALEint And &HFF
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

    Public Function FmtStr(ResourceString As String) As String
        ' The culture is set before each lookup because it belongs to the current thread, and
        ' GetString without a culture argument reads CurrentUICulture.
        SetLanguage()
        Return rm.GetString(ResourceString)
    End Function

    Public Function FmtStr(ResourceString As String, InsertString As String) As String
        SetLanguage()
        ' The resource text must contain a {0} placeholder for InsertString to appear.
        Return String.Format(rm.GetString(ResourceString), InsertString)
    End Function

    Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String) As String
        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2)
    End Function

    Public Sub SetLanguage()
        Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(OurLanguage())
    End Sub

    Public Sub UnexpectedError(ByVal errorCode As String)

        MsgBox(FmtStr("STR_AnUnexpectedErrorOccured") & ControlChars.NewLine & ControlChars.NewLine & FmtStr("STR_TheToolWillNowClose") & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "23" & errorCode, MsgBoxStyle.Critical, FmtStr("LBL_NPOAirsideEfficiencyTool"))

        ' The forms are closed and cleared after the user dismisses the box, because MsgBox blocks
        ' until then.
        ExitAlveVex()

    End Sub

    Public Sub SomeSortOfError(ByVal details As String,
                               ByVal errorCode As String)
        MsgBox(FmtStr("STR_AnErrorOccured") & ControlChars.NewLine & ControlChars.NewLine & details & ControlChars.NewLine & ControlChars.NewLine & FmtStr("STR_TheToolWillNowClose") & ControlChars.NewLine & ControlChars.NewLine & ControlChars.NewLine & "23" & errorCode, MsgBoxStyle.Critical, FmtStr("LBL_NPOAirsideEfficiencyTool"))

        ExitAlveVex()

    End Sub

    Public Function EnterHPValue(ByVal thisHP As String, ByVal thisName As String) As String
        Dim returnString As String = ""

        ' The not-applicable label is swapped for 0 so the prompt offers a numeric default.
        If thisHP = FmtStr("LBL_NA") Then thisHP = 0

        Do
            returnString = InputBox(FmtStr("STR_EnterHP"), thisName, thisHP)
            ' InputBox returns an empty string both on Cancel and on a blank entry, and both
            ' become "CANCEL". Entries such as "abc" or "-3" fail the loop test and the prompt
            ' reappears.
            If returnString = "" Then returnString = "CANCEL" : Exit Do
        Loop Until (IsNumeric(returnString) AndAlso CDbl(returnString) > 0)

        Return returnString
    End Function

    Public Function EnterEffValue(ByVal thisEff As String, ByVal thisName As String) As String
        Dim returnString As String = ""

        If thisEff = FmtStr("LBL_NA") Then thisEff = 0

        Do
            returnString = InputBox(FmtStr("STR_EnterEff"), thisName, thisEff)
            ' This prompt follows the same cancel and retry rules as EnterHPValue.
            If returnString = "" Then returnString = "CANCEL" : Exit Do
        Loop Until (IsNumeric(returnString) AndAlso CDbl(returnString) > 0)

        Return returnString
    End Function

    Public Sub ExitAlveVex()
        'if the AirSide Form was open (with the PLant form), close it - set to nothing
        If theAirSideForm IsNot Nothing Then
            theAirSideForm.Close()
            theAirSideForm = Nothing
        End If
        'and set the airsideform Sys and Ex fans LAs to nothing.
        thisSystemList = Nothing
        thisExchList = Nothing

        'and the same with the plant form/plant equip list
        If thePlantForm IsNot Nothing Then
            thePlantForm.Close()
            thePlantForm = Nothing
        End If
        thisPlantEqList = Nothing

        ' A collection is forced once every form and list reference has been dropped.
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Returns True only for the six EnterValue members and False for every other fan efficiency
    ''' method.
    ''' </summary>
    Public Function IsEnterValueMethod(method As modEnums.FanEffMethod) As Boolean
        Select Case method
            Case modEnums.FanEffMethod.EnterValue2007,
                 modEnums.FanEffMethod.EnterValue2010,
                 modEnums.FanEffMethod.EnterValue2013,
                 modEnums.FanEffMethod.EnterValue2016,
                 modEnums.FanEffMethod.EnterValue2019,
                 modEnums.FanEffMethod.EnterValue2022
                Return True
            Case Else
                Return False
        End Select
    End Function
End Module
