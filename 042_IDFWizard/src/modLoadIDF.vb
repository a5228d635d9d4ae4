Imports System.IO
Imports System.Text
Module modLoadIDF

    ''' <summary>
    ''' Reads the file twice. The first pass only counts lines, to scale the progress bar. The
    ''' second pass keeps the text of non-comment lines, each preceded by two spaces, in chunks of
    ''' 500 lines, and then joins the chunks. Each append therefore works on a chunk-sized string
    ''' rather than the whole file.
    ''' </summary>
    Function ReadIDFFileToString(PM As clsProjectManager) As String

        Dim myFileName As String = PM.IDFPath
        Dim myCounter As Long = 0
        Dim myProgress As Integer, myMaxProgress As Integer
        Dim myRecord As String = ""
        Dim myString As String = ""
        Dim myNumberOfLines As Long
        Dim myArray As Collection

        ' Get the file's number of lines
        Using myStreamReader As StreamReader = New StreamReader(myFileName, System.Text.Encoding.Default)
            Do While Not myStreamReader.EndOfStream
                myRecord = myStreamReader.ReadLine()
                myCounter += 1
            Loop
        End Using
        myNumberOfLines = myCounter
        myCounter = 0

        ' Prepare progress bars
        myMaxProgress = 0
        ProgStageValue(PM, 0)
        ProgStageShow(PM, True)
        ProgMainValue(PM, 0)
        ProgMainShow(PM, True)

        ' Create the string collection
        myArray = New Collection()

        ' Uses the same encoding as the counting pass, so both passes see the same number of
        ' lines.
        Using myStreamReader As StreamReader = New StreamReader(myFileName, System.Text.Encoding.Default)
            Do While Not myStreamReader.EndOfStream

                myRecord = myStreamReader.ReadLine()

                ' Ignore comment lines
                If myRecord <> "" AndAlso Left(myRecord, 1) <> "!" Then

                    ' Remove any comments directly after the line
                    myRecord = Trim$(RemoveCommentPart(myRecord))

                    ' If line is not empty, append to previous one
                    If myRecord <> "" Then myString = myString & "  " & myRecord

                End If

                myCounter += 1

                ' Update the progress bars every 500 records
                If myCounter Mod 500 = 0 Then

                    ' Store the variable to add to the array
                    Dim myStringPointer As String = myString

                    ' Add to the array
                    myArray.Add(myStringPointer)
                    ' A chunk is stored every 500 lines whether or not it holds any text, so a
                    ' chunk can be an empty string.
                    myString = ""

                    ' Calculate the progress and update the progress bars
                    myProgress = 50 * ((myCounter * myCounter) / (myNumberOfLines * myNumberOfLines))
                    ProgStageValue(PM, myProgress)
                    ProgMainValue(PM, CalculateMainBarValue(1, 5, 1, 1, ((50 * (myCounter * myCounter)) / (myNumberOfLines * myNumberOfLines))))
                    ' The bars are redrawn only when the rounded value rises, not on every update.
                    If myProgress > myMaxProgress Then
                        myMaxProgress = myProgress
                        ProgRefresh(PM)
                    End If
                    ' Lets the form repaint the bars and handle input during long reads.
                    Application.DoEvents()

                    ' End of if to reach 500th record
                End If

                ' End of reading lines loop
            Loop

            ' Add the last string to the array (it was not added in the loop)
            myArray.Add(myString)

        End Using


        ' Initialize the final string
        myString = ""

        ' Loop through the Collection
        For Each thisString As String In myArray
            ' Empty chunks at the start leave myString empty, so the first non-empty chunk is
            ' taken without a separator.
            If myString = "" Then
                myString = thisString
            Else
                myString = myString & "  " & thisString
            End If
        Next thisString

        ' The result starts with the two spaces of the first kept line. Chunk boundaries carry
        ' four spaces.
        Return myString

    End Function

    ''' <summary>
    ''' Returns the text before the first "!", or the whole string if there is none. Any "!" ends
    ''' the kept text, including one inside a field value.
    ''' </summary>
    Function RemoveCommentPart(ByVal thisString As String) As String
        ' This function removes comment characters (!).
        ' It removes them from that character and after

        ' Remove the part after ! if it exists
        Dim subStr As String() = thisString.Split("!"c)
        Return subStr(0)
    End Function

    ''' <summary>
    ''' Keeps the text before the first ";" and then before the first ",". For example, "Version,"
    ''' gives "Version", and "22.1;" gives "22.1".
    ''' </summary>
    Function RemovePunctuation(ByVal thisString As String) As String
        ' This function removes separation characters. ';' and ','.

        ' Separate from ; to the end
        Dim subStr As String = Split(thisString, ";")(0)

        ' Separate from , to the end
        subStr = Split(subStr, ",")(0)

        Return subStr
    End Function


    ''' <summary>
    ''' If the element at Index ends in ";", Index is left unchanged and False is returned.
    ''' Otherwise Index is advanced to the next element ending in "," or ";", and True is returned.
    ''' A terminating element must exist before the end of the array.
    ''' </summary>
    Function NextValue(ByRef Index As Long, myArray() As String) As Boolean

        ' Check if the next line is the followng field or belongs to this field
        If EndsInSemicolon(myArray(Index)) Then

            ' If ends in ; then there are no other lines with values
            NextValue = False

            ' If not, there are additional values and they reach Index
        Else
            ' Loop through the additional lines
            Do
                Index += 1
            Loop Until EndsInCommaOrSemicolon(myArray(Index))
            NextValue = True
        End If

    End Function

    ''' <summary>
    ''' The version must be found before any extraction. The search only runs while Index is below
    ''' the upper bound, so Index + 1 always exists.
    ''' </summary>
    Sub IDFToClasses(PM As clsProjectManager, myArray() As String)

        Dim Index As Long
        Dim versionNumber As Boolean = False

        ' Loop through the array records
        For Index = LBound(myArray) To UBound(myArray)

            ' Check if the Version Version field exists first
            If Index < UBound(myArray) AndAlso versionNumber = False Then

                ' Check the special condition of version field name and value in a single row
                If EndsInCommaOrSemicolon(myArray(Index)) AndAlso LCase(RemovePunctuation(myArray(Index))) = "version" Then

                    ' Extract the first two-digit version number from the next record
                    Dim splited As String() = RemovePunctuation(myArray(Index + 1)).Split("."c)
                    ' Keeps the major and minor parts only. For example, "22.1.0;" gives "22.1",
                    ' and "9" stays "9".
                    Dim versionStr As String = splited(0)

                    ' Add the decimals of the version number
                    If splited.Length > 1 Then versionStr = versionStr & "." & splited(1)

                    PM.IDF.Version = versionStr

                    ' Exit
                    Index = UBound(myArray)
                    versionNumber = True

                End If
            End If

        Next Index

        ' If the IDF Version was not found, exit
        If versionNumber = False Then
            ErrorAndExit(PM, FmtStr("STR_CouldNotFindVersionNumber"), "0097")
        End If

        ' Check File Version
        If PM.IDF.Version > 22.2 Then
            ' Versions above 22.2
            ErrorAndExit(PM, FmtStr("STR_IDFVns10AndAboveNotSpprtd"), "0126")

        ElseIf PM.IDF.Version >= 6 AndAlso PM.IDF.Version <= 22.2 Then
            ' Versions 6 to 22.2
            ExtractAllIDFData(PM, myArray)

        ElseIf PM.IDF.Version < 6 Then
            ' Versions below 6
            ErrorAndExit(PM, FmtStr("STR_OnlyIDFVns6AndAboveAreSpprtd") & vbNewLine & vbNewLine &
                        FmtStr("STR_OlderFilesMayBeEvolved"), "0099")

        Else
            ' Versions not included in previous 3 statements
            ErrorAndExit(PM, FmtStr("FMT_UnexpectedIDFVersionDetected", PM.IDF.Version), "0100")

        End If

        ' File was inadvertently wrong, no surfaces were imported
        If PM.IDF.Surfaces.Count = 0 Then
            ' This runs after extraction, so it also catches a file that parsed but held no
            ' BuildingSurface:Detailed objects.
            ErrorAndExit(PM, FmtStr("STR_NoSurfacesFoundInFile"), "0115")
        End If


    End Sub

    ''' <summary>
    ''' Walks the records as a two-state reader. While needsName is True, the next element ending in
    ''' "," or ";" is taken as an object type and its handler gets Index + 1, the first field. After
    ''' that, elements are skipped until one ends in ";", which closes the object. Elements without
    ''' a delimiter, met while a type is expected, are skipped.
    ''' </summary>
    Sub ExtractAllIDFData(PM As clsProjectManager, ByVal myArray() As String)

        Dim myDataClass As String ' IDF data class name
        Dim testStr As String
        Dim Index As Long
        Dim myArrayBound As Long = UBound(myArray)
        Dim needsName As Boolean = True
        Dim myProgress As Integer, myMaxProgress As Integer = 0
        Dim newVersion As Boolean

        ' Set the lowest version number that has the new syntax
        newVersion = PM.IDF.Version >= 9

        ' Loop through the array records. Exclude the last 2 records
        For Index = LBound(myArray) To (myArrayBound - 2)

            ' Update user every 100 records
            If Index Mod 100 = 0 Then
                ' The stage bar runs from 70 to 95 over this loop. For example, Index 4000 of a
                ' bound of 10000 gives 70 + 10 = 80.
                myProgress = 70 + (Index / myArrayBound * 25)
                ProgStageValue(PM, myProgress)
                ProgMainValue(PM, CalculateMainBarValue(1, 5, 1, 1, myProgress))
                If myProgress > myMaxProgress Then
                    ProgRefresh(PM)
                    myMaxProgress = myProgress
                End If
                Application.DoEvents()
            End If

            ' If a name is expected, fetch the name
            If needsName = True Then

                ' Fetch the Objecttype of the Object into key
                If EndsInCommaOrSemicolon(myArray(Index)) Then

                    ' Fetch Objecttype of the Object
                    myDataClass = myArray(Index)

                    ' Remove comma
                    myDataClass = RemovePunctuation(myDataClass)

                    ' Set the name of object
                    testStr = LCase(myDataClass)

                    ' The type is matched in lowercase, so matching is case-insensitive. A type
                    ' with no Case here is ignored, and its fields are skipped by the semicolon
                    ' search.
                    Select Case testStr

                        ' *******************
                        ' ** BUILDING DATA **
                        ' *******************

                        Case "building"
                            ExtractIDFDataBuilding(PM, Index + 1, myArray)

                            ' *********************
                            ' ** SURFACES - GEOM **
                            ' *********************

                        Case "buildingsurface:detailed"
                            ExtractIDFDataSurface(PM, Index + 1, myArray)


                        ' *******************************
                        ' ** WALL CONSTRUCTION OBJECTS
                        ' ** Extract the Construction object
                        ' *******************************

                        Case "construction"
                            ExtractIDFDataConstruction(PM, Index + 1, myArray)

                            ' Create a fake Construction that will be replaced when the referenced material is imported

                        Case "construction:cfactorundergroundwall",
                             "construction:ffactorgroundfloor"

                            CreatePlaceholderUGConstruction(PM, Index + 1, myArray)

                            ' Create a fake Construction that will be replaced when the referenced material is imported

                        Case "construction:complexfenestrationstate"
                            CreatePlaceholderGlassConstruction(PM, Index + 1, myArray)

                            ' *******************************
                            ' ** INTERNAL SOURCE CONSTRUCTION OBJECTS
                            ' ** Import the Construction object
                            ' *******************************

                        Case "construction:internalsource"
                            ExtractIDFDataConstructionInternalSource(PM, Index + 1, myArray)

                            ' *********************
                            ' ** WINDOW / DOOR OBJECT
                            ' *********************

                        Case "door"
                            ExtractIDFDataWindowDoor(PM, Index + 1, myArray, True)

                            ' *********************
                            ' ** EQUIPMENT OBJECTS
                            ' *********************

                        Case "electricequipment", "gasequipment"
                            ' Internal-load objects are read only when the InternalConditions
                            ' option is set. Otherwise they are skipped like unknown types.
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataEquipment(PM, Index + 1, testStr, myArray)
                            End If

                        Case "fenestrationsurface:detailed"
                            ' From version 9, fenestration surfaces are read by a separate
                            ' extractor. The choice is fixed once by newVersion.
                            If newVersion Then
                                ' Versions 9 onwards
                                ExtractIDFDataFenestrationSurface9(PM, Index + 1, myArray)
                            Else
                                ' Versions below 9
                                ExtractIDFDataFenestrationSurface(PM, Index + 1, myArray)
                            End If

                            ' *********************
                            ' ** GLOBAL GEOMETRY RULES OBJECT
                            ' *********************

                        Case "globalgeometryrules"
                            ExtractIDFDataGlobalGeom(PM, Index + 1, myArray)

                            ' *********************
                            ' ** INTERNAL MASS OBJECTS
                            ' ** Read the Construction & Zone names
                            ' *********************

                        Case "internalmass"
                            ExtractIDFDataInternalMass(PM, Index + 1, myArray)

                            ' *********************
                            ' ** LIGHTING OBJECTS
                            ' *********************

                        Case "lights"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataLights(PM, Index + 1, myArray)
                            End If

                            ' *********************
                            ' ** MATERIALS OBJECTS
                            ' *********************

                        Case "material", "material:nomass", "material:infraredtransparent"
                            ExtractIDFDataMaterial(PM, Index + 1, testStr, myArray)

                        Case "material:airgap"
                            CreateAirGapMaterial(PM, Index + 1, myArray)

                            ' Create a fake material that will be replaced when the referenced material is imported

                        Case "material:roofvegetation"
                            CreatePlaceholderMaterial(PM, Index + 1, myArray)


                            ' *********************
                            ' ** PEOPLE OBJECTS
                            ' *********************

                        Case "people"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataPeople(PM, Index + 1, myArray)
                            End If

                            ' *********************
                            ' ** RUN PERIOD Special Days OBJECTS
                            ' *********************

                        Case "runperiodcontrol:specialdays"
                            ExtractIDFDataSpecialDay(PM, Index + 1, myArray)

                            ' *********************
                            ' ** SCHEDULES OBJECTS
                            ' *********************

                        Case "schedule:compact"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataAnnScheduleCompact(PM, Index + 1, myArray)
                            End If

                        Case "schedule:constant"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataConstantSched(PM, Index + 1, myArray)
                            End If

                        Case "schedule:day:hourly"
                            If PM.Options.InternalConditions Then
                                ' Fields are the same as the Interval Schedule
                                ExtractIDFDataDaySchedOther(PM, Index + 1, myArray)
                            End If

                        Case "schedule:day:interval"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataDayScheduleInterval(PM, Index + 1, myArray)
                            End If

                        Case "schedule:day:list"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataDaySchedList(PM, Index + 1, myArray)
                            End If

                        Case "schedule:file"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataFileSched(PM, Index + 1, myArray)
                            End If

                        Case "schedule:week:compact"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataWkScheduleCompact(PM, Index + 1, myArray)
                            End If

                        Case "schedule:week:daily"
                            If PM.Options.InternalConditions Then
                                ' Fields are the same as schedule week compact
                                ExtractIDFDataWeekSchedOther(PM, Index + 1, myArray)
                            End If

                        Case "schedule:year"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataScheduleYear(PM, Index + 1, myArray)

                            End If

                            ' *********************
                            ' ** SPACE OBJECT
                            ' *********************

                        Case "space"
                            ExtractIDFDataSpace(PM, Index + 1, myArray)

                            ' *********************
                            ' ** SPACE LIST OBJECTS
                            ' *********************

                        Case "spacelist"
                            ExtractIDFDataSpaceList(PM, Index + 1, myArray)

                            ' *********************
                            ' ** THERMOSTAT OBJECTS
                            ' *********************

                        Case "thermostatsetpoint:dualsetpoint"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataThermDualSetpoint(PM, Index + 1, myArray)
                            End If

                        Case "thermostatsetpoint:singlecooling"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataThermCoolSetpoint(PM, Index + 1, myArray)
                            End If

                        Case "thermostatsetpoint:singleheating"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataThermHeatSetpoint(PM, Index + 1, myArray)

                            End If

                        Case "thermostatsetpoint:singleheatingorcooling"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataThermSingleSetpoint(PM, Index + 1, myArray)
                            End If
                            ' *********************
                            ' ** WINDOW SHADE OBJECTS
                            ' *********************

                        Case "windowmaterial:blind", "windowmaterial:shade"
                            ExtractIDFDataBlind(PM, Index + 1, myArray)

                        Case "window"
                            ExtractIDFDataWindowDoor(PM, Index + 1, myArray, False)


                            ' *********************
                            ' ** WINDOW Frame & Divider OBJECT
                            ' *********************

                        Case "windowproperty:frameanddivider"
                            ExtractIDFDataFrame(PM, Index + 1, myArray)

                            ' *********************
                            ' ** WINDOW GAS & MIXTURE OBJECTS
                            ' *********************

                        Case "windowmaterial:gas"
                            ExtractIDFDataWindowGas(PM, Index + 1, myArray)

                        Case "windowmaterial:gasmixture"
                            ExtractIDFDataWindowGasMixture(PM, Index + 1, myArray)

                            ' *********************
                            ' ** WINDOW PANE OBJECT
                            ' *********************

                        Case "windowmaterial:glazing"
                            ExtractIDFDataPane(PM, Index + 1, myArray)

                            ' *********************
                            ' ** WINDOW SIMPLE GLAZING SYSTEM OBJECT
                            ' *********************

                        Case "windowmaterial:simpleglazingsystem"
                            ExtractIDFDataSimpleGlazingSystem(PM, Index + 1, myArray)

                            ' *********************
                            ' ** ZONE
                            ' *********************

                        Case "zone"
                            ExtractIDFDataZone(PM, Index + 1, myArray)

                            ' *********************
                            ' ** ZONECONTROL HUMIDISTAT
                            ' *********************

                        Case "zonecontrol:humidistat"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataHumidistat(PM, Index + 1, myArray)
                            End If

                        Case "zonecontrol:thermostat"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataThermostatZC(PM, Index + 1, myArray)
                            End If

                            ' *********************
                            ' ** ZONEGROUP
                            ' *********************
                        Case "zonegroup"
                            ExtractIDFDataZoneGroup(PM, Index + 1, myArray)

                            ' *********************
                            ' ** INFILTRATION
                            ' *********************
                        Case "zoneinfiltration:designflowrate"
                            If PM.Options.InternalConditions Then
                                ExtractIDFDataInfiltration(PM, Index + 1, myArray)
                            End If

                            ' *********************
                            ' ** ZONE LIST
                            ' *********************

                        Case "zonelist"
                            ExtractIDFDataZoneList(PM, Index + 1, myArray)

                            ' *******************************
                            ' ** UNSUPPORTED DATA TYPES
                            ' *******************************

                        Case "construction:windowdatafile", "construction:windowequivalentlayer", "windowmaterial:screen"

                            ' These object types stop the import with a message naming the type.
                            ErrorAndExit(PM, FmtStr("FMT_InputTypeIsNotSupported", myDataClass), "0116")


                            ' *******************************
                            ' ** UNSUPPORTED SURFACE GEOMETRY
                            ' *******************************

                        Case "ceiling:interzone", "floor:adiabatic", "floor:interzone",
                         "roof", "wall:adiabatic", "wall:interzone", "window:interzone"

                            ' Surface geometry given in these simplified forms stops the import.
                            ErrorAndExit(PM, FmtStr("FMT_GeometryFormatIsNotSupported", myDataClass), "0152")

                    End Select

                    ' A name has been found no longer needed
                    needsName = False

                End If

                ' A name is not needed, looking for ";"
            Else

                ' End of the class with a ;
                If EndsInSemicolon(myArray(Index)) Then
                    ' A ";" closes the current object's field list, so the next delimited element
                    ' is read as a new object type.
                    needsName = True
                End If

            End If

        Next Index

    End Sub

    ' Returns the name of the object to be extracted
    Public Function FindNameInputBW(myArray() As String, Index As Long) As String

        ' Remove any punctuation from the line
        FindNameInputBW = RemovePunctuation(myArray(Index))

        ' If the previous line did not finish with a delimiter
        If Not (EndsInCommaOrSemicolon(myArray(Index - 1))) Then

            ' Add a space, then add the previous line
            FindNameInputBW = myArray(Index - 1) + " " + FindNameInputBW
        End If
    End Function


    ''' <summary>
    ''' Index is passed ByRef and is left on the element that ends the name. For example, "Exterior"
    ''' followed by "Wall," gives "Exterior Wall". A terminating element must exist before the end
    ''' of the array.
    ''' </summary>
    Public Function FindNameInputFW(myArray() As String, ByRef Index As Long) As String

        ' Remove any punctuation from the line
        FindNameInputFW = RemovePunctuation(myArray(Index))

        ' If the next line did not finish with a delimiter
        Do Until EndsInCommaOrSemicolon(myArray(Index))
            Index += 1

            ' Add a space, then the next line
            FindNameInputFW = FindNameInputFW + " " + RemovePunctuation(myArray(Index))
        Loop
    End Function


End Module
