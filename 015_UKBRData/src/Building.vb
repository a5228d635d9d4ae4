' Holds the settings of one building: its source sets, NCM version, country, calculation flags,
' volume, weather file and a collection of TPDx HVAC models, one of which is marked as the current
' TPDxSource. Serialise moves all persisted fields through an XmlWrapper in a fixed key order, and
' when the wrapper is reading it relinks each SourceSet to this Building. UpdateBEUValues visits
' each source set in turn, opens its TBD file read-only through a COM document held in
' tbdDoc_forUval, and gathers every building element in that file. It then hands each of the set's
' own elements to CalcUValueBE with a group code chosen by element type.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports TPDx
Imports TBD
Imports EDSL
Imports EDSL.Controls
Imports UKBRData.Functions
Imports UKBRData.BEName
Imports UKBRData.Constructions
Imports UKBRData.HelperClasses

<ComClass()>
Partial Public Class Building
    Implements TPDx.IXmlSerialise

#Region "Members"

    ''' <summary>
    ''' Written under the key "SourceSet"; after a read, each set's Building reference is pointed
    ''' back at this object.
    ''' </summary>
    Private SourceSetsField As New Collection(Of SourceSet)

    Private GUIDField As String

    Private NCMVersionField As NCMVersionNo = NCMVersionNo.vNCM4_1

    ''' <summary>
    ''' Starts at -9999, which need not match a named member of the enum, until it is assigned or
    ''' read back by Serialise; the two CIBSE fields below follow the same pattern.
    ''' </summary>
    Private BuildingTypeField As BuildingUseType = -9999

    Private AirPermeabilityField As Double = -9999

    ''' <summary>
    ''' The DEPRECATED_ properties only pass values through to fields that Serialise still writes
    ''' under their own keys, such as "AirPermeability".
    ''' </summary>
    Public Property DEPRECATED_AirPerm As Double
        Get
            Return AirPermeabilityField
        End Get
        Set(value As Double)
            AirPermeabilityField = value
        End Set
    End Property

    Public Property DEPRECATED_BuildUse As BuildingUseType
        Get
            Return BuildingTypeField
        End Get
        Set(value As BuildingUseType)
            BuildingTypeField = value
        End Set
    End Property


    Private CIBSEBuildingTypeField As CIBSEBuildingUseType = -9999

    Private CIBSEBuildingSizeField As CIBSEBuildingSizeType = -9999

    Public Property DEPRECATED_CIBSEBuildType As CIBSEBuildingUseType
        Get
            Return CIBSEBuildingTypeField
        End Get
        Set(value As CIBSEBuildingUseType)
            CIBSEBuildingTypeField = value
        End Set
    End Property
    Public Property DEPRECATED_CIBSEBuildSize As CIBSEBuildingSizeType
        Get
            Return CIBSEBuildingSizeField
        End Get
        Set(value As CIBSEBuildingSizeType)
            CIBSEBuildingSizeField = value
        End Set
    End Property


    Private CountryField As CountryType = CountryType.EnglandAndWales

    ''' <summary>
    ''' Building regulations calculations are on by default, while EPC calculations start off
    ''' because the Boolean field defaults to False.
    ''' </summary>
    Private DoBuildingRegsCalcsField As Boolean = True
    Private DoEPCCalcsField As Boolean

    Private TotalVolumeField As Double

    Private ProjectField As Project

    ''' <summary>
    ''' A fresh model is created up front so that TPDxSetups has something to seed its collection
    ''' with.
    ''' </summary>
    Private TPDxSourceField As New TPDx.Model

    Private WeatherFileField As WeatherFileEnum

    'ENERGY PLUS
    Public Property WeatherFile As WeatherFileEnum
        Get
            Return WeatherFileField
        End Get
        Set(value As WeatherFileEnum)
            WeatherFileField = value
        End Set
    End Property

    Private HVACMonitoringField As Boolean

    'HVAC
    Public Property TCDPath As String
        Get
            ' The path is kept in the per-user application registry under "ConstructionsDB", not
            ' in the serialised building; an empty stored value is shown as "N/A".
            If Application.UserAppDataRegistry.GetValue("ConstructionsDB") = "" Then
                Return "N/A"
            Else
                Return Application.UserAppDataRegistry.GetValue("ConstructionsDB")
            End If
        End Get
        Set(value As String)
            ' The setter writes to the registry at once, so the change reaches every building this
            ' user opens.
            Application.UserAppDataRegistry.SetValue("ConstructionsDB", value)
        End Set
    End Property
    Public ShowCrit3 As Boolean = False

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

    Private HVACSetupsField As Collection(Of TPDx.Model)

    Public ReadOnly Property TPDxSetups() As Collection(Of TPDx.Model)
        Get
            ' Built on first access with the current TPDxSource as its only entry; Serialise reads
            ' HVACSetupsField directly and does not go through this getter.
            If (HVACSetupsField Is Nothing) Then
                Me.HVACSetupsField = New Collection(Of TPDx.Model)
                Me.HVACSetupsField.Add(TPDxSource)
            End If
            Return Me.HVACSetupsField
        End Get
    End Property

    Public Property Project() As Project
        Get
            Return Me.ProjectField
        End Get
        Set(ByVal value As Project)
            Me.ProjectField = value
        End Set
    End Property

    Public Property NCMVersion() As NCMVersionNo
        Get
            Return Me.NCMVersionField
        End Get
        Set(ByVal value As NCMVersionNo)
            Me.NCMVersionField = value
        End Set
    End Property

    Public Property SourceSets() As Collection(Of SourceSet)
        Get
            Return Me.SourceSetsField
        End Get
        Set(ByVal value As Collection(Of SourceSet))
            Me.SourceSetsField = value
        End Set
    End Property

    Public Property Country() As CountryType
        Get
            Return Me.CountryField
        End Get
        Set(ByVal value As CountryType)
            Me.CountryField = value
        End Set
    End Property

    Public Property DoBuildingRegsCalcs() As Boolean
        Get
            Return Me.DoBuildingRegsCalcsField
        End Get
        Set(ByVal value As Boolean)
            Me.DoBuildingRegsCalcsField = value
        End Set
    End Property
    Public Property DoEPCCalcs() As Boolean
        Get
            Return Me.DoEPCCalcsField
        End Get
        Set(ByVal value As Boolean)
            Me.DoEPCCalcsField = value
        End Set
    End Property

    ''' <summary>
    ''' Linear search that returns the first entry whose Type matches, or Nothing when no entry
    ''' matches or the collection is empty.
    ''' </summary>
    Public Function WeightedUValueByType(type As WeightedUValueObjType, col As Collection(Of WeightedUValueObj)) As WeightedUValueObj
        Dim obj As WeightedUValueObj = Nothing

        For Each uvalue As WeightedUValueObj In col
            If uvalue.Type = type Then
                obj = uvalue
                Exit For
            End If
        Next

        Return obj
    End Function

    ''' <summary>
    ''' Only serialised here; no other code in this file reads it.
    ''' </summary>
    Private bSavePostImport As Boolean = False

#End Region

#Region "Variables"

    ''' <summary>
    ''' These thread counts and semaphores are public and are not serialised; this file does not use
    ''' them.
    ''' </summary>
    Public TCDThreads As Integer
    Public TCDAccess As System.Threading.Semaphore
    Public ActTBDThreads As Integer
    Public ActTBDAccess As System.Threading.Semaphore
    Public GALDAVIAThreads As Integer
    Public GALDAVIAAccess As System.Threading.Semaphore

#End Region

#Region "Methods"

    ''' <summary>
    ''' Passed as the callback to SerialiseIndex, which uses it to set the chosen model back when
    ''' reading.
    ''' </summary>
    Public Sub SetTPDxSource(y As TPDx.Model)
        Me.TPDxSourceField = y
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements TPDx.IXmlSerialise.Serialise

        ' Reading and writing share this one sequence of keys, so adding a field means adding it
        ' here in a fixed position.
        node.Serialise(Of SourceSet)("SourceSet", SourceSetsField)
        node.Serialise("GUID", GUIDField)
        node.SerialiseEnum("NCMVersion", NCMVersionField)
        node.SerialiseEnum("BuildingType", BuildingTypeField)
        node.Serialise("AirPermeability", AirPermeabilityField)
        node.SerialiseEnum("CIBSEBuildingType", CIBSEBuildingTypeField)
        node.SerialiseEnum("CIBSEBuildingSize", CIBSEBuildingSizeField)
        node.SerialiseEnum("Country", CountryField)
        node.Serialise("DoBuildingRegsCalcs", DoBuildingRegsCalcsField)
        node.Serialise("DoEPCCalcs", DoEPCCalcsField)
        node.Serialise("TotalVolume", TotalVolumeField)
        node.SerialiseEnum("WeatherFile", WeatherFileField)
        node.Serialise("HVACMonitoring", HVACMonitoringField)
        node.Serialise("ShowCrit3", ShowCrit3)

        node.Serialise(Of TPDx.Model)("HVACSetup", HVACSetupsField)
        ' TPDxSource is stored as a position in HVACSetupsField, which is serialised on the line
        ' before, together with SetTPDxSource so that the model can be restored on read.
        node.SerialiseIndex(Of TPDx.Model)("TPDxSource", HVACSetupsField, TPDxSourceField, AddressOf SetTPDxSource)

        node.Serialise("bSavePostImport", bSavePostImport)

        'If reading, set reverse reference
        If node.Type = XmlWrapper.WRType.Read Then
            For Each ss As SourceSet In Me.SourceSetsField
                ss.Building = Me
            Next
        End If

    End Sub

    Public Sub UpdateBEUValues(ByVal bgw As BackgroundWorker)

        ' The stage marker reported to the worker on failure: 2005 while the TBD file is being
        ' opened, 2006 while elements are processed.
        Dim currentline As Integer = 2005

        Try

            'IF A BUILDING ELEMENET IS NOT DEFINED AS HAVING A APPLICABLE CONST AND THERE ARE SEVERAL CONTAINING THE SAME KEYTERM (
            'E.g. POSSIBLY containing 'ROOF'), THEN THE DEFAULT UVALUE FOR THE CONTAINING WORD WILL BE THAT OF THE FIRST HIT IN THE DB NOT n+1
            'THIS WAS A DESIGN DECISION.

            Dim bm As TBD.Building = Nothing

            For Each srcSet As SourceSet In Me.SourceSets

                currentline = 2005

                ' Stops at once if the file cannot be opened read-only; the bare Exception goes to
                ' the Catch block below.
                If Not FileAccess.TryOpenFileReadOnly(srcSet.SourceTBD.FilePath, False) Then
                    Throw New Exception
                End If

                Me.tbdDoc_forUval = Nothing

                ' The COM document is created through Retry.RetryAction, not directly, so a failed
                ' construction can be tried again.
                Retry.RetryAction(Sub() Me.tbdDoc_forUval = New TBDDocumentClass(), 5, 100)

                ' Any result other than -1 counts as a failure: the COM object is released and
                ' Project.LastError is set before throwing.
                If (Me.tbdDoc_forUval.openReadOnly(srcSet.SourceTBD.FilePath) <> -1) Then

                    bm = Nothing

                    FileAccess.ClearCOMObject(Me.tbdDoc_forUval)
                    Me.tbdDoc_forUval = Nothing


                    Project.LastError.strMessage = "Unable to open selected tbd file."
                    Throw New Exception
                End If

                bm = Me.tbdDoc_forUval.Building

                Dim bes As New Collection(Of TBD.buildingElement)

                Dim num As Integer = 0

                ' Indices are probed from 0 until GetBuildingElement returns Nothing, so a file
                ' without elements leaves bes empty; each index is fetched twice.
                Do While bm.GetBuildingElement(num) IsNot Nothing

                    bes.Add(bm.GetBuildingElement(num))
                    num += 1

                Loop

                currentline = 2006

                ' Group codes passed on: 1 for external walls, glazing and doors; 2 for roofs and
                ' roof glazing; 3 for exposed and ground floors; 4 for internal walls and windows;
                ' 5 for internal floors. For example, a Rooflights element leads to
                ' CalcUValueBE(bes, 2, element), while Unassigned and any other type is skipped.
                For Each element As BuildingElement In srcSet.BuildingElements
                    Select Case element.BEType
                        Case BuildingElementType.ExternalWalls, BuildingElementType.CurtainWalling, _
                             BuildingElementType.Windows, BuildingElementType.PedestrianDoors, _
                             BuildingElementType.DisplayWindows, BuildingElementType.VehicleAccessDoors, _
                             BuildingElementType.HighUsageEntranceDoors
                            CalcUValueBE(bes, 1, element)

                        Case BuildingElementType.Roof, BuildingElementType.Rooflights, _
                             BuildingElementType.RoofWindows
                            CalcUValueBE(bes, 2, element)

                        Case BuildingElementType.ExposedAndGroundFloors
                            CalcUValueBE(bes, 3, element)


                        Case BuildingElementType.InternalFloors
                            CalcUValueBE(bes, 5, element)


                        Case BuildingElementType.InternalWalls, BuildingElementType.InternalWindows
                            CalcUValueBE(bes, 4, element)

                        Case BuildingElementType.Unassigned
                            'nothing
                    End Select
                Next

                ' The document is released before the next set opens, so only one TBD file is held
                ' through the shared field at a time.
                bm = Nothing
                FileAccess.ClearCOMObject(Me.tbdDoc_forUval)
                Me.tbdDoc_forUval = Nothing

            Next

        Catch ex As Exception

            ' Releases a document that is still held when a failure occurs partway through a set.
            If Me.tbdDoc_forUval IsNot Nothing Then
                FileAccess.ClearCOMObject(Me.tbdDoc_forUval)
                Me.tbdDoc_forUval = Nothing
            End If

            ' The error is not rethrown, so the remaining source sets are skipped; a worker
            ' receives progress -10 with the stage marker as its user state, and without a worker
            ' a message box is shown.
            If bgw Is Nothing Then
                MsgBox("Error Occured: " & ex.Message & vbNewLine & vbNewLine & ex.StackTrace, MsgBoxStyle.OkOnly, "Error")
            Else

                bgw.ReportProgress(-10, currentline)

            End If

        End Try

    End Sub

#End Region

End Class
