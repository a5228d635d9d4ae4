Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports TBD

Module modMisc

    ''' <summary>
    ''' Members take the values 0 to 4 in declaration order.
    ''' </summary>
    Enum IDFGainEnum
        Infiltration
        Lighting
        Occupancy
        EquipmentSensible
        EquipmentLatent
    End Enum

    Public rm As Resources.ResourceManager = My.Resources.ResourceManager

    'Shows a message giving details of an error before exiting the program
    ' And handles the automation variable
    Sub ErrorAndExit(ByVal PM As clsProjectManager, ByVal errorDetails As String, ByVal errorCode As String)
        ' The COM reference is released before anything else, so it is let go on both the
        ' automation path, which throws, and the interactive path, which ends the process.
        If PM?.TBD IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
        ' In automation mode the failure is raised as an exception carrying the same text as the
        ' dialog. Otherwise End stops the process. Either way control never returns, so callers
        ' that fall through to this call never return a default value.
        If PM.Options.Automation Then
            ' The error code is shown with a leading "19", so code "0076" appears as "190076".
            Dim MessageText As String = FmtStr("STR_FileConversionCannotContinue") & " " & errorDetails & " " & FmtStr("STR_ImportCancelled") & " 19" & errorCode
            Console.WriteLine(MessageText)
            Throw New Exception(MessageText)
        End If
        MsgBox(FmtStr("STR_FileConversionCannotContinue") & vbCrLf & vbCrLf & errorDetails & vbCrLf & vbCrLf & FmtStr("STR_ImportCancelled") & vbCrLf & vbCrLf & vbCrLf & "19" & errorCode, MsgBoxStyle.Critical, FmtStr("LBL_IDFConversionWizard"))
        End
    End Sub

    'Shows a message when the user has stopped the conversion, and possibly also saved a log file
    Sub UserForcedExit(ByVal PM As clsProjectManager)
        If PM?.TBD IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
        If PM?.Options.Automation Then
            Dim MessageText As String = FmtStr("STR_FileConversionStopped") & " " & FmtStr("STR_ConversionCancelledByUser")
            Console.WriteLine(MessageText)
            Throw New Exception(MessageText)
        End If
        MsgBox(FmtStr("STR_FileConversionStopped") & vbCrLf & vbCrLf & FmtStr("STR_ConversionCancelledByUser"), MsgBoxStyle.Critical, FmtStr("LBL_IDFConversionWizard"))
        End
    End Sub
    Sub ErrorBadFile(ByVal PM As clsProjectManager, ByVal errorCode As String)
        If PM.TBD IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
        Dim DetailText As String = FmtStr("STR_ErrorReadingFileProbablyFormat") & vbCrLf & vbCrLf & FmtStr("STR_EditingByHandMayBeResolved")
        If PM.Options.Automation Then
            Dim MessageText As String = FmtStr("STR_FileConversionCannotContinue") & " " & DetailText & " " & FmtStr("STR_ImportCancelled") & " 19" & errorCode
            Console.WriteLine(MessageText)
            Throw New Exception(MessageText)
        End If
        MsgBox(FmtStr("STR_FileConversionCannotContinue") & vbCrLf & vbCrLf & DetailText & vbCrLf & vbCrLf & FmtStr("STR_ImportCancelled") & vbCrLf & vbCrLf & vbCrLf & "19" & errorCode, MsgBoxStyle.Critical, FmtStr("LBL_IDFConversionWizard"))
        End
    End Sub
    Sub ErrorOhHeck(ByVal PM As clsProjectManager, ByVal errorCode As String)
        If PM.TBD IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
        Dim DetailText As String = FmtStr("STR_AnUnexpectedErrorOccured") & vbCrLf & vbCrLf & FmtStr("STR_ThisMayBeFormatMayBeResolved") & vbCrLf & vbCrLf & FmtStr("STR_IfProblemPersistsContactSupport")
        If PM.Options.Automation Then
            Dim MessageText As String = FmtStr("STR_FileConversionCannotContinue") & " " & DetailText & " " & FmtStr("STR_ImportCancelled") & " 19" & errorCode
            Console.WriteLine(MessageText)
            Throw New Exception(MessageText)
        End If
        MsgBox(FmtStr("STR_FileConversionCannotContinue") & vbCrLf & vbCrLf & DetailText & vbCrLf & vbCrLf & FmtStr("STR_ImportCancelled") & vbCrLf & vbCrLf & vbCrLf & "19" & errorCode, MsgBoxStyle.Critical, FmtStr("LBL_IDFConversionWizard"))
        End
    End Sub
    Sub ErrorOhHeckExport(ByVal PM As clsProjectManager, ByVal errorCode As String)
        If PM.TBD IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(PM.TBD) Then Runtime.InteropServices.Marshal.ReleaseComObject(PM.TBD)
        Dim DetailText As String = FmtStr("STR_AnUnexpectedErrorOccured") & vbCrLf & vbCrLf & FmtStr("STR_AdviseAttemptReexport") & vbCrLf & vbCrLf & FmtStr("STR_IfProblemPersistsContactSupport")
        If PM.Options.Automation Then
            Dim MessageText As String = FmtStr("STR_FileConversionCannotContinue") & " " & DetailText & " " & FmtStr("STR_ImportCancelled") & " 19" & errorCode
            Console.WriteLine(MessageText)
            Throw New Exception(MessageText)
        End If
        MsgBox(FmtStr("STR_FileConversionCannotContinue") & vbCrLf & vbCrLf & DetailText & vbCrLf & vbCrLf & FmtStr("STR_ImportCancelled") & vbCrLf & vbCrLf & vbCrLf & "19" & errorCode, MsgBoxStyle.Critical, FmtStr("LBL_IDFConversionWizard"))
        End
    End Sub
    'Converts an annual schedule name to an index by comparing with the names in the annual schedule list
    '  Takes take into account variations in letter case
    '  Also handles the always on object
    Public Function AnnualSchedNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.AnnualSchedules.Count - 1
            If LCase(PM.IDF.AnnualSchedules(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ' The always-on schedule is created on demand rather than read from the file. It is
        ' appended under the name "always on", so later lookups of that spelling find it in the
        ' loop above.
        If LCase(myName) = "always on" OrElse LCase(myName) = "alwayson" Then
            Dim addedASched As New clsIDFAnnualSchedule With {
                .Name = "always on",
                .AllValuesIdentical = True              'Set the constant value flag (only stores one value in this case)
            }
            ' One value per hour of a 365-day year, indices 0 to 8759.
            For J As Long = 0 To 8759
                addedASched(J) = 1
            Next
            addedASched.MaxValue = 1

            addedASched(0) = 1   'Store the first hours value
            addedASched.Identifiers(0) = 0  'Store the identifiers that are needed
            ' The count is taken before Add, so it is the index the new schedule occupies.
            Dim Count As Long = PM.IDF.AnnualSchedules.Count
            PM.IDF.AnnualSchedules.Add(addedASched)
            Return Count
        End If

        ' Only reached when no name matched and the name is not the always-on special.
        ' ErrorAndExit never returns, so the function's implicit zero is never handed back.
        ErrorAndExit(PM, FmtStr("FMT_FailedToFindSchedFromName", myName), "0076")
    End Function


    'Converts an week schedule name to an index by comparing with the names in the week schedule list
    '  Takes take into account variations in letter case
    Public Function WeekSchedOtherNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.WeekSchedOther.Count - 1
            If LCase(PM.IDF.WeekSchedOther(I).Name) = LCase(myName) Then
                Return I
            End If
        Next
        ErrorAndExit(PM, FmtStr("FMT_FailedToFindSchedFromName", myName), "0077")
    End Function
    'Converts an daily schedule name to an index by comparing with the names in the daily schedule list
    '  Takes take into account variations in letter case
    Public Sub DaySchedNameToIndex(ByVal PM As clsProjectManager, ByRef myWSch As clsIDFWeekScheduleOther, ByVal theIndex As Long)
        Dim theName As String = myWSch.DSchedNames(theIndex)

        ' Day schedules of the DaySchedOther kind are searched before interval schedules. A name
        ' present in both lists resolves to the DaySchedOther entry. The stored index is only
        ' meaningful together with the UseDSInterval flag set beside it.
        For I As Long = 0 To PM.IDF.DaySchedOther.Count - 1
            If LCase(PM.IDF.DaySchedOther(I).Name) = LCase(theName) Then
                myWSch(theIndex) = I
                myWSch.UseDSInterval(theIndex) = False
                Exit Sub
            End If
        Next

        For I As Long = 0 To PM.IDF.DaySchedInterval.Count - 1
            If LCase(PM.IDF.DaySchedInterval(I).Name) = LCase(theName) Then
                myWSch(theIndex) = I
                myWSch.UseDSInterval(theIndex) = True
                Exit Sub
            End If
        Next

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindSchedFromName", theName), "0078")
    End Sub


    'Converts a construction name to an index by comparing with the names in the construction list.
    '  In White rock it could be IRT construction which refers to construction -789 in construction split.
    '  This can be either directly or via reversal procedure. So:
    '      Check whether IRT
    '      Check whether direct match without reversal - note we will not find an IRT if a reversal construction created with label
    'Takes take into account variations in letter case
    Public Function ConstructionNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String, ByVal handleReversals As Boolean) As Long
        Dim I As Long

        ' These two special names are compared case-sensitively, unlike the list lookups below,
        ' and both map to the -789 marker that IRT constructions also return.
        If myName = "TBD_Null" Then
            Return -789
        ElseIf myName = "IRTConstruction" Then
            Return -789
        End If

        'First iddentify direct match without reversal
        Dim count As Long = PM.IDF.Constructions.Count - 1
        For I = 0 To count
            If LCase(PM.IDF.Constructions(I).Name) = LCase(myName) Then
                If PM.IDF.Constructions(I).IsIRT Then  'This means inflitration might be involved
                    Return -789
                End If
                ' When the match differs only in letter case, the stored construction takes the
                ' caller's spelling. Later case-insensitive lookups still match it.
                If PM.IDF.Constructions(I).Name <> myName Then
                    PM.IDF.Constructions(I).Name = myName
                    DBGMSG(PM, "Case mismatch in construction name")
                End If
                Return I
            End If
        Next

        'Now look for reversals
        If handleReversals Then
            For I = 0 To count
                ' The reversed name is built from a localized format resource, so matching depends
                ' on the current language's FMT_ReverseOrder text. A match is copied with the
                ' reversal flag and appended under the requested name, so the next lookup of that
                ' name succeeds in the direct pass.
                If LCase(FmtStr("FMT_ReverseOrder", PM.IDF.Constructions(I).Name)) = LCase(myName) Then
                    ' A reversed IRT construction is treated as an unexpected error. It does not
                    ' return -789.
                    If PM.IDF.Constructions(I).IsIRT Then ErrorOhHeck(PM, "0175")
                    Dim revConstr As New clsIDFConstruction(PM.IDF.Constructions(I), True) With {.Name = myName}
                    PM.IDF.Constructions.Add(revConstr)
                    Return PM.IDF.Constructions.Count - 1
                End If
            Next I
        End If

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindConstrFromName", myName), "0079")
    End Function

    'Converts a fenestration surface name to an index by comparing with the names in the fenestration surface list
    'Takes take into account variations in letter case
    'When MustFind is false then a -999 can be returned, called FindLinkFromExp5 need tou cope with this!!!
    Public Function FenestrationSurfaceNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String, ByVal MustFind As Boolean) As Long
        Dim I As Long

        For I = 0 To PM.IDF.FenestrationSurfaces.Count - 1
            If LCase(PM.IDF.FenestrationSurfaces(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        If MustFind Then
            ErrorAndExit(PM, FmtStr("FMT_FailedToFindFenSurfFromName", myName), "0081")
        Else
            ' -999 is a sentinel meaning "not found". Callers passing MustFind False must test for
            ' it before using the value as an index.
            Return -999
        End If
    End Function

    'Converts a material name to an index by comparing with the names in the material list
    '  In White rock it could be IRT material which refers to material -789 in material split.
    'Takes take into account variations in letter case
    'Returns -1 when the material is not found
    Public Function MaterialNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        ' Never exits on failure. It returns -789 for an IRT material, -1 when the name is absent,
        ' and otherwise the list index.
        For I = 0 To PM.IDF.Materials.Count - 1
            If LCase(PM.IDF.Materials(I).Name) = LCase(myName) Then
                If PM.IDF.Materials(I).IsIRT Then
                    Return -789
                Else
                    Return I
                End If
            End If
        Next

        Return -1
    End Function


    'Converts a pane name to an index by comparing with the names in the window pane list
    'Takes take into account variations in letter case
    'Needs to handle "placeholderpane" for cases with a blind because blind creates pane in IDF, instead of having separately defined pane!
    'In other cases of a missing pane a pane called placeholderpane can be created on the spot
    Public Function PaneNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String, ByVal hasBlind As Boolean, ByVal jumpOut As Boolean) As Long
        Dim I As Long

        For I = 0 To PM.IDF.Panes.Count - 1
            If LCase(PM.IDF.Panes(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ' With a blind, a missing pane is not an error and nothing is created. -5000 tells the
        ' caller the pane comes into being with the blind.
        If hasBlind Then
            Return -5000 'This indicates that a pane will be created when the blind is created in panelcad, see CreateBlindConstruction
        Else
            ' A request for the placeholder name itself is not logged. If a placeholder already
            ' exists, the first loop finds it and no second one is made.
            If myName <> FmtStr("LBL_PlaceholderPane") Then
                ' With jumpOut set, a missing non-placeholder name returns -4000 without logging
                ' or creating anything.
                If jumpOut Then Return -4000
                AddCommentToLogFile(PM, FmtStr("FMT_PaneCouldNotBeFoundPlaceholder", myName))
            End If

            'If here then we did not find the pane and we need to create a placeholder
            Dim newPane As New clsIDFPane With {
                .BackIREmiss = 0.84,
                .BackSolarRefl = 0.071,
                .BackVisRefl = 0.08,
                .Conductivity = 0.52,
                .FrontIREmiss = 0.84,
                .FrontSolarRefl = 0.075,
                .FrontVisRefl = 0.081,
                .Name = FmtStr("LBL_PlaceholderPane"),
                .SolarTrans = 0.837,
                .Thickness = 0.006,
                .VisTrans = 0.898
            }

            ' The count is taken before Add, so it is the new pane's index.
            Dim rv As Long = PM.IDF.Panes.Count
            PM.IDF.Panes.Add(newPane)
            Return rv
        End If
    End Function

    'Converts a surface name to an index by comparing with the names in the surface list,
    'Takes take into account variations in letter case
    'When MustFind is false the -999 can be returned.
    Public Function SurfaceNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String, ByVal MustFind As Boolean) As Long
        Dim I As Long

        For I = 0 To PM.IDF.Surfaces.Count - 1
            If LCase(PM.IDF.Surfaces(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        If MustFind Then
            ErrorAndExit(PM, FmtStr("FMT_FailedToFindSurfaceFromName", myName), "0088")
        Else
            Return -999
        End If
    End Function

    'Converts a thermostat setpoint name to an index by comparing with the names in the setpoint list
    'Takes take into account variations in letter case
    'If something goes wrong then user is informed
    Public Function ThermostatSPNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.ThermSetpoints.Count - 1
            If LCase(PM.IDF.ThermSetpoints(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindThermDataFromName", myName), "0089")
    End Function

    'Converts a window gas name to an index by comparing with the names in the window gas list
    'Takes take into account variations in letter case
    'Needs to catch the blinds reference to "Air"
    Public Function WindowGasNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String, ByVal hasBlind As Boolean) As Long
        Dim I As Long

        For I = 0 To PM.IDF.WindowGases.Count - 1
            If LCase(PM.IDF.WindowGases(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ' With a blind, a missing gas is reported through the generic unexpected-error message
        ' with code 0131. It does not use the name-specific message.
        If hasBlind Then ErrorOhHeck(PM, "0131")

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindWindowGasFromName", myName), "0090")
    End Function

    'Converts a zone name to an index by comparing with the names in the zone list
    'Takes take into account variations in letter case
    'Note we only need to convert a zone name to an index for an incoming IDF file
    Public Function ZoneNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.Zones.Count - 1
            If LCase(PM.IDF.Zones(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindZoneFromName", myName), "0091")
    End Function


    'Converts a space name to an index by comparing with the names in the space list
    'Takes take into account variations in letter case
    'Note we only need to convert a space name to an index when we read an IDF file
    Public Function SpaceNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.Spaces.Count - 1
            If LCase(PM.IDF.Spaces(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindSpaceFromName", myName), "0176")
    End Function

    'Converts a zonelist name to an index by comparing with the names in the zone list list
    'Takes take into account variations in letter case
    'If something goes wrong then user is informed. Note this can only happen when reading IDF because zonlists created by program will be added to list as they are created
    Public Function ZoneListNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.ZoneLists.Count - 1
            If LCase(PM.IDF.ZoneLists(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindZoneListFromName", myName), "0092")
    End Function

    'Converts a frame name to an index by comparing with the names in the frame list
    'Takes take into account variations in letter case
    Public Function FrameNameToIndex(ByVal PM As clsProjectManager, ByVal myName As String) As Long
        Dim I As Long

        For I = 0 To PM.IDF.Frames.Count - 1
            If LCase(PM.IDF.Frames(I).Name) = LCase(myName) Then
                Return I
            End If
        Next

        ErrorAndExit(PM, FmtStr("FMT_FailedToFindFrameDataFromName", myName), "0093")
    End Function

    'Given an array of strings, works through removing entries that have length zero
    'Also sets length of output conformally
    Public Function RemoveBlankEntriesFromStringArray(ByVal PM As clsProjectManager, ByRef myArray As String()) As String()
        Dim LastEntry As Long = UBound(myArray)
        Dim I As Long
        Dim J As Long = 0
        Dim Cnt As Long = 0
        Dim TotF As Integer
        Dim PrevF As Integer = 0

        ' Blank entries are counted first so the result can be sized exactly once. The second pass
        ' uses the same Trim test, so J never exceeds the size allocated. If every entry is blank,
        ' the result is an empty array.
        For I = 0 To LastEntry
            If Trim(myArray(I)) = "" Then Cnt += 1
        Next

        'Now we can set its dimensions
        ReDim RemoveBlankEntriesFromStringArray(LastEntry - Cnt)
        I = 0
        While I <= LastEntry
            If Trim(myArray(I)) <> "" Then
                RemoveBlankEntriesFromStringArray.SetValue(Trim(myArray(I)), J)
                RemoveBlankEntriesFromStringArray.SetValue(Replace(Trim(myArray(I)), vbTab, ""), J)
                J += 1
            End If
            I += 1
            If I Mod 100 = 0 Then
                ' Stage progress runs from 60 to 80 along a quadratic curve. With LastEntry = 1000
                ' and I = 500, it is 60 + 0.25 * 20 = 65, and the main bar gets
                ' CalculateMainBarValue(1, 5, 1, 1, 65) = 13.
                TotF = CInt(60 + I * I / (LastEntry * LastEntry) * 20)
                ProgStageValue(PM, TotF)
                ProgMainValue(PM, CInt(CalculateMainBarValue(1, 5, 1, 1, CSng(60 + I * I / (LastEntry * LastEntry) * 20))))
                ' The form is repainted only when the whole-number value has actually grown. This
                ' limits redraws to at most about twenty per call.
                If TotF > PrevF Then
                    ProgRefresh(PM)
                    PrevF = TotF
                End If
                ' Lets the message loop run every 100 entries so the window keeps painting during
                ' long arrays.
                Application.DoEvents()
            End If
        End While
    End Function

    'Finds number of day in year by interpreting a string in format "mm/dd" or "dd month"
    Public Function EndDayStringToNum(ByVal PM As clsProjectManager, ByVal myString As String) As Long
        Dim DD As Short
        Dim MM As Short

        'Using the Date class to find the day of year turned out less efficient than this approach

        'Try and split string up
        Dim DateParts As String() = Split(myString, "/")
        ' More than one slash is rejected. A single slash is read as month first, then day, so
        ' "3/1" gives 59 + 1 = 60.
        If UBound(DateParts) > 1 Then
            ErrorAndExit(PM, FmtStr("STR_FailedToAnalyseStringEndDay"), "0094")
        ElseIf UBound(DateParts) = 1 Then
            DD = CShort(DateParts(1))
            MM = CShort(DateParts(0))
        Else
            DateParts = Split(myString, " ")
            If UBound(DateParts) <> 1 Then ErrorAndExit(PM, FmtStr("STR_FailedToAnalyseStringEndDay"), "0094")
            If Not IsNumeric(DateParts(0)) Then ErrorAndExit(PM, FmtStr("STR_FailedToAnalyseStringEndDay"), "0094")
            DD = CShort(DateParts(0))
            ' Only the first three letters of the month word are compared, case-insensitively, so
            ' "15 February" and "15 feb" both give 31 + 15 = 46.
            Select Case LCase(Left(DateParts(1), 3))
                Case "jan"
                    MM = 1
                Case "feb"
                    MM = 2
                Case "mar"
                    MM = 3
                Case "apr"
                    MM = 4
                Case "may"
                    MM = 5
                Case "jun"
                    MM = 6
                Case "jul"
                    MM = 7
                Case "aug"
                    MM = 8
                Case "sep"
                    MM = 9
                Case "oct"
                    MM = 10
                Case "nov"
                    MM = 11
                Case "dec"
                    MM = 12
                Case Else
                    ErrorAndExit(PM, FmtStr("STR_FailedToAnalyseStringEndDay"), "0094")
            End Select
        End If

        Dim D As Long = DD
        Dim M As Long = DaysBeforeMonthStart(PM, MM)
        ' Any day above 31 is rejected, whatever the month. The result counts from a 28-day
        ' February.
        If D > 31 Then
            ErrorAndExit(PM, FmtStr("FMT_IllegalDayNumberFound", CStr(D)), "0096")
        Else
            M += D
        End If

        EndDayStringToNum = M
    End Function

    'Given an index for an activity object creates a new and distinctive colour by cycling through a small set of discrete colours
    Public Function NewColourFromIndex(ByVal Index As Long) As UInteger
        Dim Colour As Color

        ' Colours repeat every 20 indices, so index 0 and index 20 both give yellow. A negative
        ' index matches no Case and leaves Colour empty, giving 0.
        Select Case (Index Mod 20) + 1
            Case 1 : Colour = Color.Yellow
            Case 2 : Colour = Color.Turquoise
            Case 3 : Colour = Color.Green
            Case 4 : Colour = Color.Cyan
            Case 5 : Colour = Color.LightBlue
            Case 6 : Colour = Color.DeepPink
            Case 7 : Colour = Color.DarkRed
            Case 8 : Colour = Color.Tan
            Case 9 : Colour = Color.SandyBrown
            Case 10 : Colour = Color.Pink
            Case 11 : Colour = Color.OrangeRed
            Case 12 : Colour = Color.MediumBlue
            Case 13 : Colour = Color.Magenta
            Case 14 : Colour = Color.GreenYellow
            Case 15 : Colour = Color.RosyBrown
            Case 16 : Colour = Color.Beige
            Case 17 : Colour = Color.DarkCyan
            Case 18 : Colour = Color.Purple
            Case 19 : Colour = Color.LimeGreen
            Case 20 : Colour = Color.ForestGreen
        End Select
        ' Packed with red in the low byte and blue in the high byte. Yellow (R 255, G 255, B 0)
        ' gives 255 + 255 * 256 = 65535.
        Return CUInt(Colour.B * 256 * 256 + Colour.G * 256 + Colour.R)  'This sets the colour
    End Function

    'Concatenates the two input strings, including a space, but not if one is empt
    'Shouldnt be needed but can be useful when building up strings that may contain empty strings
    Public Function LinkStrings(ByVal String1 As String, ByVal String2 As String) As String
        If String1 = "" OrElse String2 = "" Then Return String1 & String2
        Return String1 & " " & String2
    End Function

    'Takes in two numbers and returns true if they are within a tolerance of one another
    Public Function IsWithin(ByVal tol As Single, ByVal a As Single, ByVal b As Single) As Boolean
        ' Both comparisons are strict, so values exactly tol apart are not within tolerance.
        If a + tol > b AndAlso b + tol > a Then Return True
        Return False
    End Function

    'Takes a Color and returns the equivalent unsigned integer, for editing Windows registry colour entries
    Public Function ColourToUInt(ByVal Col As Color) As Integer
        ' Same byte packing as NewColourFromIndex, with red lowest.
        Return Col.B * 256 * 256 + Col.G * 256 + Col.R
    End Function

    'Takes in a string, returns true if it has a .tbd extension, and false otherwise
    Public Function IsTBDFile(ByVal myString As String) As Boolean
        ' Compares the last four characters case-insensitively, so "MODEL.TBD" matches. A string
        ' shorter than four characters is compared whole.
        If LCase(Right(myString, 4)) = ".tbd" Then Return True Else Return False
    End Function
    'Takes in a string, returns true if it has a .idf extension, and false otherwise
    Public Function IsIDFFile(ByVal myString As String) As Boolean
        If LCase(Right(myString, 4)) = ".idf" Then Return True Else Return False
    End Function

    'Takes in a string, returns true if it has a .csv extension, and false otherwise
    Public Function IsCSVFile(ByVal myString As String) As Boolean
        If LCase(Right(myString, 4)) = ".csv" Then Return True Else Return False
    End Function

    'Takes in a string, returns true if it has a .galdavia extension, and false otherwise
    Public Function IsGALDAVIAFile(ByVal myString As String) As Boolean
        Return LCase(Right(myString, 4)) = ".galdavia"
    End Function

    'Takes in a string, returns true if it has a .epw extension, and false otherwise
    Public Function IsEPWFile(ByVal myString As String) As Boolean
        Return LCase(Right(myString, 4)) = ".epw"
    End Function

    'Takes in a string. Returns true if last character is a comma of a semicolon
    Public Function EndsInCommaOrSemicolon(ByVal thisString As String) As Boolean
        ' Only the very last character is tested, so a trailing space or tab makes this false.
        If Right(thisString, 1) = "," Then Return True
        If Right(thisString, 1) = ";" Then Return True
        Return False
    End Function

    'Takes in a string. Returns true if last character is a semicolon
    Public Function EndsInSemicolon(ByVal thisString As String) As Boolean
        Return Right(thisString, 1) = ";"
    End Function
    'Adds a comment to the stored comment string
    Public Sub AddCommentToLogFile(ByVal PM As clsProjectManager, ByVal thisString As String)
        ' Every entry is followed by an empty line in the log text.
        PM.IDF.LogFileString &= thisString & vbNewLine & vbNewLine
    End Sub

    'output log file 
    Sub WriteImportLogFile(ByVal FilePathTBD As String, ByVal LogString As String)
        ' Assumes the path ends in a four-character extension including the dot. "C:\a\model.tbd"
        ' becomes "C:\a\model" before the localized log-name format is applied.
        Dim LogFilePath As String = Left(FilePathTBD, Len(FilePathTBD) - 4)
        LogFilePath = FmtStr("FMT_IDFImportLogTxt", LogFilePath) & ".txt"
        ' An existing log is overwritten. Encoding.Default is the system ANSI code page.
        Using Writer As New IO.StreamWriter(LogFilePath, False, System.Text.Encoding.Default)
            Writer.Write(LogString)
        End Using
    End Sub

    Sub WriteExportLogFile(ByVal FilePathIDF As String, ByVal LogString As String)
        Dim LogFilePath As String = Left(FilePathIDF, Len(FilePathIDF) - 4)
        ' "C:\a\model.idf" gives "C:\a\model idf export log.txt". This name is not localized,
        ' unlike the import log.
        LogFilePath &= " idf export log.txt"
        Using Writer As New IO.StreamWriter(LogFilePath, False, System.Text.Encoding.Default)
            Writer.Write(LogString)
        End Using
    End Sub


    'Returns the language being used
    Private LangString As String

    Public Function OurLanguage() As String
        ' The language is read from the registry once and cached for the life of the process.
        If String.IsNullOrEmpty(LangString) Then
            Dim LangNo As Integer = 0
            ' CreateSubKey opens the key, or creates it empty when it is missing. A missing value
            ' then reads as 0 and falls to the default.
            Dim rSubkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            If rSubkey IsNot Nothing Then
                LangNo = CInt(rSubkey.GetValue("Language", 0))
                rSubkey.Close()
            End If
            ' Only the low byte is compared, so a stored 1031 (&H407) selects German.
            Select Case LangNo And 255
                Case 4 : LangString = "zh-CHS"
                    'Chinese
                Case 9 : LangString = "en-GB"
                    'English
                Case 7 : LangString = "de-DE"
                    'German
                Case 25 : LangString = "ru-RU"
                    'Russian
                Case 16 : LangString = "it-IT"
                    'Italian
                Case Else : LangString = "en-GB"
                    'Default
            End Select
        End If
        Return LangString
    End Function


    'Returns string from the resources in the language being used.
    'However if the resource string has plcaholders for insertion strings then use standard string formatting on result
    Public Function FmtStr(ByVal ResourceString As String) As String
        ' The UI culture is set again on every call, so resources come out in the chosen language
        ' on whichever thread asks.
        SetLanguage()
        Return rm.GetString(ResourceString)
    End Function
    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString As String) As String
        SetLanguage()
        ' The resource text supplies the {0} placeholders. A missing key gives Nothing, on which
        ' String.Format throws.
        Return String.Format(rm.GetString(ResourceString), InsertString)
    End Function
    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String) As String
        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2)
    End Function
    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String, ByVal InsertString3 As String) As String
        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2, InsertString3)
    End Function
    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String, ByVal InsertString3 As String, ByVal InsertString4 As String) As String
        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString1, InsertString2, InsertString3, InsertString4)
    End Function
    'Ensures that a CultureInfo name has been set for this particular language ansd set current culture to that value
    Public Sub SetLanguage()
        Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage())
    End Sub

    'Given a string it returns valid  string for the users decimal seperator type
    Public Function HandleDecimal(ByVal str As String) As String
        'Does nothing as all resources in North Euro and always the same
        Return str
    End Function

    'Calculates the value of the main progress bar given the relevant input
    'Note we expect each stage to have all its steps of equal size
    Public Function CalculateMainBarValue(ByVal StageNo As Long, ByVal StageMax As Long, ByVal StepNo As Long, ByVal StepMax As Long, ByVal StepProg As Single) As Single
        ' Example: stage 2 of 5, step 3 of 4, step half done gives 20 + 2 * 5 + 0.5 * 5 = 32.5.
        Dim StageWidth As Single = 100 / StageMax
        Dim StepWidth As Single = 100 / StageMax / StepMax
        Return (StageNo - 1) * StageWidth + (StepNo - 1) * StepWidth + (StepProg / 100) * StepWidth
    End Function

    'Calculates the value of the stage progress bar given the relevant input
    Public Function CalculateStageBarValue(ByVal StepNo As Long, ByVal StepMax As Long, ByVal StepProg As Single) As Single
        ' Example: step 2 of 4 at 50 percent gives 25 + 12.5 = 37.5.
        Dim StepWidth As Single = 100 / StepMax
        Return (StepNo - 1) * StepWidth + (StepProg / 100) * StepWidth
    End Function

    'Takes in a month number, and works out how many days year before month
    Public Function DaysBeforeMonthStart(ByVal PM As clsProjectManager, ByVal MonthNum As Long) As Long
        ' Counts for a 28-day February. A month outside 1 to 12 ends the conversion with code
        ' 0137.
        Select Case MonthNum
            Case 1 : Return 0
            Case 2 : Return 31
            Case 3 : Return 31 + 28
            Case 4 : Return 31 + 28 + 31
            Case 5 : Return 31 + 28 + 31 + 30
            Case 6 : Return 31 + 28 + 31 + 30 + 31
            Case 7 : Return 31 + 28 + 31 + 30 + 31 + 30
            Case 8 : Return 31 + 28 + 31 + 30 + 31 + 30 + 31
            Case 9 : Return 31 + 28 + 31 + 30 + 31 + 30 + 31 + 31
            Case 10 : Return 31 + 28 + 31 + 30 + 31 + 30 + 31 + 31 + 30
            Case 11 : Return 31 + 28 + 31 + 30 + 31 + 30 + 31 + 31 + 30 + 31
            Case 12 : Return 31 + 28 + 31 + 30 + 31 + 30 + 31 + 31 + 30 + 31 + 30
            Case Else
                ErrorAndExit(PM, FmtStr("FMT_IllegalMonthNumberFound", CStr(MonthNum)), "0137")
        End Select
    End Function

    'Takes in a daynumber, returns month/day as string. Does not cope with DOY>365 but should never find that anyway
    Public Function DayNumberToMMDD(ByVal DayNumber As Long) As String
        Dim DStr As String = ""
        ' Inverse of the non-leap month table, so 60 gives "3/1". Numbers above 365 yield December
        ' days past 31, for example 366 gives "12/32". Zero gives "1/0".
        If DayNumber > 334 Then
            DStr = "12/" & CStr(DayNumber - 334)
        ElseIf DayNumber > 304 Then
            DStr = "11/" & CStr(DayNumber - 304)
        ElseIf DayNumber > 273 Then
            DStr = "10/" & CStr(DayNumber - 273)
        ElseIf DayNumber > 243 Then
            DStr = "9/" & CStr(DayNumber - 243)
        ElseIf DayNumber > 212 Then
            DStr = "8/" & CStr(DayNumber - 212)
        ElseIf DayNumber > 181 Then
            DStr = "7/" & CStr(DayNumber - 181)
        ElseIf DayNumber > 151 Then
            DStr = "6/" & CStr(DayNumber - 151)
        ElseIf DayNumber > 120 Then
            DStr = "5/" & CStr(DayNumber - 120)
        ElseIf DayNumber > 90 Then
            DStr = "4/" & CStr(DayNumber - 90)
        ElseIf DayNumber > 59 Then
            DStr = "3/" & CStr(DayNumber - 59)
        ElseIf DayNumber > 31 Then
            DStr = "2/" & CStr(DayNumber - 31)
        Else
            DStr = "1/" & CStr(DayNumber)
        End If
        Return DStr
    End Function

    'Used to make writing debug statements easier.
    Public Sub DBGMSG(ByVal PM As clsProjectManager, ByVal myString As String)
    End Sub

    'An IDF name can only contain an underscore if it is a reversal.
    '  This needs knowledge of the use of underscores in the TBD spec but is needed so can be in this module
    Public Function ContainsUnderscore(myString As String) As Boolean
        ' True when at least one underscore is present anywhere in the string.
        Return UBound(myString.Split("_"c)) > 0
    End Function

    'Used by HVAC importers to find out what the target setpoints are during the day
    'Parses the lighting profile function from the TBD file
    'NOTE: only works for lighting profiles. For Heating/Cooling profile consider calling HvacTempExtremes instead
    Public Function GetTargetLightLevelFromFunc(ByVal PM As clsProjectManager, myProf As TBD.profile) As Double
        'A typical "lighting" function is "nlcle,0.0,0.0,287,0.0,400,1.0,441",
        '  in which the last two entries are the default which we want, 400 here
        'A typical "heating/cooling" function is "htghot,0.0,0.0,21.1,1.0,22.2,1.0,288.9,1.0,289.9,0.0,365.0,0.0"
        '  in which the next to last entry is the default we want, 289.9 here
        'This function should only ever be called for Lighting profiles

        Dim TargetLightLevel As Double = 0          'We start by setting where we want to end up
        Dim Vals() As String = myProf.[function].Split(","c)
        Try
            ' Which comma-separated field is read depends on the function type in the first field.
            ' Any conversion failure or missing field lands in the Catch and yields 0, and an
            ' unrecognised type also yields 0.
            Select Case Vals(0)
                Case "mlclg" : TargetLightLevel = CDbl(Vals(3)) 'We know the next to last entry is the down control level we want
                Case "mlcle" : TargetLightLevel = CDbl(Vals(5))   'End point value is lighting power exponent, so use next to last
                Case "plclg" : TargetLightLevel = CDbl(Vals(3))   'We know the next to last entry is the down control level we want
                Case "plcle" : TargetLightLevel = CDbl(Vals(5))   'End point value is lighting power exponent, so use next to last
                Case "nlcle" : TargetLightLevel = CDbl(Vals(4))
                Case Else
                    DBGMSG(PM, "Unrecognised lighting function")
            End Select
            Return TargetLightLevel
        Catch
            DBGMSG(PM, "Failed to analyse lighting function")
            Return 0
        End Try
    End Function


    'Parses the lighting profile function from the TBD file
    'Based on the profile and the wall to floor area ratio for this zone
    'NOTE: only works for lighting profiles
    Public Function GetLightEffFromFunc(ByVal PM As clsProjectManager, ByVal myProf As TBD.profile, ByVal TBDFileZone As TBD.zone) As Double
        'A typical "lighting" function is "nlcle,0.0,0.0,287,0.0,400,1.0,441",
        '  in which the last two entries are the default which we want, being 400 here
        'A typical "heating/cooling" function is "htghot,0.0,0.0,21.1,1.0,22.2,1.0,288.9,1.0,289.9,0.0,365.0,0.0"
        '  in which the next to last entry is the default we want, being 289.9 here

        Dim Vals() As String = myProf.[function].Split(","c)
        Dim TargetLightLevel As Double = 0          'We start by setting where we want to end up
        Dim WattsInput As Double = myProf.GetExtremeValue(True)
        Dim AreaInM2 As Double = TBDFileZone.wallFloorAreaRatio
        ' Capping at 8 bounds the factor below. A ratio of 2 gives (1.93 + 0.014 + 0.252) / 0.8 =
        ' 2.745, and the cap gives (1.93 + 0.056 + 4.032) / 0.8 = 7.5225.
        If AreaInM2 > 8 Then AreaInM2 = 8   'Place a cap on this value to avoid an absurd result
        Dim Mconvwattstriplefoot As Double = (1.93 + 0.007 * AreaInM2 + 0.063 * AreaInM2 * AreaInM2) / 0.8
        '  appropriate constant to multiply the watts input density value by for this zone
        '  to get the watts absed on the area

        Try
            Select Case Vals(0)
                ' A zero in Vals(3) produces Infinity rather than an exception, because these are
                ' Double divisions, so the Catch does not cover it.
                Case "mlclg" : TargetLightLevel = CDbl(Vals(4)) * 100.0 / CDbl(Vals(3))  'Value in Vals(4) is a percentage, need fractional light level
                Case "mlcle" : TargetLightLevel = WattsInput * CDbl(Vals(2)) * Mconvwattstriplefoot * 60 / CDbl(Vals(3))
                Case "plclg" : TargetLightLevel = CDbl(Vals(4)) * 100.0 / CDbl(Vals(3))   'Value in Vals(4) is a percentage, need fractional light level
                Case "plcle" : TargetLightLevel = WattsInput * CDbl(Vals(2)) * Mconvwattstriplefoot * 60 / CDbl(Vals(3))
                Case "nlcle" : TargetLightLevel = WattsInput * CDbl(Vals(2)) * Mconvwattstriplefoot * 60 / CDbl(Vals(3))
                Case Else
                    DBGMSG(PM, "Unrecognised lighting function")
            End Select
            Return TargetLightLevel
        Catch
            DBGMSG(PM, "Failed to analyse lighting function")
            Return 0
        End Try
    End Function

    'Given two angles in degrees, returns the angle between them in degrees
    '  Used to find angle between surface and window
    Public Function AngularSeparation(ByVal Ang1 As Single, ByVal Ang2 As Single)
        'Ensure both in range 0 TO 360
        While Ang1 < 0 : Ang1 += 360 : End While
        While Ang1 > 360 : Ang1 -= 360 : End While
        While Ang2 < 0 : Ang2 += 360 : End While
        While Ang2 > 360 : Ang2 -= 360 : End While
        Dim Res As Single = Ang1 - Ang2
        If Res > 180 Then Res = 360 - Res
        AngularSeparation = Res
    End Function

    'Function takes arguments A, B, C. It returns an array of 2 float values representing 
    'the solutions to a second order quadratic equation. The equation solved is 
    ' Ax^2 + Bx + C = 0. With the roots returned in Quad(0) and Quad(1)
    Public Function Quad(A As Single, B As Single, C As Single) As Single()
        Dim D As Single
        Dim Z(1) As Single 'Used for storage

        ' A negative discriminant makes Sqrt return NaN, so both roots come back NaN. A = 0 gives
        ' infinities or NaN instead of an error. For A = 1, B = -3, C = 2 the roots are 2 and 1.
        D = B * B - 4 * A * C
        D = Math.Sqrt(D)
        Z(0) = (-B + D) / (2 * A) 'First solution
        Z(1) = (-B - D) / (2 * A) 'Second solution
        Return Z
    End Function

    'AutoViewMode Progress display

    'Sets the stage progress bar to a given value
    Public Sub ProgStageValue(ByVal PM As clsProjectManager, ByVal val As Integer)
        ' With no project manager, the call counts as interactive and drives the form. In
        ' automation no UI is touched.
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ' ProgressBar.Value throws when val is outside the bar's Minimum to Maximum range.
            ProgressForm.ProgBarStage.Value = val
        End If
    End Sub


    'Shows the stage progress bar is visible is true, and hides it otherwise
    Public Sub ProgStageShow(ByVal PM As clsProjectManager, ByVal visible As Boolean)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            If visible Then ProgressForm.ProgBarStage.Show() Else ProgressForm.ProgBarStage.Hide()
        End If
    End Sub

    'Sets the main progress bar to a given value
    Public Sub ProgMainValue(ByVal PM As clsProjectManager, ByVal val As Integer)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ProgressForm.ProgBarMain.Value = val
        End If
    End Sub


    'Shows the main progress bar is visible is true, and hides it otherwise
    Public Sub ProgMainShow(ByVal PM As clsProjectManager, ByVal visible As Boolean)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            If visible Then ProgressForm.ProgBarMain.Show() Else ProgressForm.ProgBarMain.Hide()
        End If
    End Sub

    'Simply updates the progress display
    Public Sub ProgRefresh(ByVal PM As clsProjectManager)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ProgressForm.Refresh()
        End If
    End Sub

    'Puts text in the first status box
    Public Sub ProgStatusText1(ByVal PM As clsProjectManager, ByVal message As String)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ProgressForm.formProgStatus1.Text = message
        End If
    End Sub

    'Puts text in the second status box
    Public Sub ProgStatusText2(ByVal PM As clsProjectManager, ByVal message As String)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ProgressForm.formProgStatus2.Text = message
        End If
    End Sub

    'Sets the step progress bar to a given value
    Public Sub ProgStepValue(ByVal PM As clsProjectManager, ByVal val As Integer)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ProgressForm.ProgBarStep.Value = val
        End If
    End Sub

    'Shows the step progress bar is visible is true, and hides it otherwise
    Public Sub ProgStepShow(ByVal PM As clsProjectManager, ByVal visible As Boolean)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            If visible Then ProgressForm.ProgBarStep.Show() Else ProgressForm.ProgBarStep.Hide()
        End If
    End Sub

    'Shows the progress form, making it visible if true, and invisible otherwise
    Public Sub ProgFormShow(ByVal PM As clsProjectManager, ByVal visible As Boolean)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            If visible Then ProgressForm.Show() Else ProgressForm.Hide()
        End If
    End Sub

    'Puts text in the title bar
    Public Sub ProgFormText(ByVal PM As clsProjectManager, ByVal message As String)
        If PM Is Nothing OrElse Not PM.Options.Automation Then
            ProgressForm.Text = message
        End If
    End Sub

    'Need second version here as German uses comma decimal point.
    'In some Models a special numeric class is used to accommodate the decimal point being different for different locales.
    Function CorrectDecimalSeparator(original As String) As String
        ' Every comma is replaced, including thousands separators, so "1,234.5" becomes "1.234.5".
        Return original.Replace(",", ".")
    End Function
End Module
