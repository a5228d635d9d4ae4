' Holds the state shared by the COM entry class and the forms: active document, profiles path,
' flags, main form and units system. It also holds helpers for localised text, array cleanup,
' day-type lookup, rounding and number checks. Every FmtStr call first sets the thread UI culture
' from OurLanguage, which reads the user's registry language setting once and caches it, so
' resource strings come out in that language.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Globalization
Imports System.Threading
Imports TBD

Module modMisc

	Private LangString As String

	Public tbdActiveDoc As TBDDocument
	Public strProfilesPath As String
	Public bPasteFlag As Boolean = False

	Public theMainForm As frmMain


    Public rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public myUnitsSystem As Short = 0
    Public noConvert As Boolean = True

    Public bSpecialWorkflow As Boolean = False
    Public stringDayTypeName As String = ""

    Public Function OurLanguage() As String

        ' Every path through the Select assigns LangString, so the registry is read only on the
        ' first call.
        If String.IsNullOrEmpty(LangString) Then
            Dim langValue As Integer = 0
            Dim langKey As RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            If langKey IsNot Nothing Then
                ' A missing value gives 0, which falls to the en-GB default.
                langValue = CInt(langKey.GetValue("Language", 0))
                langKey.Close()
            End If

            ' Only the low byte picks the language; for example 263 And 255 = 7, giving de-DE.
            Select Case langValue And 255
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

    Public Function FmtStr(ByVal ResourceString As String) As String
        SetLanguage()
        ' ResourceManager returns Nothing when no resource has this name.
        Return rm.GetString(ResourceString)
    End Function

    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString As String) As String
        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString)
    End Function

    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String) As String
        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2)
    End Function

    Public Function SetLanguage() As Object
        Thread.CurrentThread.CurrentUICulture = CultureInfo.GetCultureInfo(OurLanguage())
        Return 0
    End Function

    ''' <summary>
    ''' Removes empty strings in place and keeps the order. Each blank is covered by shifting the
    ''' tail left and the array shrinks by one, with i left unchanged so the shifted-in element is
    ''' checked too; {"a","","","b"} becomes {"a","","b"} and then {"a","b"}.
    ''' </summary>
    Public Sub RemoveBlankEntriesFromArray(ByRef thisArray() As String)

        Dim upperIndex As Long = UBound(thisArray, 1)
        Dim i As Long = 0

        Do While i <= upperIndex
            If thisArray(i) = "" Then
                For j As Long = i To upperIndex - 1
                    thisArray(j) = thisArray(j + 1)
                Next
                ReDim Preserve thisArray(upperIndex - 1)
                upperIndex -= 1
            Else
                i += 1
            End If
        Loop

    End Sub

    Public Function ICAppliedOnDayType(ByVal myIC As InternalCondition, ByVal myDT As TBD.dayType) As Boolean

        Dim i As Integer = 0
        ' Day types are read from index 0 until Nothing and are matched by reference, not by name.
        Do While myIC.GetDayType(i) IsNot Nothing
            If myIC.GetDayType(i) Is myDT Then
                Return True
            End If
            i += 1
        Loop

        Return False

    End Function

    Public Function Rnd3(ByVal value As Single) As Decimal
        ' Rounds halves away from zero: 0.0625 gives 0.063, where the default banker's rounding
        ' would give 0.062.
        Return CDec(Math.Round(CDbl(value), 3, MidpointRounding.AwayFromZero))
    End Function

    Public Function Rnd4(ByVal value As Single) As Decimal
        Return CDec(Math.Round(CDbl(value), 4, MidpointRounding.AwayFromZero))
    End Function

    Public Function IsWithin(ByVal tol As Single, ByVal a As Single, ByVal b As Single) As Boolean
        ' Both inequalities are strict, so a difference exactly equal to tol does not count as
        ' within: tol 0.5, a 1, b 1.5 gives False.
        If a + tol > b AndAlso b + tol > a Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub UnexpectedError(ByVal errorcode As String)
        MsgBox("An unexpected error occurred." & vbCrLf & vbCrLf & "24" & errorcode, MsgBoxStyle.Critical, "ERROR")
    End Sub

    Public Sub UnexpectedError(ByVal errorcode As String, ByVal details As String)
        MsgBox("An unexpected error occurred. Details:" & vbCrLf & details & vbCrLf & vbCrLf & "24" & errorcode, MsgBoxStyle.Critical, "ERROR")
    End Sub

    ''' <summary>
    ''' True for NaN and both infinities, so False means the value is finite.
    ''' </summary>
    Public Function DoubleUnGood(ByVal value As Double) As Boolean
        If Double.IsNaN(value) Then
            Return True
        ElseIf Double.IsNegativeInfinity(value) Then
            Return True
        ElseIf Double.IsPositiveInfinity(value) Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
