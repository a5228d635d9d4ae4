' Saves the program's setup to a plain-text settings file and reads it back into the same
' module-level state it was written from: myDwellingData, myElementKeyRing, myStoreyData,
' myLivingGUIDs and globalOptions. The file is made of labelled sections (dwellings, building
' elements, storeys, living area zones, options) between START_SAP_DATA and END_SAP_DATA markers,
' one "LABEL = value" entry per line. ReadSettingsFile turns the file into one string in which
' each kept line is prefixed by ";". CheckVersionNumber and each Read...FromSettings routine split
' that string on ";" and scan it on their own for their section, so they do not depend on each
' other's call order. Dwelling and storey zone GUIDs are kept only if ZoneGUIDisinFile finds them
' in the building of myTBDDoc, so that document must be open before those two readers run. A
' missing section, a missing end marker or an entry they cannot parse leads each reader to
' ErrorAndExit.
Imports System.IO

Module modSettings

    Public Sub WriteSettingsToFile(ByVal path As String)
        ' The second argument False overwrites any existing file. It uses the same
        ' Encoding.Default that ReadSettingsFile reads with, so the text round-trips.
        Dim oStreamWriter As New StreamWriter(path, False, System.Text.Encoding.Default)
        Dim writeString As String
        Dim displayString As String
        Dim mySAPDwelling As clsSurveyDwelling
        Dim mySAPStorey As clsSurveyStorey
        Dim mySAPElement As clsElementKey

        'first write the correct stuff in
        displayString = "START_SAP_DATA"
        ' The version written here must be one of the values CheckVersionNumber accepts, or the
        ' program will reject its own file on the next read.
        displayString = displayString & vbNewLine & "VERSION = 9.5.7"
        displayString = displayString & vbNewLine & "START_DWELLING_DATA"
        ' Order matters: the reader starts a new dwelling at each DWELLING or COLDAREA line and
        ' attaches the following ZONEGUID lines to it, so each header must come before its own
        ' GUIDs.
        For Each mySAPDwelling In myDwellingData
            ' The cold-area flag is carried by the label alone. The reader sets ColdArea to True
            ' only for COLDAREA entries.
            If mySAPDwelling.ColdArea Then
                displayString = displayString & vbNewLine & "COLDAREA = " & mySAPDwelling.Name
            Else
                displayString = displayString & vbNewLine & "DWELLING = " & mySAPDwelling.Name
            End If
            For Each writeString In mySAPDwelling.GUIDs
                displayString = displayString & vbNewLine & "ZONEGUID = " & writeString
            Next
        Next
        displayString = displayString & vbNewLine & "END_DWELLING_DATA"

        displayString = displayString & vbNewLine & "START_BUILDING_ELEMENT_DATA"
        ' Each element becomes three lines with BEGUID first, because the reader creates the
        ' element on BEGUID and then fills in BETYPE and ZERO on the most recently created one.
        For Each mySAPElement In myElementKeyRing
            displayString = displayString & vbNewLine & "BEGUID = " & mySAPElement.GUID
            displayString = displayString & vbNewLine & "BETYPE = " & EnumToStringBEType(mySAPElement.SAPType)
            ' CStr of a Boolean gives "True" or "False", which CBool in ReadElementKeyFromSettings
            ' converts back.
            displayString = displayString & vbNewLine & "ZERO = " & CStr(mySAPElement.Zero)
        Next
        displayString = displayString & vbNewLine & "END_BUILDING_ELEMENT_DATA"

        displayString = displayString & vbNewLine & "START_STOREY_DATA"
        For Each mySAPStorey In myStoreyData
            displayString = displayString & vbNewLine & "STOREY = " & mySAPStorey.Name
            For Each writeString In mySAPStorey.GUIDs
                displayString = displayString & vbNewLine & "ZONEGUID = " & writeString
            Next
        Next
        displayString = displayString & vbNewLine & "END_STOREY_DATA"

        displayString = displayString & vbNewLine & "START_LIVING_AREA_DATA"
        ' Living area GUIDs sit directly in their section with no grouping header, unlike
        ' dwellings and storeys.
        For Each writeString In myLivingGUIDs
            displayString = displayString & vbNewLine & "ZONEGUID = " & writeString
        Next
        displayString = displayString & vbNewLine & "END_LIVING_AREA_DATA"

        ' Options are written as upper-case TRUE or FALSE because ReadOptionsFromSettings accepts
        ' only those exact strings.
        displayString = displayString & vbNewLine & "START_OPTIONS_DATA"
        If globalOptions.SummariseBridges Then
            displayString = displayString & vbNewLine & "SUMMARISE_BRIDGES = TRUE"
        Else
            displayString = displayString & vbNewLine & "SUMMARISE_BRIDGES = FALSE"
        End If
        If globalOptions.ExtraBridgingInfo Then
            displayString = displayString & vbNewLine & "EXTRA_BRIDGE_INFO = TRUE"
        Else
            displayString = displayString & vbNewLine & "EXTRA_BRIDGE_INFO = FALSE"
        End If
        If globalOptions.WireframeImages Then
            displayString = displayString & vbNewLine & "WIREFRAME_IMAGES = TRUE"
        Else
            displayString = displayString & vbNewLine & "WIREFRAME_IMAGES = FALSE"
        End If
        If globalOptions.PlanAssessorXML Then
            displayString = displayString & vbNewLine & "PLAN_ASSESSOR_XML = TRUE"
        Else
            displayString = displayString & vbNewLine & "PLAN_ASSESSOR_XML = FALSE"
        End If
        If globalOptions.JPADesignerXML Then
            displayString = displayString & vbNewLine & "JPA_DESIGNER_XML = TRUE"
        Else
            displayString = displayString & vbNewLine & "JPA_DESIGNER_XML = FALSE"
        End If
        If globalOptions.ReExport Then
            displayString = displayString & vbNewLine & "REEXPORT = TRUE"
        Else
            displayString = displayString & vbNewLine & "REEXPORT = FALSE"
        End If
        If globalOptions.CreateZoneGroups Then
            displayString = displayString & vbNewLine & "CREATE_ZONE_GROUPS = TRUE"
        Else
            displayString = displayString & vbNewLine & "CREATE_ZONE_GROUPS = FALSE"
        End If
        displayString = displayString & vbNewLine & "END_OPTIONS_DATA"
        displayString = displayString & vbNewLine & "END_SAP_DATA"
        ' The whole text is built in memory first and written with a single call.
        oStreamWriter.Write(displayString)
        oStreamWriter.Close()
        oStreamWriter.Dispose()
        oStreamWriter = Nothing
    End Sub

    ''' <summary>
    ''' Returns every line from the first line starting with START_SAP_DATA up to and including the
    ''' END_SAP_DATA line, each prefixed with ";". Blank lines and lines starting with "//" are
    ''' skipped. For example, the lines "START_SAP_DATA", "VERSION = 9.5.7" and "END_SAP_DATA" give
    ''' ";START_SAP_DATA;VERSION = 9.5.7;END_SAP_DATA". Because of the leading ";", element 0 of the
    ''' later Split is empty, which is why the readers loop from index 1.
    ''' </summary>
    Public Function ReadSettingsFile(filepath As String) As String
        Dim linecount As Long
        Dim displayString As String
        Dim ReadString As String
        Dim interimstring As String
        Dim myCollection As Collection
        Dim started As Boolean
        Dim ended As Boolean

        linecount = 0
        ReadString = ""
        interimstring = ""
        myCollection = New Collection
        started = False
        ended = False
        Using myStreamReader As New StreamReader(filepath, System.Text.Encoding.Default)
            ' The END_SAP_DATA test runs before the append below, so the end line itself is still
            ' included before the loop stops.
            Do Until myStreamReader.EndOfStream Or ended
                ReadString = myStreamReader.ReadLine
                ' Left compares only a prefix, so a line such as "START_SAP_DATA x" also starts
                ' capture, and all lines before it are ignored.
                If Not started And Left(ReadString, 14) = "START_SAP_DATA" Then
                    started = True
                ElseIf Left(ReadString, 12) = "END_SAP_DATA" Then
                    ended = True
                End If
                If started Then
                    ' Only truly empty lines are dropped. A line holding only spaces is kept and
                    ' becomes an entry with no "=".
                    If ReadString <> "" Then
                        If Left(ReadString, 2) <> "//" Then
                            interimstring = interimstring & ";" & ReadString
                        End If
                    End If
                    ' linecount also counts skipped blank and comment lines, so a chunk can hold
                    ' fewer than 50 entries.
                    linecount = linecount + 1
                    ' Every 50 lines the text gathered so far is moved into the collection as one
                    ' chunk and the buffer is restarted. Joining the chunks in order gives the
                    ' same text as one long concatenation.
                    If linecount Mod 50 = 0 Then
                        displayString = interimstring
                        myCollection.Add(displayString)
                        interimstring = ""
                    End If
                End If
            Loop
            ' Stores the final partial chunk, which may be empty.
            myCollection.Add(interimstring)
        End Using
        interimstring = ""
        ' The chunks are rejoined in the order they were added. Both branches produce plain
        ' concatenation, so an empty first chunk changes nothing.
        For Each ReadString In myCollection
            If interimstring = "" Then
                interimstring = ReadString
            Else
                interimstring = interimstring & ReadString
            End If
        Next
        Return interimstring
    End Function

    ''' <summary>
    ''' Looks for the first VERSION entry anywhere in the settings string and lets the run continue
    ''' only if its value is in the accepted list.
    ''' </summary>
    Public Sub CheckVersionNumber(ByVal settingstring As String)
        Dim settingsarray() As String
        Dim i As Integer
        Dim myString As String
        Dim labelPart As String
        Dim stringPart As String
        Dim myFound As Boolean

        settingsarray = settingstring.Split(";"c)
        For i = 1 To settingsarray.Length - 1
            myString = settingsarray(i)
            stringPart = ""
            ' Split on "=" and take index 1, so "VERSION = 9.5.7" gives "VERSION" and "9.5.7"
            ' after Trim. Entries without "=" are skipped by the test below before index 1 is
            ' read.
            labelPart = Trim(myString.Split("="c)(0))
            If myString.Contains("=") Then
                stringPart = Trim(myString.Split("="c)(1))
            Else
                Continue For
            End If

            If labelPart = "VERSION" Then
                myFound = False
                Select Case stringPart
                    Case "9.4.0", "9.4", "9.4.1", "9.4.2", "9.4.3", "9.4.4", "9.5.0", "9.5.1", "9.5.2", "9.5.3", "9.5.4", "9.5.5", "9.5.6", "9.5.7"
                        myFound = True
                    Case Else
                        myFound = False
                End Select
                ' Any value outside the listed set, including a malformed one, reaches this
                ' branch.
                If Not myFound Then
                    ErrorAndExit("Cannot open settings files from a Tas version later than v9.5.7.")
                    Return
                End If
                ' Only the first VERSION entry is judged, and any later ones are never looked at.
                Return
            End If
        Next
        ' Reached only when no entry labelled VERSION with an "=" exists.
        ErrorAndExit("Did not find version number in settings file. Please delete settings file and start again.")
    End Sub

    ''' <summary>
    ''' Reads the ZONEGUID entries between START_LIVING_AREA_DATA and END_LIVING_AREA_DATA into
    ''' myLivingGUIDs, with each GUID also used as its key. Unlike the dwelling and storey readers,
    ''' it does not check these GUIDs against the building. Entries are added to whatever
    ''' myLivingGUIDs already holds.
    ''' </summary>
    Public Sub ReadLivingAreaSetupFromSettings(ByVal settingstring As String)
        Dim settingsarray() As String
        Dim i As Integer
        Dim myString As String
        Dim labelPart As String
        Dim stringPart As String

        settingsarray = settingstring.Split(";"c)
        For i = 1 To settingsarray.Length - 1
            myString = settingsarray(i)
            ' Section markers must match the whole entry exactly; trailing spaces stop a match.
            If myString = "START_LIVING_AREA_DATA" Then
                ' The inner loop moves the For counter itself, so the section's entries are
                ' consumed here rather than revisited by the outer loop.
                i = i + 1
                ' If the end marker is missing, this loop runs off the array, the For ends as
                ' well, and control falls to the final ErrorAndExit.
                Do While i < settingsarray.Length
                    myString = settingsarray(i)
                    If myString = "END_LIVING_AREA_DATA" Then
                        Exit Sub
                    Else
                        stringPart = ""
                        labelPart = Trim(myString.Split("="c)(0))
                        ' An entry with no "=" splits into a single element, so reading index 1
                        ' throws and lands in the Catch.
                        Try
                            stringPart = Trim(myString.Split("="c)(1))
                        Catch
                            ErrorAndExit("Failed to read living area setup from settings file.")
                            Exit Sub
                        End Try

                        If labelPart = "ZONEGUID" Then
                            myLivingGUIDs.Add(stringPart, stringPart)
                        Else
                            ErrorAndExit("Failed to read living area setup from settings file.")
                            Exit Sub
                        End If
                    End If
                    i = i + 1
                Loop
            End If
        Next
        ' Reached when the section never starts or never ends. A complete section always leaves
        ' through Exit Sub above.
        ErrorAndExit("Failed to read living area setup from settings file.")
    End Sub

    ''' <summary>
    ''' Rebuilds dwellings from the section between START_DWELLING_DATA and END_DWELLING_DATA.
    ''' DWELLING and COLDAREA entries create a new dwelling and add it straight to myDwellingData,
    ''' so a dwelling with no zones is still kept. Each ZONEGUID goes to the dwelling created most
    ''' recently.
    ''' </summary>
    Public Sub ReadDwellingSetupFromSettings(ByVal settingstring As String)
        Dim settingsarray() As String
        Dim i As Integer
        Dim myString As String
        Dim labelPart As String
        Dim stringPart As String
        Dim myDwelling As clsSurveyDwelling

        settingsarray = settingstring.Split(";"c)
        For i = 1 To settingsarray.Length - 1
            myString = settingsarray(i)
            If myString = "START_DWELLING_DATA" Then
                i = i + 1
                ' Stays Nothing until the first header, which lets the ZONEGUID branch detect a
                ' GUID that comes before any dwelling.
                myDwelling = Nothing
                Do While i < settingsarray.Length
                    myString = settingsarray(i)
                    If myString = "END_DWELLING_DATA" Then
                        Exit Sub
                    Else
                        stringPart = ""
                        labelPart = Trim(myString.Split("="c)(0))
                        Try
                            stringPart = Trim(myString.Split("="c)(1))
                        Catch
                            ErrorAndExit("Failed to read dwelling setup from settings file.")
                            Exit Sub
                        End Try

                        If labelPart = "DWELLING" Then
                            myDwelling = New clsSurveyDwelling
                            myDwelling.Name = stringPart
                            myDwellingData.Add(myDwelling)
                        ElseIf labelPart = "COLDAREA" Then
                            myDwelling = New clsSurveyDwelling
                            myDwelling.Name = stringPart
                            myDwelling.ColdArea = True
                            myDwellingData.Add(myDwelling)
                        ElseIf labelPart = "ZONEGUID" Then
                            If myDwelling Is Nothing Then
                                ErrorAndExit("Failed to read dwelling setup from settings file.")
                                Exit Sub
                            End If
                            ' A GUID not found in the open building is dropped without an error,
                            ' so zones removed from the model disappear from the dwelling.
                            If ZoneGUIDisinFile(stringPart) Then myDwelling.GUIDs.Add(stringPart, stringPart)
                        Else
                            ErrorAndExit("Failed to read dwelling setup from settings file.")
                            Exit Sub
                        End If
                    End If
                    i = i + 1
                Loop
            End If
        Next
        ErrorAndExit("Failed to read dwelling setup from settings file.")
    End Sub

    ''' <summary>
    ''' Returns True only when FindZoneNoCreate on the building of myTBDDoc gives back a zone object
    ''' for this GUID. myTBDDoc must therefore refer to an open document whenever the dwelling or
    ''' storey readers run.
    ''' </summary>
    Public Function ZoneGUIDisinFile(ByVal testGUID As String) As Boolean
        Dim myZone As TBD.IZone

        Dim myBuilding As TBD.IBuilding
        myBuilding = myTBDDoc.Building
        myZone = myBuilding.FindZoneNoCreate(testGUID)
        If myZone IsNot Nothing Then Return True Else Return False
    End Function

    ''' <summary>
    ''' Rebuilds myElementKeyRing from the START_BUILDING_ELEMENT_DATA section. Each BEGUID creates
    ''' an element and adds it at once, and the following BETYPE and ZERO entries set fields on that
    ''' element. An element missing either of those keeps the default for that field.
    ''' </summary>
    Public Sub ReadElementKeyFromSettings(ByVal settingstring As String)
        Dim settingsarray() As String
        Dim i As Integer
        Dim myString As String
        Dim labelPart As String
        Dim stringPart As String
        Dim myElement As clsElementKey

        settingsarray = settingstring.Split(";"c)
        For i = 1 To settingsarray.Length - 1
            myString = settingsarray(i)
            If myString = "START_BUILDING_ELEMENT_DATA" Then
                i = i + 1
                myElement = Nothing
                Do While i < settingsarray.Length
                    myString = settingsarray(i)
                    If myString = "END_BUILDING_ELEMENT_DATA" Then
                        Exit Sub
                    Else
                        stringPart = ""
                        labelPart = Trim(myString.Split("="c)(0))
                        Try
                            stringPart = Trim(myString.Split("="c)(1))
                        Catch
                            ErrorAndExit("Failed to read building element details from settings file.")
                            Exit Sub
                        End Try

                        ' A repeated BEGUID adds a second element with the same GUID; it does not
                        ' update the first.
                        If labelPart = "BEGUID" Then
                            myElement = New clsElementKey
                            myElement.GUID = stringPart
                            myElementKeyRing.Add(myElement)
                        ElseIf labelPart = "BETYPE" Then
                            If myElement Is Nothing Then
                                ErrorAndExit("Failed to read building element details from settings file.")
                                Exit Sub
                            End If
                            ' StringToEnumBEType turns the text back into the type value that
                            ' EnumToStringBEType wrote.
                            myElement.SAPType = StringToEnumBEType(stringPart)
                        ElseIf labelPart = "ZERO" Then
                            If myElement Is Nothing Then
                                ErrorAndExit("Failed to read building element details from settings file.")
                                Exit Sub
                            End If
                            ' CBool accepts the "True" or "False" text produced by CStr in
                            ' WriteSettingsToFile.
                            myElement.Zero = CBool(stringPart)
                        Else
                            ErrorAndExit("Failed to read building element details from settings file.")
                            Exit Sub
                        End If
                    End If
                    i = i + 1
                Loop
            End If
        Next
        ErrorAndExit("Failed to read building element details from settings file.")
    End Sub

    ''' <summary>
    ''' Rebuilds myStoreyData from the START_STOREY_DATA section in the same pattern as the dwelling
    ''' reader. Each STOREY entry starts a storey, and the following ZONEGUID entries are kept only
    ''' if the zone exists in the open building.
    ''' </summary>
    Public Sub ReadStoreySetupFromSettings(ByVal settingstring As String)
        Dim settingsarray() As String
        Dim i As Integer
        Dim myString As String
        Dim labelPart As String
        Dim stringPart As String
        Dim myStorey As clsSurveyStorey

        settingsarray = settingstring.Split(";"c)
        For i = 1 To settingsarray.Length - 1
            myString = settingsarray(i)
            If myString = "START_STOREY_DATA" Then
                i = i + 1
                ' Stays Nothing until the first STOREY, so a ZONEGUID before any storey is
                ' reported as a failure.
                myStorey = Nothing
                Do While i < settingsarray.Length
                    myString = settingsarray(i)
                    If myString = "END_STOREY_DATA" Then
                        Exit Sub
                    Else
                        stringPart = ""
                        labelPart = Trim(myString.Split("="c)(0))
                        Try
                            stringPart = Trim(myString.Split("="c)(1))
                        Catch
                            ErrorAndExit("Failed to read storey setup from settings file.")
                            Exit Sub
                        End Try

                        If labelPart = "STOREY" Then
                            myStorey = New clsSurveyStorey
                            myStorey.Name = stringPart
                            myStoreyData.Add(myStorey)
                        ElseIf labelPart = "ZONEGUID" Then
                            If myStorey Is Nothing Then
                                ErrorAndExit("Failed to read storey setup from settings file.")
                                Exit Sub
                            End If
                            ' A zone GUID missing from the building is skipped silently, and its
                            ' storey is still kept.
                            If ZoneGUIDisinFile(stringPart) Then myStorey.GUIDs.Add(stringPart, stringPart)
                        Else
                            ErrorAndExit("Failed to read storey setup from settings file.")
                            Exit Sub
                        End If
                    End If
                    i = i + 1
                Loop
            End If
        Next
        ErrorAndExit("Failed to read storey setup from settings file.")
    End Sub

    ''' <summary>
    ''' Sets fields of globalOptions from the START_OPTIONS_DATA section. Keys may appear in any
    ''' order, and a key that is absent leaves its option unchanged. Each value must be exactly TRUE
    ''' or FALSE in upper case; "True" or any other text ends with an error.
    ''' </summary>
    Public Sub ReadOptionsFromSettings(ByVal settingstring As String)
        Dim settingsarray() As String
        Dim i As Integer
        Dim myString As String
        Dim labelPart As String
        Dim stringPart As String

        settingsarray = settingstring.Split(";"c)
        For i = 1 To settingsarray.Length - 1
            myString = settingsarray(i)
            If myString = "START_OPTIONS_DATA" Then
                i = i + 1
                Do While i < settingsarray.Length
                    myString = settingsarray(i)
                    If myString = "END_OPTIONS_DATA" Then
                        Exit Sub
                    Else
                        stringPart = ""
                        labelPart = Trim(myString.Split("="c)(0))
                        Try
                            stringPart = Trim(myString.Split("="c)(1))
                        Catch
                            ErrorAndExit("Failed to read user options from settings file.")
                            Exit Sub
                        End Try

                        If labelPart = "SUMMARISE_BRIDGES" Then
                            If stringPart = "TRUE" Then
                                globalOptions.SummariseBridges = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.SummariseBridges = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        ElseIf labelPart = "EXTRA_BRIDGE_INFO" Then
                            If stringPart = "TRUE" Then
                                globalOptions.ExtraBridgingInfo = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.ExtraBridgingInfo = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        ElseIf labelPart = "WIREFRAME_IMAGES" Then
                            If stringPart = "TRUE" Then
                                globalOptions.WireframeImages = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.WireframeImages = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        ElseIf labelPart = "PLAN_ASSESSOR_XML" Then
                            If stringPart = "TRUE" Then
                                globalOptions.PlanAssessorXML = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.PlanAssessorXML = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        ElseIf labelPart = "JPA_DESIGNER_XML" Then
                            If stringPart = "TRUE" Then
                                globalOptions.JPADesignerXML = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.JPADesignerXML = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        ElseIf labelPart = "REEXPORT" Then
                            If stringPart = "TRUE" Then
                                globalOptions.ReExport = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.ReExport = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        ElseIf labelPart = "CREATE_ZONE_GROUPS" Then
                            If stringPart = "TRUE" Then
                                globalOptions.CreateZoneGroups = True
                            ElseIf stringPart = "FALSE" Then
                                globalOptions.CreateZoneGroups = False
                            Else
                                ErrorAndExit("Failed to read user options from settings file.")
                                Exit Sub
                            End If
                        Else
                            ' Any label not in the list stops the read, so a file holding an
                            ' option this code does not know cannot be loaded.
                            ErrorAndExit("Failed to read user options from settings file.")
                            Exit Sub
                        End If
                    End If
                    i = i + 1
                Loop
            End If
        Next
        ' Reached when the options section is missing or has no END_OPTIONS_DATA marker.
        ErrorAndExit("Failed to read user options from settings file.")
    End Sub

End Module
