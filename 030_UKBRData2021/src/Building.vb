' Building holds the source sets that make up one building, together with its settings and its
' collections of HVAC models and lighting setups, each with one selected source entry. Serialise
' both writes and reads all of this, depending on the wrapper's mode. Area totals are summed over
' the source sets. Lighting flows from the selected LightingSetup into each zone's CurrentLights,
' matched by zone GUID. Solar limits are worked out for each zone from the project's lookup data
' for the weather file. UpdateBEUValues opens each source set's TBD file read-only through COM and
' passes its building elements, with a category number, to CalcUValueBE.
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Threading
Imports EDSL.Controls
Imports TBD
Imports TCD

<ComClass()>
Partial Public Class Building
    Implements TPDx2021.IXmlSerialise

    ''' <summary>
    ''' Read and written only through Serialise in this class.
    ''' </summary>
    Private GUIDField As String
    ''' <summary>
    ''' Defaults to England. The Country setter keeps this field and Project.Country in step.
    ''' </summary>
    Private CountryField As CountryType = CountryType.England
    Private HVACMonitoringField As Boolean
    Public ShowCrit3 As Boolean = False
    ''' <summary>
    ''' Holds every HVAC model. Serialise stores TPDxSource as a position in this collection, so the
    ''' source must be one of its items.
    ''' </summary>
    Private HVACSetupsField As Collection(Of TPDx2021.Model)
    Private bSavePostImport As Boolean = False
    Private LightSetupsField As Collection(Of LightingSetup)
    ''' <summary>
    ''' RefreshSolarLimits throws unless this has been set to True.
    ''' </summary>
    Public Property gotSolarValues As Boolean = False
    ''' <summary>
    ''' These three are still written and read by Serialise under their old keys (AirPermeability,
    ''' CIBSEBuildingType, CIBSEBuildingSize).
    ''' </summary>
    Public Property DEPRECATED_AirPerm() As Double = -9999
    Public Property DEPRECATED_CIBSEBuildType() As CIBSEBuildingUseType = -9999
    Public Property DEPRECATED_CIBSEBuildSize() As CIBSEBuildingSizeType = 9999
    Public Property WeatherFile As WeatherFile
    ''' <summary>
    ''' Has no backing field. Every get and set goes to the current user's registry. CreateSubKey
    ''' opens the key or creates it, so a get on a fresh machine returns the "" default rather than
    ''' failing. Using releases the key handle each time.
    ''' </summary>
    Public Property TCDPath As String
        Get
            Using myRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Northwind Modelling\UK Building Regulations Studio 2021\1.0.0.0")
                Return myRegKey.GetValue("ConstructionsDB2021", "")
            End Using
        End Get
        Set(ByVal value As String)
            Using myRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Northwind Modelling\UK Building Regulations Studio 2021\1.0.0.0")
                myRegKey.SetValue("ConstructionsDB2021", value)
            End Using
        End Set
    End Property
    Public Property TotalVolume As Double
    Public Property TPDxSource As TPDx2021.Model = New TPDx2021.Model
    ''' <summary>
    ''' The assert expects at least one model. The constructor ensures this by adding TPDxSource.
    ''' </summary>
    Public ReadOnly Property TPDxSetups As Collection(Of TPDx2021.Model)
        Get
            Functions.TasAssert(Not HVACSetupsField Is Nothing AndAlso HVACSetupsField.Count > 0)
            Return HVACSetupsField
        End Get
    End Property
    Public Property LightingSetupSource As LightingSetup = New LightingSetup
    ReadOnly Property LightSetups As Collection(Of LightingSetup)
        Get
            Functions.TasAssert(Not LightSetupsField Is Nothing AndAlso LightSetupsField.Count > 0)
            Return LightSetupsField
        End Get
    End Property
    Public Property Project As Project
    Public Property NCMVersion As NCMVersionNo = NCMVersionNo.vNCM6_1
    Public Property SourceSets As New Collection(Of SourceSet)
    ''' <summary>
    ''' The setter writes Project.Country first, so Project must be assigned before Country is set.
    ''' </summary>
    Public Property Country As CountryType
        Set(ByVal value As CountryType)
            Project.Country = value
            CountryField = value
        End Set
        Get
            Return CountryField
        End Get
    End Property

    Public Property ModelNatVentVia5ACH As Boolean = False
    Public Property DoBuildingRegsCalcs As Boolean = True
    Public Property DoEPCCalcs As Boolean
    Public Property AncillaryFanLoad As Double
    Public Property AncillaryPumpLoad As Double
    Public Property FoundationArea As Double = 0.0
    Public Property NumberOfStoreys As Integer = 1
    Public Property FoundationAreaMethod As FoundationAreaMethod = Global.UKBRData2021.FoundationAreaMethod.Calculate

    ''' <summary>
    ''' Both collections start out holding their default source object. This lets the asserting
    ''' getters pass and lets SerialiseIndex find the source inside its collection.
    ''' </summary>
    Public Sub New()
        HVACSetupsField = New Collection(Of TPDx2021.Model)
        HVACSetupsField.Add(TPDxSource)
        LightSetupsField = New Collection(Of LightingSetup)
        LightSetupsField.Add(LightingSetupSource)
    End Sub

    ''' <summary>
    ''' Linear search that returns the first entry whose Type matches. It returns Nothing when there
    ''' is no match or col is empty.
    ''' </summary>
    Public Function WeightedUValueByType(ByVal Type As Functions.WeightedUValueObjType, ByVal col As Collection(Of HelperClasses.WeightedUValueObj)) As HelperClasses.WeightedUValueObj
        For Each objWtdUValue As HelperClasses.WeightedUValueObj In col
            If objWtdUValue.Type = Type Then
                Return objWtdUValue
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Sums over all source sets as Single and returns 0 when there are none. For example, sets of
    ''' 120.5 and 80 give 200.5.
    ''' </summary>
    Public Function GrossInternalArea() As Single
        Dim gia As Single = 0
        For Each mySS As SourceSet In SourceSets
            gia += mySS.GrossInternalArea
        Next
        Return gia
    End Function
    Public Function RoofArea() As Single
        Dim sngRA As Single = 0
        For Each mySS As SourceSet In SourceSets
            sngRA += mySS.RoofArea
        Next
        Return sngRA
    End Function
    ''' <summary>
    ''' Used as the SerialiseIndex callback, so that after a read the source is replaced by the
    ''' collection item at the stored position.
    ''' </summary>
    Public Sub SetTPDxSource(ByVal y As TPDx2021.Model)
        TPDxSource = y
    End Sub
    Public Sub SetLightingSetupSource(ByVal y As LightingSetup)
        LightingSetupSource = y
    End Sub
    ''' <summary>
    ''' One key list serves both directions, so keys must stay in the same order and under the same
    ''' names for old files to load. HVACSetup is handled before the TPDxSource index because that
    ''' index points into the collection just read.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("SourceSet", SourceSets)
        node.Serialise("GUID", GUIDField)
        node.SerialiseEnum("NCMVersion", NCMVersion)
        node.Serialise("AirPermeability", DEPRECATED_AirPerm)
        node.SerialiseEnum("CIBSEBuildingType", DEPRECATED_CIBSEBuildType)
        node.SerialiseEnum("CIBSEBuildingSize", DEPRECATED_CIBSEBuildSize)
        node.SerialiseEnum("Country", CountryField)
        node.Serialise("ModelNatVentVia5ACH", ModelNatVentVia5ACH)
        node.Serialise("DoBuildingRegsCalcs", DoBuildingRegsCalcs)
        node.Serialise("DoEPCCalcs", DoEPCCalcs)
        node.Serialise("AncillaryFanLoad", AncillaryFanLoad)
        node.Serialise("AncillaryPumpLoad", AncillaryPumpLoad)
        node.Serialise("TotalVolume", TotalVolume)
        node.SerialiseEnum("WeatherFile", WeatherFile)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
        node.Serialise("ShowCrit3", ShowCrit3)
        node.Serialise("HVACSetup", HVACSetupsField)
        node.SerialiseIndex("TPDxSource", HVACSetupsField, TPDxSource, AddressOf SetTPDxSource)
        node.Serialise("bSavePostImport", bSavePostImport)
        node.Serialise("FoundationArea", FoundationArea)
        node.Serialise("NumberOfStoreys", NumberOfStoreys)
        node.SerialiseEnum("FoundationAreaCalculationMethod", FoundationAreaMethod)
        ' Light setups are stored only when Project.iVersion is above 6. When an older file is
        ' read, LightSetupsField keeps its constructor content. CreateLightingSetupFromOldFile can
        ' then rebuild it from the zones.
        If Project.iVersion > 6 Then
            node.Serialise("LightSetup", LightSetupsField)
            node.SerialiseIndex("LightSetupSource", LightSetupsField, LightingSetupSource, AddressOf SetLightingSetupSource)
        End If
        ' After a read, each SourceSet's Building back-reference is set here.
        If node.Type = TPDx2021.XmlWrapper.WRType.Read Then
            For Each m As SourceSet In SourceSets
                m.Building = Me 'allow SourceSets to access higher levels
            Next
        End If
    End Sub
    ''' <summary>
    ''' Fills ZoneGUIDs and LightingDetails as parallel lists in the same zone order, so entry n of
    ''' each belongs to the same zone. The result replaces the first setup rather than being
    ''' appended, and becomes the selected source.
    ''' </summary>
    Public Sub CreateLightingSetupFromOldFile()
        'Build New Lighting Setup From Individual Zone Details
        Dim mylightingSetup As New LightingSetup()
        mylightingSetup.Name = "New Lighting Design"
        For Each mySS As SourceSet In SourceSets
            For Each myZone As Zone In mySS.Zones
                mylightingSetup.ZoneGUIDs.Add(myZone.GUID)
                mylightingSetup.LightingDetails.Add(myZone.CurrentLights)
            Next
        Next
        If LightSetupsField.Count = 0 Then
            LightSetupsField.Add(mylightingSetup)
        Else
            LightSetupsField(0) = mylightingSetup
        End If
        LightingSetupSource = mylightingSetup
    End Sub
    ''' <summary>
    ''' Each zone is matched by its GUID. Zones not found (index -1) keep their current lights. For
    ''' example, a setup listing zones A and B leaves zone C unchanged.
    ''' </summary>
    Public Sub SetCurrentLightingSetup(ByVal myLS As LightingSetup)
        'populates LightDetails within Zones
        For Each mySS As SourceSet In SourceSets
            For Each myZone As Zone In mySS.Zones
                Dim ndx As Integer = myLS.IndexFromGUID(myZone.GUID)
                If ndx <> -1 Then
                    myZone.CurrentLights = myLS.LightingDetails(ndx)
                End If
            Next
        Next
    End Sub
    Public Sub RefreshLights()
        SetCurrentLightingSetup(LightingSetupSource)
    End Sub
    ''' <summary>
    ''' Throws if solar values were never loaded. Returns False with no weather file (0) or no
    ''' lookup data. Zones whose TopLitSideLit is neither No_Lit, Side_Lit nor Roof_Lit keep their old limit.
    ''' </summary>
    Public Function RefreshSolarLimits() As Boolean
        If gotSolarValues = False Then
            Throw New Exception
        ElseIf Me.WeatherFile = UKBRData2021.WeatherFile.Unknown Then
            Return False
        Else
            Dim mySolarLimitData As HelperClasses.SolarLimitData = Project.SolarLimitDataLookup(WeatherFile)
            If mySolarLimitData Is Nothing Then Return False
            For Each mySS As SourceSet In SourceSets
                For Each myZ As Zone In mySS.Zones
                    Select Case myZ.TopLitSideLit
                        Case UKBRData2021.LitType.No_Lit, UKBRData2021.LitType.Side_Lit
                            ' The facade rule needs a length above 0.1. For example, a length of
                            ' 12 with a first benchmark of 0.5 gives 12 * 0.5 * 1000 = 6000.
                            ' Shorter facades fall back to the per-area benchmark.
                            If myZ.FacadeLength > 0.1 Then
                                myZ.SolarLimit = myZ.FacadeLength * mySolarLimitData.Bnchmrk1SolarPerFacadeWidth * 1000
                            Else
                                ' Uses the larger of floor area and exposed roof area. With Area
                                ' 50 and ExposedRoofArea 60, the limit is 60 times the second
                                ' benchmark times 1000.
                                If myZ.Area > myZ.ExposedRoofArea Then
                                    myZ.SolarLimit = myZ.Area * mySolarLimitData.Bnchmrk2SolarPerArea * 1000
                                Else
                                    myZ.SolarLimit = myZ.ExposedRoofArea * mySolarLimitData.Bnchmrk2SolarPerArea * 1000
                                End If
                            End If
                        Case UKBRData2021.LitType.Roof_Lit
                            ' Roof-lit zones with maxAltRange below 6 use the second benchmark,
                            ' and all others use the third. Both apply it to the larger of the two
                            ' areas.
                            If myZ.maxAltRange < 6 Then
                                If myZ.Area > myZ.ExposedRoofArea Then
                                    myZ.SolarLimit = myZ.Area * mySolarLimitData.Bnchmrk2SolarPerArea * 1000
                                Else
                                    myZ.SolarLimit = myZ.ExposedRoofArea * mySolarLimitData.Bnchmrk2SolarPerArea * 1000
                                End If
                            Else
                                If myZ.Area > myZ.ExposedRoofArea Then
                                    myZ.SolarLimit = myZ.Area * mySolarLimitData.Bnchmrk3SolarPerArea * 1000
                                Else
                                    myZ.SolarLimit = myZ.ExposedRoofArea * mySolarLimitData.Bnchmrk3SolarPerArea * 1000
                                End If
                            End If
                    End Select
                Next
            Next
            Return True
        End If
    End Function

#Region "BEU"
    ''' <summary>
    ''' Kept as a field rather than a local so the Catch block can still release the COM document
    ''' after a failure part way through.
    ''' </summary>
    Private tbdDoc_forUval As TBD.TBDDocument
    Public ActTBDThreads As Int32
    Public ActTBDAccess As Semaphore
    Public GALDAVIAThreads As Int32
    Public GALDAVIAAccess As Semaphore
    Private lastExceptionField As System.Exception
    Public Areas As AreaCalculator = Nothing


    ''' <summary>
    ''' ExtendedMsgNum records the stage that failed: 2005 while opening and reading a TBD file,
    ''' 2006 once elements are being processed. With a BackgroundWorker, a failure is reported as
    ''' progress -10 carrying that code. Without one, a message box shows the exception.
    ''' </summary>
    Public Sub UpdateBEUValues(ByVal bgw As BackgroundWorker)
        Dim ExtendedMsgNum As Integer = 2005
        Dim tbdBldg As TBD.Building
        Try
            For Each SS As SourceSet In SourceSets
                ExtendedMsgNum = 2005
                ' Checks that the file can be opened read-only before any COM document is created
                ' for it.
                If EDSL.Controls.FileAccess.TryOpenFileReadOnly(SS.SourceTBD.FilePath, Project.AutomatedTest) = False Then
                    Throw New System.Exception
                End If
                tbdDoc_forUval = Nothing
                ' Creation of the COM document goes through Retry.RetryAction instead of a single
                ' direct call.
                Retry.RetryAction(Sub() tbdDoc_forUval = New TBD.TBDDocumentClass(), 5, 100)
                ' A result of -1 counts as success here. Any other value releases the document,
                ' sets LastError's message and throws into the Catch.
                If tbdDoc_forUval.openReadOnly(SS.SourceTBD.FilePath) <> -1 Then
                    tbdBldg = Nothing
                    EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc_forUval)
                    tbdDoc_forUval = Nothing
                    Project.LastError.strMessage = "Unable to open selected tbd file."
                    Throw New System.Exception
                End If
                tbdBldg = tbdDoc_forUval.Building
                Dim buildingElementCol As New Collection(Of TBD.buildingElement)
                Dim i As Integer = 0
                ' Elements are fetched by index from 0 until GetBuildingElement returns Nothing.
                ' The whole list is gathered once, so every CalcUValueBE call for this source set
                ' sees the same elements.
                While tbdBldg.GetBuildingElement(i) IsNot Nothing
                    buildingElementCol.Add(tbdBldg.GetBuildingElement(i))
                    i += 1
                End While
                ExtendedMsgNum = 2006
                ' The second argument groups element types: 1 for external walls, windows and
                ' doors, 2 for roofs and rooflights, 3 for exposed and ground floors, 4 for
                ' internal walls and windows, and 5 for internal floors. Unassigned elements are
                ' skipped.
                For Each BE As BuildingElement In SS.BuildingElements
                    Select Case BE.BEType
                        Case BuildingElementType.ExternalWalls, BuildingElementType.CurtainWalling, BuildingElementType.Windows, BuildingElementType.PedestrianDoors, BuildingElementType.DisplayWindows, BuildingElementType.VehicleAccessDoors, BuildingElementType.HighUsageEntranceDoors
                            CalcUValueBE(buildingElementCol, 1, BE)
                        Case BuildingElementType.FlatRoof, BuildingElementType.PitchedRoof, BuildingElementType.Rooflights, BuildingElementType.RoofWindows
                            CalcUValueBE(buildingElementCol, 2, BE)
                        Case BuildingElementType.ExposedAndGroundFloors
                            CalcUValueBE(buildingElementCol, 3, BE)
                        Case BuildingElementType.InternalWalls, BuildingElementType.InternalWindows
                            CalcUValueBE(buildingElementCol, 4, BE)
                        Case BuildingElementType.InternalFloors
                            CalcUValueBE(buildingElementCol, 5, BE)
                        Case BuildingElementType.Unassigned
                    End Select
                Next
                ' Each source set's document is released before the next file is opened, so only
                ' one TBD document is held at a time.
                tbdBldg = Nothing
                EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc_forUval)
                tbdDoc_forUval = Nothing
            Next
        Catch ex As Exception
            ' Releases the document if a failure left it open, before reporting the error.
            If Not tbdDoc_forUval Is Nothing Then
                EDSL.Controls.FileAccess.ClearCOMObject(tbdDoc_forUval)
                tbdDoc_forUval = Nothing
            End If
            If bgw Is Nothing Then
                MsgBox("Error Occured: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly, "Error")
            Else
                bgw.ReportProgress(-10, ExtendedMsgNum)
            End If
        End Try
    End Sub


#End Region
End Class
