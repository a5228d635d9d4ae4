' Connects a project's stored data to the regulation outputs. It forwards plant results and file
' sets to the BRUKL and EPC data fillers, and combines per-system annual figures and check rows.
' It runs the object-space lifecycle: create, open with a version check, save with size warnings,
' and close. It also validates setup data before a run, serialises to XML and offers reflection
' helpers for deep field comparison. Opening a store reads its Version record, loads the first
' Project in it and points myProject and os at that instance, and later saves go through the same
' os. During Serialise the instance is reachable through the shared CurrentSavingProject, and it
' is cleared at the end.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports MP.Karvonite
Imports TPDx
Imports Tas3D

Partial Public Class Project
    ''' <summary>
    ''' VB array bounds are inclusive, so this holds 100 by 6 entries.
    ''' </summary>
    Private LookupTable(99, 5) As AirPermPair
    ''' <summary>
    ''' Set by OpenProject when the file comes from an older version in the re-import range, and
    ''' carried through serialisation.
    ''' </summary>
    Public DoReImport As Boolean = False
    Public AutomatedTest As Boolean = False

#Region "ACTUAL REGS DATA FILL FROM TPD"
    ''' <summary>
    ''' The Boolean handed to the shared filler selects the BRUKL path (True) or the EPC path
    ''' (False); the paired wrappers below differ only in that flag.
    ''' </summary>
    Public Sub UpdateActualBRUKLDataFromTPD(ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of TPDx.BaseCircuit, Collection(Of ResultContainer)))
        UpdateActualRegsDataFromTPD(tpddoc, True, resDict)
    End Sub

    ''' <summary>
    ''' Takes its data from a FileSet rather than a TPD document and result dictionary.
    ''' </summary>
    Public Sub UpdateActualEPCData(fs As FileSet)
        UpdateActualRegsData(fs, False)
    End Sub

    Public Sub UpdateActualEPCDataFromTPD(ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of TPDx.BaseCircuit, Collection(Of ResultContainer)))
        UpdateActualRegsDataFromTPD(tpddoc, False, resDict)
    End Sub

#End Region
#Region "TARGET RATING CONTAINER FILLS FROM TPD"
    Public Sub UpdateEPCDataFromTPD(type As epcAnalysis, ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of TPDx.BaseCircuit, Collection(Of ResultContainer)))
        UpdateRegsDataFromTPD(type, tpddoc, False, resDict)
    End Sub
    Public Sub UpdateBRUKLDataFromTPD(type As epcAnalysis, ByRef tpddoc As TPD.TPDDoc, resDict As Dictionary(Of TPDx.BaseCircuit, Collection(Of ResultContainer)))
        UpdateRegsDataFromTPD(type, tpddoc, True, resDict)
    End Sub

#End Region

#Region "FILL IN DATA CONTAINERS FUNCTIONS"

    Public Sub UpdateNotionalEPCData(fs As FileSet)
        UpdateNotionalRegsData(fs, False)
    End Sub

    ''' <summary>
    ''' Unlike the notional fillers, the reference filler takes no BRUKL/EPC flag and has no BRUKL
    ''' counterpart here.
    ''' </summary>
    Public Sub UpdateReferenceEPCData(fs As FileSet)
        UpdateReferenceRegsData(fs)
    End Sub
    Public Sub UpdateNotionalBRUKLData(fs As FileSet)
        UpdateNotionalRegsData(fs, True)
    End Sub


#End Region
#Region "COMBINE DATA CONTAINERS TO FULL CONTAINER AND OUTPUT ONTO BRUKL"


    ''' <summary>
    ''' Folds each entry from index 1 onward into the summary at index 0, summing the additive
    ''' figures and re-deriving the efficiencies; an empty or single-entry collection leaves
    ''' everything as it was, and the result is always True.
    ''' </summary>
    Private Function CombineAnnualSummary(ByRef toCombineCol As Collection(Of HelperClasses.UKBRAnnualSummary)) As Boolean
        ' For example, with summary 0 at seasonal 0.8, generator 0.9 and heating consumption 100,
        ' and entry 1 at seasonal 0.6, generator 0.9 and consumption 300, the ratios are 0.889 and
        ' 0.667 and the weighted ratio is (88.9+200)/400 = 0.722; demand 80+180 = 260 over
        ' consumption 400 gives seasonal 0.65, and generator 0.65/0.722 = 0.9.
        For i = 1 To toCombineCol.Count - 1
            Dim uksum As HelperClasses.UKBRAnnualSummary
            Dim uksum2 As HelperClasses.UKBRAnnualSummary
            uksum = toCombineCol(0)
            uksum2 = toCombineCol(i)
            uksum.SBEMFans += uksum2.SBEMFans
            uksum.SBEMPumps += uksum2.SBEMPumps
            ' Each ratio is seasonal system efficiency over generator efficiency, that is, the
            ' part of the system's losses not due to the generator.
            Dim dActualHeatEfficiency As Single = 0
            Dim dActualCoolEfficiency As Single = 0
            Dim dActualHeatEfficiency2 As Single = 0
            Dim dActualCoolEfficiency2 As Single = 0
            ' A zero generator efficiency leaves the ratio at 0 instead of dividing by zero.
            If uksum.HeatingGeneratorEfficiency <> 0 Then
                dActualHeatEfficiency = uksum.SeasonalHeatingSystemEfficiency / uksum.HeatingGeneratorEfficiency
            End If
            If uksum.CoolingGeneratorEfficiency <> 0 Then
                dActualCoolEfficiency = uksum.SeasonalCoolingSystemEfficiency / uksum.CoolingGeneratorEfficiency
            End If
            If uksum2.HeatingGeneratorEfficiency <> 0 Then
                dActualHeatEfficiency2 = uksum2.SeasonalHeatingSystemEfficiency / uksum2.HeatingGeneratorEfficiency
            End If
            If uksum2.CoolingGeneratorEfficiency <> 0 Then
                dActualCoolEfficiency2 = uksum2.SeasonalCoolingSystemEfficiency / uksum2.CoolingGeneratorEfficiency
            End If
            ' Defaults of 1 apply when neither side has a ratio or the consumptions sum to zero,
            ' so the generator efficiency then equals the combined seasonal efficiency.
            Dim heatsystemEfficiency As Single = 1
            Dim coolsystemEfficiency As Single = 1
            ' This must run before the consumptions are summed below, because the weights are the
            ' two entries' own, uncombined consumptions.
            If (dActualHeatEfficiency <> 0 OrElse dActualHeatEfficiency2 <> 0) AndAlso (uksum.AnnualHeatingConsumption + uksum2.AnnualHeatingConsumption) <> 0 Then
                heatsystemEfficiency = CSng((dActualHeatEfficiency * uksum.AnnualHeatingConsumption + dActualHeatEfficiency2 * uksum2.AnnualHeatingConsumption) / (uksum.AnnualHeatingConsumption + uksum2.AnnualHeatingConsumption))
            End If
            If (dActualCoolEfficiency <> 0 OrElse dActualCoolEfficiency2 <> 0) AndAlso (uksum.AnnualCoolingConsumption + uksum2.AnnualCoolingConsumption) <> 0 Then
                coolsystemEfficiency = CSng((dActualCoolEfficiency * uksum.AnnualCoolingConsumption + dActualCoolEfficiency2 * uksum2.AnnualCoolingConsumption) / (uksum.AnnualCoolingConsumption + uksum2.AnnualCoolingConsumption))
            End If
            uksum.AnnualHeatingDemand += uksum2.AnnualHeatingDemand
            uksum.AnnualCoolingDemand += uksum2.AnnualCoolingDemand
            uksum.AnnualHeatingConsumption += uksum2.AnnualHeatingConsumption
            uksum.AnnualCoolingConsumption += uksum2.AnnualCoolingConsumption
            uksum.AnnualAuxiliaryConsumption += uksum2.AnnualAuxiliaryConsumption
            uksum.AnnualFanConsumption += uksum2.AnnualFanConsumption
            uksum.AnnualPumpConsumption += uksum2.AnnualPumpConsumption
            uksum.AreaServed += uksum2.AreaServed
            ' With zero combined consumption, the seasonal efficiency keeps its previous value
            ' from summary 0.
            If uksum.AnnualHeatingConsumption <> 0 Then
                uksum.SeasonalHeatingSystemEfficiency = uksum.AnnualHeatingDemand / uksum.AnnualHeatingConsumption
            End If
            If uksum.AnnualCoolingConsumption <> 0 Then
                uksum.SeasonalCoolingSystemEfficiency = uksum.AnnualCoolingDemand / uksum.AnnualCoolingConsumption
            End If
            uksum.HeatingGeneratorEfficiency = uksum.SeasonalHeatingSystemEfficiency / heatsystemEfficiency
            uksum.CoolingGeneratorEfficiency = uksum.SeasonalCoolingSystemEfficiency / coolsystemEfficiency
        Next
        Return True
    End Function


    ''' <summary>
    ''' Annual figures of one system, or of one member of a zonal system, from the plant results:
    ''' the demand of the heating and cooling groups its coils and emitters sit on, the fuel and
    ''' pump energy of each group's circuit in proportion to that demand, the circuit's generator
    ''' efficiency, the energy of its own fans and the floor area of the zones it serves.
    ''' </summary>
    Private Function GetAnnualSummary(hvac As HVACBase, tpdSystem As TPD.System, tpddoc As TPD.TPDDoc, isMember As Boolean, resDict As Dictionary(Of BaseCircuit, Collection(Of ResultContainer))) As HelperClasses.UKBRAnnualSummary
        Dim summ As New HelperClasses.UKBRAnnualSummary
        ' A member covers only its own zone; otherwise hvac is cast to HVACSystem for all its
        ' zones, which throws if it is not one.
        Dim zones As IEnumerable(Of TPDx.Zone) = If(isMember, {hvac.Zone}, CType(hvac, HVACSystem).Zones)
        For Each z In zones
            summ.AreaServed += Building.GetZoneByGUID(z.GUID).Area
        Next
        Dim groups As New List(Of BaseGroup)
        ' Each coil or emitter adds the heating or cooling group it feeds, and repeats are removed
        ' below; fans are costed directly from the TPD system.
        For Each c As compBase In hvac.Components
            If TypeOf c Is compHeatCoil Then groups.Add(CType(c, compHeatCoil).HeatingGroup)
            If TypeOf c Is compZoneHeating Then groups.Add(CType(c, compZoneHeating).Group)
            If TypeOf c Is compCoolCoil Then groups.Add(CType(c, compCoolCoil).CoolGroup)
            ' Fans are matched by GUID against the TPD system's components, which are indexed from
            ' 1; with no TPD system, no fan energy is counted.
            If TypeOf c Is compFan AndAlso tpdSystem IsNot Nothing Then
                For i = 1 To tpdSystem.GetComponentCount
                    Dim fan As TPD.Fan = TryCast(tpdSystem.GetComponent(i), TPD.Fan)
                    If fan IsNot Nothing AndAlso fan.GUID = c.GUID Then
                        Dim vals As Array = fan.GetResultsData(TPD.tpdResultsPeriod.tpdResultsAnnual, TPD.tpdCombinerType.tpdCombinerNone, 9, 1, 8760)
                        summ.AnnualFanConsumption += New ResultContainer(fan, ResultCategoryType.Fans, Nothing, vals).GetAnnualValue
                    End If
                Next
            End If
        Next
        ' Distinct keeps a group fed by several coils from being counted more than once.
        For Each g In groups.Distinct()
            ' Groups without a circuit, or whose circuit has no results in resDict, add nothing.
            If g Is Nothing OrElse g.Circuit Is Nothing OrElse Not resDict.ContainsKey(g.Circuit) Then Continue For
            Dim res As Collection(Of ResultContainer) = resDict(g.Circuit)
            Dim heating As Boolean = TypeOf g Is HeatGroup
            ' Sums the annual values of results of type t on the group's circuit: only those whose
            ' Obj is grp, or every one of that type when grp is Nothing.
            Dim annual = Function(t As ResultCategoryType, grp As BaseGroup) res.Where(Function(r) r.Type = t AndAlso (grp Is Nothing OrElse r.Obj Is grp)).Sum(Function(r) CDbl(r.GetAnnualValue))
            Dim demandType As ResultCategoryType = If(heating, ResultCategoryType.HeatGroupDemand, ResultCategoryType.CoolGroupDemand)
            Dim groupDemand As Double = annual(demandType, g)
            Dim circuitDemand As Double = annual(demandType, Nothing)
            ' The group's share of its circuit's demand splits circuit-wide fuel and pump energy;
            ' for example, group demand 30 of circuit demand 120 gives 0.25, so 50 of fuel adds
            ' 12.5 and 8 of pump energy adds 2. Zero circuit demand gives a share of 0.
            Dim share As Double = If(circuitDemand = 0, 0, groupDemand / circuitDemand)
            Dim generated As Double = annual(If(heating, ResultCategoryType.HeatingDemand, ResultCategoryType.CoolingDemand), Nothing)
            Dim fuel As Double = annual(If(heating, ResultCategoryType.BoilerHeatingConsumption, ResultCategoryType.ChillerCoolingConsumption), Nothing)
            summ.AnnualPumpConsumption += annual(ResultCategoryType.PumpDemand, Nothing) * share
            If heating Then
                summ.AnnualHeatingDemand += groupDemand
                summ.AnnualHeatingConsumption += fuel * share
                ' Generator efficiency is circuit-wide (all generated over all fuel) and is
                ' overwritten by each later group of the same kind, so with several circuits the
                ' last one processed sets it.
                If fuel <> 0 Then summ.HeatingGeneratorEfficiency = generated / fuel
            Else
                summ.AnnualCoolingDemand += groupDemand
                summ.AnnualCoolingConsumption += fuel * share
                If fuel <> 0 Then summ.CoolingGeneratorEfficiency = generated / fuel
            End If
        Next
        ' Seasonal efficiencies stay at their defaults when no consumption was attributed.
        If summ.AnnualHeatingConsumption <> 0 Then summ.SeasonalHeatingSystemEfficiency = summ.AnnualHeatingDemand / summ.AnnualHeatingConsumption
        If summ.AnnualCoolingConsumption <> 0 Then summ.SeasonalCoolingSystemEfficiency = summ.AnnualCoolingDemand / summ.AnnualCoolingConsumption
        summ.AnnualAuxiliaryConsumption = summ.AnnualFanConsumption + summ.AnnualPumpConsumption
        Return summ
    End Function

    ''' <summary>
    ''' Merges check rows that share SFP_ACT, HEAT_REC_SEFF and COOL_GEN_EER. The first row of each
    ''' kind is copied as "strSysName (its name)". Each later match turns the stored name into a
    ''' running count: the first match parses nothing, so it becomes "2", then "3". The final loop
    ''' rewrites numeric names as "strSysName (3 Zones)", while rows seen only once keep their own
    ''' name.
    ''' </summary>
    Private Function CombineBruklCheck211Col(strSysName As String, colChk As Collection(Of BRUKL_CHECK2_11)) As Collection(Of BRUKL_CHECK2_11)
        Dim colNew As New Collection(Of BRUKL_CHECK2_11)
        For Each brkCheck As BRUKL_CHECK2_11 In colChk
            Dim blnFound As Boolean = False
            For Each brkCheckNew As BRUKL_CHECK2_11 In colNew
                If brkCheck.SFP_ACT = brkCheckNew.SFP_ACT AndAlso _
                    brkCheck.HEAT_REC_SEFF = brkCheckNew.HEAT_REC_SEFF AndAlso _
                    brkCheck.COOL_GEN_EER = brkCheckNew.COOL_GEN_EER Then
                    blnFound = True
                    Dim iCurr As Integer = 1
                    ' TryParse sets iCurr to 0 on failure, so it is reset to 1 to make the first
                    ' duplicate read as two.
                    If Not Integer.TryParse(brkCheckNew.strName, iCurr) Then
                        iCurr = 1
                    End If
                    brkCheckNew.strName = String.Format("{0}", iCurr + 1)
                    ' A zero heating efficiency on the kept row is filled from the matching row.
                    If brkCheckNew.HEAT_GEN_SEFF = 0 Then
                        brkCheckNew.HEAT_GEN_SEFF = brkCheck.HEAT_GEN_SEFF
                    End If
                    If brkCheckNew.COOL_GEN_EER = 0 Then
                        brkCheckNew.COOL_GEN_EER = brkCheck.COOL_GEN_EER
                    End If
                    Exit For
                End If
            Next
            If Not blnFound Then
                Dim brkCheckNew As New BRUKL_CHECK2_11
                brkCheckNew.strName = strSysName & " (" & brkCheck.strName & ")"
                brkCheckNew.HEAT_GEN_SEFF = brkCheck.HEAT_GEN_SEFF
                brkCheckNew.COOL_GEN_EER = brkCheck.COOL_GEN_EER
                brkCheckNew.SFP_ACT = brkCheck.SFP_ACT
                brkCheckNew.METERING = brkCheck.METERING
                brkCheckNew.HEAT_REC_SEFF = brkCheck.HEAT_REC_SEFF
                colNew.Add(brkCheckNew)
            End If
        Next
        For Each brkCheck As BRUKL_CHECK2_11 In colNew
            Dim iCurr As Integer = 1
            If Integer.TryParse(brkCheck.strName, iCurr) Then
                brkCheck.strName = strSysName & " (" & iCurr & " Zones)"
            End If
        Next
        Return colNew
    End Function


#End Region

    ''' <summary>
    ''' The Building field initialiser has already run here, so the building gets its back reference
    ''' to this project.
    ''' </summary>
    Public Sub New()
        Me.Building.Project = Me
    End Sub

    ''' <summary>
    ''' Stores the directory with a trailing separator on FileDetails (through the type) and the
    ''' full path on myProject's file details; any exception, such as from an invalid path, returns
    ''' False.
    ''' </summary>
    Public Function SetFullProjectPath(ByVal strPath As String) As Boolean
        Try
            FileDetails.ProjectDirectory = System.IO.Path.GetDirectoryName(strPath) & IO.Path.DirectorySeparatorChar
            myProject.ProjectFile.FilePath = strPath
        Catch e As Exception
            Return False
        End Try
        Return True
    End Function


#Region "LAZY LOADING SOLUTION"
    ''' <summary>
    ''' The backing fields start as new instances, so these properties are non-null until explicitly
    ''' set to Nothing; Validate still checks them for Nothing.
    ''' </summary>
    Private EPCDataField As EPC = New EPC()
    Public Property EPCData As EPC
        Get
            Return EPCDataField
        End Get
        Set(ByVal value As EPC)
            EPCDataField = value
        End Set
    End Property

    Private BRUKLDataField As BRUKL = New BRUKL()
    Public Property BRUKLData As BRUKL
        Get
            Return BRUKLDataField
        End Get
        Set(ByVal value As BRUKL)
            BRUKLDataField = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the object space that NewProject or OpenProject opened; CloseProject sets it to
    ''' Nothing, and isObjectSpaceValid and ObjectSpaceHasChanges test it.
    ''' </summary>
    Public Property os As ObjectSpace
        Get
            Return osField
        End Get
        Set(ByVal value As ObjectSpace)
            osField = value
        End Set
    End Property
#End Region

#Region "MEMBER PROPERTIES"
    Private BuildingField As Building = New Building()
    ''' <summary>
    ''' Content relating to the Building being assessed AND the regulations themselves
    ''' </summary>
    Public Property Building As Building
        Get
            Return BuildingField
        End Get
        Set(ByVal value As Building)
            BuildingField = value
        End Set
    End Property

    ''' <summary>
    ''' Overall project description
    ''' </summary>
    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(ByVal value As String)
            DescriptionField = value
        End Set
    End Property

    Private ProjectFileField As FileDetails = New FileDetails
    ''' <summary>
    ''' File paths to various files involved in the project
    ''' </summary>
    Public Property ProjectFile As FileDetails
        Get
            Return ProjectFileField
        End Get
        Set(ByVal value As FileDetails)
            ProjectFileField = value
        End Set
    End Property

    ''' <summary>
    ''' Falls back to Me whenever unset, so after CloseProject clears it, the next read returns this
    ''' instance; OpenProject replaces it with the Project loaded from the store, which can be a
    ''' different instance.
    ''' </summary>
    Public Property myProject() As Project
        Get
            If myProjectField Is Nothing Then
                myProjectField = Me
            End If
            Return myProjectField
        End Get
        Set(ByVal value As Project)
            myProjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Currently selected Run
    ''' </summary>
    Public Property CurrentRun As Run
        Get
            Return CurrentRunField
        End Get
        Set(ByVal value As Run)
            CurrentRunField = value
        End Set
    End Property

    Private RunsField As Collection(Of Run) = New Collection(Of Run)
    ''' <summary>
    ''' Collection of all runs relating to the project
    ''' </summary>
    Public Property Runs As Collection(Of Run)
        Get
            Return RunsField
        End Get
        Set(ByVal value As Collection(Of Run))
            RunsField = value
        End Set
    End Property
#End Region

#Region "NEWPROJECT OPENPROJECT CLOSEPROJECT SAVEPROJECT"


    ''' <summary>
    ''' Does nothing without an open object space; only then is myProject cleared as well.
    ''' </summary>
    Public Sub CloseProject()
        If (Not (os Is Nothing)) Then
            os.Close()
            os = Nothing
            myProject = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Captures myProject before CloseProject clears it, restores it, and then has NewProject build
    ''' a fresh store at the same file path holding that project.
    ''' </summary>
    Public Function Clean() As Project
        Dim newPro As New Project
        newPro = myProject
        CloseProject()
        myProject = newPro
        NewProject(myProject.ProjectFile.FilePath)
        newPro = Nothing
        Return myProject
    End Function

    Public Function CreateBRUKL(fs As FileSet, Optional bShow As Boolean = True) As Boolean
        ' Writes the input file for the chosen compliance type before running the generator, which
        ' reads it; bShow is passed through.
        Call BRUKLData.WriteFile(fs, BRUKLData.Compliance.TYPE)
        Call BRUKLData.RunBRUKL(fs, Me, bShow)
    End Function

    ''' <summary>
    ''' For each of the four result files, deletes it if present and blanks its path, so the file
    ''' set no longer points at it.
    ''' </summary>
    Public Function ClearBRUKLDocs(fs As FileSet) As Boolean
        If IO.File.Exists(fs.ResultSet.BRUKLPDF.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKLPDF.FilePath)
        End If
        fs.ResultSet.BRUKLPDF.FilePath = ""
        If IO.File.Exists(fs.ResultSet.BRUKL2.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKL2.FilePath)
        End If
        fs.ResultSet.BRUKL2.FilePath = ""
        If IO.File.Exists(fs.ResultSet.BRUKLERR.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKLERR.FilePath)
        End If
        fs.ResultSet.BRUKLERR.FilePath = ""
        If IO.File.Exists(fs.ResultSet.BRUKLLOG.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKLLOG.FilePath)
        End If
        fs.ResultSet.BRUKLLOG.FilePath = ""
    End Function

    Public Function ClearEquivalentSFPDoc(fs As FileSet) As Boolean
        fs.ResultSet.EquivalentSFPFile.FilePath = ""
    End Function


    Public Function CreateEPC(fs As FileSet) As Boolean
        ' EPC input uses the same compliance type as the BRUKL data.
        Call EPCData.WriteFile(fs, BRUKLData.Compliance.TYPE)
        Call EPCData.RunEPCGen(fs, Me)
    End Function

    ''' <summary>
    ''' Creates and opens the store, adds the project and a Version record for the current format,
    ''' links os on the project and saves once.
    ''' </summary>
    Public Sub NewProject(ByVal strFilePath As String)
        os = New ObjectSpace(modelName, assemblyName)
        os.CreateObjectLibrary(strFilePath, 1)
        os.Open(strFilePath, 0)
        os.Add(myProject)
        ' Stamping the version lets GetVersion report the current format on reopen instead of its
        ' no-record default.
        os.Add(New Version(FileVersionEnum.v9_2_1_2))
        myProject.os = os
        SaveProject()
    End Sub


    ''' <summary>
    ''' Returns Nothing, after closing the object space, both when the file cannot be opened and
    ''' when its version is refused.
    ''' </summary>
    Public Function OpenProject(ByVal strFilePath As String) As Project
        os = New ObjectSpace(modelName, assemblyName)
        Try
            os.Open(strFilePath, 0)
        Catch ex As Exception
            MsgBox("Failed to open specified project file. " & ex.Message, vbOKOnly Or vbCritical, "Tas UK Building Regulations Studio")
            os.Close()
            os = Nothing
            Return Nothing
        End Try

        Dim canContinue As Boolean = True
        ' Files with no Version record report v9_2_0 and so fall into the re-import range; the
        ' range relies on the enum's value order.
        Dim fileVersion As FileVersionEnum = GetVersion()
        Select Case fileVersion
            Case FileVersionEnum.v9_0_0 To FileVersionEnum.v9_2_0
                Me.DoReImport = True
                canContinue = True
            Case FileVersionEnum.v9_2_1_2
                canContinue = True
            Case Else
                MsgBox("Unable to open file from a later version of the studio.", vbOKOnly Or vbCritical, "Part L Building Regulation Studio")
                canContinue = False
        End Select

        If canContinue Then
            ' First throws if the store holds no Project.
            myProject = os.OfType(Of Project)().First()
            myProject.os = os
            SetFullProjectPath(strFilePath)
            OpenProject = myProject
            ' The re-import flag was set on this instance, so it is copied onto the loaded
            ' project, which is the one callers use.
            myProject.DoReImport = Me.DoReImport
            ' Restamps the version as current, so the loaded data counts as the current format
            ' from now on.
            SetVersion()
        Else
            os.Close()
            os = Nothing
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Defaults to v9_2_0 when the store has no Version record; otherwise the first record decides.
    ''' </summary>
    Public Function GetVersion() As FileVersionEnum
        GetVersion = FileVersionEnum.v9_2_0
        Dim vers As Integer = os.OfType(Of Version)().Count()
        If vers <> 0 Then
            GetVersion = os.OfType(Of Version)().First().FileVersion
        End If
    End Function

    ''' <summary>
    ''' Adds a current-version record when none exists, otherwise updates the first one.
    ''' </summary>
    Public Sub SetVersion()
        Dim vers As Integer = os.OfType(Of Version)().Count()
        If vers = 0 Then
            os.Add(New Version(FileVersionEnum.v9_2_1_2))
        Else
            os.OfType(Of Version)().First().SetVersion(FileVersionEnum.v9_2_1_2)
        End If
    End Sub


    Public Function isObjectSpaceValid() As Boolean
        Dim boolret As Boolean = False
        If os Is Nothing Then
            boolret = False
        Else
            boolret = True
        End If
        Return boolret
    End Function

    ''' <summary>
    ''' False when there is no object space.
    ''' </summary>
    Public Function ObjectSpaceHasChanges() As Boolean
        Dim boolret As Boolean = False
        If Not (os Is Nothing) Then
            If os.HasChanges() Then
                boolret = True
            Else
                boolret = False
            End If
        End If
        Return boolret
    End Function

    ''' <summary>
    ''' Limits the size warning to one message; it is also serialised with the project.
    ''' </summary>
    Private fileWarningShown As Boolean = False

    ''' <summary>
    ''' Saves only when an object space is open. A run count above 10 warns first; otherwise a file
    ''' over 1024*1024*100 = 104,857,600 bytes does. Either sets the flag so neither warning
    ''' repeats.
    ''' </summary>
    Public Sub SaveProject(Optional ByVal cleanup As Boolean = True)
        If (Not (os Is Nothing)) Then
            os.Save()

            If Not fileWarningShown Then
                Dim fi As IO.FileInfo = New IO.FileInfo(myProject.ProjectFile.FilePath)
                If Me.Runs.Count > 10 Then
                    MsgBox("Your project file contains a large number of runs." & vbNewLine & vbNewLine & "You should consider removing old runs from your project" & vbNewLine & "to avoid long save times and to clear redundant data.", vbOKOnly, "File Size Warning")
                    fileWarningShown = True
                ElseIf fi.Length > 1024 * 1024 * 100 Then
                    MsgBox("Your project file is over 100mb." & vbNewLine & vbNewLine & "You should consider removing old runs from your project" & vbNewLine & "to avoid long save times and to clear redundant data.", vbOKOnly, "File Size Warning")
                    fileWarningShown = True
                End If
            End If
        End If

    End Sub
#End Region

    Private LastErrorField As HelperClasses.UKBRDataError = New HelperClasses.UKBRDataError
    ''' <summary>
    ''' Any last error encountered
    ''' </summary>
    Public Property LastError As HelperClasses.UKBRDataError
        Get
            Return LastErrorField
        End Get
        Set(ByVal value As HelperClasses.UKBRDataError)
            LastErrorField = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new retriever on every read, so no retriever state carries over between reads.
    ''' </summary>
    Public ReadOnly Property DataRetriever As DataRetriever
        Get
            Return New DataRetriever(Me)
        End Get
    End Property
    Public ReadOnly Property SourceSetRetriever(ss As SourceSet) As SourceSetRetriever
        Get
            Return New SourceSetRetriever(Me, ss)
        End Get
    End Property

#Region "PROJECT VALIDATION"

    ''' <summary>
    ''' Each check first sets LastError's message and returns False on failure, so on False the
    ''' message names the failed check; on True the last message is left behind and should not be
    ''' read.
    ''' </summary>
    Public Function Validate() As Boolean
        ' Data initialised?
        LastError.strMessage = "BRUKL Data not initialised." & vbNewLine & _
            "Have you fully run through the regulation setup stage?"

        If BRUKLData Is Nothing Then
            Return False
        End If

        LastError.strMessage = "EPC Data not initialised." & vbNewLine & _
            "Have you fully run through the regulation setup stage?"

        If EPCData Is Nothing Then
            Return False
        End If

        If EPCData.GENERAL Is Nothing Then Return False
        If EPCData.EPC Is Nothing Then Return False

        ' Data set?
        LastError.strMessage = "Address data not completed." & vbNewLine & _
            "Have you fully run through the regulation setup stage?"
        ' Every one of the six address lines must be filled, as well as the project name.
        If BRUKLData.General.P_Name = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_0 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_1 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_2 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_3 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_4 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_5 = "" Then Return False

        LastError.strMessage = "Cannot proceed with no serviced zones specified." & vbNewLine & _
            "Have you fully run through the regulation setup stage?"
        ' Needs at least one system whose type is neither unassigned nor occupied-and-unheated;
        ' with no systems at all, the flag stays True.
        Dim sysNotServiced As Boolean = True
        For Each sys As HVACSystem In Me.Building.TPDxSource.Systems
            If sys.Type <> tpdxEnums.SystemType.sysUnassigned And Not sys.Type = tpdxEnums.SystemType.sysOccupiedAndUnheated Then
                sysNotServiced = False
                Exit For
            End If
        Next
        If sysNotServiced Then
            Return False
        End If

        LastError.strMessage = "No conditioning types have been defined." & vbNewLine & _
            "Have you fully run through the regulation setup stage?"
        If Me.Building.TPDxSource.Systems.Count = 0 Then
            Return False
        End If

        LastError.strMessage = "Conditioning data is incomplete." & vbNewLine & _
            "Have you fully run through the regulation setup stage?"
        ' Both plantroom circuits and electric groups must exist before a run can proceed.
        If Me.Building.TPDxSource.Plantroom.Circuits.Count = 0 Then
            Return False
        End If

        If Me.Building.TPDxSource.Plantroom.ElectricGroups.Count = 0 Then
            Return False
        End If

        Return True
    End Function

#End Region

#Region "RUN MANAGEMENT"
    ''' <summary>
    ''' Passed to SerialiseIndex as the callback that restores the current run on read.
    ''' </summary>
    Public Sub SetCurrentRun(y As Run)
        CurrentRunField = y
    End Sub
#End Region

#Region "SERIALISE / DESERIALISE"
    ''' <summary>
    ''' Transferrs our data to/from XML
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' Published through the shared CurrentSavingProject so nested serialisers can reach the
        ' owning project during this call.
        CurrentSavingProjectField = Me
        node.Serialise("DoReImport", DoReImport)
        node.Serialise(Of FileDetails)("ProjectFile", ProjectFileField)
        node.Serialise(Of Building)("Building", BuildingField)
        node.Serialise("Description", DescriptionField)
        node.Serialise(Of HelperClasses.UKBRDataError)("LastError", LastErrorField)
        ' Runs are handled before the CurrentRun index, which is resolved against this same list.
        node.Serialise(Of Run)("Run", RunsField)
        node.SerialiseIndex(Of Run)("CurrentRun", RunsField, CurrentRunField, AddressOf SetCurrentRun)
        node.Serialise(Of BRUKL)("BRUKLData", BRUKLDataField)
        node.Serialise(Of EPC)("EPCData", EPCDataField)
        node.Serialise("fileWarningShown", fileWarningShown)

        ' Give all runs a pointer to this project (which is not re-created at deserialisation)
        If node.Type = XmlWrapper.WRType.Read Then
            For Each rr As Run In RunsField
                rr.Parent = Me
            Next
        End If
        CurrentSavingProjectField = Nothing
    End Sub

    ''' <summary>
    ''' Non-Nothing only while Serialise is running.
    ''' </summary>
    Public Shared ReadOnly Property CurrentSavingProject As Project
        Get
            Return CurrentSavingProjectField
        End Get
    End Property

#End Region

#Region "REFLECTION FUNCTIONS"

    ''' <summary>
    ''' Walks the type and each base type, because private fields of a base type appear only when
    ''' that type is queried itself. Inherited public or protected fields turn up again at their
    ''' declaring type and are skipped by insCompare. The result is sorted by name, so two objects
    ''' of the same type list their fields in the same order.
    ''' </summary>
    Public Function GetAllFields(ByVal o As Object) As List(Of FieldInfo)
        Dim t As Type = o.GetType
        Dim flds As New List(Of FieldInfo)
        While Not t Is Nothing
            For Each f As FieldInfo In t.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)
                If Not flds.Contains(f, New insCompare) Then
                    flds.Add(f)
                End If
            Next
            t = t.BaseType
        End While

        flds.Sort(Function(x, y) x.Name.CompareTo(y.Name))
        Return flds
    End Function

    ''' <summary>
    ''' Treats two FieldInfo objects as the same field when their declaring type and name match.
    ''' </summary>
    Private Class insCompare
        Implements IEqualityComparer(Of FieldInfo)


        Private Overloads Function Equals(x As FieldInfo, y As FieldInfo) As Boolean Implements IEqualityComparer(Of FieldInfo).Equals
            Return x.DeclaringType.Equals(y.DeclaringType) AndAlso x.Name.Equals(y.Name)
        End Function


        Private Overloads Function GetHashCode(obj As FieldInfo) As Integer Implements IEqualityComparer(Of FieldInfo).GetHashCode
            Return obj.GetHashCode
        End Function
    End Class

    ''' <summary>
    ''' Asserts that the two objects have equal fields. Generic-typed fields are treated as lists
    ''' and compared element by element. Fields of the project's own or TPDx types are compared
    ''' recursively, and all others are compared directly, except ResourceManager fields. The seen
    ''' list records visited objects from o1 so that cycles do not recurse forever. Count, indexing
    ''' and = on field values are late-bound.
    ''' </summary>
    Public Sub RecurseCompare(ByRef o1 As Object, ByRef o2 As Object, ByVal level As Integer, seen As List(Of Object))
        Functions.TasAssert(o1 Is Nothing OrElse o2 Is Nothing OrElse o1.GetType Is o2.GetType)

        seen.Add(o1)
        For Each fi As FieldInfo In GetAllFields(o1)
            Dim o1v = fi.GetValue(o1)
            Dim o2v = fi.GetValue(o2)
            Functions.TasAssert((o1v Is Nothing) = (o2v Is Nothing))

            If (o1v Is Nothing) And (o2v Is Nothing) Then
                ' whatever they are they're equal and we're done with this node
            ElseIf fi.FieldType.IsGenericType Then
                ' It's a list
                Dim l1c As Integer = o1v.Count
                Dim l2c As Integer = o2v.Count
                Functions.TasAssert(l1c = l2c)
                For i As Integer = 0 To l1c - 1
                    If Not seen.Contains(o1v(i)) Then
                        RecurseCompare(o1v(i), o2v(i), level + 2, seen)
                    End If
                Next
            ElseIf seen.Contains(o1v) Then
                ' dont prop -> infin
            ElseIf IsMyOwnType(fi.FieldType) Then
                ' recursively compare
                RecurseCompare(o1v, o2v, level + 1, seen)
            ElseIf Not fi.FieldType Is GetType(Resources.ResourceManager) Then
                ' direct compare 
                Functions.TasAssert(o1v = o2v)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Enums are compared directly; types from the executing assembly, or from any assembly whose
    ''' full name starts with "TPDx", are compared recursively.
    ''' </summary>
    Public Function IsMyOwnType(t As Type) As Boolean
        If t.IsEnum Then Return False
        Return t.Assembly Is System.Reflection.Assembly.GetExecutingAssembly OrElse t.Assembly.FullName.StartsWith("TPDx")
    End Function
#End Region

    ''' <summary>
    ''' Joins the values with single spaces and drops the trailing space; for example, 1.5 and 2
    ''' give "1.5 2", and an empty list gives "".
    ''' </summary>
    Private Function PrintList(ByRef list As List(Of Single)) As String
        Dim temp As New Text.StringBuilder
        For Each f As Single In list
            temp.AppendFormat("{0} ", f)
        Next
        If temp.Length = 0 Then Return ""
        Return temp.ToString(0, temp.Length - 1)
    End Function

End Class
