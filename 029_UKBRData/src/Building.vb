' Holds a building's whole model: its SourceSets, calculation flags and enumerations, and two
' collections of setups, HVAC models and lighting setups, each with one active member. Serialise
' both reads and writes all of this through an XmlWrapper in a fixed element order, and after a
' read it links each SourceSet back to this building. SetCurrentLightingSetup pushes the active
' lighting setup's values into the zones. UpdateBEUValues opens each SourceSet's TBD file
' read-only, copies out its building elements and hands them to CalcUValueBE by element type. Area
' totals are plain sums over the SourceSets.
Option Strict Off
Option Explicit On

Imports System.Collections.ObjectModel
Imports TPDx
Imports TPDx.TPDx_ConstantsAndEnums
Imports System.Xml.Serialization
Imports EDSL.Controls

<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
    <Microsoft.VisualBasic.ComClass()> Partial Public Class Building
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Created empty at construction, so GrossInternalArea and RoofArea return 0 rather than
    ''' failing until SourceSets are loaded or assigned.
    ''' </summary>
    Private SourceSetsField As New Collection(Of SourceSet)
    Private GUIDField As String
    Private NCMVersionField As NCMVersionNo = NCMVersionNo.vNCM5_2
    ''' <summary>
    ''' These three start at -9999 rather than zero or a default enum member; the two enum fields
    ''' get the number through CType, and Serialise writes whatever value they hold.
    ''' </summary>
    Private AirPermeabilityField As Double = -9999
    Private CIBSEBuildingTypeField As CIBSEBuildingUseType = CType(-9999, CIBSEBuildingUseType)
    Private CIBSEBuildingSizeField As CIBSEBuildingSizeType = CType(-9999, CIBSEBuildingSizeType)
    Private CountryField As CountryType = CountryType.England
    Private isMainsGasAvailableField As Boolean = True
    Private DoBuildingRegsCalcsField As Boolean = True
    Private DoEPCCalcsField As Boolean
    Private TotalVolumeField As Double
    Private ProjectField As Project
    ''' <summary>
    ''' Field initialisers run before the constructor body, so this model and the lighting setup
    ''' below already exist when New adds them to their collections.
    ''' </summary>
    Private TPDxSourceField As TPDx.Model = New TPDx.Model
    Private WeatherFileField As WeatherFileEnum
    Private HVACMonitoringField As Boolean
    Private AncillaryFanLoadField As Double
    Private AncillaryPumpLoadField As Double
    Public ShowCrit3 As Boolean = False
    ''' <summary>
    ''' Each active source (TPDxSourceField, LightSetupSourceField) is expected to be a member of
    ''' its matching collection; SerialiseIndex stores the active item by locating it in that
    ''' collection.
    ''' </summary>
    Private HVACSetupsField As Collection(Of TPDx.Model)
    Private bSavePostImport As Boolean = False
    Private LightSetupSourceField As LightingSetup = New LightingSetup
    Private LightSetupsField As Collection(Of LightingSetup)
    Public TCDThreads As Integer
    Public TCDAccess As System.Threading.Semaphore
    Public ActTBDThreads As Integer
    Public ActTBDAccess As System.Threading.Semaphore
    Public GALDAVIAThreads As Integer
    Public GALDAVIAAccess As System.Threading.Semaphore

    ''' <summary>
    ''' Seeding each collection with its active source makes the Count &gt; 0 assertions in
    ''' TPDxSetups and LightSetups hold from construction, and keeps each active item inside its
    ''' collection.
    ''' </summary>
    Public Sub New()
        HVACSetupsField = New Collection(Of TPDx.Model)
        HVACSetupsField.Add(TPDxSource)
        LightSetupsField = New Collection(Of LightingSetup)
        LightSetupsField.Add(LightingSetupSource)
    End Sub

    Public Property DEPRECATED_AirPerm() As Double
        Get
            Return AirPermeabilityField
        End Get
        Set(ByVal value As Double)
            AirPermeabilityField = value
        End Set
    End Property


    Public Property DEPRECATED_CIBSEBuildType() As CIBSEBuildingUseType
        Get
            Return CIBSEBuildingTypeField
        End Get
        Set(ByVal value As CIBSEBuildingUseType)
            CIBSEBuildingTypeField = value
        End Set
    End Property

    Public Property DEPRECATED_CIBSEBuildSize() As CIBSEBuildingSizeType
        Get
            Return CIBSEBuildingSizeField
        End Get
        Set(ByVal value As CIBSEBuildingSizeType)
            CIBSEBuildingSizeField = value
        End Set
    End Property

    Public Property WeatherFile() As WeatherFileEnum
        Get
            Return WeatherFileField
        End Get
        Set(ByVal value As WeatherFileEnum)
            WeatherFileField = value
        End Set
    End Property


    Public Property TCDPath As String
        Get

            Dim regKey As Microsoft.Win32.RegistryKey
            ' CreateSubKey opens the key or creates it if missing, so regKey is not Nothing here;
            ' an absent value comes back as the empty default. Every get and set reads or writes
            ' the current user's registry directly, with no cached copy.
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Contoso Modelling\UK Building Regulations Studio 2013\1.0.0.0")

            Using regKey
                Return CStr(regKey.GetValue("ConstructionsDB2013", ""))
            End Using
        End Get
        Set(ByVal value As String)

            Dim regKey As Microsoft.Win32.RegistryKey
            regKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Contoso Modelling\UK Building Regulations Studio 2013\1.0.0.0")

            Using regKey
                regKey.SetValue("ConstructionsDB2013", value)
            End Using

        End Set
    End Property


    Public Property TotalVolume() As Double
        Get
            Return TotalVolumeField
        End Get
        Set(ByVal value As Double)
            TotalVolumeField = value
        End Set
    End Property

    Public Property TPDxSource() As TPDx.Model
        Get
            Return TPDxSourceField
        End Get
        Set(ByVal value As TPDx.Model)
            TPDxSourceField = value
        End Set
    End Property


    Public ReadOnly Property TPDxSetups() As Collection(Of Model)
        Get
            ' TasAssert checks the invariant set up in New: the collection exists and is not
            ' empty.
            Functions.TasAssert(Not (HVACSetupsField Is Nothing) AndAlso HVACSetupsField.Count > 0)
            Return HVACSetupsField
        End Get
    End Property


    Public Property LightingSetupSource() As LightingSetup
        Get
            Return LightSetupSourceField
        End Get
        Set(ByVal value As LightingSetup)
            LightSetupSourceField = value
        End Set
    End Property

    Public ReadOnly Property LightSetups() As Collection(Of LightingSetup)
        Get
            Functions.TasAssert(Not (LightSetupsField Is Nothing) AndAlso LightSetupsField.Count > 0)
            Return LightSetupsField
        End Get
    End Property

    Public Property Project() As Project
        Get
            Return ProjectField
        End Get
        Set(ByVal value As Project)
            ProjectField = value
        End Set
    End Property

    Public Property NCMVersion() As NCMVersionNo
        Get
            Return NCMVersionField
        End Get
        Set(ByVal value As NCMVersionNo)
            NCMVersionField = value
        End Set
    End Property


    Public Property SourceSets() As Collection(Of SourceSet)
        Get
            Return SourceSetsField
        End Get
        Set(ByVal value As Collection(Of SourceSet))
            SourceSetsField = value
        End Set
    End Property

    ''' <summary>
    ''' Project must be assigned before Country is set, because the setter writes Project.Country
    ''' first; with Project Nothing it throws before CountryField changes.
    ''' </summary>
    Public Property Country() As CountryType
        Get
            Return CountryField
        End Get
        Set(ByVal Value As CountryType)
            'set project variable as well for Activity Link search
            Project.Country = Value
            CountryField = Value
        End Set
    End Property

    Public Property IsMainsGasAvailable() As Boolean
        Get
            Return isMainsGasAvailableField
        End Get
        Set(ByVal value As Boolean)
            isMainsGasAvailableField = value
        End Set
    End Property

    Public Property DoBuildingRegsCalcs() As Boolean
        Get
            Return DoBuildingRegsCalcsField
        End Get
        Set(ByVal value As Boolean)
            DoBuildingRegsCalcsField = value
        End Set
    End Property

    Public Property DoEPCCalcs() As Boolean
        Get
            Return DoEPCCalcsField
        End Get
        Set(ByVal value As Boolean)
            DoEPCCalcsField = value
        End Set
    End Property

    Public Property AncillaryFanLoad() As Double
        Get
            Return AncillaryFanLoadField
        End Get
        Set(ByVal value As Double)
            AncillaryFanLoadField = value
        End Set
    End Property

    Public Property AncillaryPumpLoad() As Double
        Get
            Return AncillaryPumpLoadField
        End Get
        Set(ByVal value As Double)
            AncillaryPumpLoadField = value
        End Set
    End Property

    ''' <summary>
    ''' Linear scan that returns the first object whose Type matches. An empty collection or no
    ''' match gives Nothing, so callers must test the result.
    ''' </summary>
    Public Function WeightedUValueByType(ByVal type As Functions.WeightedUValueObjType, ByVal col As Collection(Of HelperClasses.WeightedUValueObj)) As HelperClasses.WeightedUValueObj
        'returns the weightedUvalue object of the specified type
        Dim o As HelperClasses.WeightedUValueObj = Nothing
        For Each o In col
            If (o.Type = type) Then Return o
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Sums each SourceSet's area as Single; for example, sets of 120.5 and 80 give 200.5, and no
    ''' sets give 0. RoofArea below works the same way.
    ''' </summary>
    Public Function GrossInternalArea() As Single
        Dim fTot As Single = 0
        For Each o As SourceSet In SourceSets
            fTot += o.GrossInternalArea
        Next
        Return fTot
    End Function

    Public Function RoofArea() As Single
        Dim fTot As Single = 0
        For Each o As SourceSet In SourceSets
            fTot += o.RoofArea
        Next
        Return fTot
    End Function


    ''' <summary>
    ''' This method and SetLightingSetupSource exist to be passed with AddressOf to SerialiseIndex,
    ''' which calls them on read to install the resolved active item.
    ''' </summary>
    Public Sub SetTPDxSource(y As TPDx.Model)
        TPDxSourceField = y
    End Sub


    Public Sub SetLightingSetupSource(y As LightingSetup)
        LightSetupSourceField = y
    End Sub

    Public Sub Serialise(node As XmlWrapper)

        ' Reading and writing share this one method, so the element order here fixes the file
        ' layout; reordering or inserting calls changes what existing files map to.
        node.Serialise("SourceSet", SourceSetsField)    'This should automatically create a collection variable


        node.Serialise("GUID", GUIDField)
        node.SerialiseEnum("NCMVersion", NCMVersionField)
        node.Serialise("AirPermeability", AirPermeabilityField)
        node.SerialiseEnum("CIBSEBuildingType", CIBSEBuildingTypeField)
        node.SerialiseEnum("CIBSEBuildingSize", CIBSEBuildingSizeField)
        node.SerialiseEnum("Country", CountryField)
        node.Serialise("IsMainsGasAvailable", isMainsGasAvailableField)
        node.Serialise("DoBuildingRegsCalcs", DoBuildingRegsCalcsField)
        node.Serialise("DoEPCCalcs", DoEPCCalcsField)
        node.Serialise("AncillaryFanLoad", AncillaryFanLoadField)
        node.Serialise("AncillaryPumpLoad", AncillaryPumpLoadField)
        node.Serialise("TotalVolume", TotalVolumeField)
        node.SerialiseEnum("WeatherFile", WeatherFileField)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
        node.Serialise("ShowCrit3", ShowCrit3)



        ' This must come before SerialiseIndex: on a read the HVAC collection has to be filled
        ' before the stored index can be resolved into it.
        node.Serialise("HVACSetup", HVACSetupsField)
        node.SerialiseIndex("TPDxSource", HVACSetupsField, TPDxSourceField, AddressOf SetTPDxSource)  'ensures that the active tpdx is the one pointed to.  If it isn't found in the index, then the first tpdx will be selected by the function.

        node.Serialise("bSavePostImport", bSavePostImport)


        ' Lighting setups are only read or written when Project.iVersion exceeds 6. For older
        ' files the lighting collection stays as the constructor left it, with one default setup.
        ' Project must be non-null here.
        If Project.iVersion > 6 Then
            node.Serialise("LightSetup", LightSetupsField)
            node.SerialiseIndex("LightSetupSource", LightSetupsField, LightSetupSourceField, AddressOf SetLightingSetupSource)  'ensures that the active lighting setup is the one pointed to.  If it isn't found in the index, then the first one will be selected by the function.
        End If

        '3. Update any references in the class
        If node.Type = XmlWrapper.WRType.Read Then
            'link all to the building
            For Each o As SourceSet In SourceSetsField
                ' Runs only after a read, when the SourceSets are newly built and lack their
                ' back-reference to the owning building.
                o.Building = Me
            Next
        End If

    End Sub

    'NOTE - I have to declare these as implements syntax due to a bug in the current compiler
    Private Sub IXmlSerialise_Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        Serialise(node)
    End Sub
    Private Sub _Building_Serialise(node As XmlWrapper) Implements Building._Building.Serialise
        Serialise(node)
    End Sub


    ''' <summary>
    ''' This function takes the old lighting data from the file and turns it into a new lighting setup
    ''' it is used on a VERY old file (UKBR4 & before) that had lighting information in it
    ''' </summary>
    Public Sub CreateLightingSetupFromOldFile()

        ' Fills two parallel lists in zone order across all SourceSets, so position i in ZoneGUIDs
        ' matches position i in LightingDetails. For example, sets holding zones A,B and C give
        ' GUIDs [A,B,C] and details at indexes 0,1,2. IndexFromGUID depends on this pairing.
        Dim myLS As New LightingSetup
        myLS.Name = "New Lighting Design"

        For Each o As SourceSet In SourceSetsField
            For Each z As Zone In o.Zones
                myLS.ZoneGUIDs.Add(z.GUID)
                myLS.LightingDetails.Add(z.CurrentLights)
            Next
        Next



        'Collection should be empty at this point
        If LightSetupsField.Count = 0 Then
            LightSetupsField.Add(myLS)
        Else
            ' Replacing element 0 instead of appending keeps a single setup when the constructor's
            ' default is already present. The next line then makes the new setup active, so the
            ' default is no longer referenced.
            LightSetupsField(0) = myLS  'overwrite the first one if already present
        End If
        LightSetupSourceField = myLS

    End Sub

    ''' <summary>
    ''' Takes the supplied lighting setup and applies it's settings to the zones - necessary to allow only one zonelight but different lightsetups
    ''' </summary>
    Public Sub SetCurrentLightingSetup(myLS As LightingSetup)
        'set the local zones to this lighting level - these aren't saved though.
        For Each o As SourceSet In SourceSetsField
            For Each z As Zone In o.Zones
                ' IndexFromGUID gives -1 for a zone whose GUID is not in the setup, for example a
                ' zone added after the setup was built; such zones keep their current lights
                ' unchanged.
                Dim index As Integer = CInt(myLS.IndexFromGUID(z.GUID))
                If index <> -1 Then z.CurrentLights = myLS.LightingDetails(index)

            Next
        Next
    End Sub

    ''' <summary>
    ''' Re-applies the active lighting setup to every zone, for example after a load has replaced
    ''' the setups or the zones.
    ''' </summary>
    Public Sub RefreshLights()
        SetCurrentLightingSetup(LightSetupSourceField)
    End Sub

    ''' <summary>
    ''' Updates the BEU's for each sourceset by opening the TBD files and reading the returned uValues.
    '''
    ''' </summary>
    Public Sub UpdateBEUValues(bgw As System.ComponentModel.BackgroundWorker)

        ' Records the stage reached for the failure report: 2005 while opening a file and 2006
        ' while processing elements. It is reset to 2005 for each SourceSet.
        Dim iStepID As Integer = 2005

        Try
            'calc ext uvals (updating the building if necessary)
            Dim tbdBuilding As TBD.Building
            Dim i As Integer

            For Each o As SourceSet In SourceSets
                iStepID = 2005

                'open tbd 
                If FileAccess.TryOpenFileReadOnly(o.SourceTBD.FilePath, Project.AutomatedTest) = False Then
                    ' A bare exception only serves to jump to the Catch block; any remaining
                    ' SourceSets are then not processed.
                    Throw New Exception
                End If

                'Force refresh of document, dont trust tbddocIF

                Me.tbdDoc_forUval = Nothing
                ' Builds a new COM document for every SourceSet instead of reusing the previous
                ' one, passing 5 and 100 to RetryAction so that creation is retried.
                Retry.RetryAction(Sub()
                                      tbdDoc_forUval = New TBD.TBDDocumentClass
                                  End Sub, 5, 100)

                'fix for 8016 - check the return from the open process before trying to access tbd.building
                If tbdDoc_forUval.openReadOnly(o.SourceTBD.FilePath) <> -1 Then
                    ' Only a return of -1 from openReadOnly lets the code go on. Any other value
                    ' releases the document and stores a message in Project.LastError before
                    ' throwing.
                    tbdBuilding = Nothing
                    FileAccess.ClearCOMObject(tbdDoc_forUval)
                    tbdDoc_forUval = Nothing
                    Me.Project.LastError.strMessage = "Unable to open selected tbd file."
                    Throw New Exception
                End If

                'For each sourceset, scan down the tbd BUEs and add the u-values to the sourcesets' BEU's
                'set the BEUValues from each BEU's Constructuion data

                tbdBuilding = tbdDoc_forUval.Building

                'Transfer the values from the bdl file into a collection on the heap
                'then close the tbddoc before changing any values on the bdl
                'Then do all of the set operations

                Dim BuildingElementCol As New Collection(Of TBD.buildingElement)

                ' Reads elements from index 0 upward and stops at the first Nothing, so a gap ends
                ' the copy. Each element that is found is fetched twice, once for the test and
                ' once for the Add.
                i = 0
                While tbdBuilding.GetBuildingElement(i) IsNot Nothing
                    BuildingElementCol.Add(tbdBuilding.GetBuildingElement(i))
                    i += 1
                End While

                iStepID = 2006

                For Each oBEU As BuildingElement In o.BuildingElements


                    ' Element types map to integer groups: external walls, curtain walling,
                    ' windows and all door kinds use 1, roof, rooflights and roof windows use 2,
                    ' exposed and ground floors use 3, internal walls and windows use 4, and
                    ' internal floors use 5. Unassigned and any type not listed are skipped.
                    Select Case oBEU.BEType

                        Case BuildingElementType.ExternalWalls
                            CalcUValueBE(BuildingElementCol, 1, oBEU)

                        Case BuildingElementType.Roof
                            CalcUValueBE(BuildingElementCol, 2, oBEU)
                        Case BuildingElementType.Rooflights
                            CalcUValueBE(BuildingElementCol, 2, oBEU)
                        Case BuildingElementType.RoofWindows
                            CalcUValueBE(BuildingElementCol, 2, oBEU)
                        Case BuildingElementType.ExposedAndGroundFloors
                            CalcUValueBE(BuildingElementCol, 3, oBEU)
                        Case BuildingElementType.CurtainWalling
                            CalcUValueBE(BuildingElementCol, 1, oBEU)
                        Case BuildingElementType.Windows
                            CalcUValueBE(BuildingElementCol, 1, oBEU)
                        Case BuildingElementType.PedestrianDoors
                            CalcUValueBE(BuildingElementCol, 1, oBEU)
                        Case BuildingElementType.DisplayWindows
                            CalcUValueBE(BuildingElementCol, 1, oBEU)
                        Case BuildingElementType.VehicleAccessDoors
                            CalcUValueBE(BuildingElementCol, 1, oBEU)
                        Case BuildingElementType.HighUsageEntranceDoors
                            CalcUValueBE(BuildingElementCol, 1, oBEU)
                        Case BuildingElementType.InternalFloors
                            CalcUValueBE(BuildingElementCol, 5, oBEU)
                        Case BuildingElementType.InternalWalls
                            CalcUValueBE(BuildingElementCol, 4, oBEU)
                        Case BuildingElementType.InternalWindows
                            CalcUValueBE(BuildingElementCol, 4, oBEU)
                        Case BuildingElementType.Unassigned

                    End Select


                Next
                ' Releasing the COM document at the end of each pass ensures that no TBD file
                ' stays open while the next SourceSet's file is opened.
                tbdBuilding = Nothing

                FileAccess.ClearCOMObject(tbdDoc_forUval)
                tbdDoc_forUval = Nothing

            Next

        Catch ex As Exception
            'close the tbd file
            If (tbdDoc_forUval IsNot Nothing) Then
                FileAccess.ClearCOMObject(tbdDoc_forUval)
                tbdDoc_forUval = Nothing
            End If
            ' Without a BackgroundWorker the error appears in a message box; with one, progress
            ' -10 is reported with the step ID as user state so the caller can see which stage
            ' failed. In both cases the method returns normally.
            If bgw Is Nothing Then
                MsgBox("Error Occured: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace, vbOKOnly, "Error")
            Else
                bgw.ReportProgress(-10, iStepID)
            End If
        End Try

    End Sub

End Class
