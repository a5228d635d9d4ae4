Option Strict On
Option Explicit On


Module modMisc

    Dim LangString As String
    Public myUnitsSystem As Short = 0
    Public noConvert As Boolean = True
    Public theMainForm As frmMain
    Public tbdActiveDoc As TBD.TBDDocument
    Public rm As Resources.ResourceManager = My.Resources.ResourceManager


    ''' <summary>
    ''' The registry is read once per process and the result is cached, so a later change to the
    ''' setting is ignored until reload.
    ''' </summary>
    Public Function OurLanguage() As String
        If String.IsNullOrEmpty(LangString) Then
            Dim UILang As Integer = 0
            Dim ourkey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key, creating it if it is absent.
            ourkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            ' A missing value reads as 0, which falls through to en-GB.
            If Not (ourkey Is Nothing) Then UILang = CType(ourkey.GetValue("Language", 0), Integer)
            If Not (ourkey Is Nothing) Then ourkey.Close()
            ' Only the low byte is tested, so 1031 (&H407) gives 7 and selects de-DE.
            Select Case (UILang And 255)
                Case 4
                    LangString = "zh-CHS"
                Case 9 ' English
                    LangString = "en-GB"
                Case 7 ' Deutsch
                    LangString = "de-DE"
                Case 25 ' Russian
                    LangString = "ru-RU"
                Case 16 ' Italian
                    LangString = "it-IT"
                Case Else
                    LangString = "en-GB"
            End Select
        End If
        Return LangString
    End Function

    ''' <summary>
    ''' The UI culture is set before every lookup so that rm returns text in the registry language.
    ''' </summary>
    Public Function FmtStr(ResourceString As String) As String
        SetLanguage()
        Return CStr(rm.GetString(ResourceString))
    End Function


    Public Function FmtStr(ResourceString As String, InsertString As String) As String
        SetLanguage()
        ' Resource text must use {0}-style placeholders; String.Format throws if the text refers
        ' to more arguments than are passed.
        Return CStr(String.Format(CStr(rm.GetString(ResourceString)), InsertString))
    End Function

    Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String) As String
        SetLanguage()
        Return CStr(String.Format(CStr(rm.GetString(ResourceString)), InsertString1, InsertString2))
    End Function


    Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String, InsertString3 As String) As String
        SetLanguage()
        Return CStr(String.Format(CStr(rm.GetString(ResourceString)), InsertString1, InsertString2, InsertString3))
    End Function


    Public Function FmtStr(ResourceString As String, InsertString1 As String, InsertString2 As String, InsertString3 As String, InsertString4 As String) As String
        SetLanguage()
        Return CStr(String.Format(CStr(rm.GetString(ResourceString)), InsertString1, InsertString2, InsertString3, InsertString4))
    End Function


    ''' <summary>
    ''' The return value is always 0 and carries no meaning.
    ''' </summary>
    Public Function SetLanguage() As Object
        System.Threading.Thread.CurrentThread.CurrentUICulture = System.Globalization.CultureInfo.GetCultureInfo(OurLanguage())
        Return 0
    End Function


    ''' <summary>
    ''' The inputs are matched against localized labels, so they must be in the current language.
    ''' For example, manual control with any NCM efficacy method gives "mlcle". An unknown pair
    ''' shows the error, closes the form and returns "".
    ''' </summary>
    Public Function GetMnemonic(ByVal controltype As String, ByVal calcmethod As String) As String
        Dim mnemonic As String = ""

        Select Case controltype
            Case FmtStr("LBL_NoControl")
                Select Case calcmethod
                    Case FmtStr("LBL_GainMethod"), FmtStr("LBL_EfficiencyMethod")
                        mnemonic = "aaaaa" ' this is the one situation in which the calc method doesn't matter (well, it does, but only for real stupid reasons)
                    Case FmtStr("LBL_EfficacyNCM2010"), FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021") '## make sure this is consistent when we update NCM...
                        mnemonic = "nlcle" ' n for non-compliant, lc for lighting control, l for lighting, c for calculate, e for energy unit
                    Case Else
                        ErrorAndExit()
                End Select
            Case FmtStr("LBL_ManualControl")
                Select Case calcmethod
                    Case FmtStr("LBL_GainMethod"), FmtStr("LBL_EfficiencyMethod")
                        mnemonic = "mlclg" ' m for manually controlled, lc for lighting control, l for lighting, c for calulate, g for gain unit
                    Case FmtStr("LBL_EfficacyNCM2010"), FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021") '## make sure this is consistent when we update NCM...
                        mnemonic = "mlcle" ' m for manually controlled, lc for lighting control, l for lighting, c for calculate, e for energy unit
                    Case Else
                        ErrorAndExit()
                End Select
            Case FmtStr("LBL_PhotocellControl")
                Select Case calcmethod
                    Case FmtStr("LBL_GainMethod"), FmtStr("LBL_EfficiencyMethod")
                        mnemonic = "plclg" ' p for photocell controlled, lc for lighting control, l for lighting, c for calculate, g for gain unit
                    Case FmtStr("LBL_EfficacyNCM2010"), FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021") '## make sure this is consistent when we update NCM...
                        mnemonic = "plcle" ' p for photocell controlled, lc for lighting control, l for lighting, c for calculate, e for energy unit
                    Case Else
                        ErrorAndExit()
                End Select
            Case Else
                ErrorAndExit()
        End Select

        Return mnemonic
    End Function


    ''' <summary>
    ''' Blanks are removed in place and order is kept. i only advances past non-blank entries, so
    ''' consecutive blanks are all removed: {"a","","","b"} becomes {"a","b"}.
    ''' </summary>
    Public Sub RemoveBlankEntriesFromArray(ByRef thisArray() As String)
        Dim i As Long
        Dim q As Long

        ' initialization
        q = UBound(thisArray)

        ' overwrite all blank entries
        i = 0
        Do While i <= q
            If thisArray(CInt(i)) = "" Then
                For j As Long = i To q - 1
                    thisArray(CInt(j)) = thisArray(CInt(j) + 1)
                Next
                ReDim Preserve thisArray(CInt(q - 1))
                q = q - 1
            Else
                i = i + 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Any exception during the lookup counts as invalid instead of propagating.
    ''' </summary>
    Public Function isValidControlType(teststring As String) As Boolean
        Try
            Select Case teststring
                Case FmtStr("LBL_NoControl"), FmtStr("LBL_ManualControl"), FmtStr("LBL_PhotocellControl")
                    Return True
            End Select
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    Public Function isValidCalcMethod(teststring As String) As Boolean

        Try
            Select Case teststring
                Case FmtStr("LBL_GainMethod"), FmtStr("LBL_EfficiencyMethod"), FmtStr("LBL_EfficacyNCM2010"), FmtStr("LBL_EfficacyNCMEng2013"), FmtStr("LBL_EfficacyNCMWal2014"), FmtStr("LBL_EfficacyNCM2021") ' <- make sure these are consistent between modMisc and frmMain when we update the NCM
                    Return True
            End Select
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Sub ExitLCT()
        ' The modal form closes on its DialogResult, also while disabled (a failed import in Load), where Close is ignored.
        theMainForm.DialogResult = DialogResult.Cancel
        theMainForm = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' The message is shown before the form closes, so the text lookups must still work at this
    ''' point.
    ''' </summary>
    Public Sub ErrorAndExit()
        MsgBox(FmtStr("STR_AnUnexpectedErrorHasOccurred"), vbExclamation, FmtStr("LBL_LightingControlTool"))
        ExitLCT()
    End Sub


    ''' <summary>
    ''' Because Math.Round returns a Double, trailing zeros are not kept: 1.23456 gives 1.235, and
    ''' 1.5 stays 1.5.
    ''' </summary>
    Function Rnd3(ByVal value As Single) As Decimal
        ' Round any decimal with 3 place round to at most 3 places, but not exact to 3 places. 
        Rnd3 = CDec(Math.Round(CDbl(value), 3, MidpointRounding.AwayFromZero))
    End Function

End Module
